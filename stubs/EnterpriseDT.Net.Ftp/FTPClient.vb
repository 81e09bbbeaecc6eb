' Stand-in for the EnterpriseDT FTP client library (not served here): only the members that
' TaskRunner's Actions.vb and frmBrws.vb call, handing the work on to FluentFTP.
Imports System
Imports System.Net
Imports FluentFTP

Namespace EnterpriseDT.Net.Ftp

    Public Enum FTPTransferType
        ASCII
        BINARY
    End Enum

    Public Enum FTPConnectMode
        PASV
        ACTIVE
    End Enum

    Public Class FTPFile
        Public ReadOnly Property Name As String
        Public ReadOnly Property Dir As Boolean

        Friend Sub New(ByVal sName As String, ByVal bDir As Boolean)
            Name = sName : Dir = bDir
        End Sub
    End Class

    ''' <summary>
    ''' Connect only records the wish; the control connection opens at Login, where FluentFTP has
    ''' the credentials it connects with.
    ''' </summary>
    Public Class FTPClient
        Private ReadOnly client As New FluentFTP.FtpClient()

        Public Property RemoteHost As String
        Public Property ControlPort As Integer = 21

        Public Property Timeout As Integer
            Get
                Return client.Config.ConnectTimeout
            End Get
            Set(ByVal value As Integer)
                client.Config.ConnectTimeout = value
                client.Config.ReadTimeout = value
                client.Config.DataConnectionConnectTimeout = value
                client.Config.DataConnectionReadTimeout = value
            End Set
        End Property

        Public Property TransferType As FTPTransferType
            Get
                Return If(client.Config.UploadDataType = FtpDataType.ASCII, FTPTransferType.ASCII, FTPTransferType.BINARY)
            End Get
            Set(ByVal value As FTPTransferType)
                Dim t As FtpDataType = If(value = FTPTransferType.ASCII, FtpDataType.ASCII, FtpDataType.Binary)
                client.Config.UploadDataType = t : client.Config.DownloadDataType = t
            End Set
        End Property

        Public Property ConnectMode As FTPConnectMode
            Get
                Return If(client.Config.DataConnectionType = FtpDataConnectionType.PORT, FTPConnectMode.ACTIVE, FTPConnectMode.PASV)
            End Get
            Set(ByVal value As FTPConnectMode)
                client.Config.DataConnectionType = If(value = FTPConnectMode.ACTIVE, FtpDataConnectionType.PORT, FtpDataConnectionType.PASV)
            End Set
        End Property

        Public ReadOnly Property Connected As Boolean
            Get
                Return client.IsConnected
            End Get
        End Property

        Public Sub DebugResponses(ByVal bOn As Boolean)
            If bOn Then
                client.LegacyLogger = Sub(lvl, msg) Diagnostics.Debug.WriteLine(msg)
            Else
                client.LegacyLogger = Nothing
            End If
        End Sub

        Public Sub Connect()
            client.Host = RemoteHost
            client.Port = ControlPort
        End Sub

        Public Sub Login(ByVal sUser As String, ByVal sPass As String)
            client.Host = RemoteHost
            client.Port = ControlPort
            client.Credentials = New NetworkCredential(sUser, sPass)
            client.Connect()
        End Sub

        Public Sub Quit()
            client.Disconnect()
        End Sub

        Public Sub QuitImmediately()
            client.Dispose()
        End Sub

        Public Sub ChDir(ByVal sDir As String)
            client.SetWorkingDirectory(sDir)
        End Sub

        Public Sub CdUp()
            client.Config.SanitizeTraversal = False
            client.SetWorkingDirectory("..")
        End Sub

        Public Sub MkDir(ByVal sDir As String)
            client.CreateDirectory(sDir)
        End Sub

        ''' <summary>
        ''' Sends RMD, which the server refuses for a folder that is not empty.
        ''' </summary>
        Public Sub RmDir(ByVal sDir As String)
            Dim reply As FtpReply = client.Execute("RMD " & sDir)
            ' A refused RMD surfaces here as FluentFTP's FtpCommandException, where the edtFTPnet
            ' client reports failed replies as its own FTPException.
            If Not reply.Success Then Throw New FluentFTP.Exceptions.FtpCommandException(reply)
        End Sub

        Public Sub Delete(ByVal sFile As String)
            client.DeleteFile(sFile)
        End Sub

        Public Function Dir(ByVal sDir As String) As String()
            Return client.GetNameListing(sDir)
        End Function

        Public Function DirDetails(ByVal sDir As String) As FTPFile()
            Return Array.ConvertAll(client.GetListing(sDir), Function(f) New FTPFile(f.Name, f.Type = FtpObjectType.Directory))
        End Function

        Public Function ModTime(ByVal sFile As String) As Date
            Return client.GetModifiedTime(sFile)
        End Function

        Public Sub [Get](ByVal sLocal As String, ByVal sRemote As String)
            client.DownloadFile(sLocal, sRemote)
        End Sub

        Public Sub Put(ByVal sLocal As String, ByVal sRemote As String)
            client.UploadFile(sLocal, sRemote)
        End Sub
    End Class

End Namespace
