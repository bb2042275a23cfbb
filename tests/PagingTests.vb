Imports velbevex.data.page

Public Class PagingTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts from a freshly made numbers
    ''' table holding 1 to 25.
    ''' </summary>
    Public Sub New()
        Dim sql As New velbevex.data.sql(ConnectionString())
        sql.sqlcmd("drop table if exists numbers")
        sql.sqlcmd("create table numbers(n int)")
        ' The values are joined into one statement, such as "(1),(2),...,(25)".
        sql.sqlcmd("insert into numbers values " & String.Join(",", Enumerable.Range(1, 25).Select(Function(n) "(" & n & ")")))
    End Sub

    Private Shared Function Numbers(table As DataTable) As Integer()
        Return table.Rows.Cast(Of DataRow)().Select(Function(row) CInt(row("n"))).ToArray()
    End Function

    ''' <summary>
    ''' Both bounds are inclusive, so Range(21, 25) gives five numbers.
    ''' </summary>
    Private Shared Function Range(first As Integer, last As Integer) As Integer()
        Return Enumerable.Range(first, last - first + 1).ToArray()
    End Function

    <Fact>
    Public Sub ThePageSourceGivesEachPageAndStopsAtTheEnds()
        Dim source As New data_page_source(ConnectionString(), "select n from numbers", 10)
        ' 25 rows at 10 per page round up to 3 pages, and the count comes back as a Long.
        Assert.Equal(3L, source.page_count)
        Assert.Equal(Range(1, 10), Numbers(source.GetData()))
        ' Going back from page 1 stays on page 1 and returns it again.
        Assert.Equal(Range(1, 10), Numbers(source.GetPreData()))
        Assert.Equal(Range(11, 20), Numbers(source.GetNextData()))
        Assert.Equal(Range(21, 25), Numbers(source.GetNextData()))
        ' Going forward from the last page likewise repeats that page, the five rows 21 to 25.
        Assert.Equal(Range(21, 25), Numbers(source.GetNextData()))
        Assert.Equal(Range(11, 20), Numbers(source.GetCoustData(2)))
        ' Page 4 is past the 3 pages, so the source keeps page 2, and page_index, a string, still
        ' reads "2".
        Assert.Equal(Range(11, 20), Numbers(source.GetCoustData(4)))
        Assert.Equal("2", source.page_index)
    End Sub

    <Fact>
    Public Sub AQueryWithNoRowsHasNoPages()
        Dim source As New data_page_source(ConnectionString(), "select n from numbers where n > 100", 10)
        ' With no rows the count is 0 and the index is "0", and every move returns Nothing instead
        ' of an empty table.
        Assert.Equal(0L, source.page_count)
        Assert.Equal("0", source.page_index)
        Assert.Null(source.GetNextData())
        Assert.Null(source.GetPreData())
        Assert.Null(source.GetCoustData(1))
    End Sub

    <Fact>
    Public Sub AFailingQueryShowsItsErrorsAndGivesNoPage()
        Dim page As New DataTable
        ' The page starts as a non-null table, so the later Null check proves GetData returned
        ' Nothing. The failure raises two message boxes.
        Assert.Equal(2, MessageBoxesDuring(Sub() page = New data_page_source(ConnectionString(), "select n from no_such_table", 10).GetData()))
        Assert.Null(page)
    End Sub

    <Fact>
    Public Sub ThePagingToolbarTurnsTheGridsPages()
        Using form As New Form()
            Dim flow As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 40}
            Dim grid As New DataGridView With {.Dock = DockStyle.Fill, .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .AllowUserToAddRows = False}
            form.Controls.Add(grid)
            form.Controls.Add(flow)
            form.Show()
            ' The pager fills the flow panel with buttons, a text box and a label, and loads page
            ' 1 into the grid straight away.
            Dim pager As New add_pange_control(flow, New data_page_source(ConnectionString(), "select n from numbers", 10), grid)
            Dim press = Sub(text As String) flow.Controls.OfType(Of Button)().Single(Function(b) b.Text = text).PerformClick()
            Dim box = flow.Controls.OfType(Of TextBox)().Single()
            Dim label = flow.Controls.OfType(Of Label)().Single()
            Dim first = Function() CInt(grid.Rows(0).Cells("n").Value)
            Assert.Equal("第1页 / 共3页", label.Text)
            Assert.Equal(10, grid.Rows.Count)
            press("下一页")
            Assert.Equal("第2页 / 共3页", label.Text)
            Assert.Equal(11, first())
            press("上一页")
            Assert.Equal(1, first())
            ' With no row selected, the next press must still turn the page.
            grid.ClearSelection()
            press("下一页")
            Assert.Equal(11, first())
            press("上一页")
            ' Non-digits are stripped as they are typed, so "a9b" becomes "9".
            box.Text = "a9b"
            Assert.Equal("9", box.Text)
            ' 9 is more than the 3 pages, so the jump lands on page 3 and rewrites the box. The 0
            ' entered below is raised to 1 in the same way.
            press("跳转")
            Assert.Equal("3", box.Text)
            Assert.Equal("第3页 / 共3页", label.Text)
            Assert.Equal(21, first())
            Assert.Equal(5, grid.Rows.Count)
            box.Text = "0"
            press("跳转")
            Assert.Equal("1", box.Text)
            Assert.Equal(1, first())
            ' Refreshing reloads the data without leaving page 1.
            press("刷新")
            Assert.Equal("第1页 / 共3页", label.Text)
        End Using
    End Sub
End Class
