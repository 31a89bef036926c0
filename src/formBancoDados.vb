' Lets the user enter SQL Server connection details, test them and store them in two places: user
' settings and a text file with one encrypted value per line. The test builds a connection string
' from the text boxes and asks sys.databases whether the named database exists. Saving writes the
' file first and then copies the same values into My.Settings. DescriptografarAcessobancoDados
' reads the file back in the same line order to restore those settings.
Imports System.IO
Imports System.Data.SqlClient

Public Class formBancoDados
    Dim con As SqlConnection
    ''' <summary>
    ''' Built once when the form is created, before the four fields below get any value; the
    ''' connection test builds its own string instead.
    ''' </summary>
    Dim strCon As String = "server = " + LocalServidor + ";database = " + NomeBanco + "; uid = " + UsuarioBanco + "; pwd = " + SenhaBanco
    Dim adpt As SqlDataAdapter
    Dim tabela As DataTable
    Dim Cmd As SqlCommand
    Dim dr As SqlDataReader
    Dim incluindo As Boolean
    Dim strCmdSalvar As String

    Dim teste As String
    Dim teste2 As String

    Dim LocalServidor As String
    Dim NomeBanco As String
    Dim UsuarioBanco As String
    Dim SenhaBanco As String

    Dim codigo As String
    Dim resultado As MsgBoxResult
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Me.Dispose()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Copying the boxes into the fields makes teste2 hold the same text as teste.
        LocalServidor = txbLocalServidor.Text
        NomeBanco = txbNomeBancoDados.Text
        UsuarioBanco = txbUsuarioBancoDados.Text
        SenhaBanco = txbSenhaBancoDados.Text

        teste = "server = " + txbLocalServidor.Text + ";database = " + txbNomeBancoDados.Text + "; uid = " + txbUsuarioBancoDados.Text + "; pwd = " + txbSenhaBancoDados.Text
        teste2 = "server = " + LocalServidor + ";database = " + NomeBanco + "; uid = " + UsuarioBanco + "; pwd = " + SenhaBanco

        codigo = 0
        'testando se conectou o banco
        Dim strCeste As String = "SELECT name FROM sys.databases WHERE name = @name"
        ' The query returns a row only if a database with exactly this name exists. For example, a
        ' valid login with a misspelled name makes dr.Read return False, and no message is shown
        ' at all.
        con = New SqlConnection(teste2)
        Cmd = New SqlCommand(strCeste, con)
        Cmd.Parameters.AddWithValue("@name", NomeBanco)
        Try

            ' A wrong server or wrong credentials make Open throw; the Catch shows the full
            ' exception text.
            con.Open()
            dr = Cmd.ExecuteReader
            If dr.Read Then
                If Not dr.Item("name") Is DBNull.Value Then
                    Dim codigo2 As String = dr.Item("name").ToString
                    If codigo2 = "" Then

                    Else

                        MsgBox("Conexão Com Banco " + codigo2 + " realizada com sucesso!")


                    End If
                End If
            End If

        Catch ex As Exception
            MsgBox("Não foi possivel conectar ao banco de dados, erro: " + vbCrLf + ex.ToString, MsgBoxStyle.Information, "Erro ao Conectar")
        Finally
            ' Runs on success and on failure, and closes the connection the reader is using.
            con.Dispose()

        End Try

    End Sub

    Private Sub formBancoDados_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Fills the boxes from the saved settings so the form opens showing the current values.
        txbLocalServidor.Text = My.Settings.Local_Servidor
        txbNomeBancoDados.Text = My.Settings.Nome_Banco
        txbUsuarioBancoDados.Text = My.Settings.Usuario_Banco
        txbSenhaBancoDados.Text = My.Settings.Senha_Banco



    End Sub

    Private Sub btnGravar_Click(sender As Object, e As EventArgs) Handles btnGravar.Click
        ' The file is written first, so a failure writing it leaves the settings as they were.
        Try
            RegistrarAcessoAoBanco()
        Catch ex As Exception
            MsgBox("Não foi possivel gravar o acesso ao banco de dados, erro: " + vbCrLf + ex.ToString, MsgBoxStyle.Information, "Erro ao Gravar")
            Return
        End Try
        My.Settings.Local_Servidor = txbLocalServidor.Text
        My.Settings.Nome_Banco = txbNomeBancoDados.Text
        My.Settings.Usuario_Banco = txbUsuarioBancoDados.Text
        My.Settings.Senha_Banco = txbSenhaBancoDados.Text
        My.Settings.Save()

        lblInforme.Visible = True

        lblInforme.Text = "Novo banco Gravado com sucesso! Click Reiniciar."

    End Sub


    Private Sub RegistrarAcessoAoBanco()

        ' Opening by path overwrites any existing file. If the folder is missing this throws, and
        ' btnGravar_Click catches it before any setting changes.
        Dim sw As New StreamWriter("C:\Taltedex_\Banco\AcessoBancoDadosSistema.txt")


        ' The line order is server, database, user, password. It must match the Contador positions
        ' in DescriptografarAcessobancoDados.
        sw.WriteLine(CriptografiaDoSistema.CriptografarArquivo(txbLocalServidor.Text))
        sw.WriteLine(CriptografiaDoSistema.CriptografarArquivo(txbNomeBancoDados.Text))
        sw.WriteLine(CriptografiaDoSistema.CriptografarArquivo(txbUsuarioBancoDados.Text))
        sw.WriteLine(CriptografiaDoSistema.CriptografarArquivo(txbSenhaBancoDados.Text))

        sw.Close()

    End Sub

    ''' <summary>
    ''' Has no declared return type, so it returns an Object. It returns True if the file exists and
    ''' yielded at least one line, and False otherwise.
    ''' </summary>
    Public Function DescriptografarAcessobancoDados()
        Dim sr As StreamReader
        Dim line As String
        Dim novaLinha As String = ""

        If File.Exists("C:\Taltedex_\Banco\AcessoBancoDadosSistema.txt") Then


            sr = New StreamReader("C:\Taltedex_\Banco\AcessoBancoDadosSistema.txt")
            line = sr.ReadLine()

            Dim Contador As Integer = 0
            ' In VB, = treats Nothing and "" as equal, so the loop ends at end of file and also at
            ' the first empty line.
            Do Until line = Nothing


                Contador += 1
                novaLinha = ""

                If line = "" Then
                    novaLinha = ""
                Else

                    novaLinha = CriptografiaDoSistema.Descriptografar(line)
                End If

                ' Contador maps each line's position to a setting, and lines after the fourth are
                ' read but ignored. For example, a three-line file updates server, database and
                ' user, leaves the password setting unchanged, and returns True.
                If Contador = 1 Then
                    My.Settings.Local_Servidor = novaLinha
                    My.Settings.Save()
                End If

                If Contador = 2 Then
                    My.Settings.Nome_Banco = novaLinha
                    My.Settings.Save()
                End If

                If Contador = 3 Then
                    My.Settings.Usuario_Banco = novaLinha
                    My.Settings.Save()
                End If

                If Contador = 4 Then
                    My.Settings.Senha_Banco = novaLinha
                    My.Settings.Save()
                End If

                line = sr.ReadLine()
            Loop
            sr.Close()
            If Contador > 0 Then
                Return True
            End If
        Else
        End If

        Return False
    End Function

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Only shows a message and does not restart anything itself.
    ''' </summary>
    Private Sub btnReiniciar_Click(sender As Object, e As EventArgs) Handles btnReiniciar.Click
        MsgBox("Fecha e abre esse programa novamente!")
    End Sub

    Private Sub btnSairSistema_Click(sender As Object, e As EventArgs) Handles btnSairSistema.Click
        ' Application.Exit closes every open form and ends the message loop, not just this form.
        Application.Exit()
        Me.Dispose()
    End Sub

    Private Sub formBancoDados_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

    End Sub
End Class
