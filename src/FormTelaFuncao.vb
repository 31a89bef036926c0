''' <summary>
''' On each Tempotela timer tick, txtTela is refreshed from the stored Mensagem setting, and any
''' error is ignored.
''' </summary>
Public Class FormTelaFuncao
    Public Tela As String = ""
    Private Sub FormTelaFuncao_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Tempotela_Tick(sender As Object, e As EventArgs) Handles Tempotela.Tick
        Try
            txtTela.Text = My.Settings.Mensagem
        Catch ex As Exception

        End Try
    End Sub
End Class
