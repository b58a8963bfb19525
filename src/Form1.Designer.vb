<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.rServer = New System.Windows.Forms.TextBox
        Me.rUsername = New System.Windows.Forms.TextBox
        Me.rPassword = New System.Windows.Forms.TextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.info = New System.Windows.Forms.ListBox
        Me.StartDate = New System.Windows.Forms.DateTimePicker
        Me.EndDate = New System.Windows.Forms.DateTimePicker
        Me.TrackBar1 = New System.Windows.Forms.TrackBar
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.Legend1 = New System.Windows.Forms.Label
        Me.legend2 = New System.Windows.Forms.Label
        Me.VersionInfo = New System.Windows.Forms.Label
        Me.TimeLine1 = New Janus.Windows.TimeLine.TimeLine
        Me.TrackBar2 = New System.Windows.Forms.TrackBar
        Me.Label7 = New System.Windows.Forms.Label
        Me.bt_failures = New System.Windows.Forms.Button
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.ExtraToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.TimeLine1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrackBar2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'rServer
        '
        Me.rServer.Location = New System.Drawing.Point(141, 63)
        Me.rServer.Name = "rServer"
        Me.rServer.Size = New System.Drawing.Size(189, 20)
        Me.rServer.TabIndex = 0
        '
        'rUsername
        '
        Me.rUsername.Location = New System.Drawing.Point(141, 89)
        Me.rUsername.Name = "rUsername"
        Me.rUsername.Size = New System.Drawing.Size(189, 20)
        Me.rUsername.TabIndex = 1
        '
        'rPassword
        '
        Me.rPassword.Location = New System.Drawing.Point(141, 115)
        Me.rPassword.Name = "rPassword"
        Me.rPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.rPassword.Size = New System.Drawing.Size(189, 20)
        Me.rPassword.TabIndex = 2
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(590, 142)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(143, 45)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "Get Information"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'info
        '
        Me.info.FormattingEnabled = True
        Me.info.Location = New System.Drawing.Point(29, 142)
        Me.info.Name = "info"
        Me.info.ScrollAlwaysVisible = True
        Me.info.Size = New System.Drawing.Size(301, 56)
        Me.info.TabIndex = 4
        '
        'StartDate
        '
        Me.StartDate.Location = New System.Drawing.Point(403, 63)
        Me.StartDate.Name = "StartDate"
        Me.StartDate.Size = New System.Drawing.Size(200, 20)
        Me.StartDate.TabIndex = 8
        '
        'EndDate
        '
        Me.EndDate.Location = New System.Drawing.Point(403, 90)
        Me.EndDate.Name = "EndDate"
        Me.EndDate.Size = New System.Drawing.Size(200, 20)
        Me.EndDate.TabIndex = 9
        '
        'TrackBar1
        '
        Me.TrackBar1.Location = New System.Drawing.Point(6, 19)
        Me.TrackBar1.Maximum = 6
        Me.TrackBar1.Minimum = 1
        Me.TrackBar1.Name = "TrackBar1"
        Me.TrackBar1.Size = New System.Drawing.Size(104, 42)
        Me.TrackBar1.TabIndex = 11
        Me.TrackBar1.Value = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(26, 66)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(108, 13)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Connection Broker IP"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(27, 92)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(55, 13)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Username"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(27, 118)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 13)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "Password"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TrackBar1)
        Me.GroupBox1.Location = New System.Drawing.Point(345, 142)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(118, 71)
        Me.GroupBox1.TabIndex = 16
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Timeline Scale"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(24, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(90, 31)
        Me.Label4.TabIndex = 17
        Me.Label4.Text = "vAudit"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(342, 67)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(55, 13)
        Me.Label5.TabIndex = 18
        Me.Label5.Text = "Start Date"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(342, 94)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(52, 13)
        Me.Label6.TabIndex = 19
        Me.Label6.Text = "End Date"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(469, 142)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(115, 23)
        Me.Button2.TabIndex = 20
        Me.Button2.Text = "GoTo Today"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(469, 170)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(115, 20)
        Me.Button3.TabIndex = 21
        Me.Button3.Text = "Collapse Users"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(469, 193)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(115, 20)
        Me.Button4.TabIndex = 22
        Me.Button4.Text = "Expand Users"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(619, 63)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(114, 17)
        Me.RadioButton1.TabIndex = 23
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "VMware View 3.01"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(619, 87)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(114, 17)
        Me.RadioButton2.TabIndex = 24
        Me.RadioButton2.Text = "VMware View 3.10"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'Legend1
        '
        Me.Legend1.AutoSize = True
        Me.Legend1.BackColor = System.Drawing.Color.LightBlue
        Me.Legend1.Location = New System.Drawing.Point(10, 719)
        Me.Legend1.Name = "Legend1"
        Me.Legend1.Size = New System.Drawing.Size(184, 13)
        Me.Legend1.TabIndex = 25
        Me.Legend1.Text = "Session that ended with a disconnect"
        '
        'legend2
        '
        Me.legend2.AutoSize = True
        Me.legend2.BackColor = System.Drawing.Color.Blue
        Me.legend2.Location = New System.Drawing.Point(216, 719)
        Me.legend2.Name = "legend2"
        Me.legend2.Size = New System.Drawing.Size(161, 13)
        Me.legend2.TabIndex = 26
        Me.legend2.Text = "Session that ended with a log off"
        '
        'VersionInfo
        '
        Me.VersionInfo.AutoSize = True
        Me.VersionInfo.Location = New System.Drawing.Point(435, 719)
        Me.VersionInfo.MaximumSize = New System.Drawing.Size(300, 0)
        Me.VersionInfo.MinimumSize = New System.Drawing.Size(300, 0)
        Me.VersionInfo.Name = "VersionInfo"
        Me.VersionInfo.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.VersionInfo.Size = New System.Drawing.Size(300, 13)
        Me.VersionInfo.TabIndex = 27
        Me.VersionInfo.Text = "Label7"
        Me.VersionInfo.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TimeLine1
        '
        '
        '
        '
        Me.TimeLine1.DropDownCalendar.Name = ""
        Me.TimeLine1.FirstDate = New Date(2009, 7, 22, 0, 0, 0, 0)
        Me.TimeLine1.Location = New System.Drawing.Point(12, 230)
        Me.TimeLine1.Name = "TimeLine1"
        Me.TimeLine1.RowHeaderWidth = 200
        Me.TimeLine1.Size = New System.Drawing.Size(721, 486)
        Me.TimeLine1.TabIndex = 28
        Me.TimeLine1.Text = "TimeLine1"
        Me.TimeLine1.TooltipFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'TrackBar2
        '
        Me.TrackBar2.Location = New System.Drawing.Point(12, 207)
        Me.TrackBar2.Maximum = 300
        Me.TrackBar2.Minimum = 25
        Me.TrackBar2.Name = "TrackBar2"
        Me.TrackBar2.Size = New System.Drawing.Size(318, 42)
        Me.TrackBar2.TabIndex = 29
        Me.TrackBar2.Value = 25
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(48, 200)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(98, 13)
        Me.Label7.TabIndex = 30
        Me.Label7.Text = "User Column Width"
        '
        'bt_failures
        '
        Me.bt_failures.Location = New System.Drawing.Point(590, 190)
        Me.bt_failures.Name = "bt_failures"
        Me.bt_failures.Size = New System.Drawing.Size(143, 23)
        Me.bt_failures.TabIndex = 31
        Me.bt_failures.Text = "Show Login Failures"
        Me.bt_failures.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExtraToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(747, 24)
        Me.MenuStrip1.TabIndex = 32
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ExtraToolStripMenuItem
        '
        Me.ExtraToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExportToolStripMenuItem})
        Me.ExtraToolStripMenuItem.Name = "ExtraToolStripMenuItem"
        Me.ExtraToolStripMenuItem.Size = New System.Drawing.Size(56, 20)
        Me.ExtraToolStripMenuItem.Text = "Options"
        '
        'ExportToolStripMenuItem
        '
        Me.ExportToolStripMenuItem.Name = "ExportToolStripMenuItem"
        Me.ExportToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.ExportToolStripMenuItem.Text = "Export"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(747, 738)
        Me.Controls.Add(Me.bt_failures)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.TimeLine1)
        Me.Controls.Add(Me.VersionInfo)
        Me.Controls.Add(Me.legend2)
        Me.Controls.Add(Me.Legend1)
        Me.Controls.Add(Me.RadioButton2)
        Me.Controls.Add(Me.RadioButton1)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.EndDate)
        Me.Controls.Add(Me.StartDate)
        Me.Controls.Add(Me.info)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.rPassword)
        Me.Controls.Add(Me.rUsername)
        Me.Controls.Add(Me.rServer)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.TrackBar2)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximumSize = New System.Drawing.Size(2000, 2000)
        Me.MinimumSize = New System.Drawing.Size(755, 762)
        Me.Name = "Form1"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "vAudit"
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.TimeLine1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrackBar2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rServer As System.Windows.Forms.TextBox
    Friend WithEvents rUsername As System.Windows.Forms.TextBox
    Friend WithEvents rPassword As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents info As System.Windows.Forms.ListBox
    Friend WithEvents StartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents EndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents TrackBar1 As System.Windows.Forms.TrackBar
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents Legend1 As System.Windows.Forms.Label
    Friend WithEvents legend2 As System.Windows.Forms.Label
    Friend WithEvents VersionInfo As System.Windows.Forms.Label
    Friend WithEvents TimeLine1 As Janus.Windows.TimeLine.TimeLine
    Friend WithEvents TrackBar2 As System.Windows.Forms.TrackBar
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents bt_failures As System.Windows.Forms.Button
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ExtraToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
