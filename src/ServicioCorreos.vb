' Sends the support mail. The server, the sender and the pickup folder come from the host's
' .config (system.net/mailSettings/smtp), the support address from its CorreoSoporte setting.
Imports System.Configuration
Imports System.Net.Mail

Namespace Global.ServicioCorreos

    Public Class EnviarCorreo
        Private ReadOnly mensaje As New MailMessage()

        ''' <summary>
        ''' The subject is asuntoCorreo followed by asunto; empresa names the sender and nombreDestino
        ''' the support address; copia, when given, goes in copy.
        ''' </summary>
        Public Sub New(ByVal con As Utilidades.ConexionBD, ByVal empresa As String, ByVal asunto As String, ByVal cuerpo As String, ByVal asuntoCorreo As String, ByVal adjuntos As List(Of String), ByVal copia As String, ByVal nombreDestino As String)
            Dim smtp = CType(ConfigurationManager.GetSection("system.net/mailSettings/smtp"), Net.Configuration.SmtpSection)
            mensaje.From = New MailAddress(smtp.From, empresa)
            mensaje.To.Add(New MailAddress(ConfigurationManager.AppSettings("CorreoSoporte"), nombreDestino))
            If copia <> "" Then mensaje.CC.Add(copia)
            mensaje.Subject = Trim(asuntoCorreo & " " & asunto)
            mensaje.Body = cuerpo
            If adjuntos IsNot Nothing Then
                For Each adjunto In adjuntos
                    mensaje.Attachments.Add(New Attachment(adjunto))
                Next
            End If
        End Sub

        Public Sub EnviarAsistencia()
            Dim smtp = CType(ConfigurationManager.GetSection("system.net/mailSettings/smtp"), Net.Configuration.SmtpSection)
            Using cliente As New SmtpClient()
                ' Mono leaves the configured delivery method aside; a relative pickup folder is taken
                ' beside the application.
                If smtp.DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory Then
                    cliente.DeliveryMethod = smtp.DeliveryMethod
                    cliente.PickupDirectoryLocation = IO.Directory.CreateDirectory(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, smtp.SpecifiedPickupDirectory.PickupDirectoryLocation)).FullName
                End If
                cliente.Send(mensaje)
            End Using
            mensaje.Dispose()
        End Sub
    End Class

End Namespace
