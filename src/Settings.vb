Namespace My

    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' The database password is held in memory alone and is not saved with the other
        ''' settings: it is kept in the encrypted access file, which is read at each start.
        ''' </summary>
        Public Property Senha_Banco As String = ""

    End Class

End Namespace
