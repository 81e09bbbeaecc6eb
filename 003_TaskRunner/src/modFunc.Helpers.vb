Imports System.IO
Imports System.Threading
Imports System.Data.SQLite
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Security.Cryptography

Partial Module modFunc

    Public Const SPI_SCREENSAVERRUNNING As Integer = &H72

    ''' <summary>
    ''' A background thread that runs one method. CancelAsync aborts it.
    ''' </summary>
    Public Class BGWThread
        Public Delegate Sub MethodDel()
        Private ReadOnly thr As Thread

        Public Sub New(ByVal method As MethodDel)
            thr = New Thread(AddressOf method.Invoke)
            thr.IsBackground = True
        End Sub

        Public Sub Start()
            thr.Start()
        End Sub

        Public WriteOnly Property Priority() As ThreadPriority
            Set(ByVal value As ThreadPriority)
                thr.Priority = value
            End Set
        End Property

        Public ReadOnly Property Thread() As Thread
            Get
                Return thr
            End Get
        End Property

        Public ReadOnly Property IsBusy() As Boolean
            Get
                Return thr.IsAlive
            End Get
        End Property

        Public Sub CancelAsync()
            thr.Abort()
        End Sub
    End Class

    Public Class clsMisc : Implements IDisposable

        ''' <summary>
        ''' The arguments are taken for callers that pass the program folder; logs go to the data
        ''' folder sDPath.
        ''' </summary>
        Public Sub New(Optional ByVal sName As String = "", Optional ByVal sPath As String = "")
        End Sub

        ''' <summary>
        ''' Appends a time-stamped line to sDPath\logs\sLogName. Past iLog KB the oldest lines are
        ''' dropped until the log fits again; iLog 0 or less means no limit.
        ''' </summary>
        Public Sub LogHndlr(ByVal sLogName As String, ByVal sMsg As String)
            Dim sFile As String = sDPath & "\logs\" & sLogName
            Try
                SyncLock GetType(clsMisc)
                    If Not Directory.Exists(sDPath & "\logs") Then Directory.CreateDirectory(sDPath & "\logs")
                    File.AppendAllText(sFile, Format(Now, "yyyy-MM-dd HH:mm:ss") & " - " & sMsg & vbCrLf)
                    If iLog > 0 AndAlso New FileInfo(sFile).Length > iLog * 1024L Then
                        Dim lines As New List(Of String)(File.ReadAllLines(sFile))
                        Dim lSize As Long = New FileInfo(sFile).Length
                        Do While lines.Count > 1 And lSize > iLog * 1024L
                            lSize -= Text.Encoding.UTF8.GetByteCount(lines(0)) + 2
                            lines.RemoveAt(0)
                        Loop
                        File.WriteAllText(sFile, String.Join(vbCrLf, lines) & vbCrLf)
                    End If
                End SyncLock
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Returns the chosen file, or "" when the dialog is cancelled.
        ''' </summary>
        Public Function FileBrowse(ByVal sTitle As String, ByVal sFilter As String) As String
            Using dlg As New OpenFileDialog
                dlg.Title = sTitle : dlg.Filter = sFilter
                If dlg.ShowDialog() = DialogResult.OK Then Return dlg.FileName
            End Using
            Return ""
        End Function

        ''' <summary>
        ''' Letters and digits, with the spaces, periods, dashes and underscores of file names.
        ''' </summary>
        Public Function IsAlphaNumeric(ByVal sText As String) As Boolean
            For Each c As Char In sText
                If Not Char.IsLetterOrDigit(c) And InStr(" ._-", c) = 0 Then Return False
            Next
            Return True
        End Function

        Public Sub MemCleanup()
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End Sub

        ''' <summary>
        ''' Opens the address or document with the user's default program: the registered one on
        ''' Windows, the one xdg-open starts elsewhere (given the path with '/').
        ''' </summary>
        Public Sub OpenBrowser(ByVal sUrl As String)
            If Environment.OSVersion.Platform = PlatformID.Unix Then
                Process.Start(New ProcessStartInfo("xdg-open", ChrW(34) & Replace(sUrl, "\", "/") & ChrW(34)) With {.UseShellExecute = False})
            Else
                Process.Start(sUrl)
            End If
        End Sub

        Public Sub PlayWave(ByVal sPath As String)
            Dim snd As New Media.SoundPlayer(sPath)
            snd.Play()
        End Sub

        ''' <summary>
        ''' Makes the tray menu item of the default window (Options cboDflt) the bold default item.
        ''' </summary>
        Public Sub SetDflt(ByVal sName As String)
            For Each mnu As MenuItem In myMain.ctmMain.MenuItems
                mnu.DefaultItem = (Replace(mnu.Text, "&", "") = sName)
            Next
        End Sub

        ''' <summary>
        ''' The tray icon's tooltip tells how many tasks are running.
        ''' </summary>
        Public Sub UpdateNIC()
            If myMain Is Nothing Then Exit Sub
            Dim iRun As Integer = dtTasks.Select("Status='Running'").Length
            myMain.nicMain.Text = IIf(iRun = 0, "TaskRunner", "TaskRunner - " & iRun & " task(s) running")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>
    ''' Encrypts the stored passwords with AES; the text is kept as Base64.
    ''' </summary>
    Public Class clsCryp : Implements IDisposable
        Private Shared ReadOnly bSalt As Byte() = Text.Encoding.ASCII.GetBytes("TRunner.db")

        Private Function MakeAes() As Aes
            Dim aesAlg As Aes = Aes.Create()
            Using kdf As New Rfc2898DeriveBytes("TaskRunner", bSalt, 1000)
                aesAlg.Key = kdf.GetBytes(32) : aesAlg.IV = kdf.GetBytes(16)
            End Using
            Return aesAlg
        End Function

        Public Function Encrypt(ByVal sText As String) As String
            If String.IsNullOrEmpty(sText) Then Return ""
            Using aesAlg As Aes = MakeAes(), enc As ICryptoTransform = aesAlg.CreateEncryptor()
                Dim b As Byte() = Text.Encoding.UTF8.GetBytes(sText)
                Return Convert.ToBase64String(enc.TransformFinalBlock(b, 0, b.Length))
            End Using
        End Function

        Public Function Decrypt(ByVal sText As String) As String
            If String.IsNullOrEmpty(sText) Then Return ""
            Using aesAlg As Aes = MakeAes(), dec As ICryptoTransform = aesAlg.CreateDecryptor()
                Dim b As Byte() = Convert.FromBase64String(sText)
                Return Text.Encoding.UTF8.GetString(dec.TransformFinalBlock(b, 0, b.Length))
            End Using
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>
    ''' The version of the data (tblVars TRVer) against this program's version.
    ''' </summary>
    Public Class clsVer : Implements IDisposable

        Private Function DataVer() As Version
            Dim db As New clsDB
            Dim sVer As Object = db.RunSQL("SELECT VarVal FROM tblVars WHERE VarNm='TRVer'", True)
            db.Dispose()
            If sVer Is Nothing Then Return Nothing
            Return New Version(CStr(sVer))
        End Function

        ''' <summary>
        ''' Thread entry: data written by an older version is marked as this version's.
        ''' </summary>
        Public Sub VerChk()
            Dim db As New clsDB, logs As New clsMisc
            Try
                Dim vData As Version = DataVer()
                Dim vProg As New Version(Application.ProductVersion)
                If vData Is Nothing Then
                    Dim cmd As New SQLiteCommand("INSERT INTO tblVars (VarNm, VarVal) VALUES ('TRVer', @v)")
                    cmd.Parameters.AddWithValue("@v", vProg.ToString)
                    db.RunCmd(cmd)
                ElseIf vData < vProg Then
                    Dim cmd As New SQLiteCommand("UPDATE tblVars SET VarVal=@v WHERE VarNm='TRVer'")
                    cmd.Parameters.AddWithValue("@v", vProg.ToString)
                    db.RunCmd(cmd)
                    logs.LogHndlr("TRErr.log", "TaskRunner data was updated from version " & vData.ToString & " to " & vProg.ToString & ".")
                End If
            Catch ex As Exception
                logs.LogHndlr("ErrTrace.log", ex.Message & vbCrLf & ex.StackTrace)
            End Try
            thrChk = Nothing
            db.Dispose() : logs.Dispose()
        End Sub

        ''' <summary>
        ''' Throws when the data belongs to a newer TaskRunner than this one.
        ''' </summary>
        Public Sub VerChk2()
            Dim vData As Version = DataVer()
            If vData IsNot Nothing AndAlso vData > New Version(Application.ProductVersion) Then
                Throw New Exception("Your TaskRunner data was saved by version " & vData.ToString & ", which is newer than this TaskRunner (" & Application.ProductVersion & "). Please install that version.")
            End If
        End Sub

        ''' <summary>
        ''' Runs VerChk on its own thread unless one is still running.
        ''' </summary>
        Public Sub AutoChk()
            If thrChk Is Nothing Then
                thrChk = New BGWThread(AddressOf VerChk)
                thrChk.Start()
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Partial Class clsDB

        ''' <summary>
        ''' The arguments are taken for callers that pass the program folder; the database is
        ''' sDPath\TRunner.db.
        ''' </summary>
        Public Sub New(Optional ByVal sName As String = "", Optional ByVal sPath As String = "")
        End Sub

        ''' <summary>
        ''' Runs sSQL on this thread's connection. bScalar gives the first value (Nothing when there
        ''' is no row or it is null); otherwise a DataTable of the rows, or Nothing when there is none.
        ''' </summary>
        Public Function RunSQL(ByVal sSQL As String, ByVal bScalar As Boolean) As Object
            Return RunCmd(New SQLiteCommand(sSQL), bScalar)
        End Function

        Public Function RunCmd(ByVal cmd As SQLiteCommand, Optional ByVal bScalar As Boolean = True) As Object
            DBOpen()
            Using cmd
                cmd.Connection = con(Thread.CurrentThread.GetHashCode)
                If bScalar Then
                    Dim o As Object = cmd.ExecuteScalar()
                    If o Is Nothing OrElse IsDBNull(o) Then Return Nothing
                    Return o
                End If
                Dim dt As New DataTable
                Using rdr As SQLiteDataReader = cmd.ExecuteReader()
                    dt.Load(rdr)
                End Using
                If dt.Rows.Count = 0 Then Return Nothing
                Return dt
            End Using
        End Function

        ''' <summary>
        ''' The Hashtable stored under sKey in tbl{sTbl}, or Nothing.
        ''' </summary>
        Public Function DeSer(ByVal sKey As String, ByVal sTbl As String) As Object
            Dim cmd As New SQLiteCommand("SELECT ObjDat FROM tbl" & sTbl & " WHERE LOWER(ObjNm)=LOWER(@k)")
            cmd.Parameters.AddWithValue("@k", sKey)
            Dim b As Object = RunCmd(cmd)
            If b Is Nothing Then Return Nothing
            Using ms As New MemoryStream(CType(b, Byte()))
                Return New BinaryFormatter().Deserialize(ms)
            End Using
        End Function

        Public Sub ReSer(ByVal ht As Hashtable, ByVal sKey As String, ByVal sTbl As String)
            Dim cmd As New SQLiteCommand("DELETE FROM tbl" & sTbl & " WHERE LOWER(ObjNm)=LOWER(@k)")
            cmd.Parameters.AddWithValue("@k", sKey)
            RunCmd(cmd)
            Using ms As New MemoryStream
                Call New BinaryFormatter().Serialize(ms, ht)
                cmd = New SQLiteCommand("INSERT INTO tbl" & sTbl & " (ObjNm, ObjDat) VALUES (@k, @d)")
                cmd.Parameters.AddWithValue("@k", sKey)
                cmd.Parameters.AddWithValue("@d", ms.ToArray())
                RunCmd(cmd)
            End Using
        End Sub

        ''' <summary>
        ''' Closes the connections of every thread.
        ''' </summary>
        Public Sub DBClose()
            SyncLock GetType(clsDB)
                For Each cn As SQLiteConnection In con.Values
                    cn.Close()
                Next
                con.Clear()
            End SyncLock
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            disposedValue = True
        End Sub
    End Class

    Partial Class clsSR

        ''' <summary>
        ''' Stores the form's control values under sName, the keys that Restore reads.
        ''' </summary>
        Public Sub Save(ByVal sName As String, ByVal fForm As Form)
            Dim db As New clsDB, cls As New clsCryp
            Dim ht As New Hashtable, arr As New ArrayList
            GetControls(fForm.Controls, arr)
            For Each wCtl As Object In arr
                If TypeOf (wCtl) Is TextBox Then
                    If Right(CStr(wCtl.Name), 4) = "Pass" Then
                        ht(wCtl.Name & ".Text") = cls.Encrypt(wCtl.Text)
                    Else
                        ht(wCtl.Name & ".Text") = wCtl.Text
                    End If
                ElseIf TypeOf (wCtl) Is CheckBox Or TypeOf (wCtl) Is RadioButton Then
                    ht(wCtl.Name & ".Checked") = wCtl.Checked
                ElseIf TypeOf (wCtl) Is DateTimePicker Then
                    ht(wCtl.Name & ".Value") = wCtl.Value
                ElseIf TypeOf (wCtl) Is NumericUpDown Then
                    ht(wCtl.Name & ".Text") = wCtl.Text
                ElseIf TypeOf (wCtl) Is ComboBox Then
                    ht(wCtl.Name & ".Items") = New ArrayList(CType(wCtl.Items, ICollection))
                    ht(wCtl.Name & ".Text") = wCtl.Text
                ElseIf TypeOf (wCtl) Is ListBox Then
                    ht(wCtl.Name & ".Items") = New ArrayList(CType(wCtl.Items, ICollection))
                ElseIf TypeOf (wCtl) Is ListView Then
                    If wCtl.Name <> "lvwSch" And wCtl.Name <> "lvwEml" And wCtl.Name <> "lvwBrws" Then
                        ht(wCtl.Name & ".Items") = New ArrayList(CType(wCtl.Items, ICollection))
                    End If
                    For Each col As ColumnHeader In wCtl.Columns
                        ht(wCtl.Name & "." & col.Text & ".Width") = col.Width
                    Next
                    If wCtl.ListViewItemSorter IsNot Nothing Then ht(wCtl.Name & ".ListViewItemSorter") = wCtl.ListViewItemSorter
                End If
            Next
            ht(fForm.Name & ".Top") = fForm.Top : ht(fForm.Name & ".Left") = fForm.Left
            ht(fForm.Name & ".Width") = fForm.Width : ht(fForm.Name & ".Height") = fForm.Height
            db.ReSer(ht, sName, "Objs")
            db.Dispose() : cls.Dispose()
        End Sub
    End Class

End Module
