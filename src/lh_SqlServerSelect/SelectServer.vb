' Lets the user choose a SQL Server by name, either typed or picked from a network search, and
' stores the chosen name and address in settings. sx starts a worker thread (intdata) that runs
' SqlDataSourceEnumerator and reports back through Invoke with a teminfo message. The message's
' type code drives handes_type_2: 1 clears the grid, 2 fills it, 3 restores empty columns after an
' error, and 4 turns the controls back on. Saved settings are read on Load, encoded with DesKey,
' and written when Button1 saves and closes. FormClosing aborts any running search.
Imports System.Data.Sql
Imports System.Threading
Imports System.Net

Namespace lh_SqlServerSelect
Public Class SelectServer
    Dim DesKey As String = "lh_security_des_encode_and_decode"
    Dim th As Thread
    ''' <summary>
    ''' These public fields are loaded from settings in ReadSeting and replaced when a grid row is
    ''' picked. Button1 later reads and saves them.
    ''' </summary>
    Public GetServerNanme As String = String.Empty
    Public GetServerAdress As String = String.Empty
    ''' <summary>
    ''' Set only by the constructor. When False, Button1 saves without showing its confirmation box.
    ''' </summary>
    Private IsShowSaveSuccessDialog As Boolean = True

    ''' <summary>
    ''' Built around Panel_main in Load. Load, Button3 and Button4 call setshow(0, 1, 50), and
    ''' Button2 calls setshow(1, 2, 50).
    ''' </summary>
    Dim panel_mover As velbevex.form.panel.panel_scroll


    Private Sub SelectServer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' ReadSeting runs first so the text box shows the saved name. Both panels are moved into
        ' Panel_main before panel_mover is built on it.
        Call ReadSeting()
        Panel_main.Location = New Point(17, 29)
        Panel_main.Size = New Size(519, 272)
        Panel_服务器设置.Parent = Panel_main
        Panel_查看服务器.Parent = Panel_main

        panel_mover = New velbevex.form.panel.panel_scroll(Panel_main)
        panel_mover.setshow(0, 1, 50)
        Label_xinxi.Parent = Me.DataGridView1
        Label_xinxi.BackColor = System.Drawing.Color.Transparent
        Label_close.Parent = Panel_服务器设置
        Label_close.BringToFront()
        Label_close.Location = New Point(480, 20)

    End Sub


    Public Sub sx()
        PictureBox1.Visible = True
        Label_xinxi.Visible = True
        ' The counter must start at "0" because Timer1_Tick parses it as an integer. Button5 and
        ' Button3 stay disabled until a type 4 message re-enables them, which blocks a second
        ' search or a selection while one is running.
        Me.Label_time.Text = "0"
        Me.Timer1.Enabled = True
        Me.Button5.Enabled = False
        Me.Button3.Enabled = False
        th = New Thread(AddressOf intdata)
        th.SetApartmentState(ApartmentState.STA)
        th.Start()

    End Sub

    ''' <summary>
    ''' Runs on the worker thread, so every UI change goes through Invoke. One objinfo is reused;
    ''' this works because Invoke waits until the handler finishes before the type is changed again.
    ''' </summary>
    Public Sub intdata()
        Dim handler As New handles_type2(AddressOf handes_type_2)
        Dim objinfo As New teminfo
        objinfo.type = 1

        Me.Invoke(handler, New Object() {objinfo})
        Try

            objinfo.type = 1
            Me.Invoke(handler, New Object() {objinfo})

            Dim instance As SqlDataSourceEnumerator = SqlDataSourceEnumerator.Instance
            Dim table As DataTable = instance.GetDataSources()
            ' When the table is Nothing, no type 2 message is sent and the grid stays without
            ' columns.
            If IsNothing(table) = False Then
                objinfo.type = 2
                objinfo.table = table
                Me.Invoke(handler, New Object() {objinfo})

            End If
        Catch ex1 As ThreadAbortException
            ' An abort raised by FormClosing leaves here without sending type 4.
            Return
        Catch ex As Exception
            ' Restores the column headers so the grid has them even when the search failed. Type 4
            ' still follows.
            objinfo.type = 3
            Me.Invoke(handler, New Object() {objinfo})
            MsgBox(ex.Message)
        End Try
        objinfo.type = 4
        Me.Invoke(handler, New Object() {objinfo})

    End Sub

    Private Delegate Sub handles_type2(ByVal type_ As teminfo)

    ''' <summary>
    ''' Runs on the UI thread. Case 2 can add columns because case 1 has already removed them. Cases
    ''' 5 and 6 do nothing.
    ''' </summary>
    Public Sub handes_type_2(ByVal type_ As teminfo)
        Select Case type_.type
            Case 1
                DataGridView1.Rows.Clear()
                DataGridView1.Columns.Clear()
            Case 2
                DataGridView1.Columns.Add("服务器名", "服务器名")
                DataGridView1.Columns.Add("IP", "IP")
                For i = 0 To type_.table.Rows.Count - 1
                    Dim rows(1) As String
                    ' Column 0 of the GetDataSources table is the server name.
                    rows(0) = type_.table.Rows(i).Item(0).ToString
                    ' The address column holds the first address DNS returns for the name in
                    ' column 0, or stays empty when the name resolves to none. The lookup runs on
                    ' the UI thread, once per row.
                    Try
                        rows(1) = Dns.GetHostAddresses(type_.table.Rows(i).Item(0).ToString).First.ToString
                    Catch ex As Exception
                    End Try
                    Me.DataGridView1.Rows.Add(rows)
                Next

            Case 3
                DataGridView1.Columns.Clear()
                DataGridView1.Columns.Add("服务器名", "服务器名")
                DataGridView1.Columns.Add("IP", "IP")
            Case 4
                PictureBox1.Visible = False
                Label_xinxi.Visible = False
                Me.Button5.Enabled = True
                Me.Button3.Enabled = True
                Me.Timer1.Enabled = False


            Case 5


            Case 6

        End Select
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Each tick adds one to the number in the label. For example, "4" becomes 5 and is shown
        ' again in Label_xinxi.
        Me.Label_time.Text = Convert.ToInt32(Me.Label_time.Text) + 1
        Me.Label_xinxi.Text = "正在开始搜索SQL服务器,请稍候        今已用时：" + Me.Label_time.Text + "秒"
    End Sub



    ''' <summary>
    ''' Message passed from intdata to handes_type_2. The table field is read only for type 2.
    ''' </summary>
    Public Class teminfo
        Public table As DataTable
        Public type As Integer

    End Class

    Public Sub New(Optional ByVal IsShowSaveSuccessDialog As Boolean = True, Optional ByVal backg_img As Integer = 0)

        ' The size is set before InitializeComponent, and MaximumSize holds it there. Any
        ' backg_img outside 0 to 2 uses the same image as 0.
        Me.Size = New Size(554, 320)
        Me.MaximumSize = Me.Size

        InitializeComponent()

        Me.IsShowSaveSuccessDialog = IsShowSaveSuccessDialog

        Select Case backg_img
            Case 0

                Me.BackgroundImage = My.Resources.SelectDatabase7

            Case 1
                Me.BackgroundImage = My.Resources.SelectDatabase8
            Case 2
                Me.BackgroundImage = My.Resources.SelectDatabase9
            Case Else
                Me.BackgroundImage = My.Resources.SelectDatabase7
        End Select

    End Sub

    Private Sub SaveSeting()
        ' ReadSeting can read these values back only when it uses the same DesKey.
        Xml_config.Write("GetServerAdress", lh.security.DES.Encode(Me.GetServerAdress, DesKey))
        Xml_config.Write("GetServerNanme", lh.security.DES.Encode(Me.GetServerNanme, DesKey))
    End Sub

    Private Sub ReadSeting()
        ' A missing key reads as String.Empty before it is decoded.
        Me.GetServerAdress = lh.security.DES.Decode(Xml_config.Read("GetServerAdress", String.Empty), DesKey)
        Me.GetServerNanme = lh.security.DES.Decode(Xml_config.Read("GetServerNanme", String.Empty), DesKey)
        Me.TextBox_ServerNanme.Text = GetServerNanme
        ' Puts the caret after the last character of the loaded name.
        TextBox_ServerNanme.SelectionStart = TextBox_ServerNanme.TextLength

    End Sub


    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        panel_mover.setshow(1, 2, 50)
    End Sub


    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        panel_mover.setshow(0, 1, 50)

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If DataGridView1.SelectedRows.Count > 0 Then
            ' Both fields are updated only when the IP cell has a value. A row whose DNS lookup
            ' failed has Nothing in that cell, so only the text box gets the name and
            ' GetServerAdress keeps its earlier value.
            If IsDBNull(DataGridView1.SelectedRows(0).Cells(1).Value) = False AndAlso String.IsNullOrEmpty(DataGridView1.SelectedRows(0).Cells(1).Value) = False Then

                GetServerNanme = DataGridView1.SelectedRows(0).Cells(0).Value
                GetServerAdress = DataGridView1.SelectedRows(0).Cells(1).Value
                TextBox_ServerNanme.Text = GetServerNanme
            Else
                TextBox_ServerNanme.Text = DataGridView1.SelectedRows(0).Cells(0).Value
            End If

            panel_mover.setshow(0, 1, 50)
        End If

    End Sub

    Private Sub DataGridView1_CellContentDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentDoubleClick
        ' Acts on the selected row, not on the cell that was clicked.
        Button3_Click(sender, e)
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        sx()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The name comes from the text box, so hand edits are kept. GetServerAdress is not changed
        ' here.
        GetServerNanme = TextBox_ServerNanme.Text
        If Me.IsShowSaveSuccessDialog Then
            MsgBox("保存成功！请重新连接数据库生效！", MsgBoxStyle.OkOnly, String.Empty)
        End If

        ' Settings are written only after the confirmation box, if shown, is dismissed.
        SaveSeting()
        Me.Close()
    End Sub

    Private Sub Panel_main_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel_main.Paint

    End Sub

    Private Sub Label_close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label_close.Click
        Me.Close()
    End Sub

    Private Sub SelectServer_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Hides the form first, then aborts the worker thread if a search was ever started.
        Me.Visible = False
        If IsNothing(th) = False Then

            th.Abort()
        End If

    End Sub

End Class
End Namespace
