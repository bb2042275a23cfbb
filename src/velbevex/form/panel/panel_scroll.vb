' Switches between the child panels of a host panel with a horizontal slide. The constructor
' collects each direct child whose type is exactly Panel and parks it just past the host's right
' edge. setshow then brings one panel to the front and slides it in, moving the current panel
' along with it. _index tracks the panel in view, with -1 meaning none yet.
Imports System.Windows.Forms
Imports System.Drawing


Namespace velbevex.form.panel
Public Class panel_scroll
    Private _index As Integer
    Private _index_count As Integer

    Private _paren_panel As System.Windows.Forms.Panel
    Private _panel(-1) As System.Windows.Forms.Panel

    Public Sub New(ByVal panel As System.Windows.Forms.Panel)
        Me._paren_panel = panel

        For Each _control As Control In Me._paren_panel.Controls

            If _control.GetType = GetType(System.Windows.Forms.Panel) Then
                ' The array starts empty and grows by one for each panel, in Controls order, which
                ' is the order that setshow indexes.
                ReDim Preserve _panel(_panel.Count)
                Me._panel(_panel.Count - 1) = _control
                _control.Location = New Point(Me._paren_panel.Size.Width, 0)
            End If

        Next

        Me._index = -1
        _index_count = _panel.Count
    End Sub

    Public Sub setshow(index As Integer, fx As Integer, Optional sd As Integer = 50)

        ' -10 is the value that hides the host; any other call shows the host first.
        If index = -10 Then
            Me._paren_panel.Visible = False
        Else
            Me._paren_panel.Visible = True

            ' Indexes past the last panel, and the panel already in view, are ignored.
            If index > Me._index_count - 1 Or index = Me._index Then Exit Sub

            Me._panel(index).BringToFront()

            ' fx 1 slides in from the right and fx 2 from the left; fx 0 shows the panel at once.
            ' Any other value only brings the panel to front and leaves _index unchanged.
            Select Case fx
                Case 1
                    Dim p_new As Point

                    Me._panel(index).Location = New System.Drawing.Point(Me._paren_panel.Size.Width, 0)
                    p_new = Me._panel(index).Location

                    ' Each step moves both panels by sd pixels and pumps messages so the motion is
                    ' painted. With a width of 320 and sd of 50, the new panel goes 320, 270, ...,
                    ' 20, -30, and the overshoot is snapped back to 0 below.
                    While Not p_new.X <= 0
                        Application.DoEvents()
                        Me._panel(index).Location = New System.Drawing.Point(Me._panel(index).Location.X - sd, 0)
                        If Not Me._index = -1 Then Me._panel(Me._index).Location = New System.Drawing.Point(Me._panel(Me._index).Location.X - sd, 0)
                        p_new = Me._panel(index).Location
                    End While

                    If Not Me._panel(index).Location.X = 0 Then
                        Me._panel(index).Location = New System.Drawing.Point(0, 0)
                    End If

                    Me._index = index
                Case 2
                    Dim p_new As Point

                    Me._panel(index).Location = New System.Drawing.Point(Me._paren_panel.Size.Width * -1, 0)
                    p_new = Me._panel(index).Location

                    While Not p_new.X >= 0
                        Application.DoEvents()
                        Me._panel(index).Location = New System.Drawing.Point(Me._panel(index).Location.X + sd, 0)
                        If Not Me._index = -1 Then Me._panel(Me._index).Location = New System.Drawing.Point(Me._panel(Me._index).Location.X + sd, 0)
                        p_new = Me._panel(index).Location
                    End While

                    If Not Me._panel(index).Location.X = 0 Then
                        Me._panel(index).Location = New System.Drawing.Point(0, 0)
                    End If
                    Me._index = index
                Case 0
                    Me._panel(index).Location = New System.Drawing.Point(0, 0)
                    Me._index = index
            End Select

        End If
    End Sub
End Class
End Namespace
