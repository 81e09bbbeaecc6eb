Namespace My.Resources

    ''' <summary>
    ''' The project's resources (My Project\Resources.resx).
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("TaskRunner.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property runner() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("runner"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module

End Namespace
