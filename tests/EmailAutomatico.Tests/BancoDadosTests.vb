Imports System.IO
Imports System.Reflection
Imports EmailAutomatico
Imports Xunit

Public Class BancoDadosTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new class instance for each test, so each test gets its own Form1. The field
    ''' is built before the constructor body runs, but it is only shown inside each test, after the
    ''' access file is set.
    ''' </summary>
    Private ReadOnly principal As New Form1

    Public Sub New()
        NovaPastaDeTrabalho()
        ' Code 2 is inserted before code 1, yet the first test expects code 1's name with its CNPJ
        ' in capitals ('ab.123/0001-cd' becomes AB.123/0001-CD).
        Executar("DELETE FROM tblDadosEmpresa",
                 "INSERT INTO tblDadosEmpresa (CodigoEmpresa, RasaoSocial, CnpjEmpresa) VALUES (2, 'Outra Empresa', '1')",
                 "INSERT INTO tblDadosEmpresa (CodigoEmpresa, RasaoSocial, CnpjEmpresa) VALUES (1, 'Padaria São João', 'ab.123/0001-cd')")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        principal.Dispose()
        FecharTelas()
    End Sub

    <Fact>
    Public Sub IniciarComOArquivoDeAcessoConectaEMostraAEmpresa()
        ' Gravar writes the access file with the right database and password. FecharTelas then
        ' drops the settings screen, so only what Show does is checked.
        TelaBanco(Banco, Banco).btnGravar.PerformClick()
        FecharTelas()

        principal.Show()

        Assert.Equal("Conectado", principal.lblConexao.Text)
        Assert.Equal(Color.Blue, principal.lblConexao.ForeColor)
        Assert.Equal("Padaria São João - AB.123/0001-CD", principal.lblRasaoEmpresa.Text)
        ' After a good connection, Show leaves no settings screen open.
        Assert.DoesNotContain(Application.OpenForms.Cast(Of Form), Function(f) TypeOf f Is formBancoDados)
    End Sub

    <Fact>
    Public Sub OIconeDaBandejaMostraDeNovoOFormMinimizado()
        TelaBanco(Banco, Banco).btnGravar.PerformClick()
        FecharTelas()
        principal.Show()
        ' The handler is private, so it is reached by reflection. It is called with Nothing for
        ' both sender and event args.
        Dim icone = GetType(Form1).GetMethod("NotifyIcon1_MouseDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance)

        ' The second round checks that restoring still works after the form was already minimised
        ' once.
        For Each vez In {1, 2}
            icone.Invoke(principal, {Nothing, Nothing})
            Assert.True(principal.Visible AndAlso principal.IsHandleCreated)
            principal.btnMini.PerformClick()
            Assert.False(principal.Visible)
        Next
    End Sub

    <Fact>
    Public Sub SairSistemaFechaAsTelasETiraOIconeDaBandeja()
        NumaThread(
            Sub()
                ' This Form1 is local to the new thread. FecharTelas on the test thread skips it,
                ' so Sair must be what disposes it.
                Dim principal As New Form1
                principal.Show()
                Dim icone = False
                AddHandler principal.NotifyIcon1.Disposed, Sub() icone = True
                ' With no access file, Show opens the settings screen, and Single requires exactly
                ' one of them. Sair must dispose the main form and its tray icon, which the
                ' Disposed handler flags.
                Application.OpenForms.OfType(Of formBancoDados).Single().btnSairSistema.PerformClick()
                Assert.True(principal.IsDisposed AndAlso icone)
            End Sub)
    End Sub

    <Fact>
    Public Sub IniciarComSenhaErradaMostraDesconectado()
        TelaBanco(Banco, "errada").btnGravar.PerformClick()
        FecharTelas()

        principal.Show()

        Assert.Equal("Desconectado", principal.lblConexao.Text)
        Assert.Equal(Color.Red, principal.lblConexao.ForeColor)
        ' Without a connection the company label keeps its default text.
        Assert.Equal("Empresa", principal.lblRasaoEmpresa.Text)
    End Sub

    <Fact>
    Public Sub IniciarSemArquivoDeAcessoAbreATelaDoBanco()
        principal.Show()

        Assert.Contains(Application.OpenForms.Cast(Of Form), Function(f) TypeOf f Is formBancoDados AndAlso f.Visible)
        ' Showing the settings screen does not write the access file by itself.
        Assert.False(File.Exists(ArquivoAcesso))
    End Sub

    <Theory>
    <InlineData(Banco, Banco, "Conexão Com Banco " & Banco & " realizada com sucesso!")>
    <InlineData(Banco, "errada", "Não foi possivel conectar ao banco de dados, erro: ")>
    <InlineData("banco_que_nao_existe", Banco, "Não foi possivel conectar ao banco de dados, erro: ")>
    Public Sub TestarMostraSeOBancoConecta(banco As String, senha As String, esperado As String)
        NumaThread(
            Sub()
                Dim tela = TelaBanco(banco, senha)
                ' StartsWith is used because the error message goes on with the driver's own text.
                ' Mensagem answers the box that Button1's test opens.
                Assert.StartsWith(esperado, Mensagem(Sub() tela.Button1.PerformClick()))
                tela.Dispose()
            End Sub)
    End Sub

End Class
