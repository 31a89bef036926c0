Imports System.IO
Imports System.Reflection
Imports EmailAutomatico
Imports EmailAutomatico.My
Imports Xunit

Public Class MonitorTests
    Implements IDisposable

    Private ReadOnly principal As New Form1

    Public Sub New()
        NovaPastaDeTrabalho()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ends both helpers, so no process from this test outlives it.
        principal.KillExecultavel("SatBelsaRia")
        principal.KillExecultavel("ImpressaoBelsaRia")
        principal.Dispose()
    End Sub

    ' Places the helper's stand-in in the working folder's C:\Taltedex_\<pasta>\, which Mono
    ' starts from /Taltedex_/<pasta>/.
    Private Sub Ajudante(pasta As String, nome As String)
        Dim local = Directory.CreateDirectory("C:\Taltedex_\" & pasta & "\").FullName
        ' An empty name only creates the folder and its link, with no executable.
        If nome <> "" Then File.Copy(Path.Combine(Path.GetDirectoryName(GetType(MonitorTests).Assembly.Location), "Ajudante.exe"), Path.Combine(local, nome & ".exe"), True)
        Directory.CreateDirectory("/Taltedex_")
        ' Removes a link left by an earlier test, so ln can create it afresh.
        File.Delete("/Taltedex_/" & pasta)
        ' WaitForExit makes sure the link exists before the monitor looks for the folder.
        Process.Start("ln", "-s """ & local.Replace("\", "\\") & """ /Taltedex_/" & pasta).WaitForExit()
    End Sub

    Private Function Rodando(nome As String) As Integer
        ' Gives the started helpers time to appear under /proc before counting.
        Threading.Thread.Sleep(1500)
        Return Processos(nome).Length
    End Function

    ' The /proc folders of the helper's running processes.
    Private Function Processos(nome As String) As String()
        Return Directory.GetDirectories("/proc").Where(
            Function(p) File.Exists(p & "/cmdline") AndAlso File.ReadAllText(p & "/cmdline").Split(ChrW(0)).Any(Function(a) a.EndsWith("/" & nome & ".exe"))).ToArray()
    End Function

    Private Sub Monitorar()
        ' The method is private, so it is called by reflection with no arguments.
        GetType(Form1).GetMethod("MonitorarSatFiscalNessePc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(principal, Nothing)
    End Sub

    <Fact>
    Public Sub MonitorMantemUmAjudanteDeCadaPastaRodando()
        Ajudante("exeSatBelsaRia", "SatBelsaRia")
        Ajudante("exeImpressaoBelsaRia", "ImpressaoBelsaRia")
        ' With "Sim" the pass also starts the printing helper; the last part shows that with "" it
        ' does not.
        Settings.MonitorarCardapio = "Sim"

        Monitorar()
        Assert.Equal({1, 1}, {Rodando("SatBelsaRia"), Rodando("ImpressaoBelsaRia")})
        ' Keeps the /proc paths of the first processes. After the second pass none of them exist,
        ' so each helper was replaced.
        Dim antes = Processos("SatBelsaRia").Concat(Processos("ImpressaoBelsaRia")).ToArray()
        Monitorar()
        Assert.Equal({1, 1}, {Rodando("SatBelsaRia"), Rodando("ImpressaoBelsaRia")})
        ' Each pass ends the helpers that run and starts them again.
        Assert.DoesNotContain(antes, AddressOf Directory.Exists)

        principal.KillExecultavel("ImpressaoBelsaRia")
        Settings.MonitorarCardapio = ""
        Monitorar()
        ' The SAT helper is still started, while the printing one stays stopped now that the
        ' setting is cleared.
        Assert.Equal({1, 0}, {Rodando("SatBelsaRia"), Rodando("ImpressaoBelsaRia")})
    End Sub

    <Fact>
    Public Sub MonitorSemExeNaPastaNaoIniciaNada()
        Ajudante("exeSatBelsaRia", "")
        ' The working folder is shared between tests, so executables copied there earlier are
        ' removed.
        For Each exe In Directory.GetFiles("C:\Taltedex_\exeSatBelsaRia\", "*.exe")
            File.Delete(exe)
        Next
        Ajudante("exeImpressaoBelsaRia", "ImpressaoBelsaRia")
        Settings.MonitorarCardapio = "Sim"

        Monitorar()
        ' A folder with no executable starts nothing, and the other helper still runs.
        Assert.Equal({0, 1}, {Rodando("SatBelsaRia"), Rodando("ImpressaoBelsaRia")})
    End Sub

End Class
