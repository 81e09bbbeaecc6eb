Imports TaskRunner.frmMain
Imports System.Data.SQLite

Partial Public Class frmTask
    Inherits System.Windows.Forms.Form

    Private sLstTyp As String = ""
    Private iChk As Integer = -1

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' InitializeComponent must run before any control field below is used, because each field is
    ''' Nothing until it does.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only for an explicit Dispose call. On the finalizer path other managed
        ' objects may already be finalized, so the component container is left alone.
        If disposing Then
            ' components stays Nothing if InitializeComponent never creates the container, and
            ' this check avoids a NullReferenceException on that path.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            ' The HTML preview left for the viewer goes with the editor.
            Try
                If sPrvFile IsNot Nothing Then IO.File.Delete(sPrvFile)
            Catch
            End Try
        End If
        ' This runs on both paths so the base Form still releases its window handle and child
        ' controls.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer

#End Region

End Class
