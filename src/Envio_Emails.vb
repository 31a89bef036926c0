' Works through a queue of pending e-mails in tblEmail_a_Enviar. Each 'Aguardando' row names a
' recipient group, whose addresses are loaded from the software-house, employee or client table,
' and EnviarEmail is called once for each address. A successful send marks the queue row
' 'Enviado'. When My.Settings.MensagemErros is "s", every query, found address and exception is
' appended to My.Settings.Mensagem as a trace, and sending goes through FormEnvioEmail's browser
' form instead of FormEnvioEmail.EnviarEmailPadrao. selecionarEmail separately loads one sender
' account from tblEmails into the module's fields, and shares the module-level con and Cmd with
' the status update.
Imports System.Data.SqlClient
Imports System.Net.NetworkInformation

Module Envio_Emails
    ''' <summary>
    ''' Shared by verificar_Lista_emails_a_Ser_enviados and selecionarEmail. Each of them replaces
    ''' these with fresh objects before use and disposes them in its own Finally.
    ''' </summary>
    Dim Cmd As SqlCommand
    Dim dr As SqlDataReader
    Dim strCmdSalvar As String

    Dim Cmd2 As SqlCommand
    Dim dr2 As SqlDataReader
    Dim strCmdSalvar2 As String

    ''' <summary>
    ''' Filled from the first matching tblEmails row by selecionarEmail. A NULL column becomes an
    ''' empty string through ToString.
    ''' </summary>
    Dim CodEmail As String
    Dim Email As String
    Dim Remetente As String
    Dim Senha As String
    Dim Host As String
    Dim Porta As String
    Dim CodUsuario As String
    Dim Padrao As String


    Dim assunto As String
    Dim destino As String
    Dim mensagem As String
    Dim assinatura As String
    ''' <summary>
    ''' Holds "ok" while a queue run is in progress and is set back to "" on both return paths of
    ''' the run.
    ''' </summary>
    Public check_Emails As String


    ''' <summary>
    ''' Built once, when the module is first used, so later changes to the connection settings are
    ''' not picked up by strCon.
    ''' </summary>
    Dim strCon As String = "server = " & My.Settings.Local_Servidor & ";database = " & My.Settings.Nome_Banco & "; uid = " & My.Settings.Usuario_Banco & "; pwd = " & My.Settings.Senha_Banco
    Dim con As New SqlConnection(strCon)

    Dim strCon2 As String = "server = " & My.Settings.Local_Servidor & ";database = " & My.Settings.Nome_Banco & "; uid = " & My.Settings.Usuario_Banco & "; pwd = " & My.Settings.Senha_Banco
    Dim con2 As New SqlConnection(strCon2)


    Public Function verificar_Lista_emails_a_Ser_enviados()

        ' Marks a run in progress. The outer Finally clears it on every exit, including the early
        ' Return False after a failed queue read.
        My.Settings.BuscandoVenda = "Sim"
        check_Emails = "ok"
        ' Trace pattern used throughout: an empty Mensagem takes the text as it is, and otherwise
        ' the text is added after a CrLf, "     ****     ", CrLf separator.
        If My.Settings.MensagemErros = "s" Then
            Dim vstr As String
            vstr = "verificar_Lista_emails_a_Ser_enviados:"
            If My.Settings.Mensagem = "" Then
                My.Settings.Mensagem = vstr
            Else
                My.Settings.Mensagem = My.Settings.Mensagem & vbCrLf & "     ****     " & vbCrLf & vstr
            End If
        End If

        Try


            Dim varId As String = ""
            Dim varTipoUso As String = ""
            Dim varAssuntoEmail As String = ""
            Dim varMsgEmail As String = ""
            Dim varTipoEnvio_Email As String = ""
            Dim varFuncao_tblEmail As String = ""
            Dim varcodCliente As String = ""




            Dim conna As New SqlConnection("server = " & My.Settings.Local_Servidor & ";database = " & My.Settings.Nome_Banco & ";
        uid = " & My.Settings.Usuario_Banco & "; pwd = " & My.Settings.Senha_Banco & ";
        Min Pool Size=5;Max Pool Size=250; Connect Timeout=3")

            '///inicio BuscandoVenda
            Dim qry As String = "SELECT 
id, Tipo_Uso, assunto_Email, Mensagem_Email,
 Selecionar_Email, Funcao, Cod_cliente
FROM tblEmail_a_Enviar WHERE Situacao='Aguardando'
"

            Dim cmdLista As New SqlClient.SqlCommand(qry)


            If My.Settings.MensagemErros = "s" Then
                Dim vstr As String
                vstr = qry
                If My.Settings.Mensagem = "" Then
                    My.Settings.Mensagem = vstr
                Else
                    My.Settings.Mensagem = My.Settings.Mensagem & vbCrLf & "     ****     " & vbCrLf & vstr
                End If
            End If


            cmdLista.Connection = conna
            Dim ds = New DataSet
            Dim da = New SqlDataAdapter

            ' If the queue cannot be read, nothing is sent and the function returns False. The
            ' outer Finally still resets BuscandoVenda.
            Try
                conna.Open()
                da.SelectCommand = cmdLista
                da.Fill(ds, "tblEmail_a_Enviar")
                conna.Close()

            Catch ex As Exception
                If My.Settings.MensagemErros = "s" Then
                    If My.Settings.Mensagem = "" Then
                        My.Settings.Mensagem = ex.ToString
                    Else
                        My.Settings.Mensagem = My.Settings.Mensagem & vbCrLf & "     ****     " & vbCrLf & ex.ToString
                    End If
                End If
                conna.Dispose()
                check_Emails = ""
                Return False
            End Try

            ' An empty queue gives zero iterations, and the function falls through to return
            ' False.
            For h As Integer = 0 To (ds.Tables("tblEmail_a_Enviar").Rows.Count - 1)

                ' A NULL in any of these columns is read as an empty string.
                varId = ds.Tables("tblEmail_a_Enviar").Rows(h)("id") & ""
                varTipoUso = ds.Tables("tblEmail_a_Enviar").Rows(h)("Tipo_Uso") & ""
                varAssuntoEmail = ds.Tables("tblEmail_a_Enviar").Rows(h)("assunto_Email") & ""
                varMsgEmail = ds.Tables("tblEmail_a_Enviar").Rows(h)("Mensagem_Email") & ""
                varTipoEnvio_Email = ds.Tables("tblEmail_a_Enviar").Rows(h)("Selecionar_Email") & ""
                varFuncao_tblEmail = ds.Tables("tblEmail_a_Enviar").Rows(h)("Funcao") & ""
                varcodCliente = ds.Tables("tblEmail_a_Enviar").Rows(h)("Cod_cliente") & ""

                ' Messages of 4999 characters or more get a line break and "..." added. For
                ' example, 5000 characters become 5005, while 4998 stay unchanged.
                If varMsgEmail.Length >= 4999 Then
                    varMsgEmail = varMsgEmail & vbCrLf & "..."
                End If


                Dim sql As String = ""
                Dim busca As String = ""
                Dim codigo As String = ""
                Dim nome As String = ""
                Dim colunaEmail As String = ""
                destino = ""
                ' Selecionar_Email picks one of three recipient sources. Each branch also sets the
                ' table name and the key, name and e-mail column names read in the inner loop.
                If varTipoEnvio_Email = "SoftwareHouse" Then
                    busca = "tblSoftwereHouse"
                    codigo = "cod"
                    nome = "NomeFantasia"
                    colunaEmail = "Email"

                    ' The software-house source always addresses the single row with Cod '1'.
                    sql = "SELECT cod,NomeFantasia,Email FROM tblSoftwereHouse
                      where Cod='1'"
                End If

                If varTipoEnvio_Email = "Funcao" Then
                    codigo = "Cod"
                    nome = "NomeFuncionario"
                    colunaEmail = "Email"

                    busca = "tblFuncionario"
                    If varFuncao_tblEmail = "Todos" Then
                        sql = "SELECT Cod,NomeFuncionario,Email FROM tblFuncionario 
                         where Email <> '' and not Email is null "
                    Else
                        ' @Funcao is bound as one string, so the IN list holds exactly that one
                        ' value.
                        sql = "SELECT Cod,NomeFuncionario,Email FROM tblFuncionario 
                      where Permissao in (@Funcao)
                         and Email <> '' and not Email is null "
                    End If
                End If

                If varTipoEnvio_Email = "Cliente" Then
                    busca = "tblCliente"
                    codigo = "cod"
                    nome = "NomeCliente"
                    colunaEmail = "EmailCliente"

                    sql = "SELECT cod,NomeCliente,EmailCliente FROM tblCliente
                      where Cod in (@CodCliente)"

                End If

                ' An unknown Selecionar_Email value leaves sql empty. The row is skipped and stays
                ' 'Aguardando' for the next run.
                If sql = "" Then
                    Continue For
                End If
                '////////////////////////////////////////////////////////////////////
                Dim conni As New SqlConnection("server = " & My.Settings.Local_Servidor & ";database = " & My.Settings.Nome_Banco & ";
                uid = " & My.Settings.Usuario_Banco & "; pwd = " & My.Settings.Senha_Banco & "
                ; Min Pool Size=5;Max Pool Size=250; Connect Timeout=3")

                If My.Settings.MensagemErros = "s" Then
                    Dim vstr As String
                    vstr = sql
                    If My.Settings.Mensagem = "" Then
                        My.Settings.Mensagem = vstr
                    Else
                        My.Settings.Mensagem = My.Settings.Mensagem & vbCrLf & "     ****     " & vbCrLf & vstr
                    End If
                End If

                Dim cmds = New SqlClient.SqlCommand(sql)
                cmds.Connection = conni
                ' Both parameters are added whichever query was chosen, so one command setup
                ' serves all three sources.
                cmds.Parameters.AddWithValue("@Funcao", varFuncao_tblEmail & "")
                cmds.Parameters.AddWithValue("@CodCliente", varcodCliente & "")
                Dim ds2 = New DataSet
                Dim da2 = New SqlDataAdapter
                Try
                    conni.Open()
                    da2.SelectCommand = cmds
                    ' The result table is named after busca so that the inner loop can find it by
                    ' the same name.
                    da2.Fill(ds2, busca)
                    conni.Close()
                Catch ex As Exception
                    If My.Settings.MensagemErros = "s" Then
                        If My.Settings.Mensagem = "" Then
                            My.Settings.Mensagem = ex.ToString
                        Else
                            My.Settings.Mensagem = My.Settings.Mensagem & vbCrLf & "     ****     " & vbCrLf & ex.ToString
                        End If
                    End If

                    ' The row stays 'Aguardando' and the run goes on with the next one.
                    conni.Dispose()
                    Continue For
                End Try

                Dim totalEnviado As Integer = 0

                ' Every recipient row of the chosen source is visited. A zero-row result sends
                ' nothing and leaves the queue row unchanged.
                For i As Integer = 0 To (ds2.Tables(busca).Rows.Count - 1)


                    ' The key and name are assigned without the NULL-to-empty concatenation used
                    ' for the e-mail column.
                    Dim codigoUnico As String = ds2.Tables(busca).Rows(i)(codigo)
                    Dim nomeCliente As String = ds2.Tables(busca).Rows(i)(nome)
                    ' A NULL EmailCliente is read as empty and skipped below, like an empty one.
                    Dim emailCliente As String = ds2.Tables(busca).Rows(i)(colunaEmail) & ""

                    ' Counted before the empty-address check, so skipped recipients are included
                    ' in the total.
                    totalEnviado = totalEnviado + 1

                    If emailCliente = "" Then
                        Continue For
                    End If

                    ' Status is tracked per queue row, not per recipient. The first successful
                    ' recipient marks the row 'Enviado', and each further success runs the same
                    ' UPDATE again.
                    If EnviarEmail(varTipoUso, varAssuntoEmail, varMsgEmail, nomeCliente, emailCliente) Then
                        'Enviado Email Muda a situacao para enviado
                        strCmdSalvar = "UPDATE tblEmail_a_Enviar SET Situacao='Enviado' WHERE id=@id"
                        If My.Settings.MensagemErros = "s" Then
                            Dim vstr As String
                            vstr = strCmdSalvar
                            If My.Settings.Mensagem = "" Then
                                My.Settings.Mensagem = vstr
                            Else
                                My.Settings.Mensagem = My.Settings.Mensagem & vbCrLf & "     ****     " & vbCrLf & vstr
                            End If
                        End If
                        ' A new connection replaces the shared con for each update and is disposed
                        ' in Finally. A failed update is only traced, so the row stays
                        ' 'Aguardando' although the e-mail went out.
                        con = New SqlConnection(strCon)
                        Cmd = New SqlCommand(strCmdSalvar, con)
                        Cmd.Parameters.AddWithValue("@id", varId & "")

                        Try
                            con.Open()
                            Cmd.ExecuteNonQuery()


                        Catch ex As Exception
                            If My.Settings.MensagemErros = "s" Then
                                If My.Settings.Mensagem = "" Then
                                    My.Settings.Mensagem = ex.ToString
                                Else
                                    My.Settings.Mensagem = My.Settings.Mensagem & vbCrLf & "     ****     " & vbCrLf & ex.ToString
                                End If
                            End If

                        Finally
                            con.Dispose()
                            Cmd.Dispose()
                        End Try
                    End If


                Next

            Next


        Catch myerror As Exception

            ' Any exception that is not caught inside the loop ends the whole run. Rows not yet
            ' processed keep their 'Aguardando' status.
            If My.Settings.MensagemErros = "s" Then
                If My.Settings.Mensagem = "" Then
                    My.Settings.Mensagem = myerror.ToString
                Else
                    My.Settings.Mensagem = My.Settings.Mensagem & vbCrLf & "     ****     " & vbCrLf & myerror.ToString
                End If
            End If
        Finally


            My.Settings.BuscandoVenda = ""
        End Try

        ' The result is False on every path, so success can only be seen in the Situacao column.
        check_Emails = ""
        Return False
    End Function
    Function selecionarEmail(ByVal Tipo_Uso)
        Dim strCmdSalvar As String = "SELECT * FROM tblEmails where Padrao=@Padrao"
        If My.Settings.MensagemErros = "s" Then
            Dim vstr As String
            vstr = strCmdSalvar
            If My.Settings.Mensagem = "" Then
                My.Settings.Mensagem = vstr
            Else
                My.Settings.Mensagem = My.Settings.Mensagem & vbCrLf & "     ****     " & vbCrLf & vstr
            End If
        End If
        con = New SqlConnection(strCon)
        Cmd = New SqlCommand(strCmdSalvar, con)
        Cmd.Parameters.AddWithValue("@Padrao", Tipo_Uso & "")

        Try
            con.Open()
            dr = Cmd.ExecuteReader


            ' Only the first matching row is used, even if several accounts share the same Padrao.
            If dr.Read Then

                CodEmail = dr("Cod").ToString
                Email = dr("Email").ToString
                Remetente = dr("Remetente").ToString
                Senha = dr("Senha").ToString
                Host = dr("SmtpServerHost").ToString
                Porta = dr("smtpServerPort").ToString
                CodUsuario = dr("CodUsuario").ToString
                Padrao = dr("Padrao").ToString

                If My.Settings.MensagemErros = "s" Then
                    Dim vstr As String
                    vstr = Email
                    If My.Settings.Mensagem = "" Then
                        My.Settings.Mensagem = vstr
                    Else
                        My.Settings.Mensagem = My.Settings.Mensagem & vbCrLf & "     ****     " & vbCrLf & vstr
                    End If
                End If

                ' Returning from inside Try still runs the Finally block, which disposes the
                ' shared connection and command.
                Return True

            End If

        Catch ex As Exception
            If My.Settings.MensagemErros = "s" Then
                If My.Settings.Mensagem = "" Then
                    My.Settings.Mensagem = ex.ToString
                Else
                    My.Settings.Mensagem = My.Settings.Mensagem & vbCrLf & "     ****     " & vbCrLf & ex.ToString
                End If
            End If

        Finally
            con.Dispose()
            Cmd.Dispose()

        End Try


        ' Reached when no row matches or when the query throws. In either case the module fields
        ' keep whatever values they held before.
        Return False

    End Function

    ''' <summary>
    ''' The parameters are untyped. Tipo_Uso is accepted but not read, and the locals assunto and
    ''' mensagem shadow the module fields of the same name, leaving those fields untouched.
    ''' </summary>
    Public Function EnviarEmail(ByVal Tipo_Uso, ByVal assunto_Email, ByVal Mensagem_Email, ByVal Nome_correspondencia, ByVal Email_Destino)
        Dim hoje As String = Now.ToString("dd/MM/yyyy")
        Dim horaatual As String = Now.ToString("HH:mm:ss")


        Dim ParaEmail As String = Email_Destino
        Dim assunto As String = assunto_Email
        Dim mensagem As String


        ' Appends a footer with the send date (day/month/year), the 24-hour time, a fixed
        ' "Automatico Sistema" user and the company name from settings.
        mensagem = Mensagem_Email & vbCrLf & vbCrLf & "Envio automatico do sistema" & vbCrLf & "Data: " & hoje &
        " - Hora: " & horaatual & vbCrLf & "Usuario logado: " & "Automatico Sistema" & vbCrLf & "Empresa: " & My.Settings.RasaoSocial

        ' In trace mode, the form's HTML fields are filled, with CrLf turned into "<br />", and
        ' the dialog is shown modally. True is returned once it closes, whatever was done in it,
        ' so the caller marks the row 'Enviado'.
        If My.Settings.MensagemErros = "s" Then
            FormEnvioEmail.WebBrowser1.Document.GetElementById("emaildestino").SetAttribute("value", ParaEmail)
            FormEnvioEmail.WebBrowser1.Document.GetElementById("nome").SetAttribute("value", Nome_correspondencia)
            FormEnvioEmail.WebBrowser1.Document.GetElementById("assunto").SetAttribute("value", assunto)
            FormEnvioEmail.WebBrowser1.Document.GetElementById("mensagem").SetAttribute("value", mensagem.Replace(vbCrLf, "<br />"))

            FormEnvioEmail.WebBrowser1.Document.GetElementById("btnEnviar").InvokeMember("focus")
            FormEnvioEmail.ShowDialog()
            Return True
        Else
            ' Otherwise, the result of EnviarEmailPadrao decides whether the caller updates the
            ' queue row.
            If FormEnvioEmail.EnviarEmailPadrao(ParaEmail, Nome_correspondencia, assunto, mensagem) Then
                Return True
            Else
                Return False
            End If
        End If

    End Function


End Module
