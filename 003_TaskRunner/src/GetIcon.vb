Public Class GetIcon

    ' Declarations
    Private Declare Auto Function SHGetFileInfo Lib "shell32" (ByVal _
                pszPath As String, _
                ByVal dwFileAttributes As Integer, _
                ByRef psfi As SHFILEINFO, _
                ByVal cbFileInfo As Integer, _
                ByVal uFlags As Integer) As Integer

    ' Constants
    Private Const SHGFI_DISPLAYNAME As Integer = &H200
    Private Const SHGFI_ICON As Integer = &H100
    Private Const SHGFI_SMALLICON As Integer = &H1
    Private Const SHGFI_USEFILEATTRIBUTES As Integer = &H10
    Private Const SHGFI_LARGEICON As Integer = &H0
    Private Const SHGFI_TYPENAME As Integer = &H400
    Private Const FILE_ATTRIBUTE_NORMAL As Integer = &H80

    Private Structure SHFILEINFO
        Public hIcon As IntPtr                       ' : icon
        Public iIcon As Integer                      ' : icoIndex
        Public dwAttributes As Integer               ' : SFGAO_ flags
        <VBFixedString(260), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=260)> _
        Public szDisplayName As String
        <VBFixedString(80), Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=80)> _
        Public szTypeName As String
    End Structure

    Public Shared Function GetFileIcon(ByVal szFilename As String, Optional bGetSmallIcon As Boolean = True) As System.Drawing.Icon
        Dim nFile As New clsMisc

        Try
            ' Structure variable to hold information
            Dim fileInfo As New SHFILEINFO
            ' Get size of structure
            Dim fileSize As Integer = Runtime.InteropServices.Marshal.SizeOf(fileInfo)

            'BUG NOTE:
            'dwAttributes was changed from FILE_ATTRIBUTE_NORMAL to 0, 
            'otherwise it returns a generic application/system icon on every file

            If bGetSmallIcon Then
                Call SHGetFileInfo(szFilename, 0, fileInfo, fileSize, _
                        SHGFI_ICON Or SHGFI_SMALLICON)
            Else
                Call SHGetFileInfo(szFilename, 0, fileInfo, fileSize, _
                    SHGFI_ICON)
            End If

            ' Create icon from handle stored in fileInfo and return icon
            Return System.Drawing.Icon.FromHandle(fileInfo.hIcon)
        Catch Ex As Exception
            nFile.LogHndlr("ErrTrace.log", Ex.Message & vbCrLf & Ex.StackTrace)
            Throw New Exception("An error occured while getting the icon associated with the file: " & szFilename & ". Details: " & Ex.Message)
        End Try

    End Function

    Public Shared Function GetExtIcon(ByVal szFileExtension As String, Optional bGetSmallIcon As Boolean = True) As System.Drawing.Icon
        Dim nFile As New clsMisc

        Try
            ' Structure variable to hold information
            Dim fileInfo As New SHFILEINFO
            ' Get size of structure
            Dim fileSize As Integer = Runtime.InteropServices.Marshal.SizeOf(fileInfo)

            'BUG NOTE:
            'dwAttributes was changed from FILE_ATTRIBUTE_NORMAL to 0, 
            'otherwise it returns a generic application/system icon on every file

            If bGetSmallIcon Then
                Call SHGetFileInfo(szFileExtension, 0, fileInfo, fileSize, _
                        SHGFI_ICON Or SHGFI_SMALLICON Or SHGFI_USEFILEATTRIBUTES Or SHGFI_TYPENAME)
            Else
                Call SHGetFileInfo(szFileExtension, 0, fileInfo, fileSize, _
                    SHGFI_ICON Or SHGFI_USEFILEATTRIBUTES Or SHGFI_TYPENAME)
            End If

            ' Create icon from handle stored in fileInfo and return icon
            Return System.Drawing.Icon.FromHandle(fileInfo.hIcon)
        Catch Ex As Exception
            nFile.LogHndlr("ErrTrace.log", Ex.Message & vbCrLf & Ex.StackTrace)
            Throw New Exception("An error occured while getting the icon associated with the extension: " & szFileExtension & ". Details: " & Ex.Message)
        End Try

    End Function

End Class
