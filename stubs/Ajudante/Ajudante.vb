' Stand-in for the helper programs that EmailAutomatico keeps running, the SAT fiscal device's
' program and the print program, which can't be had here: it runs until it is ended.
Module Ajudante

    Sub Main()
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

End Module
