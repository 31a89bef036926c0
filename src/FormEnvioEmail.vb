Imports System

Public Class FormEnvioEmail
    Private Sub FormEnvioEmail_Load(sender As Object, e As EventArgs) Handles MyBase.Load


    End Sub

    Private Sub btnSair_Click(sender As Object, e As EventArgs) Handles btnSair.Click
        Sair()
    End Sub

    Private Sub Sair()
        Try
            WebBrowser1.Navigate("http://envio.example/central/formulario.html")
            ' Closing hides the dialog and keeps its browser, on the blank form, for the next send.
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnEnviar_Click(sender As Object, e As EventArgs) Handles btnEnviar.Click

        Try
            ' This needs the form page to be loaded already.
            WebBrowser1.Document.GetElementById("btnEnviar").InvokeMember("click")
            ' Waits 5 seconds, handling messages every 0.1 s so that the browser can submit the form.
            For espera As Integer = 1 To 50
                Application.DoEvents()
                Threading.Thread.Sleep(100)
            Next
            WebBrowser1.Navigate("http://envio.example/central/formulario.html")
        Catch ex As Exception
            MsgBox("Não foi possivel enviar o email, erro: " + vbCrLf + ex.ToString, MsgBoxStyle.Information, "Erro ao Enviar")
        End Try
    End Sub

    ''' <summary>
    ''' Returns True once the fields are filled and the click is invoked, not when delivery is
    ''' confirmed. Returns False if the page isn't loaded or an element id is missing.
    ''' </summary>
    Public Function EnviarEmailPadrao(Email, nome, Titulo, mensagem)
        Try
            nome = Editar_Texto.Texto_Normal_NFe(nome)
            Titulo = Editar_Texto.Texto_Normal_NFe(Titulo)
            Dim resultEmail As String = ""

            Dim textoMensagem As String = mensagem
            Dim split = textoMensagem.Split(vbCrLf)
            For Each mensagens As String In split
                mensagens = mensagens.Replace(vbCrLf, "").Replace(vbCr, "").Replace(vbLf, "")
                If resultEmail = "" Then
                    resultEmail = Editar_Texto.Texto_Normal_NFe(mensagens)
                Else
                    resultEmail &= vbCrLf & Editar_Texto.Texto_Normal_NFe(mensagens)
                End If
            Next
            WebBrowser1.Document.GetElementById("emaildestino").SetAttribute("value", Email)
            WebBrowser1.Document.GetElementById("nome").SetAttribute("value", nome)
            WebBrowser1.Document.GetElementById("assunto").SetAttribute("value", Titulo)
            ' The form field receives line breaks as "<br />" markup.
            WebBrowser1.Document.GetElementById("mensagem").SetAttribute("value", resultEmail.Replace(vbCrLf, "<br />"))

            WebBrowser1.Document.GetElementById("btnEnviar").InvokeMember("focus")
            WebBrowser1.Document.GetElementById("btnEnviar").InvokeMember("click")
            ' Waits 5 seconds, handling messages every 0.1 s so that the browser can submit the
            ' form, and then the blank form is reloaded for the next send.
            For espera As Integer = 1 To 50
                Application.DoEvents()
                Threading.Thread.Sleep(100)
            Next
            WebBrowser1.Navigate("http://envio.example/central/formulario.html")
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub WebBrowser1_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted

    End Sub
End Class
