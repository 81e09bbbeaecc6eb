Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Cryptography.X509Certificates
Imports System.Threading

''' <summary>A scripted server on 127.0.0.1 and a free port; Serve runs on its own thread.</summary>
Public MustInherit Class LoopbackPeer : Implements IDisposable
    ''' <summary>
    ''' Port 0 lets the operating system pick a free port; Port reports the real number only after
    ''' Start, which each subclass calls from its constructor.
    ''' </summary>
    Protected ReadOnly listener As New TcpListener(IPAddress.Loopback, 0)

    Protected Sub StartServing()
        ' Start runs before the thread exists, so a client can connect as soon as the constructor
        ' returns, and its connection waits in the backlog until Serve accepts it.
        listener.Start()
        ' The thread is a background thread, so a Serve blocked on a silent socket does not keep
        ' the test process alive.
        Dim t As New Thread(AddressOf Serve) With {.IsBackground = True}
        t.Start()
    End Sub

    Protected MustOverride Sub Serve()

    Public ReadOnly Property Port As Integer
        Get
            Return CType(listener.LocalEndpoint, IPEndPoint).Port
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stopping the listener makes a pending AcceptTcpClient throw, and both subclasses swallow
        ' that exception in Serve.
        listener.Stop()
    End Sub
End Class

''' <summary>A scripted SMTP server that takes one message and keeps its text.</summary>
Public Class SmtpPeer : Inherits LoopbackPeer
    ''' <summary>
    ''' Written by the server thread after the closing "." line; it stays Nothing until then, and
    ''' tests poll it for that reason.
    ''' </summary>
    Public Message As String

    Public Sub New()
        StartServing()
    End Sub

    Protected Overrides Sub Serve()
        Try
            Using client As TcpClient = listener.AcceptTcpClient(), stream As NetworkStream = client.GetStream()
                ' After 20 s without input ReadLine throws, which ends Serve through its Catch.
                client.ReceiveTimeout = 20000
                ' SMTP replies end in CRLF, and AutoFlush sends each reply at once instead of
                ' leaving it in the writer's buffer.
                Dim reader As New StreamReader(stream), writer As New StreamWriter(stream) With {.AutoFlush = True, .NewLine = vbCrLf}
                ' The 220 greeting goes out before anything is read, as an SMTP client waits for
                ' it.
                writer.WriteLine("220 peer ready")
                Do
                    Dim sLine As String = reader.ReadLine()
                    If sLine Is Nothing Then Exit Do
                    If sLine.StartsWith("DATA") Then
                        writer.WriteLine("354 go on")
                        ' Lines up to the lone "." are kept as sent, with no removal of leading
                        ' dots, and each is ended with the platform newline by AppendLine.
                        Dim body As New Text.StringBuilder
                        Do
                            sLine = reader.ReadLine()
                            If sLine = "." Then Exit Do
                            body.AppendLine(sLine)
                        Loop
                        Message = body.ToString()
                        writer.WriteLine("250 queued")
                    ElseIf sLine.StartsWith("QUIT") Then
                        writer.WriteLine("221 bye")
                        Exit Do
                    Else
                        writer.WriteLine("250 ok")
                    End If
                Loop
            End Using
        Catch ex As Exception
        End Try
    End Sub
End Class

''' <summary>
''' A scripted mail server on 127.0.0.1: each connection gets the next list of message ids; a
''' password other than "secret" is refused. POP3 (optionally over TLS) or IMAP.
''' </summary>
Public Class MailPeer : Inherits LoopbackPeer
    ''' <summary>
    ''' One id list for each connection the peer will serve; the number of lists passed in fixes how
    ''' many connections are accepted.
    ''' </summary>
    Private ReadOnly idLists As Queue(Of String())
    Private ReadOnly imap As Boolean
    Private ReadOnly cert As X509Certificate2

    ''' <summary>
    ''' Each ParamArray argument is one whole String array, e.g. New MailPeer(False, Nothing, {"a"},
    ''' {"a", "b"}) serves two connections.
    ''' </summary>
    Public Sub New(ByVal bImap As Boolean, ByVal certificate As X509Certificate2, ByVal ParamArray lists()() As String)
        imap = bImap : cert = certificate
        idLists = New Queue(Of String())(lists)
        StartServing()
    End Sub

    Protected Overrides Sub Serve()
        Try
            Do While idLists.Count > 0
                ' The list is taken before the accept, so it belongs to the next connection
                ' whichever client makes it.
                Dim ids As String() = idLists.Dequeue()
                Using client As TcpClient = listener.AcceptTcpClient()
                    client.ReceiveTimeout = 20000
                    Dim stream As Stream = client.GetStream()
                    ' With a certificate the TLS handshake happens straight after connecting,
                    ' before any greeting, so the client must speak TLS from the first byte and
                    ' accept this self-signed certificate.
                    If cert IsNot Nothing Then
                        Dim ssl As New SslStream(stream)
                        ssl.AuthenticateAsServer(cert)
                        stream = ssl
                    End If
                    Dim reader As New StreamReader(stream), writer As New StreamWriter(stream) With {.AutoFlush = True, .NewLine = vbCrLf}
                    If imap Then ServeImap(reader, writer, ids) Else ServePop(reader, writer, ids)
                End Using
            Loop
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ServePop(ByVal reader As StreamReader, ByVal writer As StreamWriter, ByVal ids As String())
        writer.WriteLine("+OK POP3 ready")
        Do
            Dim sLine As String = reader.ReadLine()
            If sLine Is Nothing Then Exit Do
            ' Commands are matched on an upper-case copy, while the password is read from the
            ' original line so its case still counts.
            Dim cmd As String = sLine.ToUpperInvariant()
            If cmd.StartsWith("PASS") Then
                ' Substring(5) skips "PASS ", so "PASS secret" gives "secret" and "+OK logged in";
                ' USER falls to the Else branch and any user name is accepted.
                writer.WriteLine(If(sLine.Substring(5) = "secret", "+OK logged in", "-ERR invalid password"))
            ElseIf cmd = "UIDL 1" Then
                ' Only the first id is reported, so ids needs at least one entry for this command.
                writer.WriteLine("+OK 1 " & ids(0))
            ElseIf cmd = "UIDL" Then
                ' A multi-line reply built with explicit CRLFs: for ids {"a", "b"} it sends "+OK",
                ' "1 a", "2 b" and the closing ".".
                writer.Write("+OK" & vbCrLf & String.Join("", ids.Select(Function(id, i) (i + 1) & " " & id & vbCrLf)) & "." & vbCrLf)
            ElseIf cmd = "QUIT" Then
                writer.WriteLine("+OK bye")
                Exit Do
            Else
                ' STAT, RETR, DELE and any other command get a bare "+OK" with no data.
                writer.WriteLine("+OK")
            End If
        Loop
    End Sub

    Private Sub ServeImap(ByVal reader As StreamReader, ByVal writer As StreamWriter, ByVal ids As String())
        writer.WriteLine("* OK IMAP4rev1 ready")
        Do
            Dim sLine As String = reader.ReadLine()
            If sLine Is Nothing Then Exit Do
            ' The line splits into at most three parts, e.g. "a1 LOGIN me secret" gives tag "a1",
            ' command "LOGIN" and args "me secret".
            Dim parts As String() = sLine.Split({" "c}, 3)
            Dim tag As String = parts(0), cmd As String = parts(1).ToUpperInvariant(), args As String = If(parts.Length > 2, parts(2), "")
            If cmd = "CAPABILITY" Then
                writer.WriteLine("* CAPABILITY IMAP4rev1")
            ElseIf cmd = "LOGIN" Then
                ' The password test looks for "secret" anywhere in the arguments; a refusal skips
                ' the shared tagged OK through Continue Do, while a success falls through to it.
                If Not args.Contains("secret") Then writer.WriteLine(tag & " NO [AUTHENTICATIONFAILED] invalid password") : Continue Do
            ElseIf cmd = "LIST" Then
                ' A LIST naming INBOX gets one selectable INBOX; any other LIST gets the \Noselect
                ' reply with an empty name that clients ask for to learn the "/" delimiter.
                writer.WriteLine(If(args.ToUpperInvariant().Contains("INBOX"), "* LIST (\HasNoChildren) ""/"" INBOX", "* LIST (\Noselect) ""/"" """""))
            ElseIf cmd = "EXAMINE" Or cmd = "SELECT" Then
                ' The EXISTS count equals the number of ids, and the fixed UIDVALIDITY of 7 is the
                ' same on every connection.
                writer.WriteLine("* " & ids.Length & " EXISTS")
                writer.WriteLine("* OK [UIDVALIDITY 7] ok")
                writer.WriteLine(tag & " OK [READ-ONLY] done")
                ' EXAMINE and SELECT have already sent their own tagged OK, so Continue Do keeps
                ' the shared one from being sent a second time.
                Continue Do
            ElseIf cmd = "UID" Then
                ' Every UID command, not only UID SEARCH, gets all the ids as a SEARCH reply and
                ' then the shared tagged OK.
                writer.WriteLine("* SEARCH " & String.Join(" ", ids))
            ElseIf cmd = "LOGOUT" Then
                writer.WriteLine("* BYE")
                writer.WriteLine(tag & " OK done")
                Exit Do
            End If
            ' CAPABILITY, a successful LOGIN, LIST, UID and any unknown command all end with this
            ' tagged OK.
            writer.WriteLine(tag & " OK done")
        Loop
    End Sub

    ''' <summary>A self-signed certificate for 127.0.0.1, made with openssl.</summary>
    Public Shared Function MakeCertificate() As X509Certificate2
        ' Each call writes its key and certificate files into a new temporary folder of its own.
        Dim sDir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sDir)
        For Each sArgs As String In {"req -x509 -newkey rsa:2048 -nodes -keyout k.pem -out c.pem -days 2 -subj /CN=127.0.0.1",
                                     "pkcs12 -export -in c.pem -inkey k.pem -out c.pfx -passout pass:x -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1"}
            Using p As Process = Process.Start(New ProcessStartInfo("openssl", sArgs) With {.WorkingDirectory = sDir, .UseShellExecute = False, .RedirectStandardError = True})
                ' Reading stderr to the end before WaitForExit keeps a full stderr pipe from
                ' stalling openssl while the test waits on it.
                p.StandardError.ReadToEnd()
                p.WaitForExit()
            End Using
        Next
        ' The password "x" matches the -passout pass:x given to openssl.
        Return New X509Certificate2(Path.Combine(sDir, "c.pfx"), "x")
    End Function
End Class
