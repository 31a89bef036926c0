Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection
Imports EmailAutomatico

''' <summary>
''' What the tests share: the test database behind the SQL Server stand-in (test.sh starts it),
''' a working folder for the program's files, and the message boxes that the program shows.
''' </summary>
Module Programa

    Public Const Banco As String = "emailautomatico_teste"
    Public Const ArquivoAcesso As String = "C:\Taltedex_\Banco\AcessoBancoDadosSistema.txt"
    Public Const Conexao As String = "server = localhost;database = " & Banco & "; uid = " & Banco & "; pwd = " & Banco

    Public Sub NovaPastaDeTrabalho()
        Directory.SetCurrentDirectory(Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "EmailAutomatico.Tests")).FullName)
        File.Delete(ArquivoAcesso)
    End Sub

    Public Sub Executar(ParamArray comandos As String())
        Using con As New SqlConnection(Conexao)
            con.Open()
            For Each comando In comandos
                Using cmd As New SqlCommand(comando, con)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    ' Fills the settings screen as a user would, then Gravar writes the access file.
    Public Function TelaBanco(banco As String, senha As String) As formBancoDados
        Dim tela As New formBancoDados
        tela.Show()
        tela.txbLocalServidor.Text = "localhost"
        tela.txbNomeBancoDados.Text = banco
        tela.txbUsuarioBancoDados.Text = Programa.Banco
        tela.txbSenhaBancoDados.Text = senha
        Return tela
    End Function

    ' Runs the action, answers the message box it shows and returns that box's text.
    Public Function Mensagem(acao As Action) As String
        Dim texto As String = Nothing
        Dim relogio As New Timer With {.Interval = 100}
        AddHandler relogio.Tick,
            Sub()
                For Each caixa In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                    texto = caixa.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(caixa)
                    caixa.Close()
                Next
            End Sub
        relogio.Start()
        acao()
        relogio.Dispose()
        Return texto
    End Function

    ' Runs the steps on a thread of its own, with its own message queue and default forms: under
    ' Mono a modal loop on a thread that ran other tests' forms may end at once.
    Public Sub NumaThread(passos As Action)
        Dim falha As Exception = Nothing
        Dim tarefa As New Threading.Thread(
            Sub()
                Try
                    passos()
                Catch ex As Exception
                    falha = ex
                End Try
            End Sub)
        tarefa.Start()
        tarefa.Join()
        If falha IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(falha).Throw()
    End Sub

    ' Those of this thread: disposing another thread's Form1 waits on its tray icon for ever.
    Public Sub FecharTelas()
        For Each tela In Application.OpenForms.Cast(Of Form).Where(Function(f) Not f.InvokeRequired).ToList()
            tela.Dispose()
        Next
    End Sub

End Module
