Namespace lh_SqlServerSelect.lh.form
''' <summary>
''' Lets a form be dragged by a strip along its top: mouse down starts the drag, mouse move shifts
''' the form, and left-button release ends it.
''' </summary>
Public Class SetFormMover
    Private _form As System.Windows.Forms.Form
    ''' <summary>
    ''' True only between a qualifying left-button press and the next left-button release.
    ''' </summary>
    Public is_mover As Boolean = False
    Public _point As Point

    ''' <summary>
    ''' Height of the drag strip as a percentage of the form height.
    ''' </summary>
    Public _fw As Integer
    Public Sub New(ls_form As System.Windows.Forms.Form, Optional ByVal fw As Integer = 5)
        _form = ls_form
        _fw = fw
        AddHandler _form.MouseDown, AddressOf _mouse_down
        AddHandler _form.MouseMove, AddressOf _mouse_mover
        AddHandler _form.MouseUp, AddressOf _mouse_up
    End Sub
    Public Sub _mouse_down(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' The division is floating point, so with a height of 400 and _fw of 5, clicks with Y
            ' from 0 to 20 start a drag.
            If e.Location.Y / _form.Size.Height * 100 <= _fw Then
                is_mover = True
                ' Remembers where the form was grabbed, in form coordinates.
                _point = e.Location
            End If
        End If
    End Sub
    Public Sub _mouse_mover(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If is_mover = False Then
            Return
        End If

        ' e is relative to the form, so e minus _point is how far the cursor has moved away from
        ' the grab spot; shifting the form by that amount keeps the same spot under the cursor.
        _form.Location = New Point(
                                          (_form.Location.X + (e.X - _point.X)),
                                          (_form.Location.Y + (e.Y - _point.Y))
                                          )
    End Sub
    Public Sub _mouse_up(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            is_mover = False
        End If
    End Sub
End Class
End Namespace
