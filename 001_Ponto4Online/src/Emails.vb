Imports System.Net.Mail

''' <summary>
''' The service's alerts by e-mail. The settings are in configs: EmailServidor, EmailPorta, EmailSSL (TRUE),
''' EmailUsuario, EmailSenha and EmailDestinatarios (separated by commas).
''' </summary>
Friend Class Emails

    Public Sub Enviar(assunto As String, corpo As String, Optional anexo As String = Nothing)
        Dim d As New Dados
        Using mensagem As New MailMessage(d.LerConfig("EmailUsuario"), d.LerConfig("EmailDestinatarios"), assunto, corpo)
            If anexo IsNot Nothing Then mensagem.Attachments.Add(New Attachment(anexo))
            Using smtp As New SmtpClient(d.LerConfig("EmailServidor"), Integer.Parse(d.LerConfig("EmailPorta")))
                smtp.EnableSsl = d.LerConfig("EmailSSL").ToUpper = "TRUE"
                smtp.Credentials = New System.Net.NetworkCredential(d.LerConfig("EmailUsuario"), d.LerConfig("EmailSenha"))
                smtp.Send(mensagem)
            End Using
        End Using
    End Sub

End Class
