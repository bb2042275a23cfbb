Imports System.Data.Sql

Namespace lh_SqlServerSelect
Public Class SelectSqlserverDialog

    ''' <summary>
    ''' Key passed with every value to lh.security.DES.Encode in SaveSeting and to DES.Decode in
    ''' ReadSeting. If it is changed, values already stored are decoded with a different key than
    ''' the one they were encoded with.
    ''' </summary>
    Private DesKey As String = "6t5f%3"
    ''' <summary>
    ''' Set from the constructor. When False, Button5 saves and closes without showing the
    ''' confirmation message box.
    ''' </summary>
    Private IsShowSaveSuccessDialog As Boolean = True

    ''' <summary>
    ''' Created in int around Panel_main. The two radio buttons drive it through setshow.
    ''' </summary>
    Private panel_mover As velbevex.form.panel.panel_scroll
    ''' <summary>
    ''' Holds the enumeration thread started by sx so that FormClosing can abort it.
    ''' </summary>
    Private VThread As System.Threading.Thread

    ''' <summary>
    ''' ReadSeting fills the text boxes from stored settings before int lays out the panels.
    ''' </summary>
    Private Sub sqlserverlist_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ReadSeting()
        int()
    End Sub

    ''' <summary>
    ''' Lays out the form at run time. Both content panels are reparented into Panel_main before
    ''' panel_scroll wraps it. Label_close is moved onto the form itself and brought to the front at
    ''' the top-right corner.
    ''' </summary>
    Public Sub int()
        Panel_main.Location = New Point(33, 97)
        Panel_main.Size = New Size(559, 192)
        Panel_服务器设置.Parent = Me.Panel_main
        Panel_查看服务器.Parent = Me.Panel_main

        panel_mover = New velbevex.form.panel.panel_scroll(Panel_main)

        Label_close.Parent = Me
        Label_close.BringToFront()
        Label_close.Location = New Point(581, 23)

        Label_close.BackColor = Color.Transparent
    End Sub

    ''' <summary>
    ''' Starts a fresh server search. It clears the selection flag and the grid, shows the busy
    ''' picture and restarts the elapsed counter at "0", then runs InitailData on a new STA thread.
    ''' VThread refers only to the newest thread, so a second call leaves the earlier thread
    ''' unreferenced.
    ''' </summary>
    Public Sub sx()
        _is_是否选择数据库 = False
        DataGridView1.DataSource = Nothing

        PictureBox1.Visible = True
        Label_xinxi.Visible = True
        Label_time.Text = "0"
        Timer1.Enabled = True

        VThread = New Threading.Thread(AddressOf InitailData)
        VThread.SetApartmentState(Threading.ApartmentState.STA)
        VThread.Start()

    End Sub

    '初始化数据
    Public Sub InitailData()
        ' Runs on the worker thread and reports each stage to handes_type_ through Invoke by
        ' setting tem_info.type: 1 clears the columns, 2 binds the found table, 3 adds empty
        ' headers and 4 hides the busy indicator. Reusing one teminfo works because Invoke waits
        ' for the UI thread to finish each call.
        Dim dgvDelegate As New handles_type(AddressOf handes_type_)
        Dim tem_info As New teminfo
        tem_info.type = 1
        Invoke(dgvDelegate, tem_info)
        Try
            ' GetDataSources can take several seconds while it waits for servers to answer, which
            ' is why it runs off the UI thread.
            Dim instance As SqlDataSourceEnumerator = SqlDataSourceEnumerator.Instance
            Dim table As System.Data.DataTable = instance.GetDataSources()
            If Not IsNothing(table) Then
                tem_info.type = 2
                tem_info.table = table
                Invoke(dgvDelegate, tem_info)
            Else
                tem_info.type = 3
                Invoke(dgvDelegate, tem_info)
            End If
        Catch ex_ As Threading.ThreadAbortException

            ' The abort from FormClosing lands here. Leaving at once skips the final Invoke on the
            ' closing form.
            Exit Sub
        Catch ex_ As InvalidOperationException When Not IsHandleCreated
            ' The dialog was closed during the search: there is nothing left to show.
            Exit Sub
        Catch ex_ As Exception

            ' Any other failure still shows the four empty headers. Execution then falls through
            ' to type 4 so the busy indicator is hidden.
            tem_info.type = 3
            Invoke(dgvDelegate, tem_info)
        End Try
        tem_info.type = 4
        Invoke(dgvDelegate, tem_info)
    End Sub

    ''' <summary>
    ''' Runs on the UI thread only, via Invoke. Case 2 relies on the enumerator table having at
    ''' least four columns in the order server, instance, clustered, version. Values 5 to 11 do
    ''' nothing.
    ''' </summary>
    Public Sub handes_type_(ByVal type_ As teminfo)
        Select Case type_.type
            Case 1
                DataGridView1.Columns.Clear()
            Case 2

                ' Binding generates the columns from the table, so the headers can only be renamed
                ' after this assignment.
                DataGridView1.DataSource = type_.table
                DataGridView1.Columns(0).HeaderText = "Sql名称"
                DataGridView1.Columns(1).HeaderText = "实例名称 "
                DataGridView1.Columns(2).HeaderText = "是否群集 "
                DataGridView1.Columns(3).HeaderText = "版本"
            Case 3
                ' Unbound columns keep the grid's headers visible when the search failed or
                ' returned nothing.
                DataGridView1.Columns.Add("Sql名称", "Sql名称")
                DataGridView1.Columns.Add("实例名称 ", "实例名称 ")
                DataGridView1.Columns.Add("是否群集 ", "是否群集 ")
                DataGridView1.Columns.Add("版本", "版本")
            Case 4
                PictureBox1.Visible = False
                Label_xinxi.Visible = False
                Timer1.Enabled = False
            Case 5
            Case 6
            Case 7
            Case 8
            Case 9
            Case 10
            Case 11

        End Select
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' The label text is the counter itself: "3" is parsed, 4 is written back, and the message
        ' shows 4 秒. sx resets it to "0".
        Label_time.Text = Convert.ToInt32(Label_time.Text) + 1
        Label_xinxi.Text = "正在读取数据中，已用时间：" & Label_time.Text & " 秒"
    End Sub


    ''' <summary>
    ''' Shared signature of handes_type_ and handes_type_2, so worker threads can pass a teminfo
    ''' through Invoke.
    ''' </summary>
    Private Delegate Sub handles_type(ByVal type_ As teminfo)
    ''' <summary>
    ''' Message from a worker thread to the UI. type picks the stage, and table is set only for a
    ''' successful enumeration.
    ''' </summary>
    Public Class teminfo
        Public table As DataTable
        Public type As Integer
    End Class


    ''' <summary>
    ''' backg_img picks the background: 0 is blue, 1 is the second image, and 2 or any other value
    ''' is the gr image.
    ''' </summary>
    Public Sub New(Optional ByVal IsShowSaveSuccessDialog As Boolean = True, Optional ByVal backg_img As Integer = 0)
        InitializeComponent()
        Me.Size = New Size(622, 324)
        Me.IsShowSaveSuccessDialog = IsShowSaveSuccessDialog
        Select Case backg_img
            Case 0
                Me.BackgroundImage = My.Resources.SelectSqlserverDialog_blue
            Case 1
                Me.BackgroundImage = My.Resources.SelectSqlserverDialog_2
            Case 2
                Me.BackgroundImage = My.Resources.SelectSqlserverDialog_gr
            Case Else
                Me.BackgroundImage = My.Resources.SelectSqlserverDialog_gr
        End Select

    End Sub
    ''' <summary>
    ''' Results read by the caller after the dialog closes. Button5 fills all four. The connection
    ''' string is also set by ReadSeting and by chulishi.
    ''' </summary>
    Public GetSelectedSqlconnectionstring As String = String.Empty
    Public GetSelectedServerName As String = String.Empty
    Public GetSelectedUserName As String = String.Empty
    Public GetSelectedUserPasswrod As String = String.Empty

    ''' <summary>
    ''' Reset to False by sx. Nothing in this class sets it to True.
    ''' </summary>
    Public Property _is_是否选择数据库 As Boolean
    ''' <summary>
    ''' Copies the selected row's server into the address box. Server "SRV" with instance
    ''' "SQLEXPRESS" gives "SRV\SQLEXPRESS", while a DBNull or empty instance gives just "SRV". The
    ''' guards return when the grid has no rows, nothing is selected, or fewer than four columns
    ''' exist. Checking RadioButton1 triggers setshow(1, 2, 50) through its CheckedChanged handler
    ''' if it was not already checked.
    ''' </summary>
    Private Sub DataGridView1_CellMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseDoubleClick
        If IsNothing(DataGridView1) OrElse DataGridView1.Rows.Count <= 0 Then Exit Sub
        If DataGridView1.SelectedRows.Count <= 0 OrElse DataGridView1.ColumnCount < 4 Then Exit Sub
        If IsDBNull(DataGridView1.SelectedRows(0).Cells(1).Value) OrElse String.IsNullOrEmpty(DataGridView1.SelectedRows(0).Cells(1).Value) Then
            Me.TextBox_服务器地址.Text = DataGridView1.SelectedRows(0).Cells(0).Value
        Else
            Me.TextBox_服务器地址.Text = DataGridView1.SelectedRows(0).Cells(0).Value + "\" + DataGridView1.SelectedRows(0).Cells(1).Value

        End If

        Me.RadioButton1.Checked = True
    End Sub
    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        ' CheckedChanged fires on both checking and unchecking, so switching between the radio
        ' buttons runs both handlers.
        panel_mover.setshow(0, 1, 50)

    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        panel_mover.setshow(1, 2, 50)

    End Sub

    Private Sub 选择此项ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 选择此项ToolStripMenuItem.Click
        ' The handler ignores e and reads SelectedRows, so a dummy event args object at cell 0,0
        ' is enough to reuse it.
        DataGridView1_CellMouseDoubleClick(sender, New DataGridViewCellMouseEventArgs(0, 0, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 1)))
    End Sub
    Private Sub 刷新显示ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 刷新显示ToolStripMenuItem.Click
        sx()
    End Sub

    Private Sub Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint

    End Sub

    ''' <summary>
    ''' Builds a connection string to master with a SQL login and pooling on, for example "Data
    ''' Source=SRV\SQLEXPRESS;Initial Catalog=master;User ID=u;Password=p;Pooling=true;". The text
    ''' box values are concatenated exactly as typed. SaveSeting runs before Close so the values
    ''' persist for the next load.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        GetSelectedSqlconnectionstring = "Data Source=" & _
          TextBox_服务器地址.Text & _
          ";Initial Catalog=master;User ID=" & _
          TextBox_服务器账号.Text & _
          ";Password=" & _
          TextBox_服务器密码.Text & _
          ";Pooling=true;"
        GetSelectedServerName = TextBox_服务器地址.Text
        GetSelectedUserName = TextBox_服务器账号.Text
        GetSelectedUserPasswrod = TextBox_服务器密码.Text
        SaveSeting()
        If Me.IsShowSaveSuccessDialog Then
            MsgBox("保存成功", MsgBoxStyle.OkOnly, String.Empty)
        End If
        Close()
    End Sub

    Private Sub DataGridView1_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseClick

    End Sub

    ''' <summary>
    ''' Returns without checking when the address is blank or whitespace. Otherwise chulishi runs on
    ''' a thread kept in no field, so FormClosing does not abort it.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If String.IsNullOrWhiteSpace(Me.TextBox_服务器地址.Text) Then Exit Sub
        Dim T As New Threading.Thread(New Threading.ThreadStart(AddressOf chulishi))
        Label_server_info.Text = "正在检查连接....."
        T.Start()
    End Sub

    ''' <summary>
    ''' Tests the typed settings from a worker thread and sends UI changes to handes_type_2. Inputs
    ''' are locked, the outcome is reported, and then the inputs are unlocked.
    ''' </summary>
    Public Sub chulishi()
        Dim dgvDelegate As New handles_type(AddressOf handes_type_2)
        Dim tem_info As New teminfo
        tem_info.type = 1
        Try
            Invoke(dgvDelegate, tem_info)

            ' Same string as Button5 builds, plus Connection Timeout=5, so an unreachable server
            ' fails after about five seconds. It also overwrites the public field, which therefore
            ' holds the tested string even if the dialog closes without saving.
            GetSelectedSqlconnectionstring = "Data Source=" & _
              TextBox_服务器地址.Text & _
              ";Initial Catalog=master;User ID=" & _
              TextBox_服务器账号.Text & _
              ";Password=" & _
              TextBox_服务器密码.Text & _
              ";Pooling=true;Connection Timeout=5"
            Dim _sql As New lh.data.sql
            _sql.default_connectionstring = GetSelectedSqlconnectionstring
            ' Only this call's result chooses between the success and failure messages.
            If _sql.isDatabaseConnection(GetSelectedSqlconnectionstring) Then
                tem_info.type = 2
                Invoke(dgvDelegate, tem_info)
            Else
                tem_info.type = 3
                Invoke(dgvDelegate, tem_info)
            End If
            tem_info.type = 4
            Invoke(dgvDelegate, tem_info)
        Catch ex_ As InvalidOperationException When Not IsHandleCreated
            ' The dialog was closed during the check: there is nothing left to show.
        End Try
    End Sub

    ''' <summary>
    ''' Case 1 locks the inputs and Button5 so the values cannot change during a test. Case 4
    ''' unlocks them, and chulishi sends it after either outcome.
    ''' </summary>
    Public Sub handes_type_2(ByVal type_ As teminfo)
        Select Case type_.type
            Case 1
                Button4.Enabled = False
                TextBox_服务器地址.Enabled = False
                TextBox_服务器账号.Enabled = False
                TextBox_服务器密码.Enabled = False
                Button5.Enabled = False
            Case 2
                ' Stamping the result with the local time lets repeated checks be told apart.
                Label_server_info.Text = "成功 " & Now.ToString("yyyy-MM-dd HH:mm:ss")

            Case 3
                Label_server_info.Text = "失败 " & Now.ToString("yyyy-MM-dd HH:mm:ss")

            Case 4
                Button4.Enabled = True
                TextBox_服务器地址.Enabled = True
                TextBox_服务器账号.Enabled = True
                TextBox_服务器密码.Enabled = True
                Button5.Enabled = True
            Case 5
            Case 6
        End Select

    End Sub


    ''' <summary>
    ''' Hides the form, then aborts a running enumeration. InitailData catches the
    ''' ThreadAbortException and exits without touching the closing form.
    ''' </summary>
    Private Sub Form_数据库选择_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Visible = False
        If Not IsNothing(VThread) Then
            VThread.Abort()
        End If
    End Sub

    Private Sub Form_数据库选择_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

    End Sub


    ''' <summary>
    ''' Each value is encoded with DesKey and written under its field name. ReadSeting reads the
    ''' same four keys.
    ''' </summary>
    Private Sub SaveSeting()
        Xml_config.Write("GetSelectedSqlconnectionstring", lh.security.DES.Encode(Me.GetSelectedSqlconnectionstring, Me.DesKey))
        Xml_config.Write("GetSelectedServerName", lh.security.DES.Encode(Me.GetSelectedServerName, Me.DesKey))
        Xml_config.Write("GetSelectedUserName", lh.security.DES.Encode(Me.GetSelectedUserName, Me.DesKey))
        Xml_config.Write("GetSelectedUserPasswrod", lh.security.DES.Encode(Me.GetSelectedUserPasswrod, Me.DesKey))
    End Sub
    ''' <summary>
    ''' Any exception stops reading at that value and is swallowed. Fields not yet set keep their
    ''' current values.
    ''' </summary>
    Private Sub ReadSeting()
        Try
            Me.GetSelectedSqlconnectionstring = lh.security.DES.Decode(Xml_config.Read("GetSelectedSqlconnectionstring", String.Empty), Me.DesKey)
            Me.TextBox_服务器地址.Text = lh.security.DES.Decode(Xml_config.Read("GetSelectedServerName", String.Empty), Me.DesKey)
            Me.TextBox_服务器账号.Text = lh.security.DES.Decode(Xml_config.Read("GetSelectedUserName", String.Empty), Me.DesKey)
            Me.TextBox_服务器密码.Text = lh.security.DES.Decode(Xml_config.Read("GetSelectedUserPasswrod", String.Empty), Me.DesKey)
        Catch ex As Exception

        End Try
    End Sub


    Private Sub Label_close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label_close.Click
        Close()
    End Sub

    ''' <summary>
    ''' Starts a new search through sx, the same as the refresh menu item.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        刷新显示ToolStripMenuItem_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Fills the address from the selected row, the same as the context menu's select item.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        选择此项ToolStripMenuItem_Click(Nothing, Nothing)
    End Sub
End Class
End Namespace
