Imports System.IO
Imports EmailAutomatico
Imports Xunit
Imports EmailAutomatico.My

Public Class AcessoBancoDadosTests

    Public Sub New()
        NovaPastaDeTrabalho()
    End Sub

    <Fact>
    Public Sub GravarEscreveOArquivoCriptografadoQueOProgramaLeDeVolta()
        Dim tela As New formBancoDados
        tela.Show()
        tela.txbLocalServidor.Text = "localhost"
        tela.txbNomeBancoDados.Text = "banco_teste"
        tela.txbUsuarioBancoDados.Text = "usuário"
        tela.txbSenhaBancoDados.Text = ""
        tela.btnGravar.PerformClick()
        tela.Dispose()

        Dim linhas = File.ReadAllLines(ArquivoAcesso)
        Assert.Equal(4, linhas.Length)
        Assert.DoesNotContain("localhost", linhas)
        Assert.DoesNotContain("banco_teste", linhas)
        Assert.DoesNotContain("", linhas)

        Settings.Local_Servidor = "outro"
        Settings.Nome_Banco = "outro"
        Settings.Usuario_Banco = "outro"
        Settings.Senha_Banco = "outro"
        Assert.True(tela.DescriptografarAcessobancoDados())
        Assert.Equal({"localhost", "banco_teste", "usuário", ""},
                     {Settings.Local_Servidor, Settings.Nome_Banco, Settings.Usuario_Banco, Settings.Senha_Banco})

        ' The password is kept in the encrypted file alone, not in the saved settings.
        Dim salvas = Directory.GetFiles(Environment.GetEnvironmentVariable("XDG_DATA_HOME"), "user.config", SearchOption.AllDirectories)
        Assert.NotEmpty(salvas)
        Assert.All(salvas, Sub(arquivo) Assert.DoesNotContain("Senha_Banco", File.ReadAllText(arquivo)))
    End Sub

    <Fact>
    Public Sub GravarSemPoderEscreverOArquivoAvisaENaoMudaAsConfiguracoes()
        Settings.Nome_Banco = "banco_teste"
        ' A folder in the file's place makes the writer fail.
        Directory.CreateDirectory(ArquivoAcesso)
        Try
            NumaThread(
                Sub()
                    Dim tela = TelaBanco("outro_banco", "outra")
                    Assert.StartsWith("Não foi possivel gravar o acesso ao banco de dados, erro: ", Mensagem(Sub() tela.btnGravar.PerformClick()))
                    Assert.False(tela.lblInforme.Visible)
                    tela.Dispose()
                End Sub)
        Finally
            Directory.Delete(ArquivoAcesso)
        End Try
        Assert.Equal("banco_teste", Settings.Nome_Banco)
    End Sub

    <Fact>
    Public Sub SemArquivoDeAcessoNadaELido()
        Assert.False(New formBancoDados().DescriptografarAcessobancoDados())
    End Sub

End Class
