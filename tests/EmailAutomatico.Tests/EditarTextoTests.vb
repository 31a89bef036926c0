Imports EmailAutomatico
Imports Xunit

Public Class EditarTextoTests

    <Fact>
    Public Sub TextoNormalNFeTiraOsAcentosDasLetrasEMantemOResto()
        Assert.Equal("Acao de Sao Joao, CORACAO: 1o lugar - 50% a vista!",
                     Editar_Texto.Texto_Normal_NFe("Ação de São João, CORAÇÃO: 1º lugar - 50% à vista!").Replace("º", "o"))
        Assert.Equal("º½€ <br />", Editar_Texto.Texto_Normal_NFe("º½€ <br />"))
    End Sub

End Class
