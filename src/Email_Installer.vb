Imports System.Net.Mail

''' <summary>
''' Sends the receipts with the e-mail settings that Form5 (Configuración > Email) keeps.
''' </summary>
Module Email_Installer
    ''' <summary>
    ''' "" when the e-mail settings are complete, else the message to log.
    ''' </summary>
    Public Function MostrarConfEmailSaint() As String
        If My.Settings.EmailServidor = "" Or My.Settings.EmailPuerto <= 0 Or My.Settings.EmailRemitente = "" Then
            Return "Configuración de correo incompleta: configure servidor, puerto y remitente en Configuración > Email"
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Empty CC, CCO and Adjunto are left out. Returns "" on success, the error text otherwise.
    ''' </summary>
    Public Function Enviar_Correo(ByVal Para As String, ByVal CC As String, ByVal CCO As String, ByVal Asunto As String, ByVal Cuerpo As String, ByVal Adjunto As String) As String
        Try
            ' The attachments are disposed on their own: Mono's MailMessage.Dispose leaves their files open.
            Using Correo As New MailMessage(My.Settings.EmailRemitente, Para, Asunto, Cuerpo), Adjuntos As AttachmentCollection = Correo.Attachments
                If CC <> "" Then Correo.CC.Add(CC)
                If CCO <> "" Then Correo.Bcc.Add(CCO)
                If Adjunto <> "" Then Adjuntos.Add(New Attachment(Adjunto))
                Using Cliente As New SmtpClient(My.Settings.EmailServidor, My.Settings.EmailPuerto)
                    Cliente.EnableSsl = My.Settings.EmailSSL
                    If My.Settings.EmailUsuario <> "" Then
                        Cliente.Credentials = New Net.NetworkCredential(My.Settings.EmailUsuario, Desencriptar(My.Settings.EmailClave))
                    End If
                    Cliente.Send(Correo)
                End Using
            End Using
            Return ""
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function
End Module
