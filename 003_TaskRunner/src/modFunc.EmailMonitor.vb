Imports System.Data.SQLite
Imports MailKit
Imports MailKit.Net.Imap
Imports MailKit.Search
Imports MailKit.Security

Partial Module modFunc

    Partial Public Class clsEM

        ''' <summary>
        ''' Thread entry: asks each account's server for its message ids; ids not seen before
        ''' (tblEmls) are new mail. The account's line, pop-up and wav follow the count; an error
        ''' shows in the line and in EmlErr.log, and the next account is still checked.
        ''' </summary>
        Public Sub CheckEmail()
            ' The database, log and crypto helpers are created for this run only and are disposed
            ' at the end, after both the per-account and the outer error handling.
            Dim db As New clsDB, logs As New clsMisc, cryp As New clsCryp
            Dim dt As DataTable, ht As Hashtable
            Dim sName As String
            Try
                ' Accounts are visited in name order, and each account's settings come from the
                ' hashtable stored under "Eml(name)" in Objs.
                dt = db.RunSQL("SELECT ItmNm FROM tblEM ORDER BY ItmNm", False)
                If dt IsNot Nothing Then
                    For Each dr As DataRow In dt.Rows
                        sName = dr(0)
                        ' The inner Try means a connection, login or database error on one account
                        ' is logged and shown on that account's row, and the loop moves on to the
                        ' next account.
                        Try
                            UpdtEM(db, sName, sName & " - Checking for new Email...", "0", "1")
                            ht = db.DeSer("Eml(" & sName & ")", "Objs")
                            ' The password is kept encrypted in the settings and is decrypted only
                            ' when it is passed to GetIDs.
                            Dim ids As List(Of String) = GetIDs(ht, cryp.Decrypt(ht("txtPass.Text")))
                            Dim cmd As New SQLiteCommand("SELECT IDs FROM tblEmls WHERE LOWER(EmlNm)=LOWER(@n)")
                            cmd.Parameters.AddWithValue("@n", sName)
                            Dim bSeen As Object = db.RunCmd(cmd)
                            Dim seen As New List(Of String)
                            ' The seen ids are stored as one UTF-8 blob joined by line feeds. When
                            ' the account has no row yet, seen stays empty, so every id on the
                            ' server counts as new.
                            If bSeen IsNot Nothing Then seen.AddRange(Split(Text.Encoding.UTF8.GetString(bSeen), vbLf))
                            ' For example, if the server holds a, b and c and the stored list is a
                            ' and b, then iNew is 1. Ids that were removed from the server do not
                            ' lower the count.
                            Dim iNew As Integer = ids.FindAll(Function(s) Not seen.Contains(s)).Count
                            ' The stored list is replaced with the current server list, so the
                            ' next run compares only against what the server holds now. Deleting
                            ' before inserting keeps one row per account, matched without regard
                            ' to case.
                            cmd = New SQLiteCommand("DELETE FROM tblEmls WHERE LOWER(EmlNm)=LOWER(@n)")
                            cmd.Parameters.AddWithValue("@n", sName)
                            db.RunCmd(cmd)
                            cmd = New SQLiteCommand("INSERT INTO tblEmls (EmlNm, IDs) VALUES (@n, @i)")
                            cmd.Parameters.AddWithValue("@n", sName)
                            cmd.Parameters.AddWithValue("@i", Text.Encoding.UTF8.GetBytes(Join(ids.ToArray, vbLf)))
                            db.RunCmd(cmd)
                            ' ActImg is "0" when there is new mail and "1" otherwise, which is the
                            ' same value set during the check.
                            UpdtEM(db, sName, sName & " - " & iNew & " new message(s)", CStr(iNew), IIf(iNew > 0, "0", "1"))
                            If iNew > 0 Then
                                ' The pop-up needs both the option and an existing main form. The
                                ' sound depends only on its own option.
                                If ht("chkPop.Checked") AndAlso myMain IsNot Nothing Then myMain.ShowNtfy(sName & ": " & iNew & " new message(s)." & vbLf & "Click here to read.", sName)
                                If ht("chkWav.Checked") Then logs.PlayWave(ht("txtWav.Text"))
                            End If
                        Catch ex As Exception
                            ' The error text replaces the row's display, and the new count is
                            ' reset to "0".
                            logs.LogHndlr("EmlErr.log", "Account """ & sName & """: " & ex.Message)
                            UpdtEM(db, sName, sName & " - Error: " & ex.Message, "0", "1")
                        End Try
                    Next
                End If
            Catch ex As Exception
                ' Errors reaching this point come from reading tblEM itself, so no account name is
                ' available to log.
                logs.LogHndlr("ErrTrace.log", ex.Message & vbCrLf & ex.StackTrace)
                logs.LogHndlr("EmlErr.log", "Error: " & ex.Message)
            End Try
            ' thrEml is cleared on every path, whether or not an error occurred.
            thrEml = Nothing
            db.Dispose() : logs.Dispose() : cryp.Dispose()
        End Sub

        Private Sub UpdtEM(ByVal db As clsDB, ByVal sName As String, ByVal sDisplay As String, ByVal sNew As String, ByVal sImg As String)
            ' The account row is matched without regard to case, as in the tblEmls queries.
            Dim cmd As New SQLiteCommand("UPDATE tblEM SET Display=@d, ActNew=@a, ActImg=@i WHERE LOWER(ItmNm)=LOWER(@n)")
            cmd.Parameters.AddWithValue("@d", sDisplay) : cmd.Parameters.AddWithValue("@a", sNew)
            cmd.Parameters.AddWithValue("@i", sImg) : cmd.Parameters.AddWithValue("@n", sName)
            db.RunCmd(cmd)
            ' Invoke runs ItemRefresh on the thread that owns myEml and waits for it, because this
            ' is called from the checking thread.
            If myEml IsNot Nothing Then myEml.Invoke(New Action(Of String)(AddressOf myEml.ItemRefresh), sName)
        End Sub

        ''' <summary>
        ''' The ids of the messages on the server: POP3 UIDL, or the inbox's UIDs over IMAP.
        ''' </summary>
        Private Function GetIDs(ByVal ht As Hashtable, ByVal sPass As String) As List(Of String)
            Dim ids As New List(Of String)
            ' Any type other than "POP" is handled over IMAP.
            If ht("cboType.Text") = "POP" Then
                Dim pop As New TRNet.POP3
                pop.SSL = ht("chkSSL.Checked")
                ' A failed connect throws before the Try, so Disconnect is called only after a
                ' successful connect.
                If Not pop.Connect(ht("txtSvr.Text"), CInt(ht("txtPort.Text"))) Then Throw New Exception("Could not connect to the server " & ht("txtSvr.Text") & ".")
                Try
                    If Not pop.Login(ht("txtUser.Text"), sPass) Then Throw New Exception("Login failed: the server refused the user name or password.")
                    ' Only lines made of a numeric message number, one space and an id are kept,
                    ' and a repeated id is added once. For example, "1 abc" yields "abc".
                    For Each sLine As String In Split(pop.MessageIDs(), vbCrLf)
                        Dim sParts() As String = Split(Trim(sLine), " ")
                        If sParts.Length = 2 AndAlso IsNumeric(sParts(0)) AndAlso Not ids.Contains(sParts(1)) Then ids.Add(sParts(1))
                    Next
                Finally
                    pop.Disconnect()
                End Try
            Else
                Using imap As New ImapClient()
                    ' The timeout is in milliseconds, so 10000 is ten seconds.
                    imap.Timeout = 10000
                    ' When SSL is off the connection uses no encryption at all, not STARTTLS.
                    imap.Connect(ht("txtSvr.Text"), CInt(ht("txtPort.Text")), IIf(ht("chkSSL.Checked"), SecureSocketOptions.SslOnConnect, SecureSocketOptions.None))
                    imap.Authenticate(ht("txtUser.Text"), sPass)
                    ' Read-only access lets the search run without changing message flags.
                    imap.Inbox.Open(FolderAccess.ReadOnly)
                    For Each uid As UniqueId In imap.Inbox.Search(SearchQuery.All)
                        ' The UidValidity prefix makes ids from a reset mailbox differ from
                        ' earlier ones, so every message then counts as new. For example, validity
                        ' 5 and uid 42 give "5.42".
                        ids.Add(imap.Inbox.UidValidity & "." & uid.Id)
                    Next
                    imap.Disconnect(True)
                End Using
            End If
            Return ids
        End Function

        ''' <summary>
        ''' Runs the account's read method: the default email client, an application or a website.
        ''' </summary>
        Public Sub ReadEml(ByVal sKey As String)
            Dim db As New clsDB, logs As New clsMisc
            Try
                Dim ht As Hashtable = db.DeSer("Eml(" & sKey & ")", "Objs")
                ' The choice is compared against the exact text of the combo box entry.
                If ht("cboRead.Text") = "Open Application..." Then
                    Process.Start(ht("txtRead.Text"))
                ElseIf ht("cboRead.Text") = "Open Website..." Then
                    logs.OpenBrowser(ht("txtRead.Text"))
                Else
                    ' The opener of mailto: addresses is the default email client.
                    logs.OpenBrowser("mailto:")
                End If
            Catch ex As Exception
                logs.LogHndlr("ErrTrace.log", ex.Message & vbCrLf & ex.StackTrace)
                logs.LogHndlr("EmlErr.log", "Could not read email for """ & sKey & """. Details: " & ex.Message)
            End Try
            ' Both helpers are disposed outside the Try, so this runs even after an error.
            db.Dispose() : logs.Dispose()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Dispose only sets disposedValue and releases nothing else.
            disposedValue = True
        End Sub
    End Class

End Module
