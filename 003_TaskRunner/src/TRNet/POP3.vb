Imports System.Text

Namespace TRNet
Public Class POP3

    '###############################################################################
    ' Not going to hook faithful to the RFC, if it works it works
    '###############################################################################

    'Declare the socket as global
    Dim bCon As Boolean
    Dim tcp, st
    Dim bSSL As String  'As Boolean (need a third state)

    Public Function Connect(sSvr As String, iPort As Integer) As Boolean
        Dim s As Org.Mentalis.Security.Ssl.SecurityOptions

        If bSSL Then
            s = New Org.Mentalis.Security.Ssl.SecurityOptions(Org.Mentalis.Security.Ssl.SecureProtocol.Tls1, _
                                                                                        Nothing, _
                                                                                        Org.Mentalis.Security.Ssl.ConnectionEnd.Client, _
                                        Org.Mentalis.Security.Ssl.CredentialVerification.Auto, _
                                        Nothing, _
                                        sSvr, _
                                        Org.Mentalis.Security.Ssl.SecurityFlags.Default, _
                                        Org.Mentalis.Security.Ssl.SslAlgorithms.ALL, _
                                Nothing)


            tcp = New Org.Mentalis.Security.Ssl.SecureTcpClient(s)
        Else
            tcp = New System.Net.Sockets.TcpClient
        End If

        tcp.ReceiveTimeout = 10000
        'ATTEMPT TO CONNECT
        tcp.Connect(sSvr, iPort)

        'Don't forget to flip the flag like a switch. God forbid we miss this. What a waste of time!

        st = tcp.GetStream()
        If Microsoft.VisualBasic.Left(GetResponse, 3) = "+OK" Then
            bCon = True
            Return True
        End If

        s = Nothing
        ' A refused greeting closes the connection here, since Disconnect closes only a connected one.
        tcp.Close()

    End Function

    Public Function Login(User As String, passwd As String) As Boolean

        If bCon Then
            Dim sResp As String
            sResp = SendCmd("user " & User)
            If Microsoft.VisualBasic.Left(sResp, 3) = "+OK" Then
                sResp = SendCmd("pass " & passwd)
                If Microsoft.VisualBasic.Left(sResp, 3) = "+OK" Then
                    Login = True
                End If
            End If
        End If

    End Function

    Public Function Disconnect() As String
        Try
            If bCon Then

                'Two task in the QUIT
                'A) Send the cmd message so that the server will delete the messages selected previously
                'B) Kill the TCP socket and it's cousin the SSL Socket

                Dim sresp As String
                sresp = SendCmd("QUIT")

                'Close the socket
                tcp.Close()
                st.Close()

                Disconnect = sresp

            End If
        Catch
        End Try

    End Function

    Public ReadOnly Property MessageCount() As String
        Get
            Dim sResp As String

            'STAT 
            'Return the total number of messages...
            sResp = SendCmd("stat")
            If sResp = "" Then Return sResp

            'Parse the number of messages out. <TotalMessageCount>  (<TotalMessageSize>)
            'Screw it just use the beginning of the response. Trim off the beginning.
            Return Microsoft.VisualBasic.Left(sResp.Substring(4), Microsoft.VisualBasic.InStr(sResp.Substring(4), " ") - 1)

        End Get
    End Property

    Public Function MessageIDs() As String

        Dim sSing As String
        Dim sTot As String

        'Get the listing of the first message in the inbox (usually the latest message)
        sSing = SendCmd("UIDL 1")
        'trim the +OK out
        sSing = Microsoft.VisualBasic.Mid(sSing, 5)

        sTot = SendCmd("UIDL")
        sTot = Microsoft.VisualBasic.Mid(sTot, 7)

        MessageIDs = sSing & vbCrLf & sTot

    End Function

    Private Function SendCmd(ByVal sCmd As String) As String

        Dim bWrt() As Byte

        'Sends the message
        bWrt = System.Text.Encoding.ASCII.GetBytes(sCmd & vbCrLf)
        st.Write(bWrt, 0, bWrt.Length)

        Return (GetResponse)

    End Function

    Private Function GetResponse() As String

        Dim bSocketData() As Byte 'declare a Byte() to hold our data
        Dim s As String = Nothing 'declare a string to hold our server's response

        '##########################################################################################
        'Retrieve the first message
        '
        'Some resource says that the maximum size of the first message can be returned in a pop call
        'is 512 bytes.
        ReDim bSocketData(tcp.ReceiveBufferSize)
        Do
            'Get a message out of the socket as bSocketData...
            Dim iRead As Integer = st.Read(bSocketData, 0, bSocketData.Length)

            s = s & System.Text.Encoding.ASCII.GetString(bSocketData, 0, iRead)

            Array.Clear(bSocketData, 0, bSocketData.Length)

            System.Threading.Thread.Sleep(250)

        Loop While st.DataAvailable


        Return s

    End Function

    Public Property SSL() As Boolean
        Get
            Return bSSL
        End Get
        Set(value As Boolean)
            bSSL = value
        End Set
    End Property

End Class
End Namespace
