' Helpers for borderless forms. SetFormMover lets the user drag a form by its top band,
' SetFormTaskbarMin has empty members, and FormRound clips a form to a rounded rectangle.
' SetFormMover hooks the form's mouse events: a left press in the band starts a drag, mouse moves
' shift the form, and a left release ends the drag.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Drawing

Namespace velbevex.form
Public Class SetFormMover
    Private _form As System.Windows.Forms.Form
    Public is_mover As Boolean = False
    Public _point As Point
    Public _fw As Integer

    Public Sub New(ls_form As System.Windows.Forms.Form, Optional fw As Integer = 5)
        Me._form = ls_form
        Me._fw = fw
        AddHandler Me._form.MouseDown, AddressOf _mouse_down
        AddHandler Me._form.MouseMove, AddressOf _mouse_mover
        AddHandler Me._form.MouseUp, AddressOf _mouse_up
    End Sub

    Sub _mouse_down(sender As Object, e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            ' fw is a percentage of the form height, compared using floating division. With height
            ' 400 and fw 5, a press at Y up to 20 starts a drag.
            If e.Location.Y / Me._form.Size.Height * 100 <= Me._fw Then
                Me.is_mover = True
                Me._point = e.Location
            End If
        End If
    End Sub

    Sub _mouse_mover(sender As Object, e As MouseEventArgs)
        If Me.is_mover Then
            ' _point is the press position in client coordinates. Because the form moves with the
            ' cursor, the offset from it is the distance dragged since the previous move.
            Me._form.Location = New Point(Me._form.Location.X + (e.X - Me._point.X), Me._form.Location.Y + (e.Y - Me._point.Y))
        End If
    End Sub

    Sub _mouse_up(sender As Object, e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            Me.is_mover = False
        End If
    End Sub
End Class


Public Class SetFormTaskbarMin
    Public Sub New()

    End Sub

    Public Shared Sub SetForm(ls_form As System.Windows.Forms.Form)

    End Sub


End Class

Public Class FormRound
    Public Sub New(_from As System.Windows.Forms.Form)
        '设置窗体为圆角
        '创建绘图目标
        Dim _GraphicsPath As New System.Drawing.Drawing2D.GraphicsPath
        Dim _x As Integer = 0
        Dim _y As Integer = 0
        Dim _width As Integer = _from.Size.Width
        Dim _height As Integer = _from.Size.Height
        Dim _arcLong As Integer = 40
        Dim _g As Graphics = _from.CreateGraphics
        '设置左上边弧线
        _GraphicsPath.AddArc(_x, _y, _arcLong, _arcLong, 180, 90)
        '设置右上弧线
        _GraphicsPath.AddArc(_width - _arcLong, _y, _arcLong, _arcLong, 270, 90)
        '设置右下弧线
        _GraphicsPath.AddArc(_width - _arcLong, _height - _arcLong, _arcLong, _arcLong, 0, 90)
        '设置左下弧线
        _GraphicsPath.AddArc(_x, _height - _arcLong, _arcLong, _arcLong, 90, 90)
        '结合
        _GraphicsPath.CloseAllFigures()
        ' The region is built once from the size at construction, so the 40-pixel corner arcs fit
        ' only that size.
        _from.Region = New Region(_GraphicsPath)
        _g.Dispose()
    End Sub

End Class
End Namespace
