Imports System.Net.Mail
Imports Ralvaria.DatabaseSync
Imports Ralvaria.Utilities

Namespace Ralvaria.Email

    Public Class MailBeeLists
        ''' <summary>True for one well-formed e-mail address such as "a@b.com".</summary>
        Public Shared Function EmailAddressCheck(sAddress As String) As Boolean
            If String.IsNullOrWhiteSpace(sAddress) Then Return False
            Try
                Return New MailAddress(sAddress.Trim()).Address = sAddress.Trim()
            Catch ex As FormatException
                Return False
            End Try
        End Function
    End Class

End Namespace

Namespace Ralvaria.Alerts

    ''' <summary>
    ''' Sends alerts by e-mail through the SMTP server of table settings: smtp_server, smtp_port
    ''' (25), smtp_from, smtp_user, smtp_password and smtp_ssl.
    ''' </summary>
    Public Class cEmailAlertQueue
        Private Shared Function Setting(sName As String, sDefault As String) As String
            Return modGeneral.NullToString(modDatabase.GetFieldFromField(sName, "settings", "value", sDefault), sDefault)
        End Function

        ''' <summary>Mails the alert to each address (login id, address); a failure is written to the server log.</summary>
        Public Shared Sub AddtoEmailQueue(lstRecipients As List(Of KeyValuePair(Of Integer, String)), alert As AlertData)
            If lstRecipients Is Nothing OrElse lstRecipients.Count = 0 Then Return
            Try
                Using msg As New MailMessage()
                    For Each kv In lstRecipients
                        msg.To.Add(kv.Value)
                    Next
                    msg.Subject = alert.name
                    msg.Body = alert.description
                    SendMail(msg)
                End Using
            Catch ex As Exception
                Utilities.Logging.DatabaseLogger.AddToDatabaseLog("Alert e-mail not sent: " & ex.Message, Utilities.Logging.LOG_TYPE.ERR, Utilities.Logging.LOG_SOURCE.SERVER)
            End Try
        End Sub

        ''' <summary>Sends msg from smtp_from through the SMTP server of table settings; throws when it fails.</summary>
        Public Shared Sub SendMail(msg As MailMessage)
            Using client As New SmtpClient(Setting("smtp_server", "localhost"), modGeneral.NullToInteger(Setting("smtp_port", "25"), 25))
                client.EnableSsl = modGeneral.NullToBoolean(Setting("smtp_ssl", "False"))
                Dim sUser = Setting("smtp_user", "")
                If sUser <> "" Then client.Credentials = New Net.NetworkCredential(sUser, Setting("smtp_password", ""))
                msg.From = New MailAddress(Setting("smtp_from", "xpressentry@localhost"))
                client.Send(msg)
            End Using
        End Sub
    End Class

End Namespace
