Imports EmailAutomatico
Imports Xunit

Public Class EditarTextoTests

    <Fact>
    Public Sub TextoNormalNFeTiraOsAcentosDasLetrasEMantemOResto()
        ' Accented letters lose their marks in any case (ç, ã, à), while º, %, punctuation and
        ' markup stay as they are.
        Assert.Equal("Acao de Sao Joao, CORACAO: 1º lugar - 50% a vista!<br />",
                     Editar_Texto.Texto_Normal_NFe("Ação de São João, CORAÇÃO: 1º lugar - 50% à vista!<br />"))
    End Sub

End Class
