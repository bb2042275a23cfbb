Namespace lh_SqlServerSelect.lh.form.panel
''' <summary>
''' Slides one child panel at a time into view inside an outer panel, pushing the current one out in
''' the same motion.
''' </summary>
Class panel_scroll
    ''' <summary>
    ''' 当前panel索引号,-1表示全部隐藏
    ''' </summary>
    Private _index As Integer
    ''' <summary>
    ''' The number of child panels collected by the constructor. Panels added later are not counted
    ''' or moved.
    ''' </summary>
    Private _index_count As Integer

    ''' <summary>
    ''' 最外圈panel
    ''' </summary>
    Private _paren_panel As System.Windows.Forms.Panel
    ''' <summary>
    ''' 内层panel容器
    ''' </summary>
    Private _panel As System.Windows.Forms.Panel() = New System.Windows.Forms.Panel() {}
    ''' <summary>
    ''' 滚动panel
    ''' </summary>
    ''' <param name="panel">外围的panel容器的名称,注:外围panel容器 需要大于 内收缩 panel容器.</param>
    Sub New(ByVal panel As System.Windows.Forms.Panel)
        Dim _c As Control
        _paren_panel = panel
        For Each _c In _paren_panel.Controls
            ' The exact type comparison skips controls of types derived from Panel, as well as
            ' every non-panel control.
            If _c.GetType = GetType(System.Windows.Forms.Panel) Then
                ' Grows the array by one slot for each match, keeping earlier entries.
                ReDim Preserve _panel(_panel.Count)
                _panel(_panel.Count - 1) = _c
                ' Parks each panel just past the right edge of the outer panel, where the outer
                ' panel clips it out of view.
                _c.Location = New System.Drawing.Point(_paren_panel.Size.Width(), 0)
            End If
        Next
        ''全部隐藏
        _index = -1
        _index_count = _panel.Count()
    End Sub

    ''' <param name="index">-10全部隐藏,其它是显示 </param>
    ''' <param name="fx">0无方向;1左到右;2右到左</param>
    ''' <param name="sd">移动速度</param>
    Public Sub setshow(ByVal index As Integer, ByVal fx As Integer, Optional ByVal sd As Integer = 50)
        ' -10 hides the whole outer panel and leaves _index unchanged, so the next call can still
        ' slide out the panel that was last shown.
        If index = -10 Then
            Me._paren_panel.Visible = False : Return
        End If
        Me._paren_panel.Visible = True
        ''索引值边界判断
        If index > (_index_count - 1) Or index = _index Then
            ' Asking for the panel already shown, or an index past the last panel, does nothing,
            ' apart from making the outer panel visible again.
            Return
        End If

        ''显示>索引值最前面
        _panel(index).BringToFront()
        ''图块移动效果
        Select Case fx
            Case 1
                Dim point_show As System.Drawing.Point '显示点
                ' Slides in from the right. With a width of 300 and sd of 50, the new panel passes
                ' through X positions 250, 200 and so on down to 0, and the old panel moves left
                ' by the same steps.
                _panel(index).Location = New System.Drawing.Point(_paren_panel.Size.Width(), 0)  '重定位到初始位置
                point_show = _panel(index).Location  '重定位到初始位置
                Do While point_show.X > 0
                    ' DoEvents lets the form repaint between steps. There is no timer, so the pace
                    ' depends on how fast each repaint runs.
                    Application.DoEvents()
                    _panel(index).Location = New System.Drawing.Point(_panel(index).Location.X() - sd, 0) ''显示
                    If _index <> -1 Then
                        _panel(_index).Location = New System.Drawing.Point(_panel(_index).Location.X() - sd, 0)    '隐藏
                    End If

                    point_show = _panel(index).Location  ''更新状态
                Loop
                ' If the width is not a multiple of sd, the loop overshoots. For example, a width
                ' of 320 ends at -30, so the panel is snapped back to 0.
                If _panel(index).Location.X <> 0 Then
                    _panel(index).Location = New System.Drawing.Point(0, 0)
                End If

                ''PANEL索引指定值
                _index = index
            Case 2
                Dim point_show As System.Drawing.Point '显示点
                ' This is the mirror image of case 1: the panel starts one width to the left and
                ' moves right in steps of sd until X reaches 0 or passes it.
                _panel(index).Location = New System.Drawing.Point(_paren_panel.Size.Width() * -1, 0)  '重定位到初始位置
                point_show = _panel(index).Location  '重定位到初始位置
                Do While point_show.X < 0
                    Application.DoEvents()
                    _panel(index).Location = New System.Drawing.Point(_panel(index).Location.X() + sd, 0) ''显示
                    If _index <> -1 Then
                        _panel(_index).Location = New System.Drawing.Point(_panel(_index).Location.X() + sd, 0)    '隐藏 
                    End If
                    point_show = _panel(index).Location  ''更新状态
                Loop
                If _panel(index).Location.X <> 0 Then
                    _panel(index).Location = New System.Drawing.Point(0, 0)
                End If
                ''PANEL索引指定值
                _index = index
            ' Shows the panel at once with no animation. The previously shown panel stays where it
            ' is, underneath.
            Case 0
                _panel(index).Location = New System.Drawing.Point(0, 0)
                _index = index
        End Select
    End Sub


End Class



End Namespace
