<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UTF8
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UTF8))
        Me.LblTb = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.cboThietBi = New System.Windows.Forms.ComboBox()
        Me.chkAuto = New System.Windows.Forms.CheckBox()
        Me.chkUTF8 = New System.Windows.Forms.CheckBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmdKetNoi = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.About = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdExitToolStrip = New System.Windows.Forms.ToolStripMenuItem()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Button3 = New System.Windows.Forms.Button()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'LblTb
        '
        Me.LblTb.AutoSize = True
        Me.LblTb.Location = New System.Drawing.Point(16, 8)
        Me.LblTb.Name = "LblTb"
        Me.LblTb.Size = New System.Drawing.Size(98, 13)
        Me.LblTb.TabIndex = 1
        Me.LblTb.Text = "Chưa kết nối thiế bị"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(156, 3)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 35)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "Kết nối"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'cboThietBi
        '
        Me.cboThietBi.FormattingEnabled = True
        Me.cboThietBi.Location = New System.Drawing.Point(12, 27)
        Me.cboThietBi.Name = "cboThietBi"
        Me.cboThietBi.Size = New System.Drawing.Size(138, 21)
        Me.cboThietBi.TabIndex = 3
        '
        'chkAuto
        '
        Me.chkAuto.AutoSize = True
        Me.chkAuto.Location = New System.Drawing.Point(12, 74)
        Me.chkAuto.Name = "chkAuto"
        Me.chkAuto.Size = New System.Drawing.Size(149, 17)
        Me.chkAuto.TabIndex = 4
        Me.chkAuto.Text = "Khởi động cùng Windows"
        Me.chkAuto.UseVisualStyleBackColor = True
        '
        'chkUTF8
        '
        Me.chkUTF8.AutoSize = True
        Me.chkUTF8.Checked = True
        Me.chkUTF8.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUTF8.Location = New System.Drawing.Point(12, 55)
        Me.chkUTF8.Name = "chkUTF8"
        Me.chkUTF8.Size = New System.Drawing.Size(107, 17)
        Me.chkUTF8.TabIndex = 5
        Me.chkUTF8.Text = "UTF-8  Encoding"
        Me.chkUTF8.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button2.Location = New System.Drawing.Point(156, 39)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 25)
        Me.Button2.TabIndex = 6
        Me.Button2.Text = "Đóng"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdKetNoi, Me.ToolStripSeparator2, Me.cmdOpen, Me.ToolStripSeparator1, Me.About, Me.ToolStripSeparator3, Me.cmdExitToolStrip})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(167, 110)
        Me.ContextMenuStrip1.Text = "Current Date and Time"
        '
        'cmdKetNoi
        '
        Me.cmdKetNoi.Image = CType(resources.GetObject("cmdKetNoi.Image"), System.Drawing.Image)
        Me.cmdKetNoi.Name = "cmdKetNoi"
        Me.cmdKetNoi.Size = New System.Drawing.Size(166, 22)
        Me.cmdKetNoi.Text = "Kết nối lại thiết bị"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(163, 6)
        '
        'cmdOpen
        '
        Me.cmdOpen.Image = CType(resources.GetObject("cmdOpen.Image"), System.Drawing.Image)
        Me.cmdOpen.Name = "cmdOpen"
        Me.cmdOpen.Size = New System.Drawing.Size(166, 22)
        Me.cmdOpen.Text = "Hiển thị"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(163, 6)
        '
        'About
        '
        Me.About.Image = CType(resources.GetObject("About.Image"), System.Drawing.Image)
        Me.About.Name = "About"
        Me.About.Size = New System.Drawing.Size(166, 22)
        Me.About.Text = "About..."
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(163, 6)
        '
        'cmdExitToolStrip
        '
        Me.cmdExitToolStrip.Image = CType(resources.GetObject("cmdExitToolStrip.Image"), System.Drawing.Image)
        Me.cmdExitToolStrip.Name = "cmdExitToolStrip"
        Me.cmdExitToolStrip.Size = New System.Drawing.Size(166, 22)
        Me.cmdExitToolStrip.Text = "Exit"
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.BalloonTipText = "AUTO SCAN QR CODE"
        Me.NotifyIcon1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "KẾT NỐI THIẾT BỊ SCAN QRCODE"
        Me.NotifyIcon1.Visible = True
        '
        'SerialPort1
        '
        Me.SerialPort1.BaudRate = 57600
        Me.SerialPort1.ParityReplace = CType(0, Byte)
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(156, 67)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(80, 25)
        Me.Button3.TabIndex = 7
        Me.Button3.Text = " About ..."
        Me.Button3.UseVisualStyleBackColor = True
        '
        'UTF8
        '
        Me.AcceptButton = Me.Button1
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Button2
        Me.ClientSize = New System.Drawing.Size(241, 98)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.chkUTF8)
        Me.Controls.Add(Me.chkAuto)
        Me.Controls.Add(Me.cboThietBi)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.LblTb)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(257, 137)
        Me.MinimumSize = New System.Drawing.Size(257, 137)
        Me.Name = "UTF8"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "KÊT NỐI THIẾT BỊ"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LblTb As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents cboThietBi As System.Windows.Forms.ComboBox
    Friend WithEvents chkAuto As System.Windows.Forms.CheckBox
    Friend WithEvents chkUTF8 As System.Windows.Forms.CheckBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmdOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdExitToolStrip As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents cmdKetNoi As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents About As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Button3 As System.Windows.Forms.Button

End Class
