Namespace TRUtils.Forms

    ''' <summary>
    ''' The NumericUpDown that the task editor uses; clsSR stores it by its Text.
    ''' </summary>
    Public Class NumericUpDwn
        Inherits NumericUpDown
    End Class

    ''' <summary>
    ''' A flat button whose image follows its state: normal, focused, hovered, pressed, disabled.
    ''' </summary>
    Public Class ImageButton
        Inherits Button

        ''' <summary>
        ''' SetImage substitutes imgNormal for any image it is given as Nothing, so after SetImage
        ''' only imgNormal itself can be Nothing.
        ''' </summary>
        Private imgNormal, imgFocus, imgHover, imgDown, imgDisabled As Image

        Public Sub New()
            ' A flat style with a zero border leaves the current image as the only visible state
            ' cue.
            FlatStyle = FlatStyle.Flat
            FlatAppearance.BorderSize = 0
        End Sub

        Public Sub SetImage(ByVal normal As Image, Optional ByVal focused As Image = Nothing, Optional ByVal hover As Image = Nothing, _
                            Optional ByVal pressed As Image = Nothing, Optional ByVal disabled As Image = Nothing)
            imgNormal = normal
            ' If(x, normal) falls back to normal when x is Nothing, so SetImage(img) alone shows
            ' img in every state.
            imgFocus = If(focused, normal) : imgHover = If(hover, normal)
            imgDown = If(pressed, normal) : imgDisabled = If(disabled, normal)
            ' False is passed because a new image set says nothing about whether the pointer is
            ' over the button.
            ShowState(False)
        End Sub

        ''' <summary>
        ''' Disabled outranks hover and hover outranks focus. The hover flag comes from the caller
        ''' because this method cannot tell where the pointer is.
        ''' </summary>
        Private Sub ShowState(ByVal bHover As Boolean)
            If Not Enabled Then
                Image = imgDisabled
            ElseIf bHover Then
                Image = imgHover
            Else
                Image = If(Focused, imgFocus, imgNormal)
            End If
        End Sub

        Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
            MyBase.OnMouseEnter(e) : ShowState(True)
        End Sub

        Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
            MyBase.OnMouseLeave(e) : ShowState(False)
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            ' The pressed image is set directly, so it overrides hover until OnMouseUp replaces
            ' it.
            MyBase.OnMouseDown(e) : Image = imgDown
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            ' e.Location is in client coordinates, so releasing over the button restores the hover
            ' image and releasing elsewhere restores the focus or normal image.
            MyBase.OnMouseUp(e) : ShowState(ClientRectangle.Contains(e.Location))
        End Sub

        Protected Overrides Sub OnEnabledChanged(ByVal e As EventArgs)
            ' Re-evaluated so that disabling the button shows imgDisabled at once.
            MyBase.OnEnabledChanged(e) : ShowState(False)
        End Sub

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e) : ShowState(False)
        End Sub

        Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
            MyBase.OnLostFocus(e) : ShowState(False)
        End Sub
    End Class

End Namespace
