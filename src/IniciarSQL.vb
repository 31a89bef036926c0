' Controls the local MSSQLSERVER Windows service and checks whether the configured SQL Server
' accepts a login. The connection string and service controller are built once from My.Settings,
' when the module is first used.
Imports System.Data.SqlClient
Imports System.ServiceProcess

Module IniciarSQL

    Private logado As Boolean
    Private Cmd As SqlCommand
    Private dr As SqlDataReader
    Private resultado As MsgBoxResult
    Private incluindo As Boolean
    Private strCmdSalvar As String
    Dim mySC As New ServiceController("MSSQLSERVER")
    ''' <summary>
    ''' strCon must be set before con, which the declaration order gives.
    ''' </summary>
    Dim strCon As String = "server = " & My.Settings.Local_Servidor & ";database = " & My.Settings.Nome_Banco & "; uid = " & My.Settings.Usuario_Banco & "; pwd = " & My.Settings.Senha_Banco
    Dim con As New SqlConnection(strCon)
    Dim versaoAtualBanco As String = "01.01.0002"

    Public Function teste()
        ' A service that is stopped or stopping is started, and WaitForStatus blocks until it
        ' reports Running. Any start failure is swallowed.
        If mySC.Status.Equals(ServiceProcess.ServiceControllerStatus.Stopped) Or mySC.Status.Equals(ServiceControllerStatus.StopPending) Then
            Try
                mySC.Start()
                mySC.WaitForStatus(ServiceControllerStatus.Running)
            Catch ex As Exception

            Finally

            End Try
        End If
        ' Returns False whether or not the service was started.
        Return False
    End Function

    Private Function abrirSQL()
        Dim sc As New ServiceController("MSSQLSERVER")
        ' Any state other than stopped or stopping, including running, is stopped. Neither branch
        ' waits for the change.
        If sc.Status.Equals(ServiceProcess.ServiceControllerStatus.Stopped) Or sc.Status.Equals(ServiceControllerStatus.StopPending) Then
            sc.Start()
            MsgBox("Stop")
        Else
            sc.Stop()
            MsgBox("Start")
        End If
        Return True

    End Function

    Public Function CarregarBancosEncontrados()
        ' No database is named, so success shows only that the server accepts the configured user
        ' and password.
        Dim con As SqlConnection = New SqlConnection("server = " & My.Settings.Local_Servidor & "; uid = " & My.Settings.Usuario_Banco & "; pwd = " & My.Settings.Senha_Banco)
        Try
            con.Open()
            Return True
        Catch ex As Exception
            Return False

        Finally
            con.Dispose()
        End Try


    End Function

End Module
