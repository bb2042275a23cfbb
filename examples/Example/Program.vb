' An example caller of the two libraries: picks a server with lh_SqlServerSelect.SelectServer, then pages
' a query in a borderless, rounded, draggable form made with velbevex.
' Start: mono Example.exe CONNECTION_STRING SELECT
Module Program
    <STAThread>
    Sub Main(args As String())
        If args.Length < 2 Then
            Console.WriteLine("Usage: Example.exe CONNECTION_STRING SELECT")
            Return
        End If

        Dim chooser As New lh_SqlServerSelect.SelectServer()
        chooser.ShowDialog()
        Console.WriteLine("GetServerNanme: " & chooser.GetServerNanme)
        Console.WriteLine("GetServerAdress: " & chooser.GetServerAdress)

        ' The top band the form is dragged by is the padding above the grid: 40 of 420 pixels, under 10%.
        Dim form As New Form With {.FormBorderStyle = FormBorderStyle.None, .Size = New Size(720, 420), .Padding = New Padding(8, 40, 8, 8), .StartPosition = FormStartPosition.CenterScreen}
        Dim grid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect}
        Dim toolbar As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 36}
        form.Controls.Add(grid)
        form.Controls.Add(toolbar)
        Dim mover As New velbevex.form.SetFormMover(form, 10)
        Dim round As New velbevex.form.FormRound(form)

        Dim pager As New velbevex.data.page.add_pange_control(toolbar, New velbevex.data.page.data_page_source(args(0), args(1), 10), grid)
        Dim close As New Button With {.Text = "关闭"}
        AddHandler close.Click, Sub() form.Close()
        toolbar.Controls.Add(close)
        Application.Run(form)
    End Sub
End Module
