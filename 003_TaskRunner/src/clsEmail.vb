Imports OpenSmtp.Mail

Class clsEmail
    Implements IDisposable
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ''' <summary>
    ''' Sends one message with the SMTP settings read from the "Options" hashtable. To, CC and
    ''' attachment arguments are semicolon-separated lists. When bAction is True a failure is
    ''' rethrown to the caller; otherwise it is also logged to TRErr.log and the call returns
    ''' normally.
    ''' </summary>
    Public Sub TREmail(ByVal strTo As String, _
                    Optional ByVal strCC As String = "", _
                    Optional ByVal strFrom As String = "", _
                    Optional ByVal strSub As String = "", _
                    Optional ByVal strBody As String = "", _
                    Optional ByVal strHTML As String = "", _
                    Optional ByVal strPri As String = "", _
                    Optional ByVal strAtch As String = "", _
                    Optional ByVal bAction As Boolean = False)

        Dim clDB As New clsDB
        Dim nMsg As New clsMisc
        Dim TRCrp As New clsCryp
        Dim parsedTo() As String
        Dim parsedAtch() As String
        Dim htOpt As Hashtable
        Dim i As Integer
        Dim mail As New MailMessage()
        Dim smtp As New Smtp()

        Try
            'Get a hashtable object of options...
            htOpt = clDB.DeSer("Options", "Objs")
            'Make sure there are options to use...
            If htOpt Is Nothing Then Throw New Exception("Email settings have not been configured.")
            ' A blank SMTP host counts as unconfigured, just like missing options.
            If htOpt("txtSMTP.Text") = "" Then Throw New Exception("Email settings have not been configured.")

            'Setup the from
            With mail
                ' The sender is chosen in this order: the strFrom argument, then the reply address
                ' in the options, then a fixed no-reply address.
                If strFrom = "" Then
                    If Trim(htOpt("txtRply.Text")) = "" Then
                        .From = New EmailAddress("DoNotReply@mailhost.example")
                    Else
                        .From = New EmailAddress(htOpt("txtRply.Text"))
                    End If
                Else
                    .From = New EmailAddress(strFrom)
                End If
                'Sets the to
                parsedTo = Split(strTo, ";")
                For i = 0 To UBound(parsedTo)
                    .To.Add(New EmailAddress(parsedTo(i)))
                Next
                'Sets the CC
                If strCC <> "" Then
                    parsedTo = Split(strCC, ";")
                    For i = 0 To UBound(parsedTo)
                        .CC.Add(New EmailAddress(parsedTo(i)))
                    Next
                End If
                'Sets the subject and body
                .Subject = strSub
                .Body = strBody
                ' Body is always set, while HtmlBody is set only when HTML text is given.
                If strHTML <> "" Then .HtmlBody = strHTML
                'Sets attachments
                If strAtch <> "" Then
                    parsedAtch = Split(strAtch, ";")
                    For i = 0 To UBound(parsedAtch)
                        .AddAttachment(parsedAtch(i))
                    Next
                End If
                'Sets priority; the task editor offers "Medium" for the normal priority
                If strPri = "Normal" Or strPri = "Medium" Then
                    .Priority = MailPriority.Normal
                ElseIf strPri = "High" Then
                    .Priority = MailPriority.High
                ElseIf strPri = "Low" Then
                    .Priority = MailPriority.Low
                End If
            End With
            'Setup SMTP server
            With smtp
                .Host = Trim(htOpt("txtSMTP.Text"))
                ' A blank port option falls back to 25; otherwise the trimmed text is converted to
                ' the port number.
                .Port = IIf(Trim(htOpt("txtPort.Text")) = "", 25, Trim(htOpt("txtPort.Text")))
                If htOpt("chkAuth.Checked") Then
                    .Username = Trim(htOpt("txtEUser.Text"))
                    ' The password is kept encrypted in the options and decrypted with clsCryp
                    ' only when authentication is checked.
                    .Password = TRCrp.Decrypt(htOpt("txtEPass.Text"))
                End If
                .SendMail(mail)
            End With
        Catch ex As Exception
            ' Every failure goes to ErrTrace.log with its stack trace first, whatever bAction is.
            nMsg.LogHndlr("ErrTrace.log", ex.Message & vbCrLf & ex.StackTrace)
            If bAction = True Then
                ' Only the message text reaches the caller, not the original exception type or
                ' stack trace.
                Throw New Exception(ex.Message)
            Else
                nMsg.LogHndlr("TRErr.log", "An error occurred while trying to send email. Details: " & ex.Message)
            End If
        End Try

        ' These cleanup lines run only when no exception leaves the Try block.
        i = Nothing
        htOpt = Nothing
        mail = Nothing
        smtp = Nothing
        clDB.Dispose()
        nMsg.Dispose()
        TRCrp.Dispose()

    End Sub

    ''' <summary>
    ''' The class holds no resources of its own, so this only records that disposal has happened.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
