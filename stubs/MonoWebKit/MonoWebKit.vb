' Stand-in for a browser engine for Mono's WebBrowser, which has none here (no Gecko). With
' MONO_BROWSER_ENGINE=webkit Mono's WinForms loads this assembly (mono-webkit) and takes a new
' Mono.WebKit.WebBrowser as its Mono.WebBrowser.IWebBrowser. It loads pages over HttpWebRequest
' (which honours http_proxy), finds the page's form and its input, textarea and button elements
' by id, and clicking a submit button posts the form's fields by their names to its action; the
' answer becomes the new document. Nothing is drawn.
Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Runtime.Remoting.Activation
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports System.Text.RegularExpressions
Imports Motor = Mono.WebBrowser
Imports Dom = Mono.WebBrowser.DOM

Namespace Mono.WebKit

    ' VB cannot implement IWebBrowser (BC31084): a new WebBrowser is a proxy for that interface.
    <AttributeUsage(AttributeTargets.Class)>
    Public Class NavegadorAttribute
        Inherits ProxyAttribute

        Public Overrides Function CreateInstance(serverType As Type) As MarshalByRefObject
            Return New Navegador().Instancia
        End Function
    End Class

    <Navegador>
    Public Class WebBrowser
        Inherits ContextBoundObject
    End Class

    ' Answers the members of an interface that Mono's WinForms calls, and a default for the rest.
    Friend Class Objeto
        Inherits RealProxy

        Private ReadOnly resposta As Func(Of String, Object(), Object)

        Public Sub New(tipo As Type, resposta As Func(Of String, Object(), Object))
            MyBase.New(tipo)
            Me.resposta = resposta
        End Sub

        Public Overrides Function Invoke(msg As IMessage) As IMessage
            If TypeOf msg Is IConstructionCallMessage Then
                Return New Construido(GetTransparentProxy())
            End If
            Dim chamada = DirectCast(msg, IMethodCallMessage)
            Dim retorno = resposta(chamada.MethodName, chamada.Args)
            Dim tipo = DirectCast(chamada.MethodBase, MethodInfo).ReturnType
            If retorno Is Nothing AndAlso tipo.IsValueType AndAlso tipo IsNot GetType(Void) Then retorno = Activator.CreateInstance(tipo)
            Return New ReturnMessage(retorno, Nothing, 0, chamada.LogicalCallContext, chamada)
        End Function
    End Class

    ' The answer to the constructor call that the runtime sends to the new proxy.
    Friend Class Construido
        Inherits ReturnMessage
        Implements IConstructionReturnMessage, IMethodReturnMessage

        Public Sub New(objeto As Object)
            MyBase.New(objeto, Nothing, 0, Nothing, Nothing)
        End Sub

        Public ReadOnly Property SemArgumentos As Object() Implements IMethodReturnMessage.OutArgs
            Get
                Return {}
            End Get
        End Property
    End Class

    Friend Class Navegador

        Public ReadOnly Instancia As MarshalByRefObject
        Private ReadOnly documento As Object
        Private ReadOnly navegacao As Object
        Private ReadOnly eventos As New Dictionary(Of String, [Delegate])
        Private url As String
        ' The page's form, input, textarea and button elements, each with its attributes and
        ' the form that holds it.
        Private elementos As New List(Of Dictionary(Of String, String))
        Private ultimo As Dictionary(Of String, String)
        Private navegacoes As Integer
        ' A hidden control of the page's thread (WinForms calls Load from the WebBrowser's
        ' constructor), whose handle lasts when the WebBrowser's goes with its closed dialog.
        Private controle As Global.System.Windows.Forms.Control

        Public Sub New()
            Instancia = New Objeto(GetType(Motor.IWebBrowser), AddressOf DoNavegador).GetTransparentProxy()
            documento = New Objeto(GetType(Dom.IDocument), AddressOf DoDocumento).GetTransparentProxy()
            navegacao = New Objeto(GetType(Dom.INavigation), AddressOf DaNavegacao).GetTransparentProxy()
        End Sub

        Private Function DoNavegador(nome As String, args As Object()) As Object
            Select Case nome
                Case "Load"
                    controle = New Global.System.Windows.Forms.Control
                    controle.CreateControl()
                    Return True
                Case "get_Initialized"
                    Return True
                Case "get_Navigation"
                    Return navegacao
                Case "get_Document"
                    Return If(url Is Nothing, Nothing, documento)
            End Select
            If nome.StartsWith("add_") Then
                eventos(nome.Substring(4)) = [Delegate].Combine(Evento(nome.Substring(4)), DirectCast(args(0), [Delegate]))
            ElseIf nome.StartsWith("remove_") Then
                eventos(nome.Substring(7)) = [Delegate].Remove(Evento(nome.Substring(7)), DirectCast(args(0), [Delegate]))
            End If
            Return Nothing
        End Function

        Private Function DaNavegacao(nome As String, args As Object()) As Object
            If nome = "Go" AndAlso TypeOf args(0) Is String Then Carregar(args(0), Nothing)
            Return Nothing
        End Function

        Private Function DoDocumento(nome As String, args As Object()) As Object
            Select Case nome
                Case "GetElementById"
                    Dim el = elementos.FirstOrDefault(Function(e) e.ContainsKey("id") AndAlso e("id") = args(0))
                    If el Is Nothing Then Return Nothing
                    Return New Objeto(GetType(Dom.IElement), Function(n, a) DoElemento(el, n, a)).GetTransparentProxy()
                Case "InvokeScript"
                    If CStr(args(0)).Contains("click()") AndAlso ultimo IsNot Nothing Then Clicar(ultimo)
                    Return ""
                Case "get_Url"
                    Return url
            End Select
            Return Nothing
        End Function

        ' HtmlElement.InvokeMember reads the element's Owner, then runs the script on it.
        Private Function DoElemento(el As Dictionary(Of String, String), nome As String, args As Object()) As Object
            Select Case nome
                Case "SetAttribute"
                    el(CStr(args(0)).ToLower()) = args(1)
                Case "GetAttribute"
                    Return If(el.ContainsKey(CStr(args(0)).ToLower()), el(CStr(args(0)).ToLower()), "")
                Case "get_TagName"
                    Return el("tag").ToUpper()
                Case "get_Owner"
                    ultimo = el
                    Return documento
            End Select
            Return Nothing
        End Function

        Private Function Evento(nome As String) As [Delegate]
            Return If(eventos.ContainsKey(nome), eventos(nome), Nothing)
        End Function

        Private Sub Disparar(nome As String, e As EventArgs)
            If Evento(nome) IsNot Nothing Then Evento(nome).DynamicInvoke(Instancia, e)
        End Sub

        ' A submit button posts its form's named fields to the form's action. As in a browser, the
        ' fields are read at the click and the submission waits for the page's thread to handle its
        ' messages; a navigation that starts before then replaces it.
        Private Sub Clicar(el As Dictionary(Of String, String))
            If Tipo(el) <> "submit" OrElse Not el.ContainsKey("form") Then Return
            Dim form = elementos(CInt(el("form")))
            Dim campos = elementos.Where(Function(e) e.ContainsKey("name") AndAlso e.ContainsKey("form") AndAlso e("form") = el("form") AndAlso
                                             (e Is el OrElse Tipo(e) <> "submit" AndAlso Tipo(e) <> "button"))
            Dim corpo = String.Join("&", campos.Select(Function(e) Uri.EscapeDataString(e("name")) & "=" & Uri.EscapeDataString(If(e.ContainsKey("value"), e("value"), ""))))
            Dim acao = New Uri(New Uri(url), If(form.ContainsKey("action"), form("action"), url)).ToString()
            Dim vez = navegacoes
            controle.BeginInvoke(New Action(
                Sub()
                    If vez <> navegacoes Then Return
                    If form.ContainsKey("method") AndAlso form("method").ToLower() = "post" Then
                        Carregar(acao, corpo)
                    Else
                        Carregar(acao.Split("?"c)(0) & "?" & corpo, Nothing)
                    End If
                End Sub))
        End Sub

        Private Shared Function Tipo(el As Dictionary(Of String, String)) As String
            Return If(el.ContainsKey("type"), el("type").ToLower(), If(el("tag") = "button", "submit", "text"))
        End Function

        Private Sub Carregar(endereco As String, corpo As String)
            navegacoes += 1
            Dim inicio As New Motor.LoadStartedEventArgs(endereco, "")
            Disparar("LoadStarted", inicio)
            If inicio.Cancel Then Return
            Dim html = ""
            Try
                Dim pedido = DirectCast(WebRequest.Create(endereco), HttpWebRequest)
                If corpo IsNot Nothing Then
                    pedido.Method = "POST"
                    pedido.ContentType = "application/x-www-form-urlencoded"
                    Dim dados = Text.Encoding.UTF8.GetBytes(corpo)
                    pedido.ContentLength = dados.Length
                    Using s = pedido.GetRequestStream()
                        s.Write(dados, 0, dados.Length)
                    End Using
                End If
                Using resposta = pedido.GetResponse(), leitor As New StreamReader(resposta.GetResponseStream())
                    html = leitor.ReadToEnd()
                End Using
            Catch ex As WebException
                Console.Error.WriteLine("mono-webkit: " & endereco & ": " & ex.Message)
            End Try
            url = endereco
            Analisar(html)
            Disparar("LoadCommited", New Motor.LoadCommitedEventArgs(endereco))
            Disparar("LoadFinished", New Motor.LoadFinishedEventArgs(endereco))
        End Sub

        Private Sub Analisar(html As String)
            elementos = New List(Of Dictionary(Of String, String))
            Dim form = -1
            For Each tag As Match In Regex.Matches(html, "<(/?form|input|textarea|button)\b([^>]*)>", RegexOptions.IgnoreCase)
                If tag.Groups(1).Value.ToLower() = "/form" Then
                    form = -1
                    Continue For
                End If
                Dim el As New Dictionary(Of String, String) From {{"tag", tag.Groups(1).Value.ToLower()}}
                For Each atributo As Match In Regex.Matches(tag.Groups(2).Value, "([\w-]+)\s*=\s*""([^""]*)""")
                    el(atributo.Groups(1).Value.ToLower()) = WebUtility.HtmlDecode(atributo.Groups(2).Value)
                Next
                If el("tag") = "form" Then form = elementos.Count
                If form >= 0 AndAlso el("tag") <> "form" Then el("form") = form
                elementos.Add(el)
            Next
        End Sub

    End Class

End Namespace
