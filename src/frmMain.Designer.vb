<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
#Region "Windows Form Designer generated code "
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents cmdAutoOpen As System.Windows.Forms.Button
    Public WithEvents cmbFile As System.Windows.Forms.ComboBox
    Public WithEvents cmdFlash As System.Windows.Forms.Button
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Combo1 As System.Windows.Forms.ComboBox
    Public WithEvents cmdOpenClose As System.Windows.Forms.Button
    Public WithEvents LEDoff As System.Windows.Forms.PictureBox
    Public WithEvents LEDon As System.Windows.Forms.PictureBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Public WithEvents Timer1 As System.Windows.Forms.Timer
    Public WithEvents txtFile As System.Windows.Forms.TextBox
    Public WithEvents cmdExit As System.Windows.Forms.Button
    Public WithEvents Combo2 As System.Windows.Forms.ComboBox
    Public dlgFileOpen As System.Windows.Forms.OpenFileDialog
    Public WithEvents cmdWrite As System.Windows.Forms.Button
    Public WithEvents cmdFlashFile As System.Windows.Forms.Button
    Public WithEvents MSComm1 As AxMSCommLib.AxMSComm
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Image1 As System.Windows.Forms.PictureBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents lblMsg As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtFile = New System.Windows.Forms.TextBox
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me.cmdAutoOpen = New System.Windows.Forms.Button
        Me.cmbFile = New System.Windows.Forms.ComboBox
        Me.cmdFlash = New System.Windows.Forms.Button
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.Combo1 = New System.Windows.Forms.ComboBox
        Me.cmdOpenClose = New System.Windows.Forms.Button
        Me.LEDoff = New System.Windows.Forms.PictureBox
        Me.LEDon = New System.Windows.Forms.PictureBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.cmdExit = New System.Windows.Forms.Button
        Me.Combo2 = New System.Windows.Forms.ComboBox
        Me.dlgFileOpen = New System.Windows.Forms.OpenFileDialog
        Me.cmdWrite = New System.Windows.Forms.Button
        Me.cmdFlashFile = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblMsg = New System.Windows.Forms.Label
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.lblPercent = New System.Windows.Forms.Label
        Me.Image1 = New System.Windows.Forms.PictureBox
        Me.MSComm1 = New AxMSCommLib.AxMSComm
        Me.Frame2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        CType(Me.LEDoff, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LEDon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MSComm1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtFile
        '
        Me.txtFile.BackColor = System.Drawing.SystemColors.Window
        Me.txtFile.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFile.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.txtFile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFile.Location = New System.Drawing.Point(42, 176)
        Me.txtFile.MaxLength = 0
        Me.txtFile.Multiline = True
        Me.txtFile.Name = "txtFile"
        Me.txtFile.ReadOnly = True
        Me.txtFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFile.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtFile.Size = New System.Drawing.Size(334, 96)
        Me.txtFile.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.txtFile, "文件路径")
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.cmdAutoOpen)
        Me.Frame2.Controls.Add(Me.cmbFile)
        Me.Frame2.Controls.Add(Me.cmdFlash)
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(165, 64)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(234, 89)
        Me.Frame2.TabIndex = 14
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Server Firmware"
        '
        'cmdAutoOpen
        '
        Me.cmdAutoOpen.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAutoOpen.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAutoOpen.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAutoOpen.Location = New System.Drawing.Point(10, 32)
        Me.cmdAutoOpen.Name = "cmdAutoOpen"
        Me.cmdAutoOpen.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAutoOpen.Size = New System.Drawing.Size(65, 49)
        Me.cmdAutoOpen.TabIndex = 17
        Me.cmdAutoOpen.Text = "Load Server Firmware"
        Me.cmdAutoOpen.UseVisualStyleBackColor = False
        '
        'cmbFile
        '
        Me.cmbFile.BackColor = System.Drawing.SystemColors.Window
        Me.cmbFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbFile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbFile.Location = New System.Drawing.Point(88, 61)
        Me.cmbFile.Name = "cmbFile"
        Me.cmbFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbFile.Size = New System.Drawing.Size(131, 20)
        Me.cmbFile.TabIndex = 16
        '
        'cmdFlash
        '
        Me.cmdFlash.BackColor = System.Drawing.SystemColors.Control
        Me.cmdFlash.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFlash.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdFlash.Location = New System.Drawing.Point(109, 32)
        Me.cmdFlash.Name = "cmdFlash"
        Me.cmdFlash.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFlash.Size = New System.Drawing.Size(79, 20)
        Me.cmdFlash.TabIndex = 15
        Me.cmdFlash.Text = "Flash List"
        Me.cmdFlash.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.Combo1)
        Me.Frame1.Controls.Add(Me.cmdOpenClose)
        Me.Frame1.Controls.Add(Me.LEDoff)
        Me.Frame1.Controls.Add(Me.LEDon)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(16, 16)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(129, 137)
        Me.Frame1.TabIndex = 10
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "COM Port"
        '
        'Combo1
        '
        Me.Combo1.BackColor = System.Drawing.SystemColors.Window
        Me.Combo1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combo1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo1.Location = New System.Drawing.Point(16, 48)
        Me.Combo1.Name = "Combo1"
        Me.Combo1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo1.Size = New System.Drawing.Size(97, 20)
        Me.Combo1.TabIndex = 12
        Me.Combo1.Text = "COM1"
        '
        'cmdOpenClose
        '
        Me.cmdOpenClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOpenClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOpenClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOpenClose.Location = New System.Drawing.Point(16, 80)
        Me.cmdOpenClose.Name = "cmdOpenClose"
        Me.cmdOpenClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOpenClose.Size = New System.Drawing.Size(65, 41)
        Me.cmdOpenClose.TabIndex = 11
        Me.cmdOpenClose.Text = "Open ComPort"
        Me.cmdOpenClose.UseVisualStyleBackColor = False
        '
        'LEDoff
        '
        Me.LEDoff.Cursor = System.Windows.Forms.Cursors.Default
        Me.LEDoff.Image = My.Resources.Resources.LEDoff
        Me.LEDoff.Location = New System.Drawing.Point(87, 87)
        Me.LEDoff.Name = "LEDoff"
        Me.LEDoff.Size = New System.Drawing.Size(34, 34)
        Me.LEDoff.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.LEDoff.TabIndex = 13
        Me.LEDoff.TabStop = False
        '
        'LEDon
        '
        Me.LEDon.Cursor = System.Windows.Forms.Cursors.Default
        Me.LEDon.Image = My.Resources.Resources.LEDon
        Me.LEDon.Location = New System.Drawing.Point(87, 87)
        Me.LEDon.Name = "LEDon"
        Me.LEDon.Size = New System.Drawing.Size(34, 34)
        Me.LEDon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.LEDon.TabIndex = 14
        Me.LEDon.TabStop = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(16, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(105, 17)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Select COM Port"
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Location = New System.Drawing.Point(498, 16)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(367, 441)
        Me.WebBrowser1.TabIndex = 8
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1000
        '
        'cmdExit
        '
        Me.cmdExit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdExit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdExit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdExit.Location = New System.Drawing.Point(315, 421)
        Me.cmdExit.Name = "cmdExit"
        Me.cmdExit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdExit.Size = New System.Drawing.Size(81, 33)
        Me.cmdExit.TabIndex = 5
        Me.cmdExit.Text = "Exit"
        Me.cmdExit.UseVisualStyleBackColor = False
        '
        'Combo2
        '
        Me.Combo2.BackColor = System.Drawing.SystemColors.Window
        Me.Combo2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combo2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo2.Location = New System.Drawing.Point(339, 44)
        Me.Combo2.Name = "Combo2"
        Me.Combo2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo2.Size = New System.Drawing.Size(57, 20)
        Me.Combo2.TabIndex = 4
        Me.Combo2.Text = "19200"
        Me.Combo2.Visible = False
        '
        'cmdWrite
        '
        Me.cmdWrite.BackColor = System.Drawing.SystemColors.Control
        Me.cmdWrite.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdWrite.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdWrite.Location = New System.Drawing.Point(32, 421)
        Me.cmdWrite.Name = "cmdWrite"
        Me.cmdWrite.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdWrite.Size = New System.Drawing.Size(89, 33)
        Me.cmdWrite.TabIndex = 3
        Me.cmdWrite.Text = "Write"
        Me.cmdWrite.UseVisualStyleBackColor = False
        '
        'cmdFlashFile
        '
        Me.cmdFlashFile.BackColor = System.Drawing.SystemColors.Control
        Me.cmdFlashFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFlashFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdFlashFile.Location = New System.Drawing.Point(165, 23)
        Me.cmdFlashFile.Name = "cmdFlashFile"
        Me.cmdFlashFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFlashFile.Size = New System.Drawing.Size(141, 31)
        Me.cmdFlashFile.TabIndex = 0
        Me.cmdFlashFile.Text = "Load Local Firmware"
        Me.cmdFlashFile.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(78, 485)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(266, 17)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Solrotec ESC Update Software Version 3.0"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(337, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(75, 25)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Select Baund Rate"
        Me.Label2.Visible = False
        '
        'lblMsg
        '
        Me.lblMsg.BackColor = System.Drawing.SystemColors.Control
        Me.lblMsg.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMsg.Font = New System.Drawing.Font("宋体", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblMsg.ForeColor = System.Drawing.Color.Blue
        Me.lblMsg.Location = New System.Drawing.Point(28, 342)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMsg.Size = New System.Drawing.Size(356, 44)
        Me.lblMsg.TabIndex = 2
        Me.lblMsg.Text = "Status"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(161, 502)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(113, 12)
        Me.LinkLabel1.TabIndex = 18
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "www.rc-esc.example"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(32, 295)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(312, 23)
        Me.ProgressBar1.TabIndex = 20
        '
        'lblPercent
        '
        Me.lblPercent.BackColor = System.Drawing.SystemColors.Control
        Me.lblPercent.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPercent.Font = New System.Drawing.Font("宋体", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lblPercent.ForeColor = System.Drawing.Color.Blue
        Me.lblPercent.Location = New System.Drawing.Point(350, 297)
        Me.lblPercent.Name = "lblPercent"
        Me.lblPercent.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPercent.Size = New System.Drawing.Size(49, 21)
        Me.lblPercent.TabIndex = 19
        Me.lblPercent.Text = "0%"
        '
        'Image1
        '
        Me.Image1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Image1.Image = My.Resources.Resources.pelmemex1
        Me.Image1.Location = New System.Drawing.Point(143, 400)
        Me.Image1.Name = "Image1"
        Me.Image1.Size = New System.Drawing.Size(146, 72)
        Me.Image1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Image1.TabIndex = 16
        Me.Image1.TabStop = False
        '
        'MSComm1
        '
        Me.MSComm1.Enabled = True
        Me.MSComm1.Location = New System.Drawing.Point(0, 16)
        Me.MSComm1.Name = "MSComm1"
        Me.MSComm1.OcxState = CType(resources.GetObject("MSComm1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.MSComm1.Size = New System.Drawing.Size(38, 38)
        Me.MSComm1.TabIndex = 15
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(420, 525)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.lblPercent)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Combo2)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.WebBrowser1)
        Me.Controls.Add(Me.txtFile)
        Me.Controls.Add(Me.cmdExit)
        Me.Controls.Add(Me.cmdWrite)
        Me.Controls.Add(Me.cmdFlashFile)
        Me.Controls.Add(Me.MSComm1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Image1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblMsg)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(-1, 18)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Pelmemex ESC update Software"
        Me.Frame2.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        CType(Me.LEDoff, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LEDon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MSComm1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public WithEvents lblPercent As System.Windows.Forms.Label
#End Region
End Class
