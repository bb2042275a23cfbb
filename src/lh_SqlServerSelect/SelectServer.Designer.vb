Namespace lh_SqlServerSelect
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectServer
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SelectServer))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Panel_服务器设置 = New System.Windows.Forms.Panel()
        Me.Label_close = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TextBox_ServerNanme = New System.Windows.Forms.TextBox()
        Me.Panel_查看服务器 = New System.Windows.Forms.Panel()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Label_time = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label_xinxi = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Panel_main = New System.Windows.Forms.Panel()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Panel_服务器设置.SuspendLayout()
        Me.Panel_查看服务器.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel_服务器设置
        '
        Me.Panel_服务器设置.BackColor = System.Drawing.Color.White
        Me.Panel_服务器设置.Controls.Add(Me.Label_close)
        Me.Panel_服务器设置.Controls.Add(Me.Button2)
        Me.Panel_服务器设置.Controls.Add(Me.Label2)
        Me.Panel_服务器设置.Controls.Add(Me.Button1)
        Me.Panel_服务器设置.Controls.Add(Me.TextBox_ServerNanme)
        Me.Panel_服务器设置.Location = New System.Drawing.Point(17, 17)
        Me.Panel_服务器设置.Name = "Panel_服务器设置"
        Me.Panel_服务器设置.Size = New System.Drawing.Size(519, 272)
        Me.Panel_服务器设置.TabIndex = 0
        '
        'Label_close
        '
        Me.Label_close.AutoSize = True
        Me.Label_close.BackColor = System.Drawing.Color.White
        Me.Label_close.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label_close.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label_close.Location = New System.Drawing.Point(484, 239)
        Me.Label_close.Name = "Label_close"
        Me.Label_close.Size = New System.Drawing.Size(11, 12)
        Me.Label_close.TabIndex = 3
        Me.Label_close.Text = "×"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(111, 172)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(85, 30)
        Me.Button2.TabIndex = 4
        Me.Button2.Text = "搜索服务器"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(109, 82)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(251, 12)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "SqlServer 工具-配置Sql服务(请务必先确定SQL服务已启动)"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(334, 172)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(85, 30)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "确定"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'TextBox_ServerNanme
        '
        Me.TextBox_ServerNanme.Location = New System.Drawing.Point(111, 105)
        Me.TextBox_ServerNanme.Name = "TextBox_ServerNanme"
        Me.TextBox_ServerNanme.Size = New System.Drawing.Size(308, 21)
        Me.TextBox_ServerNanme.TabIndex = 1
        Me.TextBox_ServerNanme.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Panel_查看服务器
        '
        Me.Panel_查看服务器.BackColor = System.Drawing.Color.White
        Me.Panel_查看服务器.Controls.Add(Me.Button5)
        Me.Panel_查看服务器.Controls.Add(Me.Label_time)
        Me.Panel_查看服务器.Controls.Add(Me.PictureBox1)
        Me.Panel_查看服务器.Controls.Add(Me.Label_xinxi)
        Me.Panel_查看服务器.Controls.Add(Me.Button3)
        Me.Panel_查看服务器.Controls.Add(Me.Button4)
        Me.Panel_查看服务器.Controls.Add(Me.DataGridView1)
        Me.Panel_查看服务器.Location = New System.Drawing.Point(12, 300)
        Me.Panel_查看服务器.Name = "Panel_查看服务器"
        Me.Panel_查看服务器.Size = New System.Drawing.Size(519, 272)
        Me.Panel_查看服务器.TabIndex = 1
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(15, 229)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(109, 30)
        Me.Button5.TabIndex = 10
        Me.Button5.Text = "重新搜索"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Label_time
        '
        Me.Label_time.AutoSize = True
        Me.Label_time.Location = New System.Drawing.Point(315, 120)
        Me.Label_time.Name = "Label_time"
        Me.Label_time.Size = New System.Drawing.Size(11, 12)
        Me.Label_time.TabIndex = 9
        Me.Label_time.Text = "0"
        Me.Label_time.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(242, 83)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(28, 28)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 7
        Me.PictureBox1.TabStop = False
        Me.PictureBox1.Visible = False
        '
        'Label_xinxi
        '
        Me.Label_xinxi.AutoSize = True
        Me.Label_xinxi.Location = New System.Drawing.Point(142, 120)
        Me.Label_xinxi.Name = "Label_xinxi"
        Me.Label_xinxi.Size = New System.Drawing.Size(167, 12)
        Me.Label_xinxi.TabIndex = 8
        Me.Label_xinxi.Text = "正在开始搜索SQL服务器,请稍候        今已用时："
        Me.Label_xinxi.Visible = False
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(276, 229)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(109, 30)
        Me.Button3.TabIndex = 4
        Me.Button3.Text = "确定"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(391, 229)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(109, 30)
        Me.Button4.TabIndex = 2
        Me.Button4.Text = "取消"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToResizeColumns = False
        Me.DataGridView1.AllowUserToResizeRows = False
        Me.DataGridView1.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DataGridView1.BackgroundColor = System.Drawing.Color.White
        Me.DataGridView1.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridView1.ColumnHeadersHeight = 25
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.DataGridView1.Location = New System.Drawing.Point(15, 14)
        Me.DataGridView1.MultiSelect = False
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.RowHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridView1.RowHeadersVisible = False
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.DataGridView1.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.DataGridView1.RowTemplate.Height = 23
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView1.Size = New System.Drawing.Size(485, 206)
        Me.DataGridView1.TabIndex = 5
        '
        'Panel_main
        '
        Me.Panel_main.BackColor = System.Drawing.Color.White
        Me.Panel_main.Location = New System.Drawing.Point(0, 278)
        Me.Panel_main.Name = "Panel_main"
        Me.Panel_main.Size = New System.Drawing.Size(71, 63)
        Me.Panel_main.TabIndex = 2
        '
        'Timer1
        '
        '
        'SelectServer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = My.Resources.Resources.SelectDatabase7
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(554, 588)
        Me.Controls.Add(Me.Panel_main)
        Me.Controls.Add(Me.Panel_查看服务器)
        Me.Controls.Add(Me.Panel_服务器设置)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SelectServer"
        Me.Padding = New System.Windows.Forms.Padding(12)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Panel_服务器设置.ResumeLayout(False)
        Me.Panel_服务器设置.PerformLayout()
        Me.Panel_查看服务器.ResumeLayout(False)
        Me.Panel_查看服务器.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel_服务器设置 As System.Windows.Forms.Panel
    Friend WithEvents TextBox_ServerNanme As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Panel_查看服务器 As System.Windows.Forms.Panel
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Panel_main As System.Windows.Forms.Panel
    Friend WithEvents Label_time As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label_xinxi As System.Windows.Forms.Label
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Label_close As System.Windows.Forms.Label
End Class
End Namespace
