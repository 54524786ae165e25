<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UpdateFrm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UpdateFrm))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.UpDownFileV = New System.Windows.Forms.TextBox()
        Me.savefile1 = New System.Windows.Forms.TextBox()
        Me.ExitB = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.BanBenV = New System.Windows.Forms.Label()
        Me.txtState = New System.Windows.Forms.TextBox()
        Me.DSuDuV = New System.Windows.Forms.Label()
        Me.DFileSizeV = New System.Windows.Forms.Label()
        Me.softLabel2 = New System.Windows.Forms.Label()
        Me.UpBanBenV = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Button2)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.UpDownFileV)
        Me.GroupBox1.Controls.Add(Me.savefile1)
        Me.GroupBox1.Controls.Add(Me.ExitB)
        Me.GroupBox1.Controls.Add(Me.Panel1)
        Me.GroupBox1.Controls.Add(Me.Panel3)
        Me.GroupBox1.Controls.Add(Me.BanBenV)
        Me.GroupBox1.Controls.Add(Me.txtState)
        Me.GroupBox1.Controls.Add(Me.DSuDuV)
        Me.GroupBox1.Controls.Add(Me.DFileSizeV)
        Me.GroupBox1.Controls.Add(Me.softLabel2)
        Me.GroupBox1.Controls.Add(Me.UpBanBenV)
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.Location = New System.Drawing.Point(19, 11)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(765, 376)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Blue
        Me.Label2.Font = New System.Drawing.Font("宋体", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Yellow
        Me.Label2.Location = New System.Drawing.Point(25, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(43, 15)
        Me.Label2.TabIndex = 43
        Me.Label2.Text = "v2.0"
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.Blue
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button2.ForeColor = System.Drawing.Color.Yellow
        Me.Button2.Location = New System.Drawing.Point(379, 69)
        Me.Button2.Margin = New System.Windows.Forms.Padding(4)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(123, 31)
        Me.Button2.TabIndex = 41
        Me.Button2.Text = "跳过此次更新"
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.Blue
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.ForeColor = System.Drawing.Color.Yellow
        Me.Button1.Location = New System.Drawing.Point(628, 150)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(54, 31)
        Me.Button1.TabIndex = 41
        Me.Button1.Text = "打开"
        Me.Button1.UseVisualStyleBackColor = False
        Me.Button1.Visible = False
        '
        'UpDownFileV
        '
        Me.UpDownFileV.BackColor = System.Drawing.Color.Blue
        Me.UpDownFileV.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.UpDownFileV.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.UpDownFileV.ForeColor = System.Drawing.Color.Yellow
        Me.UpDownFileV.Location = New System.Drawing.Point(221, 199)
        Me.UpDownFileV.Margin = New System.Windows.Forms.Padding(4)
        Me.UpDownFileV.Name = "UpDownFileV"
        Me.UpDownFileV.Size = New System.Drawing.Size(533, 18)
        Me.UpDownFileV.TabIndex = 42
        Me.UpDownFileV.Text = "下载地址"
        '
        'savefile1
        '
        Me.savefile1.BackColor = System.Drawing.Color.Blue
        Me.savefile1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.savefile1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.savefile1.ForeColor = System.Drawing.Color.Yellow
        Me.savefile1.Location = New System.Drawing.Point(224, 158)
        Me.savefile1.Margin = New System.Windows.Forms.Padding(4)
        Me.savefile1.Name = "savefile1"
        Me.savefile1.Size = New System.Drawing.Size(408, 18)
        Me.savefile1.TabIndex = 42
        Me.savefile1.Text = "文件保存"
        '
        'ExitB
        '
        Me.ExitB.BackColor = System.Drawing.Color.Blue
        Me.ExitB.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ExitB.ForeColor = System.Drawing.Color.Yellow
        Me.ExitB.Location = New System.Drawing.Point(717, 20)
        Me.ExitB.Margin = New System.Windows.Forms.Padding(4)
        Me.ExitB.Name = "ExitB"
        Me.ExitB.Size = New System.Drawing.Size(33, 162)
        Me.ExitB.TabIndex = 41
        Me.ExitB.Text = "关  闭  更  新"
        Me.ExitB.UseVisualStyleBackColor = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Black
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Location = New System.Drawing.Point(41, 295)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(666, 47)
        Me.Panel1.TabIndex = 6
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Yellow
        Me.Label1.Font = New System.Drawing.Font("宋体", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(280, 11)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(160, 24)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "网络没有连接"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Yellow
        Me.Panel2.Location = New System.Drawing.Point(-4, 8)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(16, 31)
        Me.Panel2.TabIndex = 3
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.Gold
        Me.Panel3.Location = New System.Drawing.Point(33, 288)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(681, 64)
        Me.Panel3.TabIndex = 40
        '
        'BanBenV
        '
        Me.BanBenV.AutoSize = True
        Me.BanBenV.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.BanBenV.ForeColor = System.Drawing.Color.Yellow
        Me.BanBenV.Location = New System.Drawing.Point(529, 76)
        Me.BanBenV.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BanBenV.Name = "BanBenV"
        Me.BanBenV.Size = New System.Drawing.Size(67, 15)
        Me.BanBenV.TabIndex = 3
        Me.BanBenV.Text = "本地版本"
        '
        'txtState
        '
        Me.txtState.BackColor = System.Drawing.Color.Black
        Me.txtState.ForeColor = System.Drawing.Color.Yellow
        Me.txtState.Location = New System.Drawing.Point(33, 246)
        Me.txtState.Margin = New System.Windows.Forms.Padding(4)
        Me.txtState.Name = "txtState"
        Me.txtState.Size = New System.Drawing.Size(680, 25)
        Me.txtState.TabIndex = 3
        '
        'DSuDuV
        '
        Me.DSuDuV.AutoSize = True
        Me.DSuDuV.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.DSuDuV.ForeColor = System.Drawing.Color.Yellow
        Me.DSuDuV.Location = New System.Drawing.Point(529, 119)
        Me.DSuDuV.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.DSuDuV.Name = "DSuDuV"
        Me.DSuDuV.Size = New System.Drawing.Size(67, 15)
        Me.DSuDuV.TabIndex = 3
        Me.DSuDuV.Text = "下载速度"
        '
        'DFileSizeV
        '
        Me.DFileSizeV.AutoSize = True
        Me.DFileSizeV.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.DFileSizeV.ForeColor = System.Drawing.Color.Yellow
        Me.DFileSizeV.Location = New System.Drawing.Point(221, 119)
        Me.DFileSizeV.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.DFileSizeV.Name = "DFileSizeV"
        Me.DFileSizeV.Size = New System.Drawing.Size(67, 15)
        Me.DFileSizeV.TabIndex = 3
        Me.DFileSizeV.Text = "文件大小"
        '
        'softLabel2
        '
        Me.softLabel2.AutoSize = True
        Me.softLabel2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.softLabel2.ForeColor = System.Drawing.Color.Yellow
        Me.softLabel2.Location = New System.Drawing.Point(221, 32)
        Me.softLabel2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.softLabel2.Name = "softLabel2"
        Me.softLabel2.Size = New System.Drawing.Size(37, 15)
        Me.softLabel2.TabIndex = 3
        Me.softLabel2.Text = "软件"
        '
        'UpBanBenV
        '
        Me.UpBanBenV.AutoSize = True
        Me.UpBanBenV.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.UpBanBenV.ForeColor = System.Drawing.Color.Yellow
        Me.UpBanBenV.Location = New System.Drawing.Point(220, 74)
        Me.UpBanBenV.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.UpBanBenV.Name = "UpBanBenV"
        Me.UpBanBenV.Size = New System.Drawing.Size(67, 15)
        Me.UpBanBenV.TabIndex = 3
        Me.UpBanBenV.Text = "最新版本"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.i173
        Me.PictureBox1.Location = New System.Drawing.Point(28, 49)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(179, 161)
        Me.PictureBox1.TabIndex = 39
        Me.PictureBox1.TabStop = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 10
        '
        'Timer2
        '
        Me.Timer2.Interval = 5000
        '
        'UpdateFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Blue
        Me.ClientSize = New System.Drawing.Size(800, 409)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(100, 100)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UpdateFrm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "升级更新"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents BanBenV As System.Windows.Forms.Label
    Friend WithEvents txtState As System.Windows.Forms.TextBox
    Friend WithEvents DSuDuV As System.Windows.Forms.Label
    Friend WithEvents DFileSizeV As System.Windows.Forms.Label
    Friend WithEvents UpBanBenV As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents ExitB As System.Windows.Forms.Button
    Friend WithEvents softLabel2 As System.Windows.Forms.Label
    Friend WithEvents savefile1 As System.Windows.Forms.TextBox
    Friend WithEvents UpDownFileV As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label

End Class
