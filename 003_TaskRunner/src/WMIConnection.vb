Imports System.Management

''' <summary>
''' A WMI connection to the root\cimv2 namespace of MachineName ("localhost" for this machine).
''' </summary>
Public Class WMIConnection : Implements IDisposable
    Public MachineName As String = "localhost"
    Private scope As ManagementScope

    Public ReadOnly Property Connected() As Boolean
        Get
            Return scope IsNot Nothing AndAlso scope.IsConnected
        End Get
    End Property

    ''' <summary>
    ''' A machine that cannot be reached leaves Connected False.
    ''' </summary>
    Public Sub Connect()
        Try
            scope = New ManagementScope("\\" & MachineName & "\root\cimv2")
            scope.Connect()
        Catch ex As Exception
            Dim logs As New modFunc.clsMisc
            logs.LogHndlr("ErrTrace.log", ex.Message & vbCrLf & ex.StackTrace)
            logs.Dispose()
            scope = Nothing
        End Try
    End Sub

    Public Function RunQuery(ByVal sWql As String) As ManagementObjectCollection
        Using srch As New ManagementObjectSearcher(scope, New ObjectQuery(sWql))
            Return srch.Get()
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        scope = Nothing
    End Sub
End Class
