Imports Twilio.Rest.Api.V2010.Account
Imports Twilio.Types

''' <summary>Text messages (SMS) through Twilio.</summary>
Public Module modTwilio

    ''' <summary>Sends sBody from number sFrom to sTo; False with sErr set when Twilio refuses it.</summary>
    Public Function SendTextMessage(sTo As String, sBody As String, sFrom As String, client As Twilio.Clients.ITwilioRestClient, ByRef sErr As String) As Boolean
        Try
            MessageResource.Create(New PhoneNumber(sTo), from:=New PhoneNumber(sFrom), body:=sBody, client:=client)
            Return True
        Catch ex As Exception
            sErr = ex.Message
            Return False
        End Try
    End Function

End Module

Namespace Global.Twilio
    ''' <summary>The client as the alert code makes it, New TwilioRestClient(account SID, auth token), on the Twilio package's client.</summary>
    Public Class TwilioRestClient
        Inherits Clients.TwilioRestClient
        Public Sub New(sAccountSid As String, sAuthToken As String)
            MyBase.New(sAccountSid, sAuthToken)
        End Sub
    End Class
End Namespace
