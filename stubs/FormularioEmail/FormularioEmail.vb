' Stand-in for the vendor's mail form server, which can't be had here: an HTTP server on
' 127.0.0.1 (port 8080, or the second argument) that the program reaches as the proxy that
' http_proxy names. For any host name it serves /central/formulario.html, a form whose fields
' have the ids emaildestino, nome, assunto and mensagem and whose submit button is btnEnviar;
' a submit delivers the e-mail into the outbox file (the first argument), an entry for each.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Module FormularioEmail

    Private Const Formulario As String =
        "<html><body><form id=""formulario"" method=""post"" action=""/central/enviar"">" &
        "<input type=""text"" id=""emaildestino"" name=""emaildestino"" />" &
        "<input type=""text"" id=""nome"" name=""nome"" />" &
        "<input type=""text"" id=""assunto"" name=""assunto"" />" &
        "<textarea id=""mensagem"" name=""mensagem""></textarea>" &
        "<button type=""submit"" id=""btnEnviar"" name=""btnEnviar"" value=""Enviar"">Enviar</button>" &
        "</form></body></html>"

    Sub Main(args As String())
        Dim caixa = If(args.Length > 0, args(0), "caixa-de-saida.txt")
        Dim escuta As New TcpListener(IPAddress.Loopback, If(args.Length > 1, CInt(args(1)), 8080))
        escuta.Start()
        Console.WriteLine("Mail form stand-in on " & escuta.LocalEndpoint.ToString() & ", outbox " & Path.GetFullPath(caixa))
        Do
            Using cliente = escuta.AcceptTcpClient(), s = cliente.GetStream()
                Try
                    Atender(s, caixa)
                Catch ex As Exception
                    Console.WriteLine(ex.Message)
                End Try
            End Using
        Loop
    End Sub

    Private Sub Atender(s As Stream, caixa As String)
        Dim cabecalho As New StringBuilder
        Do Until cabecalho.ToString().EndsWith(vbCrLf & vbCrLf)
            Dim b = s.ReadByte()
            If b < 0 Then Return
            cabecalho.Append(ChrW(b))
        Loop
        Dim linhas = cabecalho.ToString().Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        Dim pedido = linhas(0).Split(" "c)
        Dim caminho = If(pedido(1).StartsWith("/"), pedido(1), New Uri(pedido(1)).AbsolutePath)
        Dim tamanho = linhas.Where(Function(l) l.ToLower().StartsWith("content-length:")).Select(Function(l) CInt(l.Substring(15).Trim())).FirstOrDefault()
        Dim corpo(tamanho - 1) As Byte
        Dim lidos = 0
        While lidos < tamanho
            Dim n = s.Read(corpo, lidos, tamanho - lidos)
            If n <= 0 Then Exit While
            lidos += n
        End While

        Dim estado = "200 OK"
        Dim pagina As String
        If pedido(0) = "GET" AndAlso caminho = "/central/formulario.html" Then
            pagina = Formulario
        ElseIf pedido(0) = "POST" AndAlso caminho = "/central/enviar" Then
            Dim campos = Encoding.UTF8.GetString(corpo).Split("&"c).Select(Function(c) c.Split({"="c}, 2)).
                ToDictionary(Function(c) WebUtility.UrlDecode(c(0)), Function(c) WebUtility.UrlDecode(If(c.Length > 1, c(1), "")))
            Dim Campo = Function(nome As String) If(campos.ContainsKey(nome), campos(nome), "")
            File.AppendAllText(caixa, "Para: " & Campo("emaildestino") & vbLf & "Nome: " & Campo("nome") & vbLf &
                               "Assunto: " & Campo("assunto") & vbLf & "Mensagem: " & Campo("mensagem") & vbLf & "====" & vbLf)
            pagina = "<html><body>E-mail enviado para " & WebUtility.HtmlEncode(Campo("emaildestino")) & "</body></html>"
        Else
            estado = "404 Not Found"
            pagina = "<html><body>Not found</body></html>"
        End If
        Dim dados = Encoding.UTF8.GetBytes(pagina)
        Dim resposta = Encoding.ASCII.GetBytes("HTTP/1.1 " & estado & vbCrLf & "Content-Type: text/html; charset=utf-8" & vbCrLf &
                                               "Content-Length: " & dados.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
        s.Write(resposta, 0, resposta.Length)
        s.Write(dados, 0, dados.Length)
    End Sub

End Module
