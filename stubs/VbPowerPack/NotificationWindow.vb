' Stand-in for the VbPowerPack notification window (not served here): the types and members that
' TaskRunner's frmMain sets, showing a small pop-up window at the bottom right of the screen.
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Namespace TaskRunner.VbPowerPack

    Public Enum BlendStyle
        Vertical
    End Enum

    Public Enum NotificationShowStyle
        Fade
    End Enum

    Public Class BlendFill
        Public ReadOnly Property Style As BlendStyle
        Public ReadOnly Property StartColor As Color
        Public ReadOnly Property FinishColor As Color

        Public Sub New(ByVal bsStyle As BlendStyle, ByVal cStart As Color, ByVal cFinish As Color)
            Style = bsStyle : StartColor = cStart : FinishColor = cFinish
        End Sub
    End Class

    ''' <summary>
    ''' Notify opens a pop-up that closes itself after the given time; a click on its text raises
    ''' LinkClicked with the tag given to Notify. Disposing this component leaves an open pop-up
    ''' to its own time.
    ''' </summary>
    Public Class NotificationWindow
        Inherits Component

        Public Property Blend As BlendFill
        Public Property Font As Font = SystemFonts.DefaultFont
        Public Property ForeColor As Color = SystemColors.ControlText
        Public Property ShowStyle As NotificationShowStyle
        Public Property CornerImage As Image
        Public Property TextIsHyperLink As Boolean

        Public Event LinkClicked(ByVal sender As Object, ByVal sTag As String)

        Public Sub Notify(ByVal sText As String, ByVal iMs As Integer, ByVal sTag As String)
            Dim frm As New Form With {.FormBorderStyle = FormBorderStyle.None, .ShowInTaskbar = False, .TopMost = True,
                                      .StartPosition = FormStartPosition.Manual, .Size = New Size(220, 110)}
            Dim area As Rectangle = Screen.PrimaryScreen.WorkingArea
            frm.Location = New Point(area.Right - frm.Width - 4, area.Bottom - frm.Height - 4)
            Dim lbl As Label
            If TextIsHyperLink Then
                Dim lnk As New LinkLabel With {.LinkColor = ForeColor}
                AddHandler lnk.LinkClicked, Sub(s, e)
                                                RaiseEvent LinkClicked(Me, sTag)
                                                frm.Close()
                                            End Sub
                lbl = lnk
            Else
                lbl = New Label()
            End If
            lbl.Text = sText : lbl.Font = Font : lbl.ForeColor = ForeColor : lbl.BackColor = Color.Transparent
            lbl.SetBounds(8, If(CornerImage Is Nothing, 8, CornerImage.Height + 8), frm.Width - 16, frm.Height - 16)
            frm.Controls.Add(lbl)
            Dim blendFill As BlendFill = Blend
            Dim img As Image = CornerImage
            AddHandler frm.Paint, Sub(s, e)
                                      If blendFill IsNot Nothing Then
                                          Using br As New LinearGradientBrush(frm.ClientRectangle, blendFill.StartColor, blendFill.FinishColor, LinearGradientMode.Vertical)
                                              e.Graphics.FillRectangle(br, frm.ClientRectangle)
                                          End Using
                                      End If
                                      If img IsNot Nothing Then e.Graphics.DrawImage(img, 4, 4)
                                      e.Graphics.DrawRectangle(SystemPens.WindowFrame, 0, 0, frm.Width - 1, frm.Height - 1)
                                  End Sub
            Dim tim As New Timer With {.Interval = Math.Max(1, iMs)}
            AddHandler tim.Tick, Sub(s, e)
                                     tim.Dispose()
                                     frm.Close()
                                 End Sub
            AddHandler frm.FormClosed, Sub(s, e) frm.Dispose()
            If ShowStyle = NotificationShowStyle.Fade Then
                frm.Opacity = 0
                Dim fade As New Timer With {.Interval = 50}
                AddHandler fade.Tick, Sub(s, e)
                                          frm.Opacity = Math.Min(1, frm.Opacity + 0.2)
                                          If frm.Opacity >= 1 Then fade.Dispose()
                                      End Sub
                fade.Start()
            End If
            frm.Show()
            tim.Start()
        End Sub
    End Class

End Namespace
