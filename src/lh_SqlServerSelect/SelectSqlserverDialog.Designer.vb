Namespace lh_SqlServerSelect
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectSqlserverDialog
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SelectSqlserverDialog))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Label_time = New System.Windows.Forms.Label()
        Me.Label_xinxi = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.选择此项ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.刷新显示ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.Panel_服务器设置 = New System.Windows.Forms.Panel()
        Me.Label_server_info = New System.Windows.Forms.Label()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.TextBox_服务器密码 = New System.Windows.Forms.TextBox()
        Me.TextBox_服务器账号 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBox_服务器地址 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel_查看服务器 = New System.Windows.Forms.Panel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Panel_main = New System.Windows.Forms.Panel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label_close = New System.Windows.Forms.Label()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel_服务器设置.SuspendLayout()
        Me.Panel_查看服务器.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label_time
        '
        Me.Label_time.AutoSize = True
        Me.Label_time.Location = New System.Drawing.Point(359, 92)
        Me.Label_time.Name = "Label_time"
        Me.Label_time.Size = New System.Drawing.Size(11, 12)
        Me.Label_time.TabIndex = 9
        Me.Label_time.Text = "0"
        Me.Label_time.Visible = False
        '
        'Label_xinxi
        '
        Me.Label_xinxi.AutoSize = True
        Me.Label_xinxi.Location = New System.Drawing.Point(186, 92)
        Me.Label_xinxi.Name = "Label_xinxi"
        Me.Label_xinxi.Size = New System.Drawing.Size(167, 12)
        Me.Label_xinxi.TabIndex = 8
        Me.Label_xinxi.Text = "正在读取数据中，已用时间："
        Me.Label_xinxi.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(266, 58)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(28, 28)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 7
        Me.PictureBox1.TabStop = False
        Me.PictureBox1.Visible = False
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeRows = False
        Me.DataGridView1.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DataGridView1.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.DataGridView1.Dock = System.Windows.Forms.DockStyle.Top
        Me.DataGridView1.Location = New System.Drawing.Point(0, 0)
        Me.DataGridView1.MultiSelect = False
        Me.DataGridView1.Name = "DataGridView1"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.RowHeadersDefaultCellStyle = DataGridViewCellStyle2
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DataGridView1.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.DataGridView1.RowTemplate.Height = 23
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView1.Size = New System.Drawing.Size(559, 149)
        Me.DataGridView1.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.DataGridView1, "双击选择数据")
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.选择此项ToolStripMenuItem, Me.刷新显示ToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(123, 48)
        '
        '选择此项ToolStripMenuItem
        '
        Me.选择此项ToolStripMenuItem.Name = "选择此项ToolStripMenuItem"
        Me.选择此项ToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
        Me.选择此项ToolStripMenuItem.Text = "选择此项"
        '
        '刷新显示ToolStripMenuItem
        '
        Me.刷新显示ToolStripMenuItem.Name = "刷新显示ToolStripMenuItem"
        Me.刷新显示ToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
        Me.刷新显示ToolStripMenuItem.Text = "刷新显示"
        '
        'Timer1
        '
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.RadioButton2)
        Me.Panel1.Controls.Add(Me.RadioButton1)
        Me.Panel1.Location = New System.Drawing.Point(33, 45)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(559, 42)
        Me.Panel1.TabIndex = 10
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.BackColor = System.Drawing.Color.White
        Me.RadioButton2.Location = New System.Drawing.Point(113, 14)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(155, 16)
        Me.RadioButton2.TabIndex = 3
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "登录Sqlserver数据库"
        Me.RadioButton2.UseVisualStyleBackColor = False
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.BackColor = System.Drawing.Color.White
        Me.RadioButton1.Location = New System.Drawing.Point(309, 14)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(131, 16)
        Me.RadioButton1.TabIndex = 2
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "查看Sqlserver列表"
        Me.RadioButton1.UseVisualStyleBackColor = False
        '
        'Panel_服务器设置
        '
        Me.Panel_服务器设置.BackColor = System.Drawing.Color.White
        Me.Panel_服务器设置.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel_服务器设置.Controls.Add(Me.Label_server_info)
        Me.Panel_服务器设置.Controls.Add(Me.Button5)
        Me.Panel_服务器设置.Controls.Add(Me.Button4)
        Me.Panel_服务器设置.Controls.Add(Me.TextBox_服务器密码)
        Me.Panel_服务器设置.Controls.Add(Me.TextBox_服务器账号)
        Me.Panel_服务器设置.Controls.Add(Me.Label3)
        Me.Panel_服务器设置.Controls.Add(Me.Label2)
        Me.Panel_服务器设置.Controls.Add(Me.TextBox_服务器地址)
        Me.Panel_服务器设置.Controls.Add(Me.Label1)
        Me.Panel_服务器设置.Location = New System.Drawing.Point(33, 291)
        Me.Panel_服务器设置.Name = "Panel_服务器设置"
        Me.Panel_服务器设置.Size = New System.Drawing.Size(559, 192)
        Me.Panel_服务器设置.TabIndex = 11
        '
        'Label_server_info
        '
        Me.Label_server_info.AutoSize = True
        Me.Label_server_info.ForeColor = System.Drawing.SystemColors.MenuHighlight
        Me.Label_server_info.Location = New System.Drawing.Point(147, 157)
        Me.Label_server_info.Name = "Label_server_info"
        Me.Label_server_info.Size = New System.Drawing.Size(59, 12)
        Me.Label_server_info.TabIndex = 8
        Me.Label_server_info.Text = "检查信息"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(402, 116)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(91, 28)
        Me.Button5.TabIndex = 7
        Me.Button5.Text = "保存并退出"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(402, 56)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(91, 28)
        Me.Button4.TabIndex = 6
        Me.Button4.Text = "检查连接"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'TextBox_服务器密码
        '
        Me.TextBox_服务器密码.Location = New System.Drawing.Point(149, 123)
        Me.TextBox_服务器密码.Name = "TextBox_服务器密码"
        Me.TextBox_服务器密码.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBox_服务器密码.Size = New System.Drawing.Size(247, 21)
        Me.TextBox_服务器密码.TabIndex = 5
        Me.TextBox_服务器密码.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'TextBox_服务器账号
        '
        Me.TextBox_服务器账号.Location = New System.Drawing.Point(149, 90)
        Me.TextBox_服务器账号.Name = "TextBox_服务器账号"
        Me.TextBox_服务器账号.Size = New System.Drawing.Size(247, 21)
        Me.TextBox_服务器账号.TabIndex = 4
        Me.TextBox_服务器账号.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(72, 128)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(71, 12)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "服务器密码"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(72, 94)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(71, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "服务器账号"
        '
        'TextBox_服务器地址
        '
        Me.TextBox_服务器地址.Location = New System.Drawing.Point(149, 56)
        Me.TextBox_服务器地址.Name = "TextBox_服务器地址"
        Me.TextBox_服务器地址.Size = New System.Drawing.Size(247, 21)
        Me.TextBox_服务器地址.TabIndex = 1
        Me.TextBox_服务器地址.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(147, 35)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(131, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "服务器地址或IP地址"
        '
        'Panel_查看服务器
        '
        Me.Panel_查看服务器.BackColor = System.Drawing.Color.White
        Me.Panel_查看服务器.Controls.Add(Me.Button1)
        Me.Panel_查看服务器.Controls.Add(Me.Button3)
        Me.Panel_查看服务器.Controls.Add(Me.Label_time)
        Me.Panel_查看服务器.Controls.Add(Me.PictureBox1)
        Me.Panel_查看服务器.Controls.Add(Me.Label_xinxi)
        Me.Panel_查看服务器.Controls.Add(Me.DataGridView1)
        Me.Panel_查看服务器.Location = New System.Drawing.Point(33, 93)
        Me.Panel_查看服务器.Name = "Panel_查看服务器"
        Me.Panel_查看服务器.Size = New System.Drawing.Size(559, 192)
        Me.Panel_查看服务器.TabIndex = 12
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(332, 155)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(109, 30)
        Me.Button1.TabIndex = 12
        Me.Button1.Text = "刷新显示"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(447, 155)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(109, 30)
        Me.Button3.TabIndex = 11
        Me.Button3.Text = "选择此项"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Panel_main
        '
        Me.Panel_main.BackColor = System.Drawing.Color.White
        Me.Panel_main.Location = New System.Drawing.Point(10, 197)
        Me.Panel_main.Name = "Panel_main"
        Me.Panel_main.Size = New System.Drawing.Size(41, 26)
        Me.Panel_main.TabIndex = 13
        '
        'Label_close
        '
        Me.Label_close.AutoSize = True
        Me.Label_close.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label_close.ForeColor = System.Drawing.Color.Gray
        Me.Label_close.Location = New System.Drawing.Point(581, 23)
        Me.Label_close.Name = "Label_close"
        Me.Label_close.Size = New System.Drawing.Size(11, 12)
        Me.Label_close.TabIndex = 14
        Me.Label_close.Text = "×"
        '
        'SelectSqlserverDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = My.Resources.Resources.SelectSqlserverDialog_gr
        Me.ClientSize = New System.Drawing.Size(624, 498)
        Me.Controls.Add(Me.Label_close)
        Me.Controls.Add(Me.Panel_main)
        Me.Controls.Add(Me.Panel_查看服务器)
        Me.Controls.Add(Me.Panel_服务器设置)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SelectSqlserverDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sqlserver选择或者查看"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel_服务器设置.ResumeLayout(False)
        Me.Panel_服务器设置.PerformLayout()
        Me.Panel_查看服务器.ResumeLayout(False)
        Me.Panel_查看服务器.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label_time As System.Windows.Forms.Label
    Friend WithEvents Label_xinxi As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel_服务器设置 As System.Windows.Forms.Panel
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents TextBox_服务器密码 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox_服务器账号 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox_服务器地址 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents Panel_查看服务器 As System.Windows.Forms.Panel
    Friend WithEvents Panel_main As System.Windows.Forms.Panel
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 刷新显示ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents 选择此项ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label_server_info As System.Windows.Forms.Label
    Friend WithEvents Label_close As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
End Class
End Namespace
