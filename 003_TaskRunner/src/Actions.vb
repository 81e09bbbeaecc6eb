' Actions runs each kind of scheduled task. It can launch a file or program, back up, download or
' delete files on local disk, FTP or the web, watch processes or services and send email when
' their state changes, clean browser and desktop data, send an email, or ping a host. Every public
' entry point takes a Hashtable of task settings keyed by control-style names such as
' "bdType.Text". BDDRun first loads filters and rotates archives. It then collects candidate files
' into the shared fls and all lists through FilterCheck, SubFolders and FTPFolders, clears the
' destination, acts on each file and optionally zips the results through one shared stream.
' Per-file failures are appended to one error string and thrown together at the end, and the
' per-run instance fields mean BDDRun calls on one Actions object must not overlap.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports EnterpriseDT.Net.Ftp

Public Class Actions
    'INTERNET_CACHE_ENTRY_INFO Structure
    '==================================
    <StructLayout(LayoutKind.Explicit, Size:=80)> _
    Structure INTERNET_CACHE_ENTRY_INFOA
        ''' <summary>
        ''' Explicit 80-byte layout read from the buffer that FindFirstUrlCacheEntry and
        ''' FindNextUrlCacheEntry fill, via Marshal.PtrToStructure in IECleanup. Offsets step by
        ''' four bytes, and of all the fields IECleanup only reads lpszSourceUrlName.
        ''' </summary>
        <FieldOffset(0)> Public dwStructSize As Long
        <FieldOffset(4)> Public lpszSourceUrlName As IntPtr
        <FieldOffset(8)> Public lpszLocalFileName As IntPtr
        <FieldOffset(12)> Public CacheEntryType As Long
        <FieldOffset(16)> Public dwUseCount As Long
        <FieldOffset(20)> Public dwHitRate As Long
        <FieldOffset(24)> Public dwSizeLow As Long
        <FieldOffset(28)> Public dwSizeHigh As Long
        <FieldOffset(32)> Public LastModifiedTime As System.Runtime.InteropServices.ComTypes.FILETIME
        <FieldOffset(40)> Public ExpireTime As System.Runtime.InteropServices.ComTypes.FILETIME
        <FieldOffset(48)> Public LastAccessTime As System.Runtime.InteropServices.ComTypes.FILETIME
        <FieldOffset(56)> Public LastSyncTime As System.Runtime.InteropServices.ComTypes.FILETIME
        <FieldOffset(64)> Public lpHeaderInfo As IntPtr
        <FieldOffset(68)> Public dwHeaderInfoSize As Long
        <FieldOffset(72)> Public lpszFileExtension As IntPtr
        <FieldOffset(76)> Public dwReserved As Long
        ''' <summary>
        ''' Shares offset 76 with dwReserved, so the two names overlay the same bytes, as in a C
        ''' union.
        ''' </summary>
        <FieldOffset(76)> Public dwExemptDelta As Long
    End Structure

#Region "Global Variables"
    ''' <summary>
    ''' FTP client for the current BDDRun. ConnectFTP replaces it, FTPFolders and BuildFTP work
    ''' relative to its current remote directory, and BDDRun's Finally sets it back to Nothing.
    ''' </summary>
    Dim ftp As EnterpriseDT.Net.Ftp.FTPClient
    ''' <summary>
    ''' fls holds the source paths that passed FilterCheck and will be acted on. all holds every
    ''' source path seen, filtered or not, and is used to decide which destination files are
    ''' obsolete.
    ''' </summary>
    Dim fls, all As ArrayList
    ''' <summary>
    ''' Filter lists of {field, operator, value} arrays built by LoadFilter: include-OR,
    ''' include-AND, exclude-OR, exclude-AND. A list left Nothing means that kind of filter is not
    ''' applied.
    ''' </summary>
    Dim fIO, fIA, fEO, fEA As ArrayList
    ''' <summary>
    ''' Set at the start of each BDDRun. FilterCheck and ZipFiles read them, so they must hold the
    ''' current run's values before either is called.
    ''' </summary>
    Dim sDest, sType As String
    Dim bZip As Boolean
    ''' <summary>
    ''' Remote directories that BuildFTP has already ensured exist. BDDRun does not reset it, so
    ''' paths stay known for the life of this Actions instance.
    ''' </summary>
    Dim aBlt As New ArrayList
#End Region

    'declare api
    Private Declare Function SHEmptyRecycleBin Lib "shell32.dll" Alias "SHEmptyRecycleBinA" (ByVal hwnd As IntPtr, ByVal pszRootPath As String, ByVal dwFlags As Integer) As Integer
    ''' <summary>
    ''' Flags OR'ed together for SHEmptyRecycleBin in SysClean to suppress the confirmation dialog,
    ''' progress UI and sound.
    ''' </summary>
    Dim SHERB_NOCONFIRMATION As Long = &H1
    Dim SHERB_NOPROGRESSUI As Long = &H2
    Dim SHERB_NOSOUND As Long = &H4

    ''' <summary>
    ''' ANSI kernel delete used by IECleanup and IESubFolders. It reports failure through its return
    ''' value rather than an exception.
    ''' </summary>
    Private Declare Function DeleteFile Lib "kernel32" Alias "DeleteFileA" (ByVal lpFileName As String) As Long
    ''' <summary>
    ''' Cache-group enumeration and deletion, used only by the "Temp" branch of IECleanup.
    ''' </summary>
    Private Declare Function FindFirstUrlCacheGroup Lib "wininet.dll" (ByVal dwFlags As Int32, ByVal dwFilter As Int32, ByRef lpSearchCondition As Int32, ByVal dwSearchCondition As Int32, ByRef lpGroupId As Date, ByRef lpReserved As Int32) As Int32
    Private Declare Function FindNextUrlCacheGroup Lib "wininet.dll" (ByVal hFind As Int32, ByRef lpGroupId As Date, ByRef lpReserved As Int32) As Int32
    Private Declare Function DeleteUrlCacheGroup Lib "wininet.dll" (ByVal sGroupID As Date, ByVal dwFlags As Int32, ByRef lpReserved As Int32) As Int32
    Private Declare Function FindCloseUrlCache Lib "wininet.dll" (ByVal hEnumHandle As IntPtr) As Boolean
    Private Const ChunkSize As Integer = 1
    ''' <summary>
    ''' Assigned to the reserved argument passed to FindNextUrlCacheGroup in IECleanup.
    ''' </summary>
    Private Const BUFFERSIZE As Integer = 2048
    Private Const CACHGROUP_SEARCH_ALL As Int32 = &H0
    Private Const ERROR_FILE_NOT_FOUND As Int32 = 2
    Private Const ERROR_NO_MORE_FILES As Int32 = 18
    Private Const CACHEGROUP_FLAG_FLUSHURL_ONDELETE As Int32 = 2
    Private Const ERROR_NO_MORE_ITEMS As Int32 = 259

    ''' <summary>
    ''' SetLastError is True so that Marshal.GetLastWin32Error in IECleanup reads the error from
    ''' these cache-entry calls.
    ''' </summary>
    <DllImport("wininet.dll", EntryPoint:="FindFirstUrlCacheEntryA", CharSet:=CharSet.Auto, SetLastError:=True, CallingConvention:=CallingConvention.StdCall)> _
    Private Shared Function FindFirstUrlCacheEntry(<MarshalAs(UnmanagedType.LPStr)> ByVal lpszUrlSearchPattern As String, ByVal lpFirstCacheEntryInfo As IntPtr, ByRef lpdwFirstCacheEntryInfoBufferSize As Int32) As IntPtr
    End Function

    <DllImport("wininet.dll", EntryPoint:="FindNextUrlCacheEntryA", CharSet:=CharSet.Auto, SetLastError:=True, CallingConvention:=CallingConvention.StdCall)> _
    Private Shared Function FindNextUrlCacheEntry(ByVal hFind As IntPtr, ByVal lpNextCacheEntryInfo As IntPtr, ByRef lpdwNextCacheEntryInfoBufferSize As Int32) As Boolean
    End Function

    <DllImport("wininet.dll", EntryPoint:="DeleteUrlCacheEntryA", CharSet:=CharSet.Auto, SetLastError:=True, CallingConvention:=CallingConvention.StdCall)> _
    Private Shared Function DeleteUrlCacheEntry(ByVal lpszUrlName As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Starts the task's file and returns its Process, or Nothing when no matching process is
    ''' found. Executables start directly with arguments. Other files and web tasks are opened by
    ''' the executable registered for their extension, and the returned process gets the chosen
    ''' priority.
    ''' </summary>
    Public Function RunFile(ByVal act As Hashtable) As Process
        Dim pName, sExt As String
        Dim i As Integer
        Dim TRProcess, gProc As Process
        Dim pStart As ProcessStartInfo

        ' Only this branch passes roArg as arguments. The handler path below builds its own
        ' command line from the registry command and the quoted file.
        If act("roMeth.Text") = "Run Executable" And Not act("roWeb.Checked") Then
            pStart = New ProcessStartInfo(act("roFile.Text"))
            pStart.Arguments = act("roArg.Text")

            If act("chkHide.Checked") = True Then
                pStart.WindowStyle = ProcessWindowStyle.Hidden
            Else
                pStart.WindowStyle = ProcessWindowStyle.Normal
            End If

            ' With UseShellExecute left at its default, WindowStyle Hidden is honoured for the
            ' started program.
            TRProcess = Process.Start(pStart)
        Else
            ' Web tasks are resolved through the handler registered for .html, so the URL in
            ' roFile opens in that program.
            If act("roWeb.Checked") = True Then
                sExt = ".html"
            Else
                sExt = LCase(Path.GetExtension(act("roFile.Text")))
            End If
            With Registry.ClassesRoot
                ' Two-step lookup under HKEY_CLASSES_ROOT. The extension key's default value names
                ' a class, and that class's shell\open\command default value is the command line.
                ' An unregistered extension makes OpenSubKey return Nothing and the call throws.
                pName = .OpenSubKey(.OpenSubKey(sExt).GetValue("") & "\shell\open\command").GetValue("")
            End With
            ' Keeps the command up to and including ".exe", found case-insensitively, then strips
            ' quotes and adds a space. For example, "C:\P\app.exe" "%1" becomes C:\P\app.exe
            ' followed by a space.
            pName = Replace(Left(pName, InStr(LCase(pName), ".exe") + 3), ChrW(34), "") & " "
            If act("chkHide.Checked") = True Then
                ' The file path is wrapped in quotes so paths with spaces reach the handler as one
                ' argument.
                i = Shell(pName & ChrW(34) & act("roFile.Text") & ChrW(34), AppWinStyle.Hide)
            Else
                i = Shell(pName & ChrW(34) & act("roFile.Text") & ChrW(34), AppWinStyle.NormalFocus)
            End If
            ' Shell returns the new process ID, and this loop maps it back to a Process object. A
            ' handler that has already exited, e.g. after handing the file to a running instance,
            ' leaves TRProcess Nothing.
            For Each gProc In Process.GetProcesses
                If gProc.Id = i Then
                    TRProcess = Process.GetProcessById(gProc.Id)
                    Exit For
                End If
            Next
        End If

        ' An empty first branch skips priority when no process was found. The combo text maps Low
        ' to BelowNormal, Normal to Normal and High to High, and any other text leaves the
        ' priority unchanged.
        If TRProcess Is Nothing Then
        ElseIf act("cboPri.Text") = "Low" Then
            TRProcess.PriorityClass = ProcessPriorityClass.BelowNormal
        ElseIf act("cboPri.Text") = "Normal" Then
            TRProcess.PriorityClass = ProcessPriorityClass.Normal
        ElseIf act("cboPri.Text") = "High" Then
            TRProcess.PriorityClass = ProcessPriorityClass.High
        End If

        ' The return value is assigned before TRProcess is cleared below, so the caller still
        ' receives the Process object.
        RunFile = TRProcess
        act = Nothing
        sExt = Nothing
        pName = Nothing
        i = Nothing
        pStart = Nothing
        TRProcess = Nothing
        ' gProc is the last process visited by the lookup loop. Disposing it releases that
        ' wrapper, not the process itself.
        If Not (gProc Is Nothing) Then
            gProc.Dispose()
        End If
    End Function

    ''' <summary>
    ''' Runs one backup, download or delete task. Filters and archives are prepared first, then
    ''' sources are expanded into fls/all, the destination is cleared when bdClr is set, and each
    ''' file is handled by type, optionally through a zip. Per-item errors accumulate in sErr and
    ''' are thrown as one exception from Finally.
    ''' </summary>
    Public Sub BDDRun(ByVal hTsk As Hashtable)
        Dim sErr, sFTP, sUser, sPass As String
        Dim al As ArrayList
        Dim utils As New clsDB
        Dim misc As New clsMisc
        Dim c As New clsCryp
        Dim DirInfo As DirectoryInfo
        Dim ftpEntry As FTPFile
        Dim oHash As Hashtable
        Dim FTPTemp As String
        Dim sDataFldr, sZip As String
        Dim myWC As System.Net.WebClient
        Dim strmFrom As Stream
        Dim strmTo As FileStream
        Dim strmZipOut As ICSharpCode.SharpZipLib.Zip.ZipOutputStream

        Try
            ' A task with no sources does nothing, including no FTP connection and no status
            ' updates.
            If hTsk("bdSrc.Items").Count <> 0 Then
                Dim filpth As String
                Dim tskNm As String = hTsk("txtName.Text")

                ' sType is one of the combo strings tested below, such as "Local Backup", "FTP
                ' Backup", "FTP Download", "Web Download", "Local Delete" or "FTP Delete". Suffix
                ' and prefix tests group them.
                sType = hTsk("bdType.Text")
                If sType.EndsWith("Backup") Then
                    ' Backups use "/" for FTP and "\" locally. For example, bdDest "D:\Bak" and
                    ' task "Daily" give "D:\Bak\Daily(Backup)". Delete types leave sDest unset.
                    sDest = hTsk("bdDest.Text") & IIf(sType = "FTP Backup", "/", "\") & tskNm & "(Backup)"
                ElseIf sType.EndsWith("Download") Then
                    sDest = hTsk("bdDest.Text") & "\" & tskNm & "(Download)"
                End If
                bZip = hTsk("bdZip.Checked")
                ' Each filter line goes to one of four lists, chosen by its Include or Exclude
                ' prefix and by whether the condition begins with AND.
                If hTsk("bdFltr.Checked") = True Then
                    fIO = New ArrayList
                    fIA = New ArrayList
                    fEO = New ArrayList
                    fEA = New ArrayList
                    For i As Integer = 0 To hTsk("bdFltrs.Items").Count - 1
                        Dim sFLt As String
                        sFLt = hTsk("bdFltrs.Items").Item(i)

                        ' "Include " and "Exclude " are both eight characters, so Mid from
                        ' position 9 is the condition text that follows.
                        If Left(sFLt, 7) = "Include" Then
                            If Trim(Mid(sFLt, 9)).StartsWith("AND") Then
                                LoadFilter(sFLt, fIA)
                            Else
                                LoadFilter(sFLt, fIO)
                            End If
                        ElseIf Left(sFLt, 7) = "Exclude" Then
                            If Trim(Mid(sFLt, 9)).StartsWith("AND") Then
                                LoadFilter(sFLt, fEA)
                            Else
                                LoadFilter(sFLt, fEO)
                            End If
                        End If
                    Next
                    ' Lists that ended up empty become Nothing so FilterCheck skips them. An empty
                    ' include-OR list would otherwise reject every file.
                    If fIO.Count = 0 Then
                        fIO = Nothing
                    End If
                    If fIA.Count = 0 Then
                        fIA = Nothing
                    End If
                    If fEO.Count = 0 Then
                        fEO = Nothing
                    End If
                    If fEA.Count = 0 Then
                        fEA = Nothing
                    End If
                End If

                ' Only FTP types connect. oHash holds saved options, supplying shared credentials
                ' and the list of extensions uploaded in ASCII mode.
                If sType.StartsWith("FTP") Then
                    oHash = utils.DeSer("Options", "Objs")
                    UpdtStatus("Connecting to FTP Server...", tskNm)
                    ' For FTP, bdAuth checked means use the globally saved server and login
                    ' instead of the task's own. Both passwords are stored encrypted and passed
                    ' through c.Decrypt.
                    If hTsk("bdAuth.Checked") Then
                        sFTP = oHash("txtFTP.Text")
                        sUser = oHash("txtFUser.Text")
                        sPass = c.Decrypt(oHash("txtFPass.Text"))
                    Else
                        sFTP = hTsk("bdAddr.Text")
                        sUser = hTsk("bdUser.Text")
                        sPass = c.Decrypt(hTsk("bdPass.Text"))
                    End If

                    ' Exit Try jumps to Finally, which throws this message because sErr is now
                    ' non-empty.
                    If sFTP = "" Or sUser = "" Then
                        sErr = "FTP Login Failed. Incomplete credentials."
                        Exit Try
                    End If

                    FTPTemp = Replace(sFTP, "ftp://", "")
                    FTPTemp = FTPTemp.TrimEnd("/")

                    ConnectFTP(FTPTemp, sUser, sPass, hTsk("bdPasv.Checked"))

                    ' Default ASCII-mode extensions, used only when no saved options exist.
                    ' Otherwise the saved lstASCII list is used.
                    If oHash Is Nothing Then
                        al = New ArrayList(New String() {".asp", ".bat", ".c", ".cf", ".cfm", _
                        ".cgi", ".conf", ".cpp", ".css", ".dhtml", ".diz", ".h", ".hpp", _
                        ".htm", ".html", ".inc", ".js", ".mak", ".nfo", ".ps", ".pas", _
                        ".patch", ".php", ".phtml", ".pinerc", ".pl", ".qmail", ".rtf", _
                        ".sh", ".shtml", ".sql", ".svg", ".tcl", ".tpl", ".vbs", ".xml"})
                    Else
                        al = New ArrayList
                        al.AddRange(oHash("lstASCII.Items"))
                    End If
                End If

                ' Archive rotation for local destinations. The first loop prunes surplus ArchiveN
                ' folders, and the second shifts contents down one slot per step.
                If sType = "Local Backup" Or sType.EndsWith("Download") Then
                    If Directory.Exists(sDest) = False Then
                        Directory.CreateDirectory(sDest)
                    End If

                    For i As Integer = 1 To 9
                        Try
                            filpth = hTsk("bdDest.Text") & "\" & tskNm & "(Archive" & i & ")"
                            ' Threshold is 0 when archiving is off and bdTArc otherwise. With
                            ' bdTArc = 3, Archive4 through Archive9 are deleted. With archiving
                            ' off, Archive1 through Archive9 are all deleted.
                            If i > IIf(Not hTsk("bdArc.Checked"), 0, hTsk("bdTArc.Text")) Then
                                If Directory.Exists(filpth) Then
                                    Directory.Delete(filpth, True)
                                End If
                            End If
                        Catch ex As Exception
                            misc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                            sErr &= "Could not delete: " & filpth & ". Details: " & ex.Message & vbNewLine
                        End Try
                    Next

                    If hTsk("bdArc.Checked") = True Then
                        ' Runs from the highest slot down so each archive is refreshed before its
                        ' source is. With 3 slots: Archive2→Archive3, then Archive1→Archive2, then
                        ' the current destination→Archive1.
                        For i As Integer = hTsk("bdTArc.Text") To 1 Step -1
                            Dim prevDir, currDir As String
                            If i > 1 Then
                                prevDir = hTsk("bdDest.Text") & "\" & tskNm & "(Archive" & (i - 1) & ")"
                            Else
                                prevDir = sDest
                            End If
                            currDir = hTsk("bdDest.Text") & "\" & tskNm & "(Archive" & i & ")"
                            UpdtStatus("Deleting obsolete archives...", tskNm)
                            ' With bdClr, files in currDir with no same-named file in prevDir are
                            ' removed first, and LocalObs does the same in subfolders. currDir
                            ' then mirrors prevDir rather than accumulating.
                            If hTsk("bdClr.Checked") Then
                                If Directory.Exists(currDir) Then
                                    For Each f As String In Directory.GetFiles(currDir)
                                        Try
                                            If File.Exists(Replace(f, currDir, prevDir)) = False Then
                                                If bRB = True Then
                                                    Recycle(f)
                                                Else
                                                    File.Delete(f)
                                                End If
                                            End If
                                        Catch ex As Exception
                                            misc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                                            sErr &= "Could not delete: " & f & ". Details: " & ex.Message & vbNewLine
                                        End Try
                                    Next
                                    sErr &= LocalObs(currDir, currDir, prevDir, True)
                                End If
                            End If
                            UpdtStatus("Archiving previous " & IIf(sType.EndsWith("Backup"), "backups...", "downloads..."), tskNm)
                            If Directory.Exists(currDir) = False Then
                                Directory.CreateDirectory(currDir)
                            End If

                            ' Top-level files are copied only if missing or older in currDir.
                            ' ArcFiles applies the same rule to subfolders.
                            If Directory.Exists(prevDir) Then
                                For Each f As String In Directory.GetFiles(prevDir)
                                    Try
                                        If File.Exists(Replace(f, prevDir, currDir)) = False Then
                                            File.Copy(f, Replace(f, prevDir, currDir), True)
                                        Else
                                            If File.GetLastWriteTime(f) > File.GetLastWriteTime(Replace(f, prevDir, currDir)) Then
                                                File.Copy(f, Replace(f, prevDir, currDir), True)
                                            End If
                                        End If
                                    Catch ex As Exception
                                        misc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                                        sErr &= "Could not archive: " & f & ". Details: " & ex.Message & vbNewLine
                                    End Try
                                Next
                                sErr &= ArcFiles(prevDir, prevDir, currDir)
                            End If
                        Next
                    End If
                End If

                UpdtStatus("Processing files...", tskNm)
                ' Both lists are rebuilt each run, so obsolete-file checks only compare against
                ' this run's sources.
                fls = New ArrayList
                all = New ArrayList

                For i As Integer = 0 To hTsk("bdSrc.Items").count - 1
                    Try
                        ' SubItems(1) is the source kind. "File" is one path, and any other value
                        ' is treated as a folder whose top-level files are listed, with "Full"
                        ' also adding subfolders below.
                        If hTsk("bdSrc.Items").Item(i).SubItems(1).Text = "File" Then
                            If sType = "FTP Delete" Or sType = "FTP Download" Then
                                ' For remote sources, the server's modification time as yyyyMMdd
                                ' is passed as fMod. Both modified-date and created-date filters
                                ' then compare against that value.
                                If FilterCheck(hTsk("bdSrc.Items").Item(i).Text, _
                                    Format(ftp.ModTime(hTsk("bdSrc.Items").Item(i).Text), "yyyyMMdd")) Then
                                    fls.Add(hTsk("bdSrc.Items").Item(i).Text)
                                End If
                            Else
                                If FilterCheck(hTsk("bdSrc.Items").Item(i).Text) Then
                                    fls.Add(hTsk("bdSrc.Items").Item(i).Text)
                                End If
                            End If
                            all.Add(hTsk("bdSrc.Items").Item(i).Text)
                        ElseIf sType = "FTP Delete" Or sType = "FTP Download" Then
                            Try
                                ' The folder is created if listing it returns nothing or throws. A
                                ' creation error containing "exists" is ignored, and any other
                                ' error aborts this source item.
                                If ftp.Dir(hTsk("bdSrc.Items").Item(i).Text).Length = 0 Then
                                    ftp.MkDir(hTsk("bdSrc.Items").Item(i).Text)
                                End If
                            Catch ex1 As Exception
                                Try
                                    ftp.MkDir(hTsk("bdSrc.Items").Item(i).Text)
                                Catch ex2 As Exception
                                    If LCase(ex2.Message) Like "*exists*" = False Then
                                        Throw New Exception(ex2.Message)
                                    End If
                                End Try
                            End Try
                            ftp.ChDir(hTsk("bdSrc.Items").Item(i).Text)
                            ' Only plain files are taken. Their paths are stored as folder/name so
                            ' later FTP operations can use them from the root.
                            For Each ftpEntry In ftp.DirDetails(".")
                                If ftpEntry.Dir = False Then
                                    If FilterCheck(ftpEntry.Name, Format(ftp.ModTime(ftpEntry.Name), "yyyyMMdd")) Then
                                        fls.Add(hTsk("bdSrc.Items").Item(i).Text & "/" & ftpEntry.Name)
                                    End If
                                    all.Add(hTsk("bdSrc.Items").Item(i).Text & "/" & ftpEntry.Name)
                                End If
                            Next
                            ' Climbs back one level per path segment. For example, "pub/logs"
                            ' gives two CdUp calls, returning to the directory the walk started
                            ' from.
                            For j As Integer = 1 To Split(hTsk("bdSrc.Items").Item(i).Text, "/").Length
                                ftp.CdUp()
                            Next
                        ElseIf sType = "Local Delete" Then
                            ' A missing local folder is skipped for Local Delete instead of
                            ' raising an error.
                            If Directory.Exists(hTsk("bdSrc.Items").Item(i).Text) Then
                                For Each fIter As String In Directory.GetFiles(hTsk("bdSrc.Items").Item(i).Text)
                                    If FilterCheck(fIter) Then
                                        fls.Add(fIter)
                                    End If
                                    all.Add(fIter)
                                Next
                            End If
                        Else
                            ' For backups and web downloads the folder must exist. GetFiles throws
                            ' otherwise, and the error is recorded for this item.
                            For Each fIter As String In Directory.GetFiles(hTsk("bdSrc.Items").Item(i).Text)
                                If FilterCheck(fIter) Then
                                    fls.Add(fIter)
                                End If
                                all.Add(fIter)
                            Next
                        End If

                        ' "Full" sources add every subfolder recursively. For FTP this happens
                        ' inside the source folder, and FTPFolders relies on that current
                        ' directory.
                        If hTsk("bdSrc.Items").Item(i).SubItems(1).Text = "Full" Then
                            If sType = "FTP Delete" Or sType = "FTP Download" Then
                                Try
                                    If ftp.Dir(hTsk("bdSrc.Items").Item(i).Text).Length = 0 Then
                                        ftp.MkDir(hTsk("bdSrc.Items").Item(i).Text)
                                    End If
                                Catch ex1 As Exception
                                    Try
                                        ftp.MkDir(hTsk("bdSrc.Items").Item(i).Text)
                                    Catch ex2 As Exception
                                        If LCase(ex2.Message) Like "*exists*" = False Then
                                            Throw New Exception(ex2.Message)
                                        End If
                                    End Try
                                End Try
                                ftp.ChDir(hTsk("bdSrc.Items").Item(i).Text)
                                FTPFolders(hTsk("bdSrc.Items").Item(i).Text)
                                For j As Integer = 1 To Split(hTsk("bdSrc.Items").Item(i).Text, "/").Length
                                    ftp.CdUp()
                                Next
                            Else
                                If Directory.Exists(hTsk("bdSrc.Items").Item(i).Text) Then
                                    SubFolders(hTsk("bdSrc.Items").Item(i).Text)
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        misc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                        sErr &= "Error occured while handling: " & hTsk("bdSrc.Items").Item(i).Text & ". Details: " & ex.Message & vbNewLine
                    End Try
                Next
                If hTsk("bdClr.Checked") = True Then
                    ' Downloads and zipped local backups hold only this run's output, so the
                    ' destination is emptied completely: top-level files first, then ClearFldrs
                    ' for subfolders.
                    If sType.EndsWith("Download") Or (sType = "Local Backup" And bZip = True) Then
                        UpdtStatus("Emptying destination folder...", tskNm)
                        For Each f As String In Directory.GetFiles(sDest)
                            Try
                                If bRB = True Then
                                    Recycle(f)
                                Else
                                    File.Delete(f)
                                End If
                            Catch ex As Exception
                                misc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                                sErr &= "Could not delete: " & f & ". Details: " & ex.Message & vbNewLine
                            End Try
                        Next
                        sErr &= ClearFldrs(sDest)
                    ElseIf sType = "FTP Backup" Then
                        Try
                            UpdtStatus("Emptying destination folder...", tskNm)
                            Try
                                If ftp.Dir(sDest.Replace("\", "/")).Length = 0 Then
                                    ftp.MkDir(sDest.Replace("\", "/"))
                                End If
                            Catch ex1 As Exception
                                Try
                                    ftp.MkDir(sDest.Replace("\", "/"))
                                Catch ex2 As Exception
                                    If LCase(ex2.Message) Like "*exists*" = False Then
                                        Throw New Exception(ex2.Message)
                                    End If
                                End Try
                            End Try
                            ftp.ChDir(sDest.Replace("\", "/"))
                            For Each ftpEntry In ftp.DirDetails(".")
                                Try
                                    If ftpEntry.Dir = False Then
                                        ftp.Delete(ftpEntry.Name)
                                    End If
                                Catch ex As Exception
                                    misc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                                    sErr &= "Could not delete: " & ftpEntry.Name & ". Details: " & ex.Message & vbNewLine
                                End Try
                            Next
                            ClearFTP(ftp, sDest.Replace("\", "/"))
                            For j As Integer = 1 To Split(sDest.Replace("\", "/"), "/").Length
                                ftp.CdUp()
                            Next
                        Catch ex As Exception
                            misc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                            sErr &= "Could not delete FTP destination folder. Details: " & ex.Message & vbNewLine
                        End Try
                    ElseIf sType = "Local Backup" Then
                        UpdtStatus("Deleting obsolete files...", tskNm)
                        For Each f As String In Directory.GetFiles(sDest)
                            Try
                                If bRB = True Then
                                    Recycle(f)
                                Else
                                    File.Delete(f)
                                End If
                            Catch ex As Exception
                                misc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                                sErr &= "Could not delete: " & f & ". Details: " & ex.Message & vbNewLine
                            End Try
                        Next
                        For Each subDir As String In Directory.GetDirectories(sDest)
                            DirInfo = New DirectoryInfo(subDir)
                            Dim src, dst As String
                            ' Folders like "C-Drive" map back to drive paths. For example,
                            ' ...\Daily(Backup)\C-Drive\x.txt becomes C:\x.txt, which is looked up
                            ' in all.
                            If Right(DirInfo.Name, 6) = "-Drive" Then
                                src = sDest & "\" & DirInfo.Name & "\"
                                dst = Left(DirInfo.Name, 1) & ":\"
                                For Each f As String In Directory.GetFiles(subDir)
                                    Try
                                        If all.Contains(Replace(f, src, dst)) = False Then
                                            If bRB = True Then
                                                Recycle(f)
                                            Else
                                                File.Delete(f)
                                            End If
                                        End If
                                    Catch ex As Exception
                                        misc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                                        sErr &= "Could not delete: " & f & ". Details: " & ex.Message & vbNewLine
                                    End Try
                                Next
                                sErr &= LocalObs(DirInfo.FullName, src, dst)
                            Else
                                ' Any other folder is treated as a network share name. "srv" maps
                                ' back to "\\srv\".
                                src = sDest & "\" & DirInfo.Name & "\"
                                dst = "\\" & DirInfo.Name & "\"
                                For Each f As String In Directory.GetFiles(subDir)
                                    Try
                                        If all.Contains(Replace(f, src, dst)) = False Then
                                            If bRB = True Then
                                                Recycle(f)
                                            Else
                                                File.Delete(f)
                                            End If
                                        End If
                                    Catch ex As Exception
                                        misc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                                        sErr &= "Could not delete: " & f & ". Details: " & ex.Message & vbNewLine
                                    End Try
                                Next
                                sErr &= LocalObs(DirInfo.FullName, src, dst)
                            End If
                        Next
                    End If
                End If
                ' Zips are built in a temporary folder under the application-data path, then
                ' copied or uploaded after the file loop. Downloads are saved there too before
                ' zipping.
                If bZip = True Then
                    UpdtStatus("Creating zip file...", tskNm)
                    Dim sPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                    sDataFldr = sPath.TrimEnd("\") & "\TaskRunner\TRTemp\" & tskNm & IIf(sType.EndsWith("Backup"), "(Backup)", "(Download)")
                    If Directory.Exists(sDataFldr) = False Then
                        Directory.CreateDirectory(sDataFldr)
                    End If
                    ' The name is task(Backup).zip or task(Download).zip. bdStmp inserts "-" plus
                    ' the current time as yyyy-MM-dd HH.mm before the closing parenthesis, and an
                    ' existing file of that name is replaced.
                    sZip = sDataFldr & "\" & tskNm & IIf(sType.EndsWith("Backup"), "(Backup", "(Download") & IIf(hTsk("bdStmp.Checked") = True, "-" & Format(Now(), "yyyy-MM-dd HH.mm"), "") & ").zip"
                    If File.Exists(sZip) Then
                        File.Delete(sZip)
                    End If
                    strmZipOut = New ICSharpCode.SharpZipLib.Zip.ZipOutputStream(File.Create(sZip))
                    ' bdZLvl text is converted implicitly to the compression level.
                    strmZipOut.SetLevel(hTsk("bdZLvl.Text"))
                End If

                ' sDisp is the progress prefix. Delete types post one fixed status instead and
                ' never use sDisp.
                Dim sDisp As String
                If bZip Then
                    sDisp = "Zipping files ("
                ElseIf sType = "Local Backup" Then
                    sDisp = "Copying files ("
                ElseIf sType = "FTP Backup" Then
                    sDisp = "Uploading files ("
                ElseIf sType.EndsWith("Download") Then
                    sDisp = "Downloading files ("
                ElseIf sType.EndsWith("Delete") Then
                    UpdtStatus("Deleting files...", tskNm)
                End If

                ' Progress reads as "(n of total)", with n counted from 1.
                Dim sPost As String = " of " & fls.Count & ")..."
                For i As Integer = 0 To fls.Count - 1
                    filpth = fls(i)
                    If sType = "Web Download" Then
                        Try
                            Dim destpath As String

                            UpdtStatus(sDisp & i + 1 & sPost, tskNm)

                            If bZip = True Then
                                destpath = sDataFldr
                            Else
                                destpath = sDest
                            End If

                            If InStr(filpth, "\") <> 0 And InStrRev(filpth, "\") <> 0 And InStrRev(filpth, "\") > InStr(filpth, "\") Then
                                Dim sdrv As String = Left(filpth, InStr(filpth, "\") - 1)
                                Dim sfnm As String = Mid(filpth, InStrRev(filpth, "\") + 1)
                                Dim sever As String = Mid(filpth, InStr(filpth, "\") + 1, InStrRev(filpth, "\") - InStr(filpth, "\") - 1)
                                filpth = sdrv & Format(Now(), sever) & sfnm
                            End If

                            myWC = New System.Net.WebClient
                            ' For web downloads, bdAuth means send the task's own user and
                            ' decrypted password. Otherwise the process's default credentials are
                            ' used.
                            myWC.UseDefaultCredentials = True
                            If hTsk("bdAuth.Checked") = True Then
                                myWC.Credentials = New System.Net.NetworkCredential(hTsk("bdUser.Text"), c.Decrypt(hTsk("bdPass.Text")))
                            End If
                            strmFrom = myWC.OpenRead(filpth)
                            strmTo = File.Create(destpath & "\" & Path.GetFileName(filpth))
                            ' Copies in 1024-byte reads until Read returns 0, writing only the
                            ' bytes actually read.
                            Dim bBuffer As Byte() = New Byte(1023) {}
                            Dim iBytesRead As Integer
                            Do
                                iBytesRead = strmFrom.Read(bBuffer, 0, 1024)
                                If iBytesRead <= 0 Then
                                    Exit Do
                                End If
                                strmTo.Write(bBuffer, 0, iBytesRead)
                            Loop
                            strmTo.Close()
                            strmFrom.Close()
                            If bZip = True Then
                                ZipFiles(destpath & "\" & Path.GetFileName(filpth), strmZipOut, sErr)
                            End If
                        Catch ex As Exception
                            misc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                            sErr &= "Could not download: " & filpth & ". Details: " & ex.Message & vbNewLine
                            If Not (strmTo Is Nothing) Then strmTo.Close()
                            If Not (strmFrom Is Nothing) Then strmFrom.Close()
                        End Try
                    ElseIf sType = "FTP Download" Then
                        Try
                            Dim destpath As String
                            UpdtStatus(sDisp & i + 1 & sPost, tskNm)
                            If bZip = True Then
                                destpath = sDataFldr
                            Else
                                destpath = sDest
                            End If
                            ' The remote path "pub/a/b.txt" is saved as destpath\pub\a\b.txt, and
                            ' the parent folder is created first.
                            Dim ftpFl As String = Replace(filpth, "/", "\")
                            If Not Directory.Exists(destpath & "\" & Path.GetDirectoryName(ftpFl)) Then
                                Directory.CreateDirectory(destpath & "\" & Path.GetDirectoryName(ftpFl))
                            End If
                            ftp.Get(destpath & "\" & ftpFl, filpth)
                            If bZip = True Then
                                ' The relative remote path is used as the zip entry name so folder
                                ' structure is kept inside the zip.
                                ZipFiles(destpath & "\" & ftpFl, strmZipOut, sErr, ftpFl)
                            End If
                        Catch ex As Exception
                            misc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                            sErr &= "Could not download: " & filpth & ". Details: " & ex.Message & vbNewLine
                        End Try
                    ElseIf bZip = True Then
                        UpdtStatus(sDisp & i + 1 & sPost, tskNm)
                        ZipFiles(filpth, strmZipOut, sErr)
                    ElseIf sType = "Local Backup" Then
                        Try
                            UpdtStatus(sDisp & i + 1 & sPost, tskNm)
                            Dim locpath As String
                            ' Mirrors the source under sDest. "C:\d\f.txt" becomes
                            ' "C-Drive\d\f.txt", and "\\srv\sh\f.txt" becomes "srv\sh\f.txt". The
                            ' obsolete-file pass reverses this mapping.
                            If Left(filpth, 2) = "\\" Then
                                locpath = Mid(filpth, 3)
                            Else
                                locpath = Replace(filpth, ":\", "-Drive\")
                            End If
                            If Not Directory.Exists(sDest & "\" & Path.GetDirectoryName(locpath)) Then
                                Directory.CreateDirectory(sDest & "\" & Path.GetDirectoryName(locpath))
                            End If
                            ' Overwrite is safe here because FilterCheck already skipped files
                            ' whose backup copy is as new as the source.
                            File.Copy(filpth, sDest & "\" & locpath, True)
                        Catch ex As Exception
                            misc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                            sErr &= "Could not backup: " & filpth & ". Details: " & ex.Message & vbNewLine
                        End Try
                    ElseIf sType = "FTP Backup" Then
                        Try
                            UpdtStatus(sDisp & i + 1 & sPost, tskNm)
                            Dim ftpFl As String
                            If Left(filpth, 2) = "\\" Then
                                ftpFl = Mid(filpth, 3)
                            Else
                                ftpFl = Replace(filpth, ":\", "-Drive\")
                            End If
                            ' Uses the same mapping as local backup with "/" separators, placed
                            ' under sDest unless the destination is the root "/".
                            ftpFl = Replace(ftpFl, "\", "/")
                            ftpFl = IIf(sDest = "/", ftpFl, sDest & "/" & ftpFl)
                            Dim retries As Integer = 0
                            ' Every parent folder of the target must exist before Put, and
                            ' BuildFTP creates any that are missing.
                            sErr &= BuildFTP(ftpFl)
                            Do
                                Try
                                    ' Extensions in al are sent in ASCII mode and everything else
                                    ' in binary. The mode is changed only when it differs from the
                                    ' current one.
                                    If al.Contains(LCase(Path.GetExtension(filpth))) And ftp.TransferType <> FTPTransferType.ASCII Then
                                        ftp.TransferType = FTPTransferType.ASCII
                                    ElseIf Not al.Contains(LCase(Path.GetExtension(filpth))) And ftp.TransferType <> FTPTransferType.BINARY Then
                                        ftp.TransferType = FTPTransferType.BINARY
                                    End If
                                    ftp.Put(filpth, ftpFl)
                                    Exit Do
                                Catch ex As Exception
                                    misc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                                    ' After a failure the client quits, reconnects and logs in
                                    ' again. Three retries means four attempts in all, and the
                                    ' fourth failure is recorded and the file skipped.
                                    If retries < 3 Then
                                        ftp.Quit()
                                        If Not ftp.Connected Then
                                            ftp.Connect()
                                        End If
                                        ftp.Login(sUser, sPass)
                                        retries += 1
                                    Else
                                        sErr &= "Could not upload: " & filpth & ". Details: " & ex.Message & vbNewLine
                                        Exit Do
                                    End If
                                End Try
                            Loop
                            retries = 0
                        Catch ex As Exception
                            misc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                            sErr &= "Could not upload: " & filpth & ". Details: " & ex.Message & vbNewLine
                        End Try
                    ElseIf sType = "Local Delete" Then
                        Try
                            If bRB = True Then
                                Recycle(filpth)
                            Else
                                File.Delete(filpth)
                            End If
                        Catch ex As Exception
                            misc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                            sErr &= "Could not delete: " & filpth & ". Details: " & ex.Message & vbNewLine
                        End Try
                        Try
                            ' With bdClr, the deleted file's folder is removed once it holds no
                            ' files or subfolders. A folder still holding other files stays.
                            If hTsk("bdClr.Checked") = True And Directory.GetFiles(Path.GetDirectoryName(filpth)).Length = 0 _
                                And Directory.GetDirectories(Path.GetDirectoryName(filpth)).Length = 0 Then
                                If Directory.Exists(Path.GetDirectoryName(filpth)) Then
                                    Directory.Delete(Path.GetDirectoryName(filpth))
                                End If
                            End If
                        Catch ex As Exception
                            misc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                            sErr &= "Could not delete folder: " & Path.GetDirectoryName(filpth) & ". Details: " & ex.Message & vbNewLine
                        End Try
                    ElseIf sType = "FTP Delete" Then
                        Try
                            ftp.Delete(filpth)
                        Catch ex As Exception
                            misc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                            sErr &= "Could not delete: " & filpth & ". Details: " & ex.Message & vbNewLine
                        End Try
                        Try
                            Dim bIsEmpty As Boolean
                            Try
                                ' A listing of exactly two entries, or an error message containing
                                ' "transfer complete", is treated as an empty remote folder.
                                If ftp.Dir(Path.GetDirectoryName(filpth).Replace("\", "/")).Length = 2 Then
                                    bIsEmpty = True
                                Else
                                    bIsEmpty = False
                                End If
                            Catch ex As Exception
                                If LCase(ex.Message) Like "*transfer complete*" Then
                                    bIsEmpty = True
                                Else
                                    bIsEmpty = False
                                End If
                            End Try

                            If hTsk("bdClr.Checked") = True And bIsEmpty = True Then
                                ftp.RmDir(Path.GetDirectoryName(filpth).Replace("\", "/"))
                            End If
                        Catch ex As Exception
                            misc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                            sErr &= "Could not delete folder: " & Path.GetDirectoryName(filpth).Replace("\", "/") & ". Details: " & ex.Message & vbNewLine
                        End Try
                    End If
                Next
                fls = Nothing
                ' Finish writes the zip's central directory. The zip must be finished and closed
                ' before it is copied or uploaded.
                If bZip = True Then
                    strmZipOut.Finish()
                    strmZipOut.Close()
                    If sType = "FTP Backup" Then
                        ' A new connection is opened for the upload, replacing the client used
                        ' earlier in the run.
                        ConnectFTP(FTPTemp, sUser, sPass, hTsk("bdPasv.Checked"))
                        UpdtStatus("Uploading zip file...", tskNm)
                        Dim retries As Integer = 0
                        Do
                            Try
                                ' The trailing "/" makes BuildFTP create every segment of sDest,
                                ' because the last, empty segment is the one it skips.
                                sErr &= BuildFTP(sDest & "/")
                                If al.Contains(LCase(Path.GetExtension(sZip))) And ftp.TransferType <> FTPTransferType.ASCII Then
                                    ftp.TransferType = FTPTransferType.ASCII
                                ElseIf Not al.Contains(LCase(Path.GetExtension(sZip))) And ftp.TransferType <> FTPTransferType.BINARY Then
                                    ftp.TransferType = FTPTransferType.BINARY
                                End If
                                ftp.Put(sZip, sDest & "/" & Path.GetFileName(sZip))
                                Exit Do
                            Catch ex As Exception
                                misc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                                If retries < 3 Then
                                    ftp.Quit()
                                    If Not ftp.Connected Then
                                        ftp.Connect()
                                    End If
                                    ftp.Login(sUser, sPass)
                                    retries += 1
                                Else
                                    sErr &= "Could not upload: " & sZip & ". Details: " & ex.Message & vbNewLine
                                    Exit Do
                                End If
                            End Try
                        Loop
                        retries = 0
                    Else
                        UpdtStatus("Transferring zip file...", tskNm)
                        Try
                            ' The finished zip is copied into sDest, overwriting a same-named zip.
                            ' Without a timestamp this replaces the previous run's zip.
                            File.Copy(sZip, sDest & "\" & Path.GetFileName(sZip), True)
                        Catch ex As Exception
                            misc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                            sErr &= "Could not backup: " & filpth & ". Details: " & ex.Message & vbNewLine
                        End Try
                    End If
                    ' Removes the temporary zip and any files downloaded for zipping.
                    If Directory.Exists(sDataFldr) = True Then
                        Directory.Delete(sDataFldr, True)
                    End If
                End If
                If Not (ftp Is Nothing) Then
                    ftp.Quit()
                End If
            End If
        Catch ex As Exception
            misc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            ' The original exception is rewrapped with only its message. If sErr is non-empty, the
            ' exception thrown from Finally below is the one the caller sees.
            Throw New Exception(ex.Message)
        Finally
            If Not (myWC Is Nothing) Then
                myWC.Dispose()
            End If
            If Not (strmFrom Is Nothing) Then
                strmFrom.Close()
                strmFrom.Dispose()
            End If
            If Not (strmTo Is Nothing) Then
                strmTo.Close()
                strmTo.Dispose()
            End If
            ' Only an unfinished zip is finished here, which happens when an error left the loop
            ' early. The normal path already finished it.
            If Not (strmZipOut Is Nothing) Then
                If strmZipOut.IsFinished = False Then
                    strmZipOut.Finish()
                    strmZipOut.Close()
                End If
                strmZipOut = Nothing
            End If
            hTsk = Nothing
            ' QuitImmediately is used because the connection may already be closed by the
            ' normal-path Quit.
            If Not (ftp Is Nothing) Then ftp.QuitImmediately()
            ftp = Nothing
            ftpEntry = Nothing
            fls = Nothing
            al = Nothing
            oHash = Nothing
            ' All collected per-file errors are raised together, one message per line.
            If sErr <> "" Then
                Throw New Exception(sErr)
            End If
        End Try
        ' Reached only when no exception left the Try block.
        utils.Dispose()
        misc.Dispose()
        c.Dispose()
    End Sub

    ''' <summary>
    ''' Parses one filter line into {field, operator, value} and appends it to arr. For example,
    ''' Include AND file name contains "abc" becomes {"name", "*x*", "abc"}.
    ''' </summary>
    Private Sub LoadFilter(ByVal flt As String, ByRef arr As ArrayList)
        Dim dt As Date
        Dim i As Integer
        Dim j As Integer

        ' Drops the eight-character Include/Exclude prefix, then any AND or OR joiner. Mid from
        ' position 4 after "OR" still works because Trim removes the space.
        flt = Trim(Mid(flt, 9))
        If Left(flt, 3) = "AND" Or Left(flt, 2) = "OR" Then
            flt = Trim(Mid(flt, 4))
        End If

        ' The array is added before it is filled. Unrecognised phrases leave "" in that slot.
        arr.Add(New String() {"", "", ""})
        j = arr.Count - 1

        If flt.StartsWith("file name") Then
            arr(j)(0) = "name"
            flt = Trim(Mid(flt, 10))
        ElseIf flt.StartsWith("file extension") Then
            arr(j)(0) = "ext"
            flt = Trim(Mid(flt, 15))
        ElseIf flt.StartsWith("modified date") Then
            arr(j)(0) = "moddate"
            flt = Trim(Mid(flt, 14))
        ElseIf flt.StartsWith("created date") Then
            arr(j)(0) = "crtdate"
            flt = Trim(Mid(flt, 13))
        End If

        ' Text operators are stored as Like patterns with x standing for the value. Date operators
        ' are stored as comparison symbols, and "is within" means on or after.
        If flt.StartsWith("equals") Then
            arr(j)(1) = "x"
            flt = Trim(Mid(flt, 7))
        ElseIf flt.StartsWith("contains") Then
            arr(j)(1) = "*x*"
            flt = Trim(Mid(flt, 9))
        ElseIf flt.StartsWith("starts with") Then
            arr(j)(1) = "x*"
            flt = Trim(Mid(flt, 12))
        ElseIf flt.StartsWith("ends with") Then
            arr(j)(1) = "*x"
            flt = Trim(Mid(flt, 10))
        ElseIf flt.StartsWith("is within") Then
            arr(j)(1) = ">="
            flt = Trim(Mid(flt, 10))
        ElseIf flt.StartsWith("is older than") Then
            arr(j)(1) = "<"
            flt = Trim(Mid(flt, 14))
        ElseIf flt.StartsWith("is newer than") Then
            arr(j)(1) = ">"
            flt = Trim(Mid(flt, 14))
        End If

        ' Date values are stored as yyyyMMdd strings so RtnFlt can compare them as text. Fixed
        ' width makes text order match date order.
        If arr(j)(0).EndsWith("date") Then
            If flt = "today" Then
                arr(j)(2) = Format(Now(), "yyyyMMdd")
            ElseIf flt = "this week" Then
                dt = Now()
                ' Steps back a day at a time until Sunday, so "this week" starts on the most
                ' recent Sunday, or today if today is Sunday.
                Do While dt.DayOfWeek.ToString <> "Sunday"
                    dt = DateAdd(DateInterval.Day, -1, dt)
                Loop
                arr(j)(2) = Format(dt, "yyyyMMdd")
            ElseIf flt = "this month" Then
                ' Adds the number of whole months since the earliest Date to that Date, which
                ' gives the first day of the current month. "This year" does the same with years.
                arr(j)(2) = Format(DateAdd(DateInterval.Month, DateDiff(DateInterval.Month, Nothing, Now(), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1), Nothing), "yyyyMMdd")
            ElseIf flt = "this year" Then
                arr(j)(2) = Format(DateAdd(DateInterval.Year, DateDiff(DateInterval.Year, Nothing, Now(), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1), Nothing), "yyyyMMdd")
            ElseIf flt.EndsWith("ago") Then
                ' Parses a count wrapped in parentheses. For "(3) days ago", the text between "("
                ' and ")" is "3", and the rest after ") " is "days ago", giving today minus 3
                ' days.
                i = Mid(flt, 2, InStr(Mid(flt, 2), ")") - 1)
                flt = Mid(flt, InStr(flt, ")") + 2)
                If flt = "days ago" Then
                    arr(j)(2) = Format(DateAdd(DateInterval.Day, -i, Now()), "yyyyMMdd")
                ElseIf flt = "weeks ago" Then
                    arr(j)(2) = Format(DateAdd(DateInterval.WeekOfYear, -i, Now()), "yyyyMMdd")
                ElseIf flt = "months ago" Then
                    arr(j)(2) = Format(DateAdd(DateInterval.Month, -i, Now()), "yyyyMMdd")
                ElseIf flt = "years ago" Then
                    arr(j)(2) = Format(DateAdd(DateInterval.Year, -i, Now()), "yyyyMMdd")
                End If
            End If
        Else
            ' Name and extension values have double quotes removed. Extension values are compared
            ' with Path.GetExtension output, which includes the leading dot.
            arr(j)(2) = Replace(Trim(flt), ChrW(34), "")
        End If
    End Sub

    ''' <summary>
    ''' Decides whether one source path is acted on. fMod, when given, replaces the file's own dates
    ''' in date filters. An unzipped local backup first skips files whose mirrored copy is at least
    ''' as new.
    ''' </summary>
    Private Function FilterCheck(ByVal fl As String, Optional ByVal fMod As String = Nothing) As Boolean
        Dim fCrt As String
        Dim bMatch As Boolean

        ' For example, C:\d\f.txt is checked against sDest\C-Drive\d\f.txt. If that copy's write
        ' time is the same or later, the file is skipped as already backed up.
        If sType = "Local Backup" And bZip = False Then
            If Left(fl, 2) = "\\" Then
                fCrt = sDest & "\" & Mid(fl, 3)
            Else
                fCrt = sDest & "\" & Replace(fl, ":\", "-Drive\")
            End If
            If File.Exists(fCrt) Then
                If File.GetLastWriteTime(fCrt) >= File.GetLastWriteTime(fl) Then
                    Return (False)
                End If
            End If
        End If

        ' Include-OR: at least one entry must match, or the file is rejected.
        If fIO IsNot Nothing Then
            bMatch = False
            For Each j As String() In fIO
                bMatch = RtnFlt(j, fl, fMod)
                If bMatch = True Then
                    Exit For
                End If
            Next
            If bMatch = False Then
                Return (False)
            End If
        End If
        ' Include-AND: every entry must match, and the first failure rejects the file.
        If fIA IsNot Nothing Then
            bMatch = False
            For Each j As String() In fIA
                bMatch = RtnFlt(j, fl, fMod)
                If bMatch = False Then
                    Return (False)
                End If
            Next
        End If
        ' Exclude-OR: any matching entry rejects the file.
        If fEO IsNot Nothing Then
            bMatch = False
            For Each j As String() In fEO
                bMatch = RtnFlt(j, fl, fMod)
                If bMatch = True Then
                    Exit For
                End If
            Next
            If bMatch = True Then
                Return (False)
            End If
        End If
        ' Exclude-AND entries also reject the file as soon as any one of them matches.
        If fEA IsNot Nothing Then
            bMatch = False
            For Each j As String() In fEA
                bMatch = RtnFlt(j, fl, fMod)
                If bMatch = True Then
                    Return (False)
                End If
            Next
        End If
        Return (True)
    End Function

    ''' <summary>
    ''' Tests one filter entry against a path. An entry whose field or date operator was not
    ''' recognised falls through and returns False.
    ''' </summary>
    Private Function RtnFlt(ByRef flt() As String, ByRef fl As String, ByRef fMod As String) As Boolean
        If flt(0) = "name" Then
            ' The pattern's x is replaced by the lowercased value and matched against the
            ' lowercased base name. For example, "*x*" with "Rep" becomes "*rep*", which matches
            ' "MyReport".
            If LCase(Path.GetFileNameWithoutExtension(fl)) Like Replace(flt(1), "x", LCase(flt(2))) Then
                Return (True)
            Else
                Return (False)
            End If
        ElseIf flt(0) = "ext" Then
            If LCase(Path.GetExtension(fl)) = LCase(flt(2)) Then
                Return (True)
            Else
                Return (False)
            End If
        ElseIf flt(0) = "moddate" Or flt(0) = "crtdate" Then
            Dim fMod2 As String
            ' Local files use their own write or creation date. Remote files arrive with fMod
            ' already set from the server.
            If fMod Is Nothing Then
                If flt(0) = "moddate" Then
                    fMod2 = Format(File.GetLastWriteTime(fl), "yyyyMMdd")
                Else
                    fMod2 = Format(File.GetCreationTime(fl), "yyyyMMdd")
                End If
            Else
                fMod2 = fMod
            End If

            ' Compares yyyyMMdd strings. "20200105" < "20200110" holds as text just as it does as
            ' dates.
            If flt(1) = ">=" Then
                If fMod2 >= flt(2) Then
                    Return (True)
                Else
                    Return (False)
                End If
            ElseIf flt(1) = ">" Then
                If fMod2 > flt(2) Then
                    Return (True)
                Else
                    Return (False)
                End If
            ElseIf flt(1) = "<" Then
                If fMod2 < flt(2) Then
                    Return (True)
                Else
                    Return (False)
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Recursively empties the subfolders of sFldr, deleting files then removing folders left
    ''' empty. Files directly in sFldr are left to the caller. The result is the accumulated error
    ''' text.
    ''' </summary>
    Private Function ClearFldrs(ByVal sFldr As String) As String
        Dim sErr As String, utils As New clsMisc
        Try
            For Each subDir As String In Directory.GetDirectories(sFldr)
                For Each f As String In Directory.GetFiles(subDir)
                    Try
                        If bRB = True Then
                            Recycle(f)
                        Else
                            File.Delete(f)
                        End If
                    Catch ex As Exception
                        utils.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                        sErr &= "Could not delete: " & f & ". Details: " & ex.Message & vbNewLine
                    End Try
                Next
                sErr &= ClearFldrs(subDir)
                ' A folder is removed only once both files and subfolders are gone, so one
                ' undeletable file keeps its whole parent chain.
                If Directory.GetFiles(subDir).Length = 0 And Directory.GetDirectories(subDir).Length = 0 Then
                    Directory.Delete(subDir)
                End If
            Next
            ' Assigned only when the loop finishes. A ThreadAbortException skips the assignment,
            ' and the runtime raises that exception again when its Catch ends.
            ClearFldrs = sErr
        Catch t As Threading.ThreadAbortException
        Catch ex As Exception
            utils.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            ClearFldrs = sErr & "An error occured while trying to delete from " & sFldr & ". Details: " & ex.Message & vbNewLine
        End Try
        utils.Dispose()
    End Function

    ''' <summary>
    ''' Works relative to the client's current remote directory. For each subfolder it enters,
    ''' deletes files, recurses, climbs out and removes it. sFldr is used only in error messages.
    ''' </summary>
    Private Function ClearFTP(ByRef ftp As FTPClient, ByVal sFldr As String) As String
        Dim sErr As String, utils As New clsMisc
        Try
            For Each ftpDir In ftp.DirDetails(".")
                If ftpDir.Dir = True And ftpDir.Name <> "." And ftpDir.Name <> ".." Then
                    ftp.ChDir(ftpDir.Name)
                    For Each ftpFl In ftp.DirDetails(".")
                        Try
                            If ftpFl.Dir = False Then
                                ftp.Delete(ftpFl.Name)
                            End If
                        Catch ex As Exception
                            utils.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                            sErr &= "Could not delete: " & sFldr & "/" & ftpDir.Name & "/" & ftpFl.Name & ". Details: " & ex.Message & vbNewLine
                        End Try
                    Next
                    sErr &= ClearFTP(ftp, sFldr & "/" & ftpDir.Name)
                    ' Must return to the parent before RmDir, because the removal is by name
                    ' relative to the current directory.
                    ftp.CdUp()
                    Try
                        ' A failed removal, such as a folder still holding undeletable files, is
                        ' logged but not added to the returned errors.
                        ftp.RmDir(ftpDir.Name)
                    Catch ex As Exception
                        utils.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                    End Try
                End If
            Next
            ClearFTP = sErr
        Catch t As Threading.ThreadAbortException
        Catch ex As Exception
            utils.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            ClearFTP = sErr & "An error occured while trying to delete from " & sFldr & ". Details: " & ex.Message & vbNewLine
        End Try
        utils.Dispose()
    End Function

    ''' <summary>
    ''' Prunes the subfolders of sFldr. Each file path is mapped by replacing fnd with rpl. With
    ''' bArc set, a file is removed when the mapped file does not exist. Otherwise it is removed
    ''' when the mapped path is not in all. Emptied folders are deleted afterwards.
    ''' </summary>
    Private Function LocalObs(ByVal sFldr As String, ByVal fnd As String, ByVal rpl As String, Optional ByVal bArc As Boolean = False) As String
        Dim sErr As String, utils As New clsMisc
        Try
            For Each subDir As String In Directory.GetDirectories(sFldr)
                For Each f As String In Directory.GetFiles(subDir)
                    Try
                        ' The archive mode compares against the next-newer archive folder on disk
                        ' rather than against this run's sources.
                        If bArc = True Then
                            If File.Exists(Replace(f, fnd, rpl)) = False Then
                                If bRB = True Then
                                    Recycle(f)
                                Else
                                    File.Delete(f)
                                End If
                            End If
                        Else
                            ' For example, fnd "...\Daily(Backup)\C-Drive\" and rpl "C:\" turn a
                            ' mirrored file back into its source path for the lookup in all.
                            If all.Contains(Replace(f, fnd, rpl)) = False Then
                                If bRB = True Then
                                    Recycle(f)
                                Else
                                    File.Delete(f)
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        utils.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                        sErr &= "Could not delete: " & f & ". Details: " & ex.Message & vbNewLine
                    End Try
                Next
                sErr &= LocalObs(subDir, fnd, rpl, bArc)
                If Directory.GetFiles(subDir).Length = 0 And Directory.GetDirectories(subDir).Length = 0 Then
                    Directory.Delete(subDir)
                End If
            Next
            LocalObs = sErr
        Catch t As Threading.ThreadAbortException
        Catch ex As Exception
            utils.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            LocalObs = sErr & "An error occured while trying to delete from " & sFldr & ". Details: " & ex.Message & vbNewLine
        End Try
        utils.Dispose()
    End Function

    ''' <summary>
    ''' Copies every file below the subfolders of sFldr to the same relative place under dst, found
    ''' by replacing src with dst in the path. A file is copied when missing or when the source is
    ''' newer.
    ''' </summary>
    Private Function ArcFiles(ByVal sFldr As String, ByVal src As String, ByVal dst As String) As String
        Dim sErr As String, utils As New clsMisc
        Try
            For Each subDir As String In Directory.GetDirectories(sFldr)
                For Each f As String In Directory.GetFiles(subDir)
                    Try
                        ' Creates the target folder first, because File.Copy does not create
                        ' directories.
                        If Not Directory.Exists(Path.GetDirectoryName(Replace(f, src, dst))) Then
                            Directory.CreateDirectory(Path.GetDirectoryName(Replace(f, src, dst)))
                        End If
                        If File.Exists(Replace(f, src, dst)) = False Then
                            File.Copy(f, Replace(f, src, dst), True)
                        Else
                            If File.GetLastWriteTime(f) > File.GetLastWriteTime(Replace(f, src, dst)) Then
                                File.Copy(f, Replace(f, src, dst), True)
                            End If
                        End If
                    Catch ex As Exception
                        utils.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                        sErr &= "Could not archive: " & f & ". Details: " & ex.Message & vbNewLine
                    End Try
                Next
                sErr &= ArcFiles(subDir, src, dst)
            Next
            ArcFiles = sErr
        Catch t As Threading.ThreadAbortException
        Catch ex As Exception
            utils.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            ArcFiles = sErr & "Error occured while trying to archive from " & sFldr & ". Details: " & ex.Message & vbNewLine
        End Try
        utils.Dispose()
    End Function

    ''' <summary>
    ''' Adds one file to the shared zip stream under a name chosen by task type. Failures are
    ''' appended to the caller's sErr through ByRef instead of being thrown.
    ''' </summary>
    Private Sub ZipFiles(ByVal fl As String, ByRef stZip As ICSharpCode.SharpZipLib.Zip.ZipOutputStream, ByRef sErr As String, Optional ByVal sEnt As String = "")
        ' The expression evaluates to an upper bound of 1024, so the buffer holds 1025 bytes.
        Dim bBuffer As Byte() = New Byte(2048 * 16 / 32 + 1 - 1) {}
        Dim utils As New clsMisc
        Dim stReader As FileStream = Nothing
        Try
            Dim sEntry As String
            ' Entry names keep structure. FTP downloads use the relative remote path, web
            ' downloads use just the file name, and local files use the drive or share mapping
            ' from the backup mirror.
            If sType = "FTP Download" Then
                sEntry = sEnt
            ElseIf sType = "Web Download" Then
                sEntry = Path.GetFileName(fl)
            ElseIf Left(fl, 2) = "\\" Then
                sEntry = Mid(fl, 3)
            Else
                sEntry = Replace(fl, ":\", "-Drive\")
            End If
            stReader = New FileStream(fl, FileMode.Open, FileAccess.Read)
            Dim stEntry As New ICSharpCode.SharpZipLib.Zip.ZipEntry(sEntry)
            stZip.PutNextEntry(stEntry)
            ' The first read is written before the loop, and the loop then reads until the total
            ' bytes read reach the file's length, writing each chunk's actual count.
            Dim iBytesRead As Integer = stReader.Read(bBuffer, 0, bBuffer.Length)
            stZip.Write(bBuffer, 0, iBytesRead)
            Do While iBytesRead < stReader.Length
                Dim iWriteBytes As Integer = stReader.Read(bBuffer, 0, bBuffer.Length)
                stZip.Write(bBuffer, 0, iWriteBytes)
                iBytesRead += iWriteBytes
            Loop
            stZip.CloseEntry()
            stReader.Close()
        Catch t As Threading.ThreadAbortException
        Catch ex As Exception
            utils.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            sErr &= "Could not zip: " & fl & ". Details: " & ex.Message & vbNewLine
            If Not (stReader Is Nothing) Then stReader.Close()
        End Try
        utils.Dispose()
    End Sub

    ''' <summary>
    ''' Ensures each parent folder of a remote path exists, outermost first. For
    ''' "bak/C-Drive/d/f.txt" it checks "bak", "bak/C-Drive" and "bak/C-Drive/d", never the final
    ''' segment. A path without "/" is left alone.
    ''' </summary>
    Private Function BuildFTP(ByVal sDir As String) As String
        Dim spd() As String
        Dim utils As New clsMisc

        Try
            If InStr(sDir, "/") <> 0 Then
                spd = Split(sDir, "/")
                sDir = ""
                For i As Integer = 0 To UBound(spd) - 1
                    If sDir = "" Then
                        sDir = spd(i)
                    Else
                        sDir &= "/" & spd(i)
                    End If
                    ' aBlt avoids repeating the listing and creation round trip for folders
                    ' already handled on this instance.
                    If aBlt.Contains(sDir) = False Then
                        Try
                            If ftp.Dir(sDir).Length = 0 Then
                                ftp.MkDir(sDir)
                            End If
                        Catch ex1 As Exception
                            Try
                                ftp.MkDir(sDir)
                            Catch ex2 As Exception
                                If LCase(ex2.Message) Like "*exists*" = False Then
                                    Throw New Exception(ex2.Message)
                                End If
                            End Try
                        End Try
                        aBlt.Add(sDir)
                    End If
                Next
            End If
            ' An empty string means success. Callers append the result to sErr directly.
            BuildFTP = ""
        Catch t As Threading.ThreadAbortException
        Catch ex As Exception
            utils.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            BuildFTP = "Could not create FTP Directories. Details: " & ex.Message
        End Try
        spd = Nothing
        utils.Dispose()
    End Function

    ''' <summary>
    ''' Recursively adds every file below sFldr's subfolders. Files that pass FilterCheck go to fls,
    ''' and all files go to all.
    ''' </summary>
    Private Sub SubFolders(ByVal sFldr As String)
        For Each subDir As String In Directory.GetDirectories(sFldr)
            For Each f As String In Directory.GetFiles(subDir)
                If FilterCheck(f) Then
                    fls.Add(f)
                End If
                all.Add(f)
            Next
            SubFolders(subDir)
        Next
    End Sub

    ''' <summary>
    ''' Remote counterpart of SubFolders. The client must already be inside sFldr. Each subfolder is
    ''' entered, listed, recursed into and left with CdUp, so the current directory is the same on
    ''' return.
    ''' </summary>
    Private Sub FTPFolders(ByVal sFldr As String)
        For Each ftpDir In ftp.DirDetails(".")
            If ftpDir.Dir = True And ftpDir.Name <> "." And ftpDir.Name <> ".." Then
                ftp.ChDir(ftpDir.Name)
                For Each ftpFl In ftp.DirDetails(".")
                    If ftpFl.Dir = False Then
                        If FilterCheck(ftpFl.Name, Format(ftp.ModTime(ftpFl.Name), "yyyyMMdd")) Then
                            fls.Add(sFldr & "/" & ftpDir.Name & "/" & ftpFl.Name)
                        End If
                        all.Add(sFldr & "/" & ftpDir.Name & "/" & ftpFl.Name)
                    End If
                Next
                FTPFolders(sFldr & "/" & ftpDir.Name)
                ftp.CdUp()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Replaces any existing client with a fresh one on port 21 with a 30-second timeout. It logs
    ''' in and then sets binary mode and the active or passive data-connection mode.
    ''' </summary>
    Private Sub ConnectFTP(ByVal sFTP As String, ByVal sUser As String, ByVal sPass As String, ByVal bPasv As Boolean)
        If Not (ftp Is Nothing) Then
            ftp.QuitImmediately()
            ftp = Nothing
        End If
        ftp = New FTPClient
        ftp.RemoteHost = sFTP
        ftp.ControlPort = 21
        ftp.Timeout = 30000
        ftp.DebugResponses(True)
        If Not ftp.Connected Then
            ftp.Connect()
        End If
        ftp.Login(sUser, sPass)
        ftp.TransferType = FTPTransferType.BINARY
        If bPasv = True Then
            ftp.ConnectMode = FTPConnectMode.PASV
        Else
            ftp.ConnectMode = FTPConnectMode.ACTIVE
        End If
    End Sub

    ''' <summary>
    ''' Checks each listed process or service over WMI against its last recorded state in
    ''' SubItems(2). It emails only on a change between "Running" and "Not Running", updates the
    ''' recorded state and saves the task settings back.
    ''' </summary>
    Public Sub PSMon(ByVal act As Hashtable)
        Dim utils As New clsDB
        Dim email As New clsEmail
        Dim bStop As New ArrayList
        Dim bStrt As New ArrayList

        Dim i As ListViewItem
        Dim sType, sName As String
        Dim wmi As WMIConnection

        sType = act("pmType.Text")
        sName = act("pmName.Text")

        wmi = New WMIConnection

        ' A remote check with the name "." is also treated as the local machine.
        If act("pmLocal.Checked") = True Or (act("pmRemote.Checked") = True And sName = ".") Then
            wmi.MachineName = "localhost"
        Else
            wmi.MachineName = sName
        End If

        wmi.Connect()

        ' An unreachable machine sends one notice and returns before the list is checked or the
        ' settings are saved.
        If wmi.Connected = False Then
            email.TREmail(act("pmEmail.Text"), "", "", "TR Monitor - The remote machine: " & sName & ": could not be reached.", _
            "The TaskRunner " & sType & " Monitor ran at " & Format(Now(), sTFmt & " " & sDFmt) & " and found that the Remote Machine: " & sName & " could not be reached. This may indicate an issue with network connectivity, or the machine may be down.", _
            "", "", "", False)
            Exit Sub
        End If

        For Each i In act("pmList.Items")
            ' Backslashes and single quotes are escaped for WQL. For a service named My Svc the
            ' query is: Select * From Win32_Service WHERE DisplayName='My Svc' AND Started='True'.
            ' Processes match on Name with no Started clause.
            If wmi.RunQuery("Select * From Win32_" & sType & " WHERE " & IIf(sType = "Process", "Name", "DisplayName") & "='" & Replace(Replace(i.Text, "\", "\\"), "'", "\'") & "'" & IIf(sType = "Process", "", " AND Started='True'")).Count = 0 And i.SubItems(2).Text = "Running" Then
                bStop.Add(i)
            ElseIf wmi.RunQuery("Select * From Win32_" & sType & " WHERE " & IIf(sType = "Process", "Name", "DisplayName") & "='" & Replace(Replace(i.Text, "\", "\\"), "'", "\'") & "'" & IIf(sType = "Process", "", " AND Started='True'")).Count <> 0 And i.SubItems(2).Text = "Not Running" Then
                bStrt.Add(i)
            End If
        Next

        ' Matches are collected first and handled afterwards, so emails and state changes happen
        ' after every item has been queried.
        For Each i In bStop
            email.TREmail(act("pmEmail.Text"), "", "", "TR Monitor - The " & sType.ToLower & ": " & i.Text & " is no longer running" & _
            IIf(act("pmRemote.Checked") = True, " on " & sName, "."), _
            "The TaskRunner " & sType & " Monitor ran at " & Format(Now(), sTFmt & " " & sDFmt) & " and found that the " & sType & ": " & i.Text & " was no longer running" & _
            IIf(act("pmRemote.Checked") = True, " on " & sName, "."), "", "", "", False)
            ' The stored state is updated so the next run does not repeat this email.
            act("pmList.Items").Item(act("pmList.Items").IndexOf(i)).SubItems(2).Text = "Not Running"
        Next

        For Each i In bStrt
            email.TREmail(act("pmEmail.Text"), "", "", "TR Monitor - The " & sType.ToLower & ": " & i.Text & " is back up and running" & _
            IIf(act("pmRemote.Checked") = True, " on " & sName, "."), _
            "The TaskRunner " & sType & " Monitor ran at " & Format(Now(), sTFmt & " " & sDFmt) & " and found that the " & sType & ": " & i.Text & " is back up and running" & _
            IIf(act("pmRemote.Checked") = True, " on " & sName, "."), "", "", "", False)
            act("pmList.Items").Item(act("pmList.Items").IndexOf(i)).SubItems(2).Text = "Running"
        Next

        ' Persists the updated states under "Tsk(<task name>)". Without this the change would be
        ' reported again on every run.
        utils.ReSer(act, "Tsk(" & act("txtName.Text") & ")", "Objs")
    End Sub

    ''' <summary>
    ''' Runs the selected cleanup steps in order: browser cache, cookies and history, typed URLs,
    ''' browser profile files, old desktop items and the recycle bin. Each step's failure is
    ''' recorded and the remaining steps still run, and all messages are thrown together at the end.
    ''' </summary>
    Public Sub SysClean(ByVal act As Hashtable)
        Dim sErr As String, utils As New clsMisc
        Dim fl, fDt As String
        Dim r As Microsoft.Win32.RegistryKey

        Try
            If act("scIE.Checked") = True Then
                If act("scHist.Checked") = True Then
                    sErr &= IECleanup("History")
                End If
                If act("scCook.Checked") = True Then
                    sErr &= IECleanup("Cookies")
                End If
                If act("scTemp.Checked") = True Then
                    sErr &= IECleanup("Temp")
                End If
                If act("scURL.Checked") = True Then
                    Try
                        ' The TypedURLs key is deleted, ignoring its absence, and recreated empty,
                        ' which clears the address-bar list.
                        Registry.CurrentUser.DeleteSubKey("Software\Microsoft\Internet Explorer\TypedURLs", False)
                        Registry.CurrentUser.CreateSubKey("Software\Microsoft\Internet Explorer\TypedURLs")
                    Catch ex As Exception
                        utils.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                        sErr &= "Could not empty IE URL Dropdown. Details: " & ex.Message & vbNewLine
                    End Try
                End If
            End If

            If act("scFF.Checked") = True Then
                ' Profile files are addressed by the profile folder name in scPrf under the
                ' roaming application-data folder.
                fDt = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Mozilla\Firefox\Profiles\" & act("scPrf.Text") & "\"
                If act("scHist.Checked") = True Then
                    Try
                        File.Delete(fDt & "history.dat")
                    Catch ex As Exception
                        utils.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                        sErr &= "Could not delete Firefox History. Details: " & ex.Message & vbNewLine
                    End Try
                End If
                If act("scCook.Checked") = True Then
                    Try
                        File.Delete(fDt & "cookies.txt")
                    Catch ex As Exception
                        utils.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                        sErr &= "Could not delete Firefox Cookies. Details: " & ex.Message & vbNewLine
                    End Try
                End If
                If act("scDown.Checked") = True Then
                    Try
                        File.Delete(fDt & "downloads.rdf")
                    Catch ex As Exception
                        utils.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                        sErr &= "Could not delete Firefox Cookies. Details: " & ex.Message & vbNewLine
                    End Try
                End If
                If act("scTemp.Checked") = True Then
                    Try
                        If Directory.Exists(fDt & "Cache") Then
                            For Each fl In Directory.GetFiles(fDt & "Cache")
                                Try
                                    File.Delete(fl)
                                Catch ex As Exception
                                    utils.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                                    sErr &= "Could not delete " & fl & " from Firefox Temporary Internet Files. Details: " & ex.Message & vbNewLine
                                End Try
                            Next
                        End If

                        ' The cache folder may sit under the local rather than roaming
                        ' application-data path, so both are emptied.
                        fDt = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\Mozilla\Firefox\Profiles\" & act("scPrf.Text") & "\"
                        If Directory.Exists(fDt & "Cache") Then
                            For Each fl In Directory.GetFiles(fDt & "Cache")
                                Try
                                    File.Delete(fl)
                                Catch ex As Exception
                                    utils.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                                    sErr &= "Could not delete " & fl & " from Firefox Temporary Internet Files. Details: " & ex.Message & vbNewLine
                                End Try
                            Next
                        End If
                    Catch ex As Exception
                        utils.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                        sErr &= "Could not delete Firefox Temporary Internet Files. Details: " & ex.Message & vbNewLine
                    End Try
                End If
            End If

            If act("scDS.Checked") = True Or act("scDF.Checked") = True Then
                Dim sDf As String
                Try
                    ' Only top-level desktop files are examined. Age is measured by last-access
                    ' time.
                    For Each fl In Directory.GetFiles(Environment.GetFolderPath(Environment.SpecialFolder.Desktop))
                        Try
                            ' Shortcuts not accessed within scTDS days are removed. With scTDS
                            ' "30", any .lnk last accessed more than 30 days before now is
                            ' removed.
                            If act("scDS.Checked") = True AndAlso LCase(Path.GetExtension(fl)) = ".lnk" AndAlso _
                            File.GetLastAccessTime(fl) < DateAdd(DateInterval.Day, -CInt(act("scTDS.Text")), Now()) Then
                                If bRB = True Then
                                    Recycle(fl)
                                Else
                                    File.Delete(fl)
                                End If
                            ElseIf act("scDF.Checked") = True AndAlso LCase(Path.GetExtension(fl)) <> ".lnk" AndAlso _
                            File.GetLastAccessTime(fl) < DateAdd(DateInterval.Day, -CInt(act("scTDF.Text")), Now()) Then
                                ' Other old files are deleted or moved, depending on scMove. Any
                                ' other scMove text leaves them in place.
                                If act("scMove.Text") = "Delete Files" Then
                                    If bRB = True Then
                                        Recycle(fl)
                                    Else
                                        File.Delete(fl)
                                    End If
                                ElseIf act("scMove.Text") = "Move files to:" Then
                                    ' Trimming both kinds of trailing slash means exactly one "\" is
                                    ' added, whichever way the folder was typed.
                                    sDf = act("scFldr.Text").TrimEnd("\").TrimEnd("/") & "\" & Path.GetFileName(fl)
                                    ' A same-named file already in the target folder is removed
                                    ' first, because File.Move fails when the destination exists.
                                    If File.Exists(sDf) Then
                                        If bRB = True Then
                                            Recycle(sDf)
                                        Else
                                            File.Delete(sDf)
                                        End If
                                    End If
                                    File.Move(fl, sDf)
                                End If
                            End If
                        Catch ex As Exception
                            utils.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                            sErr &= "Could not cleanup: " & fl & ". Details: " & ex.Message & vbNewLine
                        End Try
                    Next
                Catch ex As Exception
                    utils.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                    sErr &= "Could not perform Desktop cleanup. Details: " & ex.Message & vbNewLine
                End Try
            End If

            If act("scRB.Checked") = True Then
                Try
                    ' The main window's handle is passed as the owner window for the call.
                    Call SHEmptyRecycleBin(myMain.Handle, "", SHERB_NOCONFIRMATION Or SHERB_NOPROGRESSUI Or SHERB_NOSOUND)
                Catch ex As Exception
                    utils.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                    sErr &= "Could not empty Recycle Bin. Details: " & ex.Message & vbNewLine
                End Try
            End If
        Catch ex As Exception
            utils.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            Throw New Exception("An error occured during System Cleanup. Details: " & ex.Message)
        End Try

        ' Cleanup only happens on the success path. The caller receives every step's message at
        ' once.
        If sErr <> "" Then
            Throw New Exception(sErr)
        Else
            r = Nothing
            act = Nothing
            utils.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Clears one WinINet category, "Temp", "Cookies" or "History". It deletes cache groups or
    ''' clears history first, then enumerates cache entries matching the category's prefix and
    ''' deletes each. Finally it removes files and folders from the matching special folder.
    ''' </summary>
    Function IECleanup(ByVal sType As String) As String
        Dim sErr As String, utils As New clsMisc
        Dim lpdwbuffer As IntPtr = IntPtr.Zero

        Dim dt As Date, fEn, sETyp, sSub As String
        Dim bCount As Integer

        Try
            Dim Entry As INTERNET_CACHE_ENTRY_INFOA

            If sType = "Temp" Then
                ' Temp uses its own search value and the InternetCache folder. The cookie and
                ' history categories use URL prefixes "cookie:" and "visited:".
                sETyp = 1
                sSub = Environment.GetFolderPath(Environment.SpecialFolder.InternetCache)
            ElseIf sType = "Cookies" Then
                sETyp = "cookie:"
                sSub = Environment.GetFolderPath(Environment.SpecialFolder.Cookies)
            ElseIf sType = "History" Then
                sETyp = "visited:"
                sSub = Environment.GetFolderPath(Environment.SpecialFolder.History)
            End If

            If sType = "Temp" Then
                Dim SFind As Integer
                Dim CGSearch As Int32

                ' Each group is deleted with the flush flag, and the loop ends when the next-group
                ' call reports ERROR_FILE_NOT_FOUND. Any other failure from that call ends the
                ' whole function at once.
                SFind = FindFirstUrlCacheGroup(0, 0, CACHGROUP_SEARCH_ALL, 0, dt, 0)

                If SFind <> 0 Then
                    Do
                        Try
                            If DeleteUrlCacheGroup(dt, CACHEGROUP_FLAG_FLUSHURL_ONDELETE, 0) = 0 Then
                                Throw New Exception("DeleteUrlCacheGroup Failed.")
                            End If
                        Catch ex As Exception
                            utils.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                            sErr &= "Could not delete IE Cache Group. Details: " & ex.Message & vbNewLine
                        End Try
                        CGSearch = BUFFERSIZE
                        If FindNextUrlCacheGroup(SFind, dt, CGSearch) = 0 And Err.LastDllError <> ERROR_FILE_NOT_FOUND Then
                            Exit Function
                        End If
                    Loop Until Err.LastDllError = ERROR_FILE_NOT_FOUND
                    FindCloseUrlCache(New IntPtr(SFind))
                End If
            ElseIf sType = "History" Then
                ' History is cleared through the URL-history COM interface before its remaining
                ' cache entries are enumerated below.
                Dim Urls As New TRUtils.ClearHist.UrlHistoryClass
                Dim History As TRUtils.ClearHist.IUrlHistoryStg2 = DirectCast(Urls, TRUtils.ClearHist.IUrlHistoryStg2)
                History.ClearHistory()
                Marshal.ReleaseComObject(History)
            End If

            Dim lpdwCacheEntryInfoBufferSize As Int32
            Dim enumHandle As IntPtr
            Dim returnValue As Boolean

            ' The first call passes no buffer only to learn the required size. With nothing cached
            ' it fails with ERROR_NO_MORE_ITEMS and the function returns.
            enumHandle = FindFirstUrlCacheEntry(sETyp, IntPtr.Zero, lpdwCacheEntryInfoBufferSize)
            If enumHandle.Equals(IntPtr.Zero) And Marshal.GetLastWin32Error() = ERROR_NO_MORE_ITEMS Then
                Exit Function
            End If
            bCount = lpdwCacheEntryInfoBufferSize
            lpdwbuffer = Marshal.AllocHGlobal(bCount)
            ' The second call repeats the search with a buffer of the reported size, so the
            ' enumeration handle now holds the first entry.
            enumHandle = FindFirstUrlCacheEntry(sETyp, lpdwbuffer, lpdwCacheEntryInfoBufferSize)
            Do
                ' The struct is reread from the buffer on every pass, and only its source-URL
                ' pointer is used, both to read the name and to delete the entry.
                Entry = CType(Marshal.PtrToStructure(lpdwbuffer, GetType(INTERNET_CACHE_ENTRY_INFOA)), INTERNET_CACHE_ENTRY_INFOA)
                lpdwCacheEntryInfoBufferSize = bCount
                fEn = Marshal.PtrToStringAnsi(Entry.lpszSourceUrlName)
                Try
                    'note: if we don't include the below line we run the risk of deleting the cookie for this site, 
                    'allowing us to visit again without logging in every time.
                    If Not (sType = "Temp" And (LCase(fEn).StartsWith("cookie:") Or LCase(fEn).StartsWith("visited:"))) Then
                        returnValue = DeleteUrlCacheEntry(Entry.lpszSourceUrlName)
                        If Not returnValue Then
                            Console.WriteLine(Marshal.GetLastWin32Error())
                        End If
                    End If
                Catch ex As Exception
                    utils.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                    sErr &= "Could not delete IE Cache Entry. Details: " & ex.Message & vbNewLine
                End Try
                returnValue = FindNextUrlCacheEntry(enumHandle, lpdwbuffer, lpdwCacheEntryInfoBufferSize)
                ' ERROR_NO_MORE_ITEMS ends the enumeration normally.
                If Not returnValue And Marshal.GetLastWin32Error() = ERROR_NO_MORE_ITEMS Then
                    Exit Do
                ElseIf Not returnValue And lpdwCacheEntryInfoBufferSize > bCount Then
                    bCount = lpdwCacheEntryInfoBufferSize
                    Dim sizeAddr As New IntPtr(bCount)
                    lpdwbuffer = Marshal.ReAllocHGlobal(lpdwbuffer, sizeAddr)
                    returnValue = FindNextUrlCacheEntry(enumHandle, lpdwbuffer, lpdwCacheEntryInfoBufferSize)
                ElseIf Not returnValue And lpdwCacheEntryInfoBufferSize = 0 And bCount = 0 Then
                    Exit Do
                End If
            Loop
            Marshal.FreeHGlobal(lpdwbuffer)
            FindCloseUrlCache(enumHandle)
            ' The category's folder is emptied with the kernel DeleteFile, followed by its
            ' subfolders through IESubFolders.
            For Each fl As String In Directory.GetFiles(sSub)
                Call DeleteFile(fl)
            Next
            sErr &= IESubFolders(sSub)
            IECleanup = sErr
        Catch ex As Exception
            utils.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            IECleanup = sErr & "Could not cleanup IE " & sType & " Files. Details: " & ex.Message & vbNewLine
        End Try
        utils.Dispose()
    End Function

    ''' <summary>
    ''' Same recursion as ClearFldrs, but files go through the kernel DeleteFile. That call reports
    ''' failure by its return value, so a file it cannot remove is left without an error entry.
    ''' Folder removal failures are logged only.
    ''' </summary>
    Private Function IESubFolders(ByVal sFldr As String) As String
        Dim sErr As String, utils As New clsMisc
        Try
            For Each subDir As String In Directory.GetDirectories(sFldr)
                For Each f As String In Directory.GetFiles(subDir)
                    Try
                        Call DeleteFile(f)
                    Catch ex As Exception
                        utils.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                        sErr &= "Could not delete: " & f & ". Details: " & ex.Message & vbNewLine
                    End Try
                Next
                sErr &= IESubFolders(subDir)
                If Directory.GetFiles(subDir).Length = 0 And Directory.GetDirectories(subDir).Length = 0 Then
                    Try
                        Directory.Delete(subDir)
                    Catch ex As Exception
                        utils.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
                    End Try
                End If
            Next
            IESubFolders = sErr
        Catch ex As Exception
            utils.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            IESubFolders = sErr & "An error occured while trying to delete from " & sFldr & ". Details: " & ex.Message & vbNewLine
        End Try
        utils.Dispose()
    End Function

    ''' <summary>
    ''' Sends the task's message. Attachments are joined into one ";"-separated string, and seFmt
    ''' decides whether seBody is passed as the plain-text or the HTML body.
    ''' </summary>
    Public Sub SendEmail(ByVal act As Hashtable)
        Dim utils As New clsMisc, email As New clsEmail
        Dim sAttach As String
        Try
            If Not act("seAtch.Items").Count = 0 Then
                For Each f As String In act("seAtch.Items")
                    sAttach &= f & ";"
                Next
                ' Removes the separator left after the last name. For example, a.txt and b.txt
                ' give "a.txt;b.txt".
                sAttach = sAttach.Trim(";")
            End If
            ' Only "Plain Text" and "HTML" send. Any other format sends nothing and raises no
            ' error.
            If act("seFmt.Text") = "Plain Text" Then
                email.TREmail(act("seTo.Text"), act("seCC.Text"), "", act("seSub.Text"), act("seBody.Text"), "", act("sePri.Text"), sAttach, True)
            ElseIf act("seFmt.Text") = "HTML" Then
                email.TREmail(act("seTo.Text"), act("seCC.Text"), "", act("seSub.Text"), "", act("seBody.Text"), act("sePri.Text"), sAttach, True)
            End If
        Catch ex As Exception
            utils.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            Throw New Exception(ex.Message)
        End Try
        utils.Dispose()
        email.Dispose()
    End Sub

    ''' <summary>
    ''' Pings piIP with a piTO-millisecond timeout and a payload sized from piByte. On success it
    ''' writes a summary into the task row's TskDtl, and any other status is raised as an error.
    ''' </summary>
    Public Sub PingIP(ByVal act As Hashtable)
        Dim utils As New clsDB, ts As New clsTS, misc As New clsMisc, objPng As New System.Net.NetworkInformation.Ping, pngRpl As System.Net.NetworkInformation.PingReply
        Dim sIP As String = Nothing
        ' The VB array bound is the upper index, so piByte "32" declares 33 bytes.
        Dim bByte(CInt(act("piByte.Text"))) As Byte
        Try
            sIP = act("piIP.Text")
            pngRpl = objPng.Send(sIP, act("piTO.Text"), bByte)
            If pngRpl.Status = Net.NetworkInformation.IPStatus.Success Then
                ' The task name has single quotes doubled before it goes into the row filter, so
                ' names containing quotes still match.
                ts.GetTasks(clsTS.GetTaskTypes.GetFirstRow, "TskNm='" & Replace(act("txtName.Text"), "'", "''") & "'")("TskDtl") = "Details: Pinged " & sIP & " with " & CInt(act("piByte.Text")) & " bytes. Results: " & pngRpl.Status.ToString & " Time: " & pngRpl.RoundtripTime & " ms."
            Else
                Throw New Exception(pngRpl.Status.ToString)
            End If
        Catch ex As Exception
            misc.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
            Throw New Exception("Ping of " & sIP & " failed. Details: " & ex.Message)
        End Try
        objPng = Nothing
        utils.Dispose()
        ts.Dispose()
        misc.Dispose()
    End Sub

    ''' <summary>
    ''' Posts a progress message for a task to the tblTS row with a case-insensitive name match.
    ''' When the schedule window exists it also updates column 5 of that task's list row. Errors are
    ''' logged and swallowed so status updates never abort a task.
    ''' </summary>
    Public Sub UpdtStatus(ByVal sMsg As String, ByVal sTsk As String)
        Dim db As New clsDB, m1 As New clsMisc
        Try
            If mySch Is Nothing Then
                ' Single quotes are doubled in both the message and the name so they fit inside
                ' the SQL string literals.
                db.RunSQL("UPDATE tblTS SET Status='" & Replace(sMsg, "'", "''") & "' WHERE LOWER(ItmNm)='" & Replace(LCase(sTsk), "'", "''") & "'", True)
            Else
                ' mySch is checked again inside the loop before each row is touched.
                For Each lItm As ListViewItem In mySch.lvwSch.Items
                    If mySch Is Nothing Then
                        Exit For
                    End If
                    If lItm.Text = sTsk Then
                        lItm.SubItems(5).Text = sMsg
                        Exit For
                    End If
                Next
                db.RunSQL("UPDATE tblTS SET Status='" & Replace(sMsg, "'", "''") & "' WHERE LOWER(ItmNm)='" & Replace(LCase(sTsk), "'", "''") & "'", True)
            End If
        Catch ex As Exception
            m1.LogHndlr("ErrTrace.log", ex.Message & vbNewLine & ex.StackTrace)
        End Try
        db.Dispose()
        m1.Dispose()
    End Sub

    ''' <summary>
    ''' Sends an existing file to the recycle bin, showing only error dialogs. A path that no longer
    ''' exists is ignored silently.
    ''' </summary>
    Private Sub Recycle(ByRef sFile As String)
        If File.Exists(sFile) Then
            My.Computer.FileSystem.DeleteFile(sFile, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
        End If
    End Sub
End Class
