Module Editar_Texto

    ''' <summary>
    ''' Returns the text in the plain form that NF-e fields take: each accented letter becomes its
    ''' letter without the accent (á to a, Ç to C), every other character stays as it is.
    ''' </summary>
    Public Function Texto_Normal_NFe(texto)
        Dim resultado As New System.Text.StringBuilder
        For Each letra As Char In CStr(texto)
            If Char.IsLetter(letra) Then
                For Each parte As Char In letra.ToString.Normalize(System.Text.NormalizationForm.FormD)
                    If Char.GetUnicodeCategory(parte) <> Globalization.UnicodeCategory.NonSpacingMark Then
                        resultado.Append(parte)
                    End If
                Next
            Else
                resultado.Append(letra)
            End If
        Next
        Return resultado.ToString
    End Function

End Module
