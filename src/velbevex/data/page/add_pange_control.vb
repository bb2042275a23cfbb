' Adds a paging toolbar to a FlowLayoutPanel and binds pages from a data_page_source to any
' control that has a DataSource property. Each button handler first records the DataGridView
' selection. It then assigns the page returned by the source through reflection, and then calls
' showcount, which updates the label and restores the selection. The source keeps page_index and
' page_count; this class only reads them to guard the buttons and to clamp the typed page number.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Text.RegularExpressions


Namespace velbevex.data.page
Public Class add_pange_control
    Private _page_source As data_page_source
    Private _ShowControl As Control

    Private _button_refurbish As New Button
    Private _button_nextpage As New Button
    Private _button_perpage As New Button
    Private _button_coustpage As New Button
    Private _textbox_pageindex As New TextBox
    Private _label_pageinfo As New Label

    ''' <summary>
    ''' Row selected and first visible row on the page last left, reapplied after each page change.
    ''' </summary>
    Private _row_selected_index As Integer = 0
    Private _filst_row_index As Integer = 0

    Public Sub New(floyLayoutPanel As FlowLayoutPanel, page_source As data_page_source, Showcontrol As Control)
        Me._page_source = page_source
        Me._ShowControl = Showcontrol

        Me._button_refurbish.Text = "刷新"
        Me._button_nextpage.Text = "下一页"
        Me._button_perpage.Text = "上一页"
        Me._button_coustpage.Text = "跳转"

        Me._textbox_pageindex.Text = 0
        Me._textbox_pageindex.TextAlign = HorizontalAlignment.Center
        Me._textbox_pageindex.MaxLength = 8
        Me._textbox_pageindex.Size = Me._button_refurbish.Size

        Me._label_pageinfo.Text = "第"
        Me._label_pageinfo.AutoSize = False
        Me._label_pageinfo.TextAlign = ContentAlignment.MiddleCenter
        Me._label_pageinfo.Size = New Size(Me._button_refurbish.Size.Width * 2, Me._button_refurbish.Size.Height)
        Me._label_pageinfo.Padding = Me._button_refurbish.Padding
        Me._label_pageinfo.Margin = Me._button_refurbish.Margin

        floyLayoutPanel.Controls.Add(Me._button_refurbish)
        floyLayoutPanel.Controls.Add(Me._label_pageinfo)
        floyLayoutPanel.Controls.Add(Me._button_perpage)
        floyLayoutPanel.Controls.Add(Me._button_nextpage)
        floyLayoutPanel.Controls.Add(Me._textbox_pageindex)
        floyLayoutPanel.Controls.Add(Me._button_coustpage)


        AddHandler Me._button_refurbish.Click, AddressOf button_refurbish_click
        AddHandler Me._button_perpage.Click, AddressOf button_per_click
        AddHandler Me._button_nextpage.Click, AddressOf button_next_click
        AddHandler Me._button_coustpage.Click, AddressOf button_coust_click
        AddHandler Me._textbox_pageindex.TextChanged, AddressOf text_changed

        ' The shown control must expose a public DataSource property. It is set through reflection
        ' so that DataGridView and other bound controls share one code path.
        Me._ShowControl.GetType.GetProperty("DataSource").SetValue(Me._ShowControl, Me._page_source.GetData, Nothing)

        Me.showcount()
    End Sub

    Private Sub button_refurbish_click(sender As Object, e As EventArgs)
        Me.record_selecte_index()
        Me._ShowControl.GetType.GetProperty("DataSource").SetValue(Me._ShowControl, Me._page_source.GetData, Nothing)
        Me.showcount()
    End Sub

    Private Sub button_per_click(sender As Object, e As EventArgs)
        ' On page 1 there is no earlier page, so the click does nothing.
        If Me._page_source.page_index = 1 Then Exit Sub
        Me.record_selecte_index()
        Me._ShowControl.GetType.GetProperty("DataSource").SetValue(Me._ShowControl, Me._page_source.GetPreData, Nothing)
        Me.showcount()
    End Sub

    Private Sub button_next_click(sender As Object, e As EventArgs)
        ' At or past the last page the click is ignored.
        If Me._page_source.page_index >= Me._page_source.page_count Then Exit Sub
        Me.record_selecte_index()
        Me._ShowControl.GetType.GetProperty("DataSource").SetValue(Me._ShowControl, Me._page_source.GetNextData, Nothing)
        Me.showcount()
    End Sub

    Private Sub button_coust_click(sender As Object, e As EventArgs)

        If String.IsNullOrWhiteSpace(Me._textbox_pageindex.Text) Then Exit Sub
        ' Clamps the typed number into 1..page_count. With 5 pages, typing 9 becomes 5 and typing
        ' 0 becomes 1. If the result equals the current page, nothing reloads.
        If CInt(Me._textbox_pageindex.Text) > Me._page_source.page_count Then Me._textbox_pageindex.Text = Me._page_source.page_count.ToString
        If CInt(Me._textbox_pageindex.Text) < 1 Then Me._textbox_pageindex.Text = "1"
        If Me._page_source.page_index = CInt(Me._textbox_pageindex.Text) Then Exit Sub

        Me.record_selecte_index()
        Me._ShowControl.GetType.GetProperty("DataSource").SetValue(Me._ShowControl, Me._page_source.GetCoustData(CInt(Me._textbox_pageindex.Text)), Nothing)
        Me.showcount()
    End Sub

    Private Sub text_changed(sender As Object, e As EventArgs)
        ' Keeps only the first run of one to eight digits, so "a12b3" becomes "12" and text with
        ' no digits becomes empty. This keeps CInt in button_coust_click within Integer range.
        Dim r As New Regex("\d{1,8}")
        Me._textbox_pageindex.Text = r.Match(Me._textbox_pageindex.Text).Value
    End Sub

    Public Sub showcount()
        ' With page_index 2 and page_count 5 the label reads 第2页 / 共5页.
        Me._label_pageinfo.Text = "第" + Me._page_source.page_index.ToString + "页 / 共" + Me._page_source.page_count.ToString + "页"
        Me.restore_selected()
    End Sub

    ''' <summary>
    ''' Only an exact DataGridView is handled. With no selected row the last positions are kept.
    ''' </summary>
    Public Sub record_selecte_index()

        If Me._ShowControl.GetType = GetType(DataGridView) Then
            Dim DataGridView As DataGridView = Me._ShowControl
            If DataGridView.SelectedRows.Count = 0 Then Exit Sub
            ' Called before the data source is replaced, so the positions come from the page being
            ' left.
            Me._row_selected_index = DataGridView.SelectedRows.Item(0).Index
            Me._filst_row_index = DataGridView.FirstDisplayedScrollingRowIndex
        End If

    End Sub

    Public Sub restore_selected()

        If Me._ShowControl.GetType = GetType(DataGridView) Then
            Dim DataGridView As DataGridView = Me._ShowControl
            ' Both saved indexes must exist on the new page. For example, a saved row 30 on a
            ' 20-row page fails this test, so the last row, index 19, is selected instead and no
            ' scrolling is applied.
            If DataGridView.Rows.Count - 1 >= Me._row_selected_index And DataGridView.Rows.Count - 1 >= Me._filst_row_index Then
                DataGridView.Rows(Me._row_selected_index).Selected = True
                DataGridView.FirstDisplayedScrollingRowIndex = Me._filst_row_index
            Else
                If DataGridView.Rows.Count > 0 Then DataGridView.Rows(DataGridView.Rows.Count - 1).Selected = True
            End If

        End If

    End Sub

End Class
End Namespace
