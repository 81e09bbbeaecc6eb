' Stand-in for the OpenSmtp.Mail library (not served here): only the members that TaskRunner's
' clsEmail.vb calls, handing the work on to System.Net.Mail.
Imports System
Imports System.Collections.Generic
Imports System.Net
Imports System.Net.Mail

Namespace OpenSmtp.Mail

    Public Enum MailPriority
        Normal
        High
        Low
    End Enum

    Public Class EmailAddress
        Public ReadOnly Property Address As String

        Public Sub New(ByVal sAddress As String)
            Address = sAddress
        End Sub
    End Class

    Public Class MailMessage
        Public Property From As EmailAddress
        Public ReadOnly Property [To] As New List(Of EmailAddress)
        Public ReadOnly Property CC As New List(Of EmailAddress)
        Public Property Subject As String
        Public Property Body As String
        Public Property HtmlBody As String
        Public Property Priority As MailPriority = MailPriority.Normal
        Friend ReadOnly Attachments As New List(Of String)

        Public Sub AddAttachment(ByVal sPath As String)
            Attachments.Add(sPath)
        End Sub
    End Class

    Public Class Smtp
        Public Property Host As String
        Public Property Port As Integer = 25
        Public Property Username As String
        Public Property Password As String

        ''' <summary>
        ''' Sends the message; with an HtmlBody it goes as plain text with an HTML alternative.
        ''' </summary>
        Public Sub SendMail(ByVal msg As MailMessage)
            Using m As New System.Net.Mail.MailMessage(), client As New SmtpClient(Host, Port)
                m.From = New MailAddress(msg.From.Address)
                For Each a As EmailAddress In msg.To
                    m.To.Add(a.Address)
                Next
                For Each a As EmailAddress In msg.CC
                    m.CC.Add(a.Address)
                Next
                m.Subject = msg.Subject
                m.Body = msg.Body
                If Not String.IsNullOrEmpty(msg.HtmlBody) Then
                    m.AlternateViews.Add(AlternateView.CreateAlternateViewFromString(msg.HtmlBody, Nothing, "text/html"))
                End If
                For Each f As String In msg.Attachments
                    m.Attachments.Add(New Attachment(f))
                Next
                m.Priority = If(msg.Priority = MailPriority.High, Net.Mail.MailPriority.High, If(msg.Priority = MailPriority.Low, Net.Mail.MailPriority.Low, Net.Mail.MailPriority.Normal))
                If Not String.IsNullOrEmpty(Username) Then client.Credentials = New NetworkCredential(Username, Password)
                client.Send(m)
            End Using
        End Sub
    End Class

End Namespace
