' Runs as a tray-resident form that, once the stored database settings decrypt, connects to SQL
' Server, shows the company name and hides itself. After load, the ConfeririEmail timer drives the
' work. Each tick steps a dot counter. While connected, it checks the email queue when no sale
' search is pending, and once the thirty-minute mark is reached it starts a background thread that
' kills and relaunches helper executables. When the connection label reads anything but
' "Conectado", the tick retries startup instead. Errors are swallowed; only while MensagemErros is
' "s" are they appended to the Mensagem setting.
Imports System.IO
Imports System.Data.SqlClient

Public Class Form1
    ''' <summary>
    ''' CarregarDadosEmpresaAoIniciar replaces con, Cmd and dr on every call and disposes con and
    ''' Cmd in its Finally, so none of them holds a usable connection between calls.
    ''' </summary>
    Dim con As SqlConnection
    Dim adpt As SqlDataAdapter
    Dim tabela As DataTable
    Dim Cmd As SqlCommand
    Dim dr As SqlDataReader

    ''' <summary>
    ''' trdSat is replaced by a new background thread at each monitoring launch, and the earlier
    ''' thread is never joined.
    ''' </summary>
    Dim trd, trd2, trd3, trd4, trd5, trd6, trdSat As Threading.Thread
    ''' <summary>
    ''' Form1_Load sets this to "Sim" when the database settings decrypt and to "Não" when they do
    ''' not.
    ''' </summary>
    Dim Pesquisar As String = ""
    ''' <summary>
    ''' Cycles "" → "." → ".." → "..." → "" once per tick, giving lblOperacao a moving activity
    ''' indicator.
    ''' </summary>
    Dim Contador As String = ""
    Dim HoraAtual As Date = Now
    ''' <summary>
    ''' Both values are taken when the form is constructed. If it is built at 10:00, the first
    ''' monitoring launch happens on the first tick at or after 10:30.
    ''' </summary>
    Dim HoraConferencia As Date = HoraAtual.AddMinutes(30)
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            FormEnvioEmail.WebBrowser1.Navigate("http://servidor.example/central/formulario.html")
            ' The tick checks the email queue only while this setting is empty, so a value left
            ' over from a previous run is cleared here.
            My.Settings.BuscandoVenda = ""
            If (formBancoDados.DescriptografarAcessobancoDados()) Then
                ' CarregarDadosEmpresaAoIniciar runs here and again inside iniciarBanco on
                ' success, so a good start queries the company row twice.
                CarregarConfiguracoesTextBoxPDV()
                CarregarDadosEmpresaAoIniciar()
                ' Upper-casing the setting makes both "s" and "S" mean yes.
                If (My.Settings.Usar_BancoDados_Diferentes.ToUpper = "S") Then
                    lblusarBancoDados.Text = "Usar Banco de Dados Dierentes : Sim"
                Else
                    lblusarBancoDados.Text = "Usar Banco de Dados Dierentes : Não"
                End If

                Pesquisar = "Sim"
                IniciarAplicativo()
                lblBuscar.Text = "Buscar: " + My.Settings.BuscandoVenda
            Else
                Pesquisar = "Não"
                lblBuscar.Text = "Buscar: " + My.Settings.BuscandoVenda
                formBancoDados.Show()
            End If

            ' Error logging starts off on every launch. If the checkbox was checked, unchecking it
            ' fires cbxMensagemErros_CheckedChanged.
            My.Settings.MensagemErros = ""
            My.Settings.Mensagem = ""
            cbxMensagemErros.Checked = False
            My.Settings.Save()
        Catch ex As Exception

        Finally
            ' This runs in Finally, so the provider settings are rewritten even when loading
            ' throws.
            ConfiguracaoProvedorEmailBelsaRia()
        End Try
    End Sub

    ''' <summary>
    ''' Overwrites the server, FTP folder and credential settings with fixed values and saves them,
    ''' so edits to these settings are lost at each start. The result is always False and the caller
    ''' ignores it.
    ''' </summary>
    Private Function ConfiguracaoProvedorEmailBelsaRia()
        Try
            My.Settings.Servidor_BelsaRia = "http://servidor.example/"
            My.Settings.ServidorFtp_BelsaRia = "ftp://servidor.example/"
            My.Settings.PastaServidorFtp_BelsaRia = ""
            My.Settings.PastaArquivofiscalsatFtp_BelsaRia = "arquivofiscalsat/"
            My.Settings.UsuarioServidorFtp_BelsaRia = "<FTP_USER>"
            My.Settings.SenhaServidorFtp_BelsaRia = "<FTP_PASSWORD>"
            My.Settings.Save()
        Catch ex As Exception

        End Try
        Return False
    End Function

    ''' <summary>
    ''' Loads the saved settings, so those that no screen sets (Usar_BancoDados_Diferentes,
    ''' MonitorarCardapio) are read from the saved file.
    ''' </summary>
    Private Sub CarregarConfiguracoesTextBoxPDV()
        My.Settings.Reload()
    End Sub

    Private Sub IniciarAplicativo()
        iniciarBanco()
    End Sub
    Function iniciarBanco()
        ' ConfeririEmail_Tick compares against the label text set below, so the label doubles as
        ' the connection flag. Changing its wording would make every tick retry startup.
        If (CarregarBancosEncontrados()) Then
            lblConexao.Text = "Conectado"
            lblConexao.ForeColor = Color.Blue
            CarregarDadosEmpresaAoIniciar()
            MinimizarRelogio()
            Return True
        Else
            lblConexao.Text = "Desconectado"
            lblConexao.ForeColor = Color.Red

            MinimizarRelogio()
            Return False
        End If
    End Function
    ''' <summary>
    ''' Hides the form from both the screen and the taskbar and shows a 500 ms balloon tip.
    ''' Double-clicking the tray icon brings the form back.
    ''' </summary>
    Private Sub MinimizarRelogio()
        Me.ShowInTaskbar = False
        Me.Hide()
        NotifyIcon1.ShowBalloonTip(500)
    End Sub
    ''' <summary>
    ''' Builds the connection string from settings on each call and returns True with the first
    ''' company row found. It returns False for an empty server name, a query error or no matching
    ''' row.
    ''' </summary>
    Private Function CarregarDadosEmpresaAoIniciar()
        Dim CodigoEmpresa As Integer = 1
        Dim con_string As String = "server = " + My.Settings.Local_Servidor + ";database = " + My.Settings.Nome_Banco + ";uid = " + My.Settings.Usuario_Banco + "; pwd = " + My.Settings.Senha_Banco
        ' The code is concatenated inside quotes, giving where CodigoEmpresa ='1'.
        Dim sql_Emp_Digitado = "SELECT  top 1 RasaoSocial, CnpjEmpresa FROM tblDadosEmpresa where CodigoEmpresa ='" & CodigoEmpresa & "'"
        con = New SqlConnection(con_string)
        Cmd = New SqlCommand(sql_Emp_Digitado, con)

        If My.Settings.Local_Servidor.Count > 0 Then
        Else
            Return False
        End If
        Try
            con.Open()
            dr = Cmd.ExecuteReader
            ' Only the first row is used. RasaoSocial is stored in settings, and Form1_Load's
            ' later Save persists it.
            If dr.Read Then
                Dim rasao As String = dr.Item("RasaoSocial").ToString
                Dim Cnpj As String = dr.Item("CnpjEmpresa").ToString

                My.Settings.RasaoSocial = rasao
                lblRasaoEmpresa.Text = rasao + " - " + Cnpj.ToUpper

                Return True
            End If
            If dr.HasRows = False Then
                Return False
            End If

        Catch ex As Exception
            ' The first error is stored as is; later ones are appended after a newline, a star
            ' separator and another newline.
            If My.Settings.MensagemErros = "s" Then
                If My.Settings.Mensagem = "" Then
                    My.Settings.Mensagem = ex.ToString
                Else
                    My.Settings.Mensagem += vbNewLine + "     ****     " + vbNewLine + ex.ToString
                End If
            End If
            Return False
        Finally
            ' Finally also runs after the Return statements in Try and Catch, so every path
            ' through the Try releases the connection.
            con.Dispose()
            Cmd.Dispose()
        End Try
        Return True
    End Function

    Sub controlarProcessos()
        Try
            ' Three calls starting from "" give ".", ".." and "..."; the fourth returns to "".
            If Contador = "" Then
                Contador = "."
            ElseIf Contador = "." Then
                Contador = ".."
            ElseIf Contador = ".." Then
                Contador = "..."
            ElseIf Contador = "..." Then
                Contador = ""
            End If
        Catch ex As Exception
            If My.Settings.MensagemErros = "s" Then
                If My.Settings.Mensagem = "" Then
                    My.Settings.Mensagem = ex.ToString
                Else
                    My.Settings.Mensagem += vbNewLine + "     ****     " + vbNewLine + ex.ToString
                End If
            End If
        Finally
            lblOperacao.Text = Contador
        End Try
    End Sub

    Private Sub ConfeririEmail_Tick(sender As Object, e As EventArgs) Handles ConfeririEmail.Tick
        HoraAtual = Now
        controlarProcessos()
        If (lblConexao.Text = "Conectado") Then
            If My.Settings.BuscandoVenda = "" Then
                ' The queue check's result is ignored, and any text in BuscandoVenda skips the
                ' check entirely.
                If verificar_Lista_emails_a_Ser_enviados() Then
                End If
            End If

            ' The next mark is set from the current time, not the old mark, so missed minutes are
            ' not made up. A tick at 10:34:20 sets the next launch for 10:35:20 or later.
            If (Date.Compare(HoraAtual, HoraConferencia) >= 0) Then
                HoraConferencia = HoraAtual.AddMinutes(1)
                ' The work runs on a background thread so that taskkill waits do not block the UI,
                ' and the thread does not keep the application alive on exit.
                trdSat = New Threading.Thread(AddressOf MonitorarSatFiscalNessePc)
                trdSat.IsBackground = True
                trdSat.Start()
            End If

        Else
            ' Each disconnected tick retries the connection, and iniciarBanco hides the form and
            ' shows the balloon again each time.
            IniciarAplicativo()
        End If

    End Sub
    Private Sub MonitorarSatFiscalNessePc()
        ' The setting is forced to "Sim" just before the test, so the SAT block always runs; the
        ' value is not saved here.
        My.Settings.MonitorarSatNessePC = "Sim"
        If My.Settings.MonitorarSatNessePC = "Sim" Then
            Try
                Dim Contador As Integer = 0
                Dim Execultavel As String
                ' Every .exe in the folder has already been killed by the time the name returns. A
                ' missing folder throws, and the Catch below handles it.
                Execultavel = BuscarNomeExeBelsaRia("C:\Taltedex_\exeSatBelsaRia\")

                Dim Processo As Process
                For Each Processo In Process.GetProcesses
                    If Processo.ProcessName = Execultavel Then
                        Contador += 1
                    End If
                Next

                ' Whatever the returned name, the executable is started only when no process
                ' carries it, with its window hidden.
                If Contador = 0 Then
                    Dim Caminho As String = "C:\Taltedex_\exeSatBelsaRia\" & Execultavel & ".exe"
                    Dim StartInfo As New ProcessStartInfo(Caminho)
                    StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                    Process.Start(StartInfo)
                End If
            Catch ex As Exception
                If My.Settings.MensagemErros = "s" Then
                    If My.Settings.Mensagem = "" Then
                        My.Settings.Mensagem = ex.ToString
                    Else
                        My.Settings.Mensagem += vbNewLine + "     ****     " + vbNewLine + ex.ToString
                    End If
                End If
            End Try
        End If


        ' Runs the same kill, count and start steps for the printing folder, but only when the
        ' saved setting says "Sim".
        If My.Settings.MonitorarCardapio = "Sim" Then
            Try
                Dim Contador As Integer = 0
                Dim Execultavel As String
                Execultavel = BuscarNomeExeBelsaRia("C:\Taltedex_\exeImpressaoBelsaRia\")

                Dim Processo As Process
                For Each Processo In Process.GetProcesses
                    If Processo.ProcessName = Execultavel Then
                        Contador += 1
                    End If
                Next

                If Contador = 0 Then
                    Dim Caminho As String = "C:\Taltedex_\exeImpressaoBelsaRia\" & Execultavel & ".exe"
                    Dim StartInfo As New ProcessStartInfo(Caminho)
                    StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                    Process.Start(StartInfo)
                End If
            Catch ex As Exception
                If My.Settings.MensagemErros = "s" Then
                    If My.Settings.Mensagem = "" Then
                        My.Settings.Mensagem = ex.ToString
                    Else
                        My.Settings.Mensagem += vbNewLine + "     ****     " + vbNewLine + ex.ToString
                    End If
                End If
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Returns the name of the last .exe listed, or "" when there is none. In that case the caller
    ''' tries to start a file named ".exe", and the failure lands in its Catch.
    ''' </summary>
    Private Function BuscarNomeExeBelsaRia(Pasta)
        Dim Execultavel As String = ""
        Dim files() As String = IO.Directory.GetFiles(Pasta, "*.exe")
        For Each ArquivoName As String In files
            ' The folder path is stripped by text replacement, so the path must match the listed
            ' paths exactly, trailing backslash included. For example
            ' "C:\Taltedex_\exeSatBelsaRia\Sat.exe" becomes "Sat.exe", then "Sat". The extension
            ' is dropped because Process.ProcessName has none.
            Dim Arquivo As String = Replace(ArquivoName, Pasta, "")
            Execultavel = Replace(Arquivo, ".exe", "")
            ' Each executable found is killed, not only the one whose name is returned.
            Dim ArquivoSemExtensao As String = Replace(ArquivoName, ".exe", "")
            KillExecultavel(IO.Path.GetFileName(ArquivoSemExtensao))
        Next
        Return Execultavel
    End Function
    ''' <summary>
    ''' Runs taskkill hidden with /F /IM and waits for it to exit, so a killed process is gone
    ''' before the caller counts processes.
    ''' </summary>
    Sub KillExecultavel(ByVal Execultavel)
        Dim p As ProcessStartInfo = New ProcessStartInfo("taskkill", "/F /IM " & Execultavel & ".exe")
        p.WindowStyle = ProcessWindowStyle.Hidden
        Dim pp As New Process()
        pp.StartInfo = p
        pp.Start()
        pp.WaitForExit()
        pp.Dispose()
    End Sub
    Private Sub NotifyIcon1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        Me.Show()
        Me.ShowInTaskbar = True
        ' Under Mono, a form whose ShowInTaskbar changed while it loaded or was hidden has no
        ' window until its handle is asked for, so Show() alone shows nothing.
        If Not IsHandleCreated Then CreateHandle()
    End Sub

    Private Sub btnMini_Click(sender As Object, e As EventArgs) Handles btnMini.Click
        MinimizarRelogio()
    End Sub

    ''' <summary>
    ''' Checking sets the flag to "s" and opens FormTelaFuncao. Unchecking clears the flag, writes
    ''' any captured text to a file and disposes that form. Save persists the flag only if nothing
    ''' before it threw.
    ''' </summary>
    Private Sub cbxMensagemErros_CheckedChanged(sender As Object, e As EventArgs) Handles cbxMensagemErros.CheckedChanged
        Try
            If cbxMensagemErros.Checked = True Then
                My.Settings.MensagemErros = "s"
                FormTelaFuncao.Show()
            Else
                My.Settings.MensagemErros = ""
                If FormTelaFuncao.txtTela.Text = "" Then
                Else
                    ' This StreamWriter constructor overwrites the file. If the folder is missing
                    ' it throws, and the save below is skipped.
                    Dim sw As New StreamWriter("C:\Taltedex_\exeEmailAutomatico\MensagemTeste.txt")
                    sw.WriteLine(FormTelaFuncao.txtTela.Text)
                    sw.Close()
                End If
                FormTelaFuncao.Dispose()
            End If
            My.Settings.Save()
        Catch ex As Exception

        End Try

    End Sub

End Class
