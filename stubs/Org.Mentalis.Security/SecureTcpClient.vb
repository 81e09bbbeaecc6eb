' Stand-in for the Mentalis.org security library (not served here): only the TLS client members
' that TaskRunner's TRNet/POP3.vb calls, handing the work on to SslStream.
Imports System
Imports System.IO
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Authentication

Namespace Org.Mentalis.Security.Ssl

    Public Enum SecureProtocol
        Tls1
    End Enum

    Public Enum ConnectionEnd
        Client
    End Enum

    Public Enum CredentialVerification
        Auto
    End Enum

    Public Enum SecurityFlags
        [Default]
    End Enum

    Public Enum SslAlgorithms
        ALL
    End Enum

    Public Class SecurityOptions
        Friend ReadOnly CommonName As String

        Public Sub New(ByVal protocol As SecureProtocol, ByVal certificate As Object, ByVal entity As ConnectionEnd, _
                       ByVal verificationType As CredentialVerification, ByVal verifier As Object, ByVal sCommonName As String, _
                       ByVal flags As SecurityFlags, ByVal allowedAlgorithms As SslAlgorithms, ByVal requestHandler As Object)
            ' Only the common name is kept. The protocol, certificate, verification type,
            ' verifier, flags, algorithms and request handler are ignored, whereas the Mentalis
            ' class keeps them for the connection to use.
            CommonName = sCommonName
        End Sub
    End Class

    Public Class SecureTcpClient
        Private ReadOnly tcp As New TcpClient()
        Private ReadOnly opts As SecurityOptions
        Private stream As SecureNetworkStream

        Public Sub New(ByVal options As SecurityOptions)
            opts = options
        End Sub

        Public Property ReceiveTimeout As Integer
            Get
                Return tcp.ReceiveTimeout
            End Get
            Set(ByVal value As Integer)
                tcp.ReceiveTimeout = value
            End Set
        End Property

        Public ReadOnly Property ReceiveBufferSize As Integer
            Get
                Return tcp.ReceiveBufferSize
            End Get
        End Property

        ''' <summary>
        ''' Connects and negotiates TLS, verifying the server's certificate against the common name;
        ''' a validation callback set in ServicePointManager decides instead, where there is one.
        ''' </summary>
        Public Sub Connect(ByVal sHost As String, ByVal iPort As Integer)
            tcp.Connect(sHost, iPort)
            Dim ssl As New SslStream(tcp.GetStream(), False, Function(sender, cert, chain, errors)
                                                                 If Net.ServicePointManager.ServerCertificateValidationCallback IsNot Nothing Then
                                                                     Return Net.ServicePointManager.ServerCertificateValidationCallback(sender, cert, chain, errors)
                                                                 End If
                                                                 Return errors = SslPolicyErrors.None
                                                             End Function)
            ssl.ReadTimeout = tcp.ReceiveTimeout
            ' Whatever SecureProtocol the options named, TLS 1.2, 1.1 or 1.0 may be negotiated,
            ' with revocation checked.
            ssl.AuthenticateAsClient(opts.CommonName, Nothing, SslProtocols.Tls12 Or SslProtocols.Tls11 Or SslProtocols.Tls, True)
            stream = New SecureNetworkStream(ssl, tcp.GetStream())
        End Sub

        Public Function GetStream() As SecureNetworkStream
            Return stream
        End Function

        Public Sub Close()
            tcp.Close()
        End Sub
    End Class

    Public Class SecureNetworkStream
        Private ReadOnly ssl As SslStream
        Private ReadOnly raw As NetworkStream

        Friend Sub New(ByVal sslStream As SslStream, ByVal rawStream As NetworkStream)
            ssl = sslStream : raw = rawStream
        End Sub

        Public ReadOnly Property DataAvailable As Boolean
            Get
                Return raw.DataAvailable
            End Get
        End Property

        Public Function Read(ByVal buffer As Byte(), ByVal offset As Integer, ByVal count As Integer) As Integer
            Return ssl.Read(buffer, offset, count)
        End Function

        Public Sub Write(ByVal buffer As Byte(), ByVal offset As Integer, ByVal count As Integer)
            ssl.Write(buffer, offset, count)
        End Sub

        Public Sub Close()
            ssl.Close()
        End Sub
    End Class

End Namespace
