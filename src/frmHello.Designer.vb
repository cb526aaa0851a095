<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHello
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
        Me.cmdOpenPictureFile = New System.Windows.Forms.Button()
        Me.pbxPictureInput = New System.Windows.Forms.PictureBox()
        Me.cmdFlipOrientation = New System.Windows.Forms.Button()
        Me.pbxPictureModSize = New System.Windows.Forms.PictureBox()
        Me.pbxPictureModBw = New System.Windows.Forms.PictureBox()
        Me.txtLevelBW = New System.Windows.Forms.TextBox()
        Me.trbLevelBW = New System.Windows.Forms.TrackBar()
        Me.cmdWritePrintFile = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.cmdDisconnect = New System.Windows.Forms.Button()
        Me.cmdConnect = New System.Windows.Forms.Button()
        Me.lblFindNewDevice = New System.Windows.Forms.Label()
        Me.cboDevices = New System.Windows.Forms.ComboBox()
        Me.cmdSearchNewDevice = New System.Windows.Forms.Button()
        Me.cmdSendToPrinter = New System.Windows.Forms.Button()
        Me.lblLanguage = New System.Windows.Forms.Label()
        Me.cboLanguages = New System.Windows.Forms.ComboBox()
        Me.cmdQuitProgram = New System.Windows.Forms.Button()
        Me.cboPrinters = New System.Windows.Forms.ComboBox()
        Me.lblOutputPathModifiedBitmap = New System.Windows.Forms.Label()
        Me.lblOutputPathRoboProPrinterFile = New System.Windows.Forms.Label()
        Me.cmdSearchOutputPathModifiedBitmap = New System.Windows.Forms.Button()
        Me.cmdSearchOutputPathRoboProPrinterFile = New System.Windows.Forms.Button()
        Me.txtOutputPathModifiedBitmap = New System.Windows.Forms.TextBox()
        Me.txtOutputPathRoboProPrinterFile = New System.Windows.Forms.TextBox()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.txtOutputNameRoboProPrinterFile = New System.Windows.Forms.TextBox()
        Me.txtOutputNameModifiedBitmap = New System.Windows.Forms.TextBox()
        Me.cmdLF = New System.Windows.Forms.Button()
        Me.cmdFF = New System.Windows.Forms.Button()
        Me.cmdPrinterPause = New System.Windows.Forms.Button()
        Me.cmdPrinterStop = New System.Windows.Forms.Button()
        Me.tmrPausePrinting = New System.Windows.Forms.Timer(Me.components)
        Me.tmrPrintProgress = New System.Windows.Forms.Timer(Me.components)
        CType(Me.pbxPictureInput, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxPictureModSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbxPictureModBw, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trbLevelBW, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOpenPictureFile
        '
        Me.cmdOpenPictureFile.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdOpenPictureFile.Location = New System.Drawing.Point(162, 317)
        Me.cmdOpenPictureFile.Name = "cmdOpenPictureFile"
        Me.cmdOpenPictureFile.Size = New System.Drawing.Size(250, 30)
        Me.cmdOpenPictureFile.TabIndex = 0
        Me.cmdOpenPictureFile.Text = "Open Picture File"
        Me.cmdOpenPictureFile.UseVisualStyleBackColor = True
        '
        'pbxPictureInput
        '
        Me.pbxPictureInput.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pbxPictureInput.Location = New System.Drawing.Point(163, 103)
        Me.pbxPictureInput.Name = "pbxPictureInput"
        Me.pbxPictureInput.Size = New System.Drawing.Size(249, 160)
        Me.pbxPictureInput.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbxPictureInput.TabIndex = 1
        Me.pbxPictureInput.TabStop = False
        '
        'cmdFlipOrientation
        '
        Me.cmdFlipOrientation.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdFlipOrientation.Enabled = False
        Me.cmdFlipOrientation.Location = New System.Drawing.Point(163, 281)
        Me.cmdFlipOrientation.Name = "cmdFlipOrientation"
        Me.cmdFlipOrientation.Size = New System.Drawing.Size(250, 30)
        Me.cmdFlipOrientation.TabIndex = 3
        Me.cmdFlipOrientation.Text = "Flip Orientation"
        Me.cmdFlipOrientation.UseVisualStyleBackColor = True
        '
        'pbxPictureModSize
        '
        Me.pbxPictureModSize.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pbxPictureModSize.Location = New System.Drawing.Point(445, 103)
        Me.pbxPictureModSize.Name = "pbxPictureModSize"
        Me.pbxPictureModSize.Size = New System.Drawing.Size(191, 160)
        Me.pbxPictureModSize.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbxPictureModSize.TabIndex = 4
        Me.pbxPictureModSize.TabStop = False
        '
        'pbxPictureModBw
        '
        Me.pbxPictureModBw.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pbxPictureModBw.Location = New System.Drawing.Point(657, 103)
        Me.pbxPictureModBw.Name = "pbxPictureModBw"
        Me.pbxPictureModBw.Size = New System.Drawing.Size(216, 160)
        Me.pbxPictureModBw.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbxPictureModBw.TabIndex = 5
        Me.pbxPictureModBw.TabStop = False
        '
        'txtLevelBW
        '
        Me.txtLevelBW.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.txtLevelBW.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.txtLevelBW.Location = New System.Drawing.Point(657, 281)
        Me.txtLevelBW.Name = "txtLevelBW"
        Me.txtLevelBW.ReadOnly = True
        Me.txtLevelBW.Size = New System.Drawing.Size(216, 20)
        Me.txtLevelBW.TabIndex = 38
        Me.txtLevelBW.Text = "127"
        Me.txtLevelBW.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'trbLevelBW
        '
        Me.trbLevelBW.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.trbLevelBW.Enabled = False
        Me.trbLevelBW.Location = New System.Drawing.Point(657, 307)
        Me.trbLevelBW.Maximum = 255
        Me.trbLevelBW.Name = "trbLevelBW"
        Me.trbLevelBW.Size = New System.Drawing.Size(216, 42)
        Me.trbLevelBW.TabIndex = 37
        Me.trbLevelBW.TickFrequency = 5
        Me.trbLevelBW.Value = 127
        '
        'cmdWritePrintFile
        '
        Me.cmdWritePrintFile.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdWritePrintFile.Enabled = False
        Me.cmdWritePrintFile.Location = New System.Drawing.Point(657, 355)
        Me.cmdWritePrintFile.Name = "cmdWritePrintFile"
        Me.cmdWritePrintFile.Size = New System.Drawing.Size(216, 30)
        Me.cmdWritePrintFile.TabIndex = 39
        Me.cmdWritePrintFile.Text = "Write Print File"
        Me.cmdWritePrintFile.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripStatusLabel2, Me.ToolStripProgressBar1})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 505)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(979, 22)
        Me.StatusStrip1.TabIndex = 40
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(0, 17)
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(0, 17)
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(100, 16)
        Me.ToolStripProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ToolStripProgressBar1.Visible = False
        '
        'cmdDisconnect
        '
        Me.cmdDisconnect.Enabled = False
        Me.cmdDisconnect.Location = New System.Drawing.Point(12, 215)
        Me.cmdDisconnect.Name = "cmdDisconnect"
        Me.cmdDisconnect.Size = New System.Drawing.Size(135, 30)
        Me.cmdDisconnect.TabIndex = 47
        Me.cmdDisconnect.Text = "Disconnect Device"
        Me.cmdDisconnect.UseVisualStyleBackColor = True
        '
        'cmdConnect
        '
        Me.cmdConnect.Location = New System.Drawing.Point(12, 179)
        Me.cmdConnect.Name = "cmdConnect"
        Me.cmdConnect.Size = New System.Drawing.Size(135, 30)
        Me.cmdConnect.TabIndex = 46
        Me.cmdConnect.Text = "Connect Device"
        Me.cmdConnect.UseVisualStyleBackColor = True
        '
        'lblFindNewDevice
        '
        Me.lblFindNewDevice.AutoSize = True
        Me.lblFindNewDevice.Location = New System.Drawing.Point(9, 136)
        Me.lblFindNewDevice.Name = "lblFindNewDevice"
        Me.lblFindNewDevice.Size = New System.Drawing.Size(80, 13)
        Me.lblFindNewDevice.TabIndex = 45
        Me.lblFindNewDevice.Text = "Choose Device"
        '
        'cboDevices
        '
        Me.cboDevices.FormattingEnabled = True
        Me.cboDevices.Location = New System.Drawing.Point(12, 152)
        Me.cboDevices.Name = "cboDevices"
        Me.cboDevices.Size = New System.Drawing.Size(135, 21)
        Me.cboDevices.Sorted = True
        Me.cboDevices.TabIndex = 44
        '
        'cmdSearchNewDevice
        '
        Me.cmdSearchNewDevice.Location = New System.Drawing.Point(12, 103)
        Me.cmdSearchNewDevice.Name = "cmdSearchNewDevice"
        Me.cmdSearchNewDevice.Size = New System.Drawing.Size(135, 30)
        Me.cmdSearchNewDevice.TabIndex = 48
        Me.cmdSearchNewDevice.Text = "Find Devices ..."
        Me.cmdSearchNewDevice.UseVisualStyleBackColor = True
        '
        'cmdSendToPrinter
        '
        Me.cmdSendToPrinter.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdSendToPrinter.Enabled = False
        Me.cmdSendToPrinter.Location = New System.Drawing.Point(657, 391)
        Me.cmdSendToPrinter.Name = "cmdSendToPrinter"
        Me.cmdSendToPrinter.Size = New System.Drawing.Size(216, 30)
        Me.cmdSendToPrinter.TabIndex = 49
        Me.cmdSendToPrinter.Text = "Send To Printer"
        Me.cmdSendToPrinter.UseVisualStyleBackColor = True
        '
        'lblLanguage
        '
        Me.lblLanguage.AutoSize = True
        Me.lblLanguage.Location = New System.Drawing.Point(12, 9)
        Me.lblLanguage.Name = "lblLanguage"
        Me.lblLanguage.Size = New System.Drawing.Size(94, 13)
        Me.lblLanguage.TabIndex = 51
        Me.lblLanguage.Text = "Choose Language"
        '
        'cboLanguages
        '
        Me.cboLanguages.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLanguages.FormattingEnabled = True
        Me.cboLanguages.Location = New System.Drawing.Point(12, 25)
        Me.cboLanguages.Name = "cboLanguages"
        Me.cboLanguages.Size = New System.Drawing.Size(135, 21)
        Me.cboLanguages.Sorted = True
        Me.cboLanguages.TabIndex = 50
        '
        'cmdQuitProgram
        '
        Me.cmdQuitProgram.Location = New System.Drawing.Point(12, 342)
        Me.cmdQuitProgram.Name = "cmdQuitProgram"
        Me.cmdQuitProgram.Size = New System.Drawing.Size(135, 30)
        Me.cmdQuitProgram.TabIndex = 52
        Me.cmdQuitProgram.Text = "Quit Program"
        Me.cmdQuitProgram.UseVisualStyleBackColor = True
        '
        'cboPrinters
        '
        Me.cboPrinters.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cboPrinters.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPrinters.FormattingEnabled = True
        Me.cboPrinters.Location = New System.Drawing.Point(445, 281)
        Me.cboPrinters.Name = "cboPrinters"
        Me.cboPrinters.Size = New System.Drawing.Size(191, 21)
        Me.cboPrinters.Sorted = True
        Me.cboPrinters.TabIndex = 53
        '
        'lblOutputPathModifiedBitmap
        '
        Me.lblOutputPathModifiedBitmap.AutoSize = True
        Me.lblOutputPathModifiedBitmap.Location = New System.Drawing.Point(160, 49)
        Me.lblOutputPathModifiedBitmap.Name = "lblOutputPathModifiedBitmap"
        Me.lblOutputPathModifiedBitmap.Size = New System.Drawing.Size(142, 13)
        Me.lblOutputPathModifiedBitmap.TabIndex = 59
        Me.lblOutputPathModifiedBitmap.Text = "Output Path Modified Bitmap"
        Me.lblOutputPathModifiedBitmap.Visible = False
        '
        'lblOutputPathRoboProPrinterFile
        '
        Me.lblOutputPathRoboProPrinterFile.AutoSize = True
        Me.lblOutputPathRoboProPrinterFile.Location = New System.Drawing.Point(160, 7)
        Me.lblOutputPathRoboProPrinterFile.Name = "lblOutputPathRoboProPrinterFile"
        Me.lblOutputPathRoboProPrinterFile.Size = New System.Drawing.Size(161, 13)
        Me.lblOutputPathRoboProPrinterFile.TabIndex = 58
        Me.lblOutputPathRoboProPrinterFile.Text = "Output Path RoboPro Printer File"
        '
        'cmdSearchOutputPathModifiedBitmap
        '
        Me.cmdSearchOutputPathModifiedBitmap.Location = New System.Drawing.Point(798, 65)
        Me.cmdSearchOutputPathModifiedBitmap.Name = "cmdSearchOutputPathModifiedBitmap"
        Me.cmdSearchOutputPathModifiedBitmap.Size = New System.Drawing.Size(75, 23)
        Me.cmdSearchOutputPathModifiedBitmap.TabIndex = 57
        Me.cmdSearchOutputPathModifiedBitmap.Text = "Search"
        Me.cmdSearchOutputPathModifiedBitmap.UseVisualStyleBackColor = True
        Me.cmdSearchOutputPathModifiedBitmap.Visible = False
        '
        'cmdSearchOutputPathRoboProPrinterFile
        '
        Me.cmdSearchOutputPathRoboProPrinterFile.Location = New System.Drawing.Point(798, 23)
        Me.cmdSearchOutputPathRoboProPrinterFile.Name = "cmdSearchOutputPathRoboProPrinterFile"
        Me.cmdSearchOutputPathRoboProPrinterFile.Size = New System.Drawing.Size(75, 23)
        Me.cmdSearchOutputPathRoboProPrinterFile.TabIndex = 56
        Me.cmdSearchOutputPathRoboProPrinterFile.Text = "Search"
        Me.cmdSearchOutputPathRoboProPrinterFile.UseVisualStyleBackColor = True
        '
        'txtOutputPathModifiedBitmap
        '
        Me.txtOutputPathModifiedBitmap.Location = New System.Drawing.Point(163, 65)
        Me.txtOutputPathModifiedBitmap.Name = "txtOutputPathModifiedBitmap"
        Me.txtOutputPathModifiedBitmap.ReadOnly = True
        Me.txtOutputPathModifiedBitmap.Size = New System.Drawing.Size(357, 20)
        Me.txtOutputPathModifiedBitmap.TabIndex = 55
        Me.txtOutputPathModifiedBitmap.Visible = False
        '
        'txtOutputPathRoboProPrinterFile
        '
        Me.txtOutputPathRoboProPrinterFile.Location = New System.Drawing.Point(162, 23)
        Me.txtOutputPathRoboProPrinterFile.Name = "txtOutputPathRoboProPrinterFile"
        Me.txtOutputPathRoboProPrinterFile.ReadOnly = True
        Me.txtOutputPathRoboProPrinterFile.Size = New System.Drawing.Size(357, 20)
        Me.txtOutputPathRoboProPrinterFile.TabIndex = 54
        '
        'txtOutputNameRoboProPrinterFile
        '
        Me.txtOutputNameRoboProPrinterFile.Location = New System.Drawing.Point(537, 23)
        Me.txtOutputNameRoboProPrinterFile.Name = "txtOutputNameRoboProPrinterFile"
        Me.txtOutputNameRoboProPrinterFile.Size = New System.Drawing.Size(242, 20)
        Me.txtOutputNameRoboProPrinterFile.TabIndex = 60
        '
        'txtOutputNameModifiedBitmap
        '
        Me.txtOutputNameModifiedBitmap.Location = New System.Drawing.Point(537, 65)
        Me.txtOutputNameModifiedBitmap.Name = "txtOutputNameModifiedBitmap"
        Me.txtOutputNameModifiedBitmap.Size = New System.Drawing.Size(242, 20)
        Me.txtOutputNameModifiedBitmap.TabIndex = 61
        Me.txtOutputNameModifiedBitmap.Visible = False
        '
        'cmdLF
        '
        Me.cmdLF.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdLF.Enabled = False
        Me.cmdLF.Location = New System.Drawing.Point(657, 427)
        Me.cmdLF.Name = "cmdLF"
        Me.cmdLF.Size = New System.Drawing.Size(216, 30)
        Me.cmdLF.TabIndex = 62
        Me.cmdLF.Text = "Line Feed"
        Me.cmdLF.UseVisualStyleBackColor = True
        '
        'cmdFF
        '
        Me.cmdFF.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.cmdFF.Enabled = False
        Me.cmdFF.Location = New System.Drawing.Point(657, 463)
        Me.cmdFF.Name = "cmdFF"
        Me.cmdFF.Size = New System.Drawing.Size(216, 30)
        Me.cmdFF.TabIndex = 63
        Me.cmdFF.Text = "Form Feed"
        Me.cmdFF.UseVisualStyleBackColor = True
        '
        'cmdPrinterPause
        '
        Me.cmdPrinterPause.Enabled = False
        Me.cmdPrinterPause.Location = New System.Drawing.Point(12, 260)
        Me.cmdPrinterPause.Name = "cmdPrinterPause"
        Me.cmdPrinterPause.Size = New System.Drawing.Size(135, 30)
        Me.cmdPrinterPause.TabIndex = 64
        Me.cmdPrinterPause.Text = "Printer Pause"
        Me.cmdPrinterPause.UseVisualStyleBackColor = True
        '
        'cmdPrinterStop
        '
        Me.cmdPrinterStop.Enabled = False
        Me.cmdPrinterStop.Location = New System.Drawing.Point(12, 296)
        Me.cmdPrinterStop.Name = "cmdPrinterStop"
        Me.cmdPrinterStop.Size = New System.Drawing.Size(135, 30)
        Me.cmdPrinterStop.TabIndex = 65
        Me.cmdPrinterStop.Text = "Printer Stop"
        Me.cmdPrinterStop.UseVisualStyleBackColor = True
        '
        'tmrPausePrinting
        '
        Me.tmrPausePrinting.Interval = 1000
        '
        'tmrPrintProgress
        '
        Me.tmrPrintProgress.Interval = 5000
        '
        'frmHello
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(979, 527)
        Me.Controls.Add(Me.cmdPrinterStop)
        Me.Controls.Add(Me.cmdPrinterPause)
        Me.Controls.Add(Me.cmdFF)
        Me.Controls.Add(Me.cmdLF)
        Me.Controls.Add(Me.txtOutputNameModifiedBitmap)
        Me.Controls.Add(Me.txtOutputNameRoboProPrinterFile)
        Me.Controls.Add(Me.lblOutputPathModifiedBitmap)
        Me.Controls.Add(Me.lblOutputPathRoboProPrinterFile)
        Me.Controls.Add(Me.cmdSearchOutputPathModifiedBitmap)
        Me.Controls.Add(Me.cmdSearchOutputPathRoboProPrinterFile)
        Me.Controls.Add(Me.txtOutputPathModifiedBitmap)
        Me.Controls.Add(Me.txtOutputPathRoboProPrinterFile)
        Me.Controls.Add(Me.cboPrinters)
        Me.Controls.Add(Me.cmdQuitProgram)
        Me.Controls.Add(Me.lblLanguage)
        Me.Controls.Add(Me.cboLanguages)
        Me.Controls.Add(Me.cmdSendToPrinter)
        Me.Controls.Add(Me.cmdSearchNewDevice)
        Me.Controls.Add(Me.cmdDisconnect)
        Me.Controls.Add(Me.cmdConnect)
        Me.Controls.Add(Me.lblFindNewDevice)
        Me.Controls.Add(Me.cboDevices)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.cmdWritePrintFile)
        Me.Controls.Add(Me.txtLevelBW)
        Me.Controls.Add(Me.trbLevelBW)
        Me.Controls.Add(Me.pbxPictureModBw)
        Me.Controls.Add(Me.pbxPictureModSize)
        Me.Controls.Add(Me.cmdFlipOrientation)
        Me.Controls.Add(Me.pbxPictureInput)
        Me.Controls.Add(Me.cmdOpenPictureFile)
        Me.Name = "frmHello"
        Me.Text = "Form1"
        CType(Me.pbxPictureInput, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxPictureModSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbxPictureModBw, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trbLevelBW, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdOpenPictureFile As System.Windows.Forms.Button
    Friend WithEvents pbxPictureInput As System.Windows.Forms.PictureBox
    Friend WithEvents cmdFlipOrientation As System.Windows.Forms.Button
    Friend WithEvents pbxPictureModSize As System.Windows.Forms.PictureBox
    Friend WithEvents pbxPictureModBw As System.Windows.Forms.PictureBox
    Friend WithEvents txtLevelBW As System.Windows.Forms.TextBox
    Friend WithEvents trbLevelBW As System.Windows.Forms.TrackBar
    Friend WithEvents cmdWritePrintFile As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents cmdDisconnect As System.Windows.Forms.Button
    Friend WithEvents cmdConnect As System.Windows.Forms.Button
    Friend WithEvents lblFindNewDevice As System.Windows.Forms.Label
    Friend WithEvents cboDevices As System.Windows.Forms.ComboBox
    Friend WithEvents cmdSearchNewDevice As System.Windows.Forms.Button
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents cmdSendToPrinter As System.Windows.Forms.Button
    Friend WithEvents lblLanguage As System.Windows.Forms.Label
    Friend WithEvents cboLanguages As System.Windows.Forms.ComboBox
    Friend WithEvents cmdQuitProgram As System.Windows.Forms.Button
    Friend WithEvents cboPrinters As System.Windows.Forms.ComboBox
    Friend WithEvents lblOutputPathModifiedBitmap As System.Windows.Forms.Label
    Friend WithEvents lblOutputPathRoboProPrinterFile As System.Windows.Forms.Label
    Friend WithEvents cmdSearchOutputPathModifiedBitmap As System.Windows.Forms.Button
    Friend WithEvents cmdSearchOutputPathRoboProPrinterFile As System.Windows.Forms.Button
    Friend WithEvents txtOutputPathModifiedBitmap As System.Windows.Forms.TextBox
    Friend WithEvents txtOutputPathRoboProPrinterFile As System.Windows.Forms.TextBox
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents txtOutputNameRoboProPrinterFile As System.Windows.Forms.TextBox
    Friend WithEvents txtOutputNameModifiedBitmap As System.Windows.Forms.TextBox
    Friend WithEvents cmdLF As System.Windows.Forms.Button
    Friend WithEvents cmdFF As System.Windows.Forms.Button
    Friend WithEvents cmdPrinterPause As System.Windows.Forms.Button
    Friend WithEvents cmdPrinterStop As System.Windows.Forms.Button
    Friend WithEvents tmrPausePrinting As System.Windows.Forms.Timer
    Friend WithEvents tmrPrintProgress As System.Windows.Forms.Timer

End Class
