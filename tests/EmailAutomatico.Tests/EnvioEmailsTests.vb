Imports System.IO
Imports EmailAutomatico
Imports EmailAutomatico.My
Imports Xunit

Public Class EnvioEmailsTests
    Implements IDisposable

    Private ReadOnly principal As New Form1
    ''' <summary>
    ''' The outbox file's path comes from CAIXA_SAIDA. The constructor empties it, so Entregues sees
    ''' only this test's sends.
    ''' </summary>
    Private ReadOnly caixa As String = Environment.GetEnvironmentVariable("CAIXA_SAIDA")

    ' The program started as Form1's Load starts it: access file read, connected, and the mail
    ' form's page open in FormEnvioEmail's browser.
    Public Sub New()
        NovaPastaDeTrabalho()
        ' The queue is cleared first. The seed has one manager with no e-mail, client 11 with an
        ' empty e-mail and client 12 with NULL, and these rows drive the skipped cases below.
        Executar("DELETE FROM tblEmail_a_Enviar", "DELETE FROM tblSoftwereHouse", "DELETE FROM tblFuncionario", "DELETE FROM tblCliente",
                 "DELETE FROM tblDadosEmpresa",
                 "INSERT INTO tblDadosEmpresa (CodigoEmpresa, RasaoSocial, CnpjEmpresa) VALUES (1, 'Padaria São João', '1')",
                 "INSERT INTO tblSoftwereHouse (cod, NomeFantasia, Email) VALUES (1, 'Software Ltda', 'suporte@software.example'), (2, 'Outra', 'outra@software.example')",
                 "INSERT INTO tblFuncionario (Cod, NomeFuncionario, Email, Permissao) VALUES (1, 'José', 'jose@empresa.example', 'Gerente'), (2, 'Maria', 'maria@empresa.example', 'Caixa'), (3, 'Sem Email', '', 'Gerente')",
                 "INSERT INTO tblCliente (cod, NomeCliente, EmailCliente) VALUES (10, 'Cliente Ação', 'cliente@cliente.example'), (11, 'Cliente Sem Email', ''), (12, 'Cliente Sem Cadastro', NULL)")
        ' Gravar writes the access file, so the Form1 shown next starts connected.
        TelaBanco(Banco, Banco).btnGravar.PerformClick()
        FecharTelas()
        File.WriteAllText(caixa, "")
        principal.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        principal.Dispose()
        FecharTelas()
    End Sub

    ''' <summary>
    ''' Values are pasted into the SQL text unescaped. Row 1's message relies on this to splice a
    ''' carriage return and line feed into the stored text. Every row starts as 'Aguardando'.
    ''' </summary>
    Private Sub Fila(id As Integer, assunto As String, mensagem As String, tipo As String, funcao As String, cliente As String)
        Executar("INSERT INTO tblEmail_a_Enviar (id, Tipo_Uso, assunto_Email, Mensagem_Email, Selecionar_Email, Funcao, Cod_cliente, Situacao) VALUES (" &
                 id & ", 'Aviso', '" & assunto & "', '" & mensagem & "', '" & tipo & "', '" & funcao & "', '" & cliente & "', 'Aguardando')")
    End Sub

    ''' <summary>
    ''' Gives each row as "id situation", in id order, joined by commas, for example "1 Enviado, 5
    ''' Aguardando".
    ''' </summary>
    Private Function Situacoes() As String
        Using con As New SqlClient.SqlConnection(Conexao),
              cmd As New SqlClient.SqlCommand("SELECT id, Situacao FROM tblEmail_a_Enviar ORDER BY id", con)
            con.Open()
            Dim linhas As New List(Of String)
            Using dr = cmd.ExecuteReader()
                While dr.Read()
                    linhas.Add(dr("id") & " " & dr("Situacao"))
                End While
            End Using
            Return String.Join(", ", linhas)
        End Using
    End Function

    ' The outbox's entries, each as "to|name|subject|message".
    Private Function Entregues() As String()
        ' Entries are split on "====" lines. Each line keeps what follows its first ": ", so "X:
        ' y" gives "y". A line with no ": " loses only its first character, since IndexOf gives
        ' -1.
        Return File.ReadAllText(caixa).Split({"====" & vbLf}, StringSplitOptions.RemoveEmptyEntries).
            Select(Function(e) String.Join("|", e.TrimEnd(ChrW(10)).Split(ChrW(10)).Select(Function(l) l.Substring(l.IndexOf(": ") + 2)))).ToArray()
    End Function

    <Fact>
    Public Sub OTimerEnviaCadaEmailDaFilaACadaDestinatarioCerto()
        NumaThread(AddressOf EnviarAFila)
    End Sub

    ' Each send handles messages while it waits: the test thread's queue may still hold messages
    ' for the forms that earlier tests disposed.
    Private Sub EnviarAFila()
        Dim principal As New Form1
        principal.Show()
        ' The assertion below shows the whole 5000 x's are kept and followed by "<br />...".
        Dim longa = "Relatório " & New String("x"c, 5000)
        ' Read first: a row with no Funcao for a client with no e-mail, and one whose client
        ' query fails. Neither stops the rows after them.
        Executar("INSERT INTO tblEmail_a_Enviar (id, Tipo_Uso, assunto_Email, Mensagem_Email, Selecionar_Email, Cod_cliente, Situacao) VALUES (7, 'Aviso', 'Sem cadastro', 'Aviso', 'Cliente', '12', 'Aguardando')")
        ' Row 8 lists two clients, 10 and 11. Although client 10 has an address, nothing is
        ' delivered for it and it stays Aguardando.
        Fila(8, "Dois clientes", "Aviso", "Cliente", "", "10,11")
        ' The stored line break comes out as "<br />" in the sent text.
        Fila(1, "Relatório diário", "Olá, João!" & "' || chr(13) || chr(10) || '" & "Ação", "SoftwareHouse", "", "")
        ' Only José gets this; the other manager has an empty e-mail.
        Fila(2, "Só gerentes", "Aviso", "Funcao", "Gerente", "")
        Fila(3, "Todos", "Aviso", "Funcao", "Todos", "")
        Fila(4, "Pedido", longa, "Cliente", "", "10")
        ' An unknown Selecionar_Email value is left waiting and sends nothing.
        Fila(5, "Desconhecido", "Aviso", "Fornecedor", "", "")
        Fila(6, "Sem endereço", "Aviso", "Cliente", "", "11")

        Envio_Emails.verificar_Lista_emails_a_Ser_enviados()

        ' The hour is left out because it can change during the run.
        Dim rodape = "<br /><br />Envio automatico do sistema<br />Data: " & Now.ToString("dd/MM/yyyy") & " - Hora: "
        Dim cartas = Entregues()
        ' Deliveries follow id order (1, 2, 3, 3, 4) even though rows 7 and 8 were queued first.
        ' Names and subjects arrive without accents, and cutting at the last "|" drops the
        ' message.
        Assert.Equal({"suporte@software.example|Software Ltda|Relatorio diario", "jose@empresa.example|Jose|So gerentes",
                      "jose@empresa.example|Jose|Todos", "maria@empresa.example|Maria|Todos", "cliente@cliente.example|Cliente Acao|Pedido"},
                     cartas.Select(Function(e) e.Substring(0, e.LastIndexOf("|"))))
        Assert.StartsWith("Ola, Joao!<br />Acao" & rodape, cartas(0).Split("|"c)(3))
        Assert.EndsWith("<br />Usuario logado: Automatico Sistema<br />Empresa: Padaria Sao Joao", cartas(0))
        Assert.StartsWith("Relatorio " & New String("x"c, 5000) & "<br />..." & rodape, cartas(4).Split("|"c)(3))
        ' Only delivered rows become Enviado. Rows 5 to 8 stay Aguardando for a later pass.
        Assert.Equal("1 Enviado, 2 Enviado, 3 Enviado, 4 Enviado, 5 Aguardando, 6 Aguardando, 7 Aguardando, 8 Aguardando", Situacoes())
        ' BuscandoVenda is back to empty after the pass.
        Assert.Equal("", Settings.BuscandoVenda)
        principal.Dispose()
    End Sub

    <Fact>
    Public Sub SemAcessoAFilaNadaEEnviado()
        Fila(1, "Aviso", "Aviso", "SoftwareHouse", "", "")
        ' With the setting pointing at a missing database the queue cannot be read. Nothing is
        ' sent, row 1 stays waiting and check_Emails stays empty.
        Settings.Nome_Banco = "banco_que_nao_existe"

        Envio_Emails.verificar_Lista_emails_a_Ser_enviados()

        Assert.Empty(Entregues())
        Assert.Equal("1 Aguardando", Situacoes())
        Assert.Equal("", Settings.BuscandoVenda)
        Assert.Equal("", Envio_Emails.check_Emails)
    End Sub

    <Fact>
    Public Sub NoModoDepuracaoOEmailEEnviadoPelaTelaEOTextoVaiParaOArquivo()
        NumaThread(AddressOf Depurar)
    End Sub

    Private Sub Depurar()
        Dim principal As New Form1
        principal.Show()
        Fila(1, "Relatório", "Olá", "SoftwareHouse", "", "")
        Fila(2, "Pedido", "Olá", "Cliente", "", "10")
        ' Ticking the box turns on the mode this test checks: each e-mail opens FormEnvioEmail,
        ' and the commands run are written to MensagemTeste.txt.
        principal.cbxMensagemErros.Checked = True
        ' Exactly one FormTelaFuncao is open at this point, and it must be disposed by the end.
        Dim tela = Application.OpenForms.OfType(Of FormTelaFuncao).Single()
        Dim campos As New List(Of String)
        ' Polls every 200 ms for a visible send dialog, records its three prefilled fields, then
        ' presses Enviar and Sair.
        Dim relogio As New Timer With {.Interval = 200}
        AddHandler relogio.Tick,
            Sub()
                Dim envio = Application.OpenForms.OfType(Of FormEnvioEmail).FirstOrDefault(Function(f) f.Visible)
                If envio Is Nothing Then Return
                ' Enviar handles messages while it waits, so the timer stays off until Sair.
                relogio.Stop()
                Dim pagina = envio.WebBrowser1.Document
                ' Unlike the outbox in the other test, these fields keep their accents
                ' ("Relatório", "Cliente Ação").
                campos.Add(String.Join("|", {"emaildestino", "nome", "assunto"}.Select(Function(id) pagina.GetElementById(id).GetAttribute("value"))))
                envio.btnEnviar.PerformClick()
                envio.btnSair.PerformClick()
                relogio.Start()
            End Sub
        relogio.Start()

        Envio_Emails.verificar_Lista_emails_a_Ser_enviados()
        relogio.Dispose()
        ' Pumps messages for two seconds so the dialogs' closing finishes before the main form's
        ' state is checked.
        Dim fim = Now.AddSeconds(2)
        While Now < fim
            Application.DoEvents()
        End While
        ' The main form must be enabled again once the dialogs have closed.
        Assert.True(principal.Enabled)
        principal.cbxMensagemErros.Checked = False

        ' After the first dialog's Sair the next e-mail still opens pre-filled, and once the
        ' box is unticked a newly queued one is sent.
        Fila(3, "Depois", "Olá", "SoftwareHouse", "", "")
        Envio_Emails.verificar_Lista_emails_a_Ser_enviados()

        Dim enviados = {"suporte@software.example|Software Ltda|Relatório", "cliente@cliente.example|Cliente Ação|Pedido"}
        Assert.Equal(enviados, campos)
        ' The dialog sends keep their accents in the outbox, and row 3 follows them once the box
        ' is unticked.
        Assert.Equal(enviados.Concat({"suporte@software.example|Software Ltda|Depois"}), Entregues().Select(Function(e) e.Substring(0, e.LastIndexOf("|"))))
        Assert.Equal("1 Enviado, 2 Enviado, 3 Enviado", Situacoes())
        ' The path is relative to the working folder, like the helper folders in MonitorTests.
        Dim texto = File.ReadAllText("C:\Taltedex_\exeEmailAutomatico\MensagemTeste.txt")
        Assert.Contains("verificar_Lista_emails_a_Ser_enviados:", texto)
        Assert.Contains("FROM tblEmail_a_Enviar WHERE Situacao='Aguardando'", texto)
        Assert.Contains("SELECT cod,NomeFantasia,Email FROM tblSoftwereHouse", texto)
        Assert.Contains("UPDATE tblEmail_a_Enviar SET Situacao='Enviado' WHERE id=@id", texto)
        Assert.True(tela.IsDisposed)
        principal.Dispose()
    End Sub

End Class
