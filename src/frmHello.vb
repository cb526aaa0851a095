''' <summary>
''' Main window that turns a picture into a black-and-white run-length stream and either writes it
''' as a RoboPro text file or prints it on a remote printer. Load reads the settings file into
''' shared globals, fills the language and printer lists, and the chosen printer's current
''' parameters set the target size. Loading, flipping or changing printer runs ConvertPictureSize
''' and then ConvertPictureBw, so pbxPictureModSize feeds pbxPictureModBw, which WritePrinterFile
''' reads. Connection state is the host name, where "OFFLINE" means no link, and the print state
''' string APP_RUN_PRINT_PROCESS is shared by the send, pause and stop buttons and both timers.
''' Settings are written back on close or quit.
''' </summary>
Public Class frmHello

    ''' <summary>
    ''' Flips on each pause-timer tick so the pause button alternates between dark orange and its
    ''' default color.
    ''' </summary>
    Private buttonColorToggle As Boolean

    ' Inside the form, Left and Right would name its position properties; these reach the string
    ' functions.
    Private Shared Shadows Function Left(ByVal str As String, ByVal Length As Integer) As String
        ' Strings.Left returns the whole string when Length exceeds it and an empty string for
        ' Nothing, so a short or missing combo text still compares cleanly against a
        ' seven-character prefix.
        Return Strings.Left(str, Length)
    End Function
    ''' <summary>
    ''' Used to test the last path character and, in the settings loader, to keep the value after a
    ''' key.
    ''' </summary>
    Private Shared Shadows Function Right(ByVal str As String, ByVal Length As Integer) As String
        Return Strings.Right(str, Length)
    End Function

    ''' <summary>
    ''' Order matters: settings are loaded first, because the active language name, the output paths
    ''' and the printer list all come from the settings file and are read by the later steps.
    ''' </summary>
    Private Sub frmHello_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        WindowState = FormWindowState.Maximized
        Me.Cursor = Cursors.Default
        Me.Text = "ftPrinterFace  " + Application.ProductVersion + "  **Freeware**  " + Application.CompanyName
        LoadApplicationSettings()
        Application.DoEvents()

        'INTERNATIONALISATION
        LanguagePack.LoadLanguages()
        ' Loads the item texts of the language named in the settings; LanguageRefesh then copies
        ' them onto the controls.
        LanguagePack.LoadLanguageItems(APP_ACTIVE_LANGUAGE_NAME)
        Application.DoEvents()

        cboLanguages.Items.Clear()
        ' Element 0 of LanguageGrpName holds the count as text, which Val turns into the loop
        ' bound, and the names start at index 1; a count of "3" adds items 1 to 3.
        Dim i As Double
        For i = 1 To Val(LanguagePack.LanguageGrpName(0))
            cboLanguages.Items.Add(LanguagePack.LanguageGrpName(i))
        Next i
        ' When the saved name is among the items, this raises cboLanguages_SelectedIndexChanged,
        ' which loads the items again and refreshes the texts before the explicit call below.
        cboLanguages.SelectedItem = APP_ACTIVE_LANGUAGE_NAME
        Call LanguageRefesh()
        txtOutputPathRoboProPrinterFile.Text = APP_ROBO_PRO_PRINTER_FILE_PATH
        txtOutputPathModifiedBitmap.Text = APP_OUTPUT_BITMAP_FILE_PATH
        txtOutputNameRoboProPrinterFile.Text = APP_ROBO_PRO_PRINTER_FILE_NAME
        ' Only a setting of exactly "TRUE" shows the bitmap output controls; any other value
        ' leaves them as the designer set them.
        If APP_OUTPUT_BITMAP_FILE_NAME_WRITE = "TRUE" Then
            lblOutputPathModifiedBitmap.Visible = True
            txtOutputPathModifiedBitmap.Visible = True
            txtOutputNameModifiedBitmap.Visible = True
            cmdSearchOutputPathModifiedBitmap.Visible = True
        End If
        ' The form starts unconnected; the "OFFLINE" host name is the marker that the close, quit,
        ' disconnect and open handlers test before touching the remote link.
        ToolStripStatusLabel1.Text = "OFFLINE"
        APP_CURRENT_PRINTER_REMOTE_HOST_NAME = "OFFLINE"
    End Sub

    ''' <summary>
    ''' Saves the settings, closes remote link 1 when connected, and End then stops the whole
    ''' process. On Error Resume Next lets a failing save or close still reach End.
    ''' </summary>
    Private Sub frmHello_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        'SHUTDOWN APPLICATION

        On Error Resume Next
        Call SaveApplicationSettings()

        If Not APP_CURRENT_PRINTER_REMOTE_HOST_NAME = "OFFLINE" Then
            Dim myText As String
            ' The text returned by CloseTXT is not used.
            myText = ftRoboRemote.CloseTXT(1)
        End If
        End
    End Sub

    ''' <summary>
    ''' Always uses the Type001 commands, whichever printer is shown in cboPrinters, and moves one
    ''' step forward in X.
    ''' </summary>
    Private Sub cmdLF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLF.Click
        PrinterCmd.Type001.InitInOut()
        PrinterCmd.Type001.MoveX_StepsForward(1)
    End Sub

    Private Sub cmdFF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFF.Click
        ' Feed and send are disabled while the feed runs and restored afterwards; send comes back
        ' only when a picture is loaded.
        cmdLF.Enabled = False
        cmdFF.Enabled = False
        cmdSendToPrinter.Enabled = False
        PrinterCmd.Type001.InitInOut()
        ' Steps are the feed length divided by the pixel width, truncated by Int; a length of
        ' "100" and a width of "3" give Int(33.33) = 33 steps. Val turns the text settings into
        ' numbers.
        PrinterCmd.Type001.MoveX_StepsForward(Int(Val(APP_CURRENT_PRINTER_FORM_FEED_LENGHT) / Val(APP_CURRENT_PRINTER_PIXEL_WIDTH)))
        cmdLF.Enabled = True
        cmdFF.Enabled = True
        If Not pbxPictureInput.Image Is Nothing Then cmdSendToPrinter.Enabled = True
    End Sub

    ''' <summary>
    ''' Pings the address typed or picked in cboDevices with a 1 ms timeout, then opens remote link
    ''' 1 with the current printer's user name and password and reads back its host name. Any error
    ''' jumps to errhandler, which reports the failure and restores the cursor.
    ''' </summary>
    Private Sub cmdConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConnect.Click
        On Error GoTo errhandler
        ToolStripStatusLabel2.Text = LanguagePack.Item(13) & cboDevices.Text
        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()

        If My.Computer.Network.Ping(cboDevices.Text, 1) Then
            Dim myText As String
            ' Stored before the connect call so the status text and later calls use the same
            ' address.
            APP_CURRENT_PRINTER_REMOTE_IP = cboDevices.Text
            myText = ftRoboRemote.ConnectTXT(1, APP_CURRENT_PRINTER_REMOTE_IP, APP_CURRENT_PRINTER_REMOTE_USER_NAME, APP_CURRENT_PRINTER_REMOTE_USER_PASSWORD)
            ' A host name other than "OFFLINE" is what marks the link as open for the other
            ' handlers.
            APP_CURRENT_PRINTER_REMOTE_HOST_NAME = ftRoboRemote.RemoteHostname(1)
            ToolStripStatusLabel1.Text = "ONLINE"
            ToolStripStatusLabel2.Text = LanguagePack.Item(12) & APP_CURRENT_PRINTER_REMOTE_IP & " (" & APP_CURRENT_PRINTER_REMOTE_HOST_NAME & ")"
            ' Connect, search and the device list stay locked until Disconnect; send is enabled
            ' only when a picture is already loaded.
            cmdConnect.Enabled = False
            cmdSearchNewDevice.Enabled = False
            cboDevices.Enabled = False
            cmdDisconnect.Enabled = True
            If Not pbxPictureInput.Image Is Nothing Then cmdSendToPrinter.Enabled = True
            cmdFF.Enabled = True
            cmdLF.Enabled = True
        Else
            ' A failed ping leaves the form offline and only reports and beeps.
            ToolStripStatusLabel2.Text = cboDevices.Text & LanguagePack.Item(11)
            Beep()
        End If
        Me.Cursor = Cursors.Default
        Exit Sub

errhandler:
        ' The error message is built from two language items around the device text.
        ToolStripStatusLabel2.Text = LanguagePack.Item(16) & cboDevices.Text & LanguagePack.Item(17)
        Me.Cursor = Cursors.Default
        Beep()
    End Sub

    Private Sub cmdOutputRoboProPrinterFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSearchOutputPathRoboProPrinterFile.Click
        'ON THE FLY SELECTION OF PATH FOR ftPrinterFace (oder ROBOPRO TXT INPUT HANDLER TO PRINTER) FILE
        Dim pName As String
        ' Cancelling the dialog leaves the path unchanged; the chosen folder goes into the global
        ' that WritePrinterFile joins with the file name.
        FolderBrowserDialog1.Description = LanguagePack.Item(22)
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            pName = FolderBrowserDialog1.SelectedPath
            APP_ROBO_PRO_PRINTER_FILE_PATH = pName
            txtOutputPathRoboProPrinterFile.Text = APP_ROBO_PRO_PRINTER_FILE_PATH
            Application.DoEvents()
        End If
    End Sub

    Private Sub cmdOutputModifiedBitmap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSearchOutputPathModifiedBitmap.Click
        'ON THE FLY SELECTION OF PATH FOR BITMAP FILE (ROBOPRO –> FREEROBO INTERFACE) FILE -NOTE THAT THIS SHALL BE AS THE ROBOPRO DETERMINED!! REALLY SILLY IDEA!! WHY???? CAUSE ROBOPRO jsut gives the Path & filename of your Bitmap as Name reference also to the TXT format file.
        Dim pName As String
        ' Cancelling keeps the old folder; the chosen one is used by cmdWritePrintFile_Click when
        ' saving the bitmap.
        FolderBrowserDialog1.Description = LanguagePack.Item(23)
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            pName = FolderBrowserDialog1.SelectedPath
            APP_OUTPUT_BITMAP_FILE_PATH = pName
            txtOutputPathModifiedBitmap.Text = APP_OUTPUT_BITMAP_FILE_PATH
            Application.DoEvents()
        End If
    End Sub

    Private Sub cmdDisconnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDisconnect.Click
        ' Does nothing when already offline. Otherwise closes link 1 and sets the state and
        ' buttons back to what Load leaves; On Error Resume Next means the form still goes offline
        ' if CloseTXT fails.
        On Error Resume Next
        If Not APP_CURRENT_PRINTER_REMOTE_HOST_NAME = "OFFLINE" Then
            Dim myText As String
            myText = ftRoboRemote.CloseTXT(1)
            APP_CURRENT_PRINTER_REMOTE_HOST_NAME = "OFFLINE"
            ToolStripStatusLabel1.Text = "OFFLINE"
            ToolStripStatusLabel2.Text = ""
            cmdConnect.Enabled = True
            cboDevices.Enabled = True
            cmdDisconnect.Enabled = False
            cmdSearchNewDevice.Enabled = True
            cmdSendToPrinter.Enabled = False
            cmdFF.Enabled = False
            cmdLF.Enabled = False
        End If
    End Sub

    Private Sub cmdSendToPrinter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSendToPrinter.Click
        ' Writes the pixel stream to ftPrinterFace.PrintBuffer.fpr beside the program, then locks
        ' the controls that would change the picture, the feed or the link while the chosen
        ' printer type prints that file.
        Call WritePrinterFile("ftRoboRemote")
        Application.DoEvents()
        cmdLF.Enabled = False
        cmdFF.Enabled = False
        cmdFlipOrientation.Enabled = False
        cmdOpenPictureFile.Enabled = False
        cmdDisconnect.Enabled = False
        trbLevelBW.Enabled = False
        cmdPrinterPause.Enabled = True
        cmdPrinterStop.Enabled = True
        ' "TRUE" is the running state that the pause and stop buttons change while the print call
        ' below runs.
        APP_RUN_PRINT_PROCESS = "TRUE"
        ' The bar now counts percent; WritePrinterFile used it with a pixel count as maximum and
        ' left it hidden.
        ToolStripProgressBar1.Maximum = 100
        ToolStripProgressBar1.Value = 0
        Application.DoEvents()

        ToolStripProgressBar1.Visible = True
        Application.DoEvents()
        ' Each tick copies APP_RUN_PRINT_PROGRESS to the bar and status text while the print call
        ' runs.
        tmrPrintProgress.Enabled = True
        ' The printer type is chosen by the "TYPE001" or "TYPE002" prefix of the combo text; with
        ' any other text no print command runs, though the buffer file was already written.
        If Left(cboPrinters.Text, 7) = "TYPE001" Then
            PrinterCmd.Type001.InitInOut()
            PrinterCmd.Type001.PrintBufferData(Application.StartupPath & "\" & "ftPrinterFace.PrintBuffer.fpr")
        End If
        If Left(cboPrinters.Text, 7) = "TYPE002" Then
            PrinterCmd.Type002.InitInOut()
            PrinterCmd.Type002.PrintBufferData(Application.StartupPath & "\" & "ftPrinterFace.PrintBuffer.fpr")
        End If

        ' Controls are unlocked and the state set to "FALSE" once the print call returns.
        cmdLF.Enabled = True
        cmdFF.Enabled = True
        cmdFlipOrientation.Enabled = True
        cmdOpenPictureFile.Enabled = True
        cmdDisconnect.Enabled = True
        trbLevelBW.Enabled = True
        cmdPrinterPause.Enabled = False
        cmdPrinterStop.Enabled = False
        APP_RUN_PRINT_PROCESS = "FALSE"
        ' The progress timer ends with the print, showing the final progress once unless stopped.
        If tmrPrintProgress.Enabled Then Call tmrPrintProgress_Tick(sender, e)
        tmrPrintProgress.Enabled = False
        ToolStripProgressBar1.Visible = False
        Application.DoEvents()
    End Sub

    Private Sub cmdQuitProgram_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdQuitProgram.Click
        ' Same shutdown steps as frmHello_FormClosing, started from the button.
        On Error Resume Next
        Call SaveApplicationSettings()

        If Not APP_CURRENT_PRINTER_REMOTE_HOST_NAME = "OFFLINE" Then
            Dim myText As String
            myText = ftRoboRemote.CloseTXT(1)
        End If

        End
    End Sub

    Private Sub cmdSearchNewDevice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSearchNewDevice.Click
        On Error Resume Next
        ToolStripStatusLabel2.Text = ""
        ' Clearing the combo text lets LoadActiveDevices set the first reachable device as the new
        ' choice.
        cboDevices.Text = ""
        Application.DoEvents()

        Call LoadActiveDevices()
    End Sub

    Private Sub cmdFlipOrientation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFlipOrientation.Click
        'FLIP ORIENTATION OF PICTURE 90 DEGREES (LEFT-TURN)
        If Not pbxPictureInput.Image Is Nothing Then
            ' Rotate270FlipNone turns the copy 270 degrees clockwise, a quarter turn to the left;
            ' the aspect ratio changes, so both derived pictures are rebuilt.
            Dim myPictureImput As Bitmap = New Bitmap(pbxPictureInput.Image)
            myPictureImput.RotateFlip(RotateFlipType.Rotate270FlipNone)
            pbxPictureInput.Image = myPictureImput
            ' The size step must run first, because the black-and-white pass reads
            ' pbxPictureModSize.
            Call ConvertPictureSize()
            Call ConvertPictureBw()
        End If
    End Sub

    Private Sub cmdPrinterPause_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrinterPause.Click
        ' Toggles between running and paused; the pause timer blinks the button. Any state other
        ' than "TRUE" counts as paused and is switched back to "TRUE", which stops the blink and
        ' resets the color.
        If APP_RUN_PRINT_PROCESS = "TRUE" Then
            APP_RUN_PRINT_PROCESS = "PAUSE"
            tmrPausePrinting.Enabled = True
        Else
            APP_RUN_PRINT_PROCESS = "TRUE"
            tmrPausePrinting.Enabled = False
            cmdPrinterPause.BackColor = Color.Empty
        End If
    End Sub

    Private Sub cmdPrinterStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrinterStop.Click
        ' Sets the shared state to "FALSE" and stops the progress timer, which also makes
        ' cmdSendToPrinter_Click skip its final progress update. The blink timer stops on its own
        ' next tick once it sees "FALSE".
        cmdPrinterStop.Enabled = False
        cmdPrinterPause.Enabled = False
        APP_RUN_PRINT_PROCESS = "FALSE"
        cmdPrinterPause.BackColor = Color.Empty
        tmrPrintProgress.Enabled = False
        ToolStripStatusLabel2.Text = LanguagePack.Item(31)
    End Sub

    Private Sub cmdOpenPictureFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpenPictureFile.Click
        ' OPEN A PICTURE FILE
        OpenFileDialog1.Title = LanguagePack.Item(14)
        ' The dialog title and file filter come from the language items.
        OpenFileDialog1.Filter = LanguagePack.Item(15)

        If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            Application.DoEvents()
            Try
                ' Any load or conversion error is swallowed, and the buttons keep their previous
                ' state.
                ' A copy is shown, so the file is not kept open.
                Using picture As Image = Image.FromFile(OpenFileDialog1.FileName)
                    pbxPictureInput.Image = New Bitmap(picture)
                End Using
                Application.DoEvents()
                ' Size first, then black-and-white, since the second reads the result of the
                ' first.
                Call ConvertPictureSize()
                Call ConvertPictureBw()
                cmdWritePrintFile.Enabled = True
                cmdFlipOrientation.Enabled = True
                trbLevelBW.Enabled = True
                ' Send needs both a picture and an open link.
                If Not APP_CURRENT_PRINTER_REMOTE_HOST_NAME = "OFFLINE" Then cmdSendToPrinter.Enabled = True
                ' The default bitmap name is the source name plus the printer prefix; "cat.jpg"
                ' with "TYPE001 ..." gives "cat TYPE001.bmp".
                txtOutputNameModifiedBitmap.Text = System.IO.Path.GetFileNameWithoutExtension(OpenFileDialog1.FileName) & " " & Left(cboPrinters.Text, 7) & ".bmp"
            Catch ex As Exception
            End Try
        End If

    End Sub

    Private Sub cmdWritePrintFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdWritePrintFile.Click
        ' Stores the typed name before writing, so WritePrinterFile and a later settings save use
        ' it.
        APP_ROBO_PRO_PRINTER_FILE_NAME = txtOutputNameRoboProPrinterFile.Text
        ' Writes the RoboPro text file into the configured folder.
        Call WritePrinterFile("RoboPro")
        ' Runs only when enabled in the settings. The bitmap name comes from its text box. Image.Save
        ' takes no backslash path where the separator is "/", so the folder and name are joined by
        ' Path.Combine. The format is given, since an image made in memory is otherwise saved as PNG.
        If APP_OUTPUT_BITMAP_FILE_NAME_WRITE = "TRUE" Then
            APP_OUTPUT_BITMAP_FILE_NAME = txtOutputNameModifiedBitmap.Text
            If Not Right(APP_OUTPUT_BITMAP_FILE_PATH, 1) = "\" Then
                pbxPictureModBw.Image.Save(System.IO.Path.Combine(APP_OUTPUT_BITMAP_FILE_PATH, APP_OUTPUT_BITMAP_FILE_NAME), Imaging.ImageFormat.Bmp)
            Else
                ' The folder already ends with a backslash, so plain concatenation gives a single
                ' separator.
                pbxPictureModBw.Image.Save(APP_OUTPUT_BITMAP_FILE_PATH & APP_OUTPUT_BITMAP_FILE_NAME, Imaging.ImageFormat.Bmp)
            End If
        End If
    End Sub
    Private Sub tmrPrintProgress_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrPrintProgress.Tick
        ' APP_RUN_PRINT_PROGRESS has to lie between 0 and 100, the range set in
        ' cmdSendToPrinter_Click, or setting Value throws.
        ToolStripProgressBar1.Value = APP_RUN_PRINT_PROGRESS
        ToolStripStatusLabel2.Text = LanguagePack.Item(30) & " " & APP_RUN_PRINT_PROGRESS & "%"
        Application.DoEvents()
    End Sub

    Private Sub tmrPausePrinting_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrPausePrinting.Tick
        ' When the state has become "FALSE" the timer stops and the toggle is reset; the branch
        ' below then sets the default color and the toggle to True, so the button ends uncolored.
        If APP_RUN_PRINT_PROCESS = "FALSE" Then
            buttonColorToggle = False
            tmrPausePrinting.Enabled = False
        End If
        If buttonColorToggle = True Then
            buttonColorToggle = False
            cmdPrinterPause.BackColor = Color.DarkOrange
        Else
            buttonColorToggle = True
            cmdPrinterPause.BackColor = Color.Empty
        End If
    End Sub

    Private Sub cboLanguages_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboLanguages.SelectedIndexChanged
        ' Stores the choice so SaveApplicationSettings writes it, loads that language's items and
        ' relabels the controls.
        ToolStripStatusLabel2.Text = ""
        APP_ACTIVE_LANGUAGE_NAME = cboLanguages.SelectedItem
        LanguagePack.LoadLanguageItems(cboLanguages.SelectedItem)
        Call LanguageRefesh()
    End Sub

    Private Sub cboPrinters_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPrinters.SelectedIndexChanged
        ' The prefix picks whose FillCurrentParameterSet runs before the APP_CURRENT_PRINTER_
        ' values are read below; the LF and FF buttons follow that set's flags.
        If Left(cboPrinters.SelectedItem, 7) = "TYPE001" Then
            PrinterCmd.Type001.FillCurrentParameterSet()
        End If
        If Left(cboPrinters.SelectedItem, 7) = "TYPE002" Then
            PrinterCmd.Type002.FillCurrentParameterSet()
        End If

        If APP_CURRENT_PRINTER_LINE_FEED_BUTTON = "TRUE" Then
            cmdLF.Visible = True
        Else
            cmdLF.Visible = False
        End If
        If APP_CURRENT_PRINTER_FORM_FEED_BUTTON = "TRUE" Then
            cmdFF.Visible = True
        Else
            cmdFF.Visible = False
        End If

        ' A loaded picture is resized and converted again for the new printer's size.
        If Not pbxPictureInput.Image Is Nothing Then
            Call ConvertPictureSize()
            Call ConvertPictureBw()
            ' Uses the last file chosen in OpenFileDialog1 with the new printer prefix.
            txtOutputNameModifiedBitmap.Text = System.IO.Path.GetFileNameWithoutExtension(OpenFileDialog1.FileName) & " " & Left(cboPrinters.Text, 7) & ".bmp"
        End If

    End Sub

    Private Sub trbLevelBW_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trbLevelBW.Scroll
        ' Only the black-and-white pass runs again, since the size does not depend on the
        ' threshold.
        txtLevelBW.Text = trbLevelBW.Value
        Call ConvertPictureBw()
    End Sub

    Private Sub frmHello_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Keeps a window of at least 800 by 500 and lays the three pictures side by side, each a
        ' third of the width right of pbxPictureInput.Left less a 20 pixel gap; width 1200 with
        ' Left 10 gives 1190 / 3 - 20 = 376.67, stored as 377.
        If Me.Width < 800 Then Me.Width = 800
        If Me.Height < 500 Then Me.Height = 500

        pbxPictureInput.Width = ((Me.Width - pbxPictureInput.Left) / 3) - 20
        pbxPictureModSize.Width = pbxPictureInput.Width
        pbxPictureModBw.Width = pbxPictureInput.Width

        pbxPictureModSize.Left = pbxPictureInput.Left + pbxPictureInput.Width + 20
        pbxPictureModBw.Left = pbxPictureModSize.Left + pbxPictureModSize.Width + 20

        ' The buttons, combo and slider under each picture take that picture's left edge and
        ' width.
        cmdFlipOrientation.Left = pbxPictureInput.Left
        cmdOpenPictureFile.Left = pbxPictureInput.Left

        cboPrinters.Left = pbxPictureModSize.Left

        txtLevelBW.Left = pbxPictureModBw.Left
        trbLevelBW.Left = pbxPictureModBw.Left

        cmdWritePrintFile.Left = pbxPictureModBw.Left
        cmdSendToPrinter.Left = pbxPictureModBw.Left

        cmdLF.Left = pbxPictureModBw.Left
        cmdFF.Left = pbxPictureModBw.Left

        cmdFlipOrientation.Width = pbxPictureInput.Width
        cmdOpenPictureFile.Width = pbxPictureInput.Width

        cboPrinters.Width = pbxPictureModSize.Width
        txtLevelBW.Width = pbxPictureModBw.Width
        trbLevelBW.Width = pbxPictureModBw.Width
        cmdWritePrintFile.Width = pbxPictureModBw.Width
        cmdSendToPrinter.Width = pbxPictureModBw.Width

        cmdLF.Width = pbxPictureModBw.Width
        cmdFF.Width = pbxPictureModBw.Width

        ' Browse buttons sit at the right edge of the third picture, and the name boxes fill the
        ' space left of them with a 20 pixel gap.
        cmdSearchOutputPathModifiedBitmap.Left = pbxPictureModBw.Left + pbxPictureModBw.Width - cmdSearchOutputPathModifiedBitmap.Width
        cmdSearchOutputPathRoboProPrinterFile.Left = cmdSearchOutputPathModifiedBitmap.Left

        txtOutputNameModifiedBitmap.Left = pbxPictureModBw.Left
        txtOutputNameRoboProPrinterFile.Left = pbxPictureModBw.Left

        txtOutputNameModifiedBitmap.Width = cmdSearchOutputPathModifiedBitmap.Left - pbxPictureModBw.Left - 20
        txtOutputNameRoboProPrinterFile.Width = txtOutputNameModifiedBitmap.Width

        ' Path boxes stretch from their own left edge to 20 pixels before the third picture.
        txtOutputPathModifiedBitmap.Width = pbxPictureModBw.Left - txtOutputPathModifiedBitmap.Left - 20
        txtOutputPathRoboProPrinterFile.Width = txtOutputPathModifiedBitmap.Width

        cboPrinters.Top = txtLevelBW.Top
        cmdFlipOrientation.Top = txtLevelBW.Top
        cmdOpenPictureFile.Top = cmdFlipOrientation.Top + cmdOpenPictureFile.Height + 7

        ' All three pictures end 15 pixels above the slider row.
        pbxPictureModBw.Height = txtLevelBW.Top - pbxPictureModBw.Top - 15
        pbxPictureModSize.Height = pbxPictureModBw.Height
        pbxPictureInput.Height = pbxPictureModBw.Height


    End Sub

    ''' <summary>
    ''' Thresholds pbxPictureModSize into a pure black-and-white copy shown in pbxPictureModBw, so
    ''' ConvertPictureSize must have set that image first. Grey is the plain mean of R, G and B;
    ''' values below the slider become black and all others white, e.g. (200, 100, 30) gives 110,
    ''' black at 128 and white at 100. Here x counts rows and y columns, so GetPixel takes (y, x).
    ''' </summary>
    Private Sub ConvertPictureBw()

        Dim mRed, mGreen, mBlue, mValueGrey As Object
        Dim myInputImageHeigth = pbxPictureModSize.Image.Height
        Dim myInputImageWidth = pbxPictureModSize.Image.Width
        ' Working on a new Bitmap leaves the sized image untouched; the Object variables make the
        ' pixel calls late bound.
        Dim myOutputImage As Object = New Bitmap(pbxPictureModSize.Image)

        For x = 0 To myInputImageHeigth - 1
            For y = 0 To myInputImageWidth - 1
                Dim myPixel As Object = myOutputImage.GetPixel(y, x)
                mRed = myPixel.R
                mGreen = myPixel.G
                mBlue = myPixel.B
                mValueGrey = (mRed + mGreen + mBlue) / 3
                If mValueGrey < trbLevelBW.Value Then
                    myOutputImage.SetPixel(y, x, Color.Black)
                Else
                    myOutputImage.SetPixel(y, x, Color.White)
                End If

            Next
        Next
        pbxPictureModBw.Image = myOutputImage
    End Sub

    ''' <summary>
    ''' Reads ftPrinterFace.Setup.par beside the program line by line; a line starting with a known
    ''' KEY= prefix stores the rest of the line in the global of that name, and all other lines,
    ''' such as the headers SaveApplicationSettings writes, are ignored. Reading stops at the first
    ''' empty line or at end of file, where ReadLine gives Nothing and Len is 0.
    ''' </summary>
    Public Sub LoadApplicationSettings()
        Dim tString As String
        cboLanguages.Items.Clear()
        Using myReader As New System.IO.StreamReader(Application.StartupPath & "\ftPrinterFace.Setup.par")
            ' GET THE ACTUAL DATA.
            Do
                tString = myReader.ReadLine
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                ' Start Load Application Data
                If Left(tString, Len("APP_ACTIVE_LANGUAGE_NAME=")) = "APP_ACTIVE_LANGUAGE_NAME=" Then
                    ' Right with Len minus the key length keeps everything after the key, so
                    ' "APP_ACTIVE_LANGUAGE_NAME=ENGLISH" gives "ENGLISH", and a value may itself
                    ' hold "=".
                    APP_ACTIVE_LANGUAGE_NAME = Right(tString, Len(tString) - Len("APP_ACTIVE_LANGUAGE_NAME="))
                End If
                If Left(tString, Len("APP_OUTPUT_BITMAP_FILE_PATH=")) = "APP_OUTPUT_BITMAP_FILE_PATH=" Then
                    APP_OUTPUT_BITMAP_FILE_PATH = Right(tString, Len(tString) - Len("APP_OUTPUT_BITMAP_FILE_PATH="))
                End If
                If Left(tString, Len("APP_OUTPUT_BITMAP_FILE_NAME_WRITE=")) = "APP_OUTPUT_BITMAP_FILE_NAME_WRITE=" Then
                    APP_OUTPUT_BITMAP_FILE_NAME_WRITE = Right(tString, Len(tString) - Len("APP_OUTPUT_BITMAP_FILE_NAME_WRITE="))
                End If
                If Left(tString, Len("APP_ROBO_PRO_PRINTER_FILE_PATH=")) = "APP_ROBO_PRO_PRINTER_FILE_PATH=" Then
                    APP_ROBO_PRO_PRINTER_FILE_PATH = Right(tString, Len(tString) - Len("APP_ROBO_PRO_PRINTER_FILE_PATH="))
                End If
                If Left(tString, Len("APP_ROBO_PRO_PRINTER_FILE_NAME=")) = "APP_ROBO_PRO_PRINTER_FILE_NAME=" Then
                    APP_ROBO_PRO_PRINTER_FILE_NAME = Right(tString, Len(tString) - Len("APP_ROBO_PRO_PRINTER_FILE_NAME="))
                End If
                If Left(tString, Len("APP_ROBO_PRO_PRINTER_FILE_FORM_FEED=")) = "APP_ROBO_PRO_PRINTER_FILE_FORM_FEED=" Then
                    APP_ROBO_PRO_PRINTER_FILE_FORM_FEED = Right(tString, Len(tString) - Len("APP_ROBO_PRO_PRINTER_FILE_FORM_FEED="))
                End If

                ' End Load Application Data
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                If Left(tString, Len("PRINTER_TYPE001_NAME=")) = "PRINTER_TYPE001_NAME=" Then
                    ' Each TYPE001 name adds an entry and makes it the shown printer; the entry
                    ' text starts with "TYPE001", which the print and selection code match by its
                    ' first seven characters.
                    PRINTER_TYPE001_NAME = Right(tString, Len(tString) - Len("PRINTER_TYPE001_NAME="))
                    cboPrinters.Items.Add("TYPE001" & " " & PRINTER_TYPE001_NAME)
                    cboPrinters.Text = "TYPE001" & " " & PRINTER_TYPE001_NAME
                End If
                If Left(tString, Len("PRINTER_TYPE001_PIXEL_WIDTH=")) = "PRINTER_TYPE001_PIXEL_WIDTH=" Then
                    PRINTER_TYPE001_PIXEL_WIDTH = Right(tString, Len(tString) - Len("PRINTER_TYPE001_PIXEL_WIDTH="))
                End If
                If Left(tString, Len("PRINTER_TYPE001_PIXEL_HEIGHT=")) = "PRINTER_TYPE001_PIXEL_HEIGHT=" Then
                    PRINTER_TYPE001_PIXEL_HEIGHT = Right(tString, Len(tString) - Len("PRINTER_TYPE001_PIXEL_HEIGHT="))
                End If
                If Left(tString, Len("PRINTER_TYPE001_PIXEL_MAX_Y=")) = "PRINTER_TYPE001_PIXEL_MAX_Y=" Then
                    PRINTER_TYPE001_PIXEL_MAX_Y = Right(tString, Len(tString) - Len("PRINTER_TYPE001_PIXEL_MAX_Y="))
                End If
                If Left(tString, Len("PRINTER_TYPE001_FORM_FEED_LENGHT=")) = "PRINTER_TYPE001_FORM_FEED_LENGHT=" Then
                    PRINTER_TYPE001_FORM_FEED_LENGHT = Right(tString, Len(tString) - Len("PRINTER_TYPE001_FORM_FEED_LENGHT="))
                End If
                If Left(tString, Len("PRINTER_TYPE001_LINE_FEED_BUTTON=")) = "PRINTER_TYPE001_LINE_FEED_BUTTON=" Then
                    PRINTER_TYPE001_LINE_FEED_BUTTON = Right(tString, Len(tString) - Len("PRINTER_TYPE001_LINE_FEED_BUTTON="))
                End If
                If Left(tString, Len("PRINTER_TYPE001_FORM_FEED_BUTTON=")) = "PRINTER_TYPE001_FORM_FEED_BUTTON=" Then
                    PRINTER_TYPE001_FORM_FEED_BUTTON = Right(tString, Len(tString) - Len("PRINTER_TYPE001_FORM_FEED_BUTTON="))
                End If
                If Left(tString, Len("PRINTER_TYPE001_PRINT_TIME=")) = "PRINTER_TYPE001_PRINT_TIME=" Then
                    PRINTER_TYPE001_PRINT_TIME = Right(tString, Len(tString) - Len("PRINTER_TYPE001_PRINT_TIME="))
                End If
                If Left(tString, Len("PRINTER_TYPE001_PAUSE_TIME=")) = "PRINTER_TYPE001_PAUSE_TIME=" Then
                    PRINTER_TYPE001_PAUSE_TIME = Right(tString, Len(tString) - Len("PRINTER_TYPE001_PAUSE_TIME="))
                End If
                If Left(tString, Len("PRINTER_TYPE001_PIXEL_X_STEPS=")) = "PRINTER_TYPE001_PIXEL_X_STEPS=" Then
                    PRINTER_TYPE001_PIXEL_X_STEPS = Right(tString, Len(tString) - Len("PRINTER_TYPE001_PIXEL_X_STEPS="))
                End If
                If Left(tString, Len("PRINTER_TYPE001_PIXEL_Y_STEPS=")) = "PRINTER_TYPE001_PIXEL_Y_STEPS=" Then
                    PRINTER_TYPE001_PIXEL_Y_STEPS = Right(tString, Len(tString) - Len("PRINTER_TYPE001_PIXEL_Y_STEPS="))
                End If
                If Left(tString, Len("PRINTER_TYPE001_DRIVE_SPEED_X=")) = "PRINTER_TYPE001_DRIVE_SPEED_X=" Then
                    PRINTER_TYPE001_DRIVE_SPEED_X = Right(tString, Len(tString) - Len("PRINTER_TYPE001_DRIVE_SPEED_X="))
                End If
                If Left(tString, Len("PRINTER_TYPE001_DRIVE_SPEED_Y=")) = "PRINTER_TYPE001_DRIVE_SPEED_Y=" Then
                    PRINTER_TYPE001_DRIVE_SPEED_Y = Right(tString, Len(tString) - Len("PRINTER_TYPE001_DRIVE_SPEED_Y="))
                End If
                If Left(tString, Len("PRINTER_TYPE001_REMOTE_USER_NAME=")) = "PRINTER_TYPE001_REMOTE_USER_NAME=" Then
                    PRINTER_TYPE001_REMOTE_USER_NAME = Right(tString, Len(tString) - Len("PRINTER_TYPE001_REMOTE_USER_NAME="))
                End If
                If Left(tString, Len("PRINTER_TYPE001_REMOTE_USER_PASSWORD=")) = "PRINTER_TYPE001_REMOTE_USER_PASSWORD=" Then
                    PRINTER_TYPE001_REMOTE_USER_PASSWORD = Right(tString, Len(tString) - Len("PRINTER_TYPE001_REMOTE_USER_PASSWORD="))
                End If

                If Left(tString, Len("PRINTER_TYPE002_NAME=")) = "PRINTER_TYPE002_NAME=" Then
                    PRINTER_TYPE002_NAME = Right(tString, Len(tString) - Len("PRINTER_TYPE002_NAME="))
                    ' TYPE002 names are only added to the list, not shown.
                    cboPrinters.Items.Add("TYPE002" & " " & PRINTER_TYPE002_NAME)
                End If
                If Left(tString, Len("PRINTER_TYPE002_PIXEL_WIDTH=")) = "PRINTER_TYPE002_PIXEL_WIDTH=" Then
                    PRINTER_TYPE002_PIXEL_WIDTH = Right(tString, Len(tString) - Len("PRINTER_TYPE002_PIXEL_WIDTH="))
                End If
                If Left(tString, Len("PRINTER_TYPE002_PIXEL_HEIGHT=")) = "PRINTER_TYPE002_PIXEL_HEIGHT=" Then
                    PRINTER_TYPE002_PIXEL_HEIGHT = Right(tString, Len(tString) - Len("PRINTER_TYPE002_PIXEL_HEIGHT="))
                End If
                If Left(tString, Len("PRINTER_TYPE002_PIXEL_MAX_Y=")) = "PRINTER_TYPE002_PIXEL_MAX_Y=" Then
                    PRINTER_TYPE002_PIXEL_MAX_Y = Right(tString, Len(tString) - Len("PRINTER_TYPE002_PIXEL_MAX_Y="))
                End If
                If Left(tString, Len("PRINTER_TYPE002_FORM_FEED_LENGHT=")) = "PRINTER_TYPE002_FORM_FEED_LENGHT=" Then
                    PRINTER_TYPE002_FORM_FEED_LENGHT = Right(tString, Len(tString) - Len("PRINTER_TYPE002_FORM_FEED_LENGHT="))
                End If
                If Left(tString, Len("PRINTER_TYPE002_LINE_FEED_BUTTON=")) = "PRINTER_TYPE002_LINE_FEED_BUTTON=" Then
                    PRINTER_TYPE002_LINE_FEED_BUTTON = Right(tString, Len(tString) - Len("PRINTER_TYPE002_LINE_FEED_BUTTON="))
                End If
                If Left(tString, Len("PRINTER_TYPE002_FORM_FEED_BUTTON=")) = "PRINTER_TYPE002_FORM_FEED_BUTTON=" Then
                    PRINTER_TYPE002_FORM_FEED_BUTTON = Right(tString, Len(tString) - Len("PRINTER_TYPE002_FORM_FEED_BUTTON="))
                End If
                If Left(tString, Len("PRINTER_TYPE002_PRINT_TIME=")) = "PRINTER_TYPE002_PRINT_TIME=" Then
                    PRINTER_TYPE002_PRINT_TIME = Right(tString, Len(tString) - Len("PRINTER_TYPE002_PRINT_TIME="))
                End If
                If Left(tString, Len("PRINTER_TYPE002_PAUSE_TIME=")) = "PRINTER_TYPE002_PAUSE_TIME=" Then
                    PRINTER_TYPE002_PAUSE_TIME = Right(tString, Len(tString) - Len("PRINTER_TYPE002_PAUSE_TIME="))
                End If
                If Left(tString, Len("PRINTER_TYPE002_PIXEL_X_STEPS=")) = "PRINTER_TYPE002_PIXEL_X_STEPS=" Then
                    PRINTER_TYPE002_PIXEL_X_STEPS = Right(tString, Len(tString) - Len("PRINTER_TYPE002_PIXEL_X_STEPS="))
                End If
                If Left(tString, Len("PRINTER_TYPE002_PIXEL_Y_STEPS=")) = "PRINTER_TYPE002_PIXEL_Y_STEPS=" Then
                    PRINTER_TYPE002_PIXEL_Y_STEPS = Right(tString, Len(tString) - Len("PRINTER_TYPE002_PIXEL_Y_STEPS="))
                End If
                If Left(tString, Len("PRINTER_TYPE002_DRIVE_SPEED_X=")) = "PRINTER_TYPE002_DRIVE_SPEED_X=" Then
                    PRINTER_TYPE002_DRIVE_SPEED_X = Right(tString, Len(tString) - Len("PRINTER_TYPE002_DRIVE_SPEED_X="))
                End If
                If Left(tString, Len("PRINTER_TYPE002_DRIVE_SPEED_Y=")) = "PRINTER_TYPE002_DRIVE_SPEED_Y=" Then
                    PRINTER_TYPE002_DRIVE_SPEED_Y = Right(tString, Len(tString) - Len("PRINTER_TYPE002_DRIVE_SPEED_Y="))
                End If
                If Left(tString, Len("PRINTER_TYPE002_REMOTE_USER_NAME=")) = "PRINTER_TYPE002_REMOTE_USER_NAME=" Then
                    PRINTER_TYPE002_REMOTE_USER_NAME = Right(tString, Len(tString) - Len("PRINTER_TYPE002_REMOTE_USER_NAME="))
                End If
                If Left(tString, Len("PRINTER_TYPE002_REMOTE_USER_PASSWORD=")) = "PRINTER_TYPE002_REMOTE_USER_PASSWORD=" Then
                    PRINTER_TYPE002_REMOTE_USER_PASSWORD = Right(tString, Len(tString) - Len("PRINTER_TYPE002_REMOTE_USER_PASSWORD="))
                End If


            Loop Until (Len(tString) = 0)
        End Using

        ' After reading, the Type001 parameters are made current whichever printer is shown, and
        ' the LF and FF buttons follow their flags.
        Call PrinterCmd.Type001.FillCurrentParameterSet()

        If APP_CURRENT_PRINTER_LINE_FEED_BUTTON = "TRUE" Then
            cmdLF.Visible = True
        Else
            cmdLF.Visible = False
        End If
        If APP_CURRENT_PRINTER_FORM_FEED_BUTTON = "TRUE" Then
            cmdFF.Visible = True
        Else
            cmdFF.Visible = False
        End If

    End Sub
    ''' <summary>
    ''' Rewrites the whole settings file (append set to False) in the KEY=value form that
    ''' LoadApplicationSettings reads. The header and section lines match no key and are skipped on
    ''' load, and no empty line is written, so the loader reads to the end of the file.
    ''' </summary>
    Public Sub SaveApplicationSettings()
        ' Takes the name from its box first so an edit not yet used for writing is still saved.
        APP_ROBO_PRO_PRINTER_FILE_NAME = txtOutputNameRoboProPrinterFile.Text
        Dim myWriter As System.IO.StreamWriter
        myWriter = My.Computer.FileSystem.OpenTextFileWriter(Application.StartupPath & "\ftPrinterFace.Setup.par", False)
        myWriter.WriteLine("ftPrinterFace application setting file, don't change by hand")
        myWriter.WriteLine("file format version 1")
        ' PROGRAMM DEFAULT 
        myWriter.WriteLine("*** APPLICATION DATA ***")
        myWriter.WriteLine("APP_ACTIVE_LANGUAGE_NAME=" & APP_ACTIVE_LANGUAGE_NAME)
        myWriter.WriteLine("APP_OUTPUT_BITMAP_FILE_PATH=" & APP_OUTPUT_BITMAP_FILE_PATH)
        myWriter.WriteLine("APP_OUTPUT_BITMAP_FILE_NAME_WRITE=" & APP_OUTPUT_BITMAP_FILE_NAME_WRITE)
        myWriter.WriteLine("APP_ROBO_PRO_PRINTER_FILE_PATH=" & APP_ROBO_PRO_PRINTER_FILE_PATH)
        myWriter.WriteLine("APP_ROBO_PRO_PRINTER_FILE_NAME=" & APP_ROBO_PRO_PRINTER_FILE_NAME)
        myWriter.WriteLine("APP_ROBO_PRO_PRINTER_FILE_FORM_FEED=" & APP_ROBO_PRO_PRINTER_FILE_FORM_FEED)

        ' PRINTER DEFAULTS 
        myWriter.WriteLine("*** PRINTER DATA ***")
        myWriter.WriteLine("PRINTER_TYPE001_NAME=" & PRINTER_TYPE001_NAME)
        myWriter.WriteLine("PRINTER_TYPE001_PIXEL_WIDTH=" & PRINTER_TYPE001_PIXEL_WIDTH)
        myWriter.WriteLine("PRINTER_TYPE001_PIXEL_HEIGHT=" & PRINTER_TYPE001_PIXEL_HEIGHT)
        myWriter.WriteLine("PRINTER_TYPE001_PIXEL_MAX_Y=" & PRINTER_TYPE001_PIXEL_MAX_Y)
        myWriter.WriteLine("PRINTER_TYPE001_FORM_FEED_LENGHT=" & PRINTER_TYPE001_FORM_FEED_LENGHT)
        myWriter.WriteLine("PRINTER_TYPE001_LINE_FEED_BUTTON=" & PRINTER_TYPE001_LINE_FEED_BUTTON)
        myWriter.WriteLine("PRINTER_TYPE001_FORM_FEED_BUTTON=" & PRINTER_TYPE001_FORM_FEED_BUTTON)
        myWriter.WriteLine("PRINTER_TYPE001_PRINT_TIME=" & PRINTER_TYPE001_PRINT_TIME)
        myWriter.WriteLine("PRINTER_TYPE001_PAUSE_TIME=" & PRINTER_TYPE001_PAUSE_TIME)
        myWriter.WriteLine("PRINTER_TYPE001_PIXEL_X_STEPS=" & PRINTER_TYPE001_PIXEL_X_STEPS)
        myWriter.WriteLine("PRINTER_TYPE001_PIXEL_Y_STEPS=" & PRINTER_TYPE001_PIXEL_Y_STEPS)
        myWriter.WriteLine("PRINTER_TYPE001_DRIVE_SPEED_X=" & PRINTER_TYPE001_DRIVE_SPEED_X)
        myWriter.WriteLine("PRINTER_TYPE001_DRIVE_SPEED_Y=" & PRINTER_TYPE001_DRIVE_SPEED_Y)
        myWriter.WriteLine("PRINTER_TYPE001_REMOTE_USER_NAME=" & PRINTER_TYPE001_REMOTE_USER_NAME)
        myWriter.WriteLine("PRINTER_TYPE001_REMOTE_USER_PASSWORD=" & PRINTER_TYPE001_REMOTE_USER_PASSWORD)

        myWriter.WriteLine("PRINTER_TYPE002_NAME=" & PRINTER_TYPE002_NAME)
        myWriter.WriteLine("PRINTER_TYPE002_PIXEL_WIDTH=" & PRINTER_TYPE002_PIXEL_WIDTH)
        myWriter.WriteLine("PRINTER_TYPE002_PIXEL_HEIGHT=" & PRINTER_TYPE002_PIXEL_HEIGHT)
        myWriter.WriteLine("PRINTER_TYPE002_PIXEL_MAX_Y=" & PRINTER_TYPE002_PIXEL_MAX_Y)
        myWriter.WriteLine("PRINTER_TYPE002_FORM_FEED_LENGHT=" & PRINTER_TYPE002_FORM_FEED_LENGHT)
        myWriter.WriteLine("PRINTER_TYPE002_LINE_FEED_BUTTON=" & PRINTER_TYPE002_LINE_FEED_BUTTON)
        myWriter.WriteLine("PRINTER_TYPE002_FORM_FEED_BUTTON=" & PRINTER_TYPE002_FORM_FEED_BUTTON)
        myWriter.WriteLine("PRINTER_TYPE002_PRINT_TIME=" & PRINTER_TYPE002_PRINT_TIME)
        myWriter.WriteLine("PRINTER_TYPE002_PAUSE_TIME=" & PRINTER_TYPE002_PAUSE_TIME)
        myWriter.WriteLine("PRINTER_TYPE002_PIXEL_X_STEPS=" & PRINTER_TYPE002_PIXEL_X_STEPS)
        myWriter.WriteLine("PRINTER_TYPE002_PIXEL_Y_STEPS=" & PRINTER_TYPE002_PIXEL_Y_STEPS)
        myWriter.WriteLine("PRINTER_TYPE002_DRIVE_SPEED_X=" & PRINTER_TYPE002_DRIVE_SPEED_X)
        myWriter.WriteLine("PRINTER_TYPE002_DRIVE_SPEED_Y=" & PRINTER_TYPE002_DRIVE_SPEED_Y)
        myWriter.WriteLine("PRINTER_TYPE002_REMOTE_USER_NAME=" & PRINTER_TYPE002_REMOTE_USER_NAME)
        myWriter.WriteLine("PRINTER_TYPE002_REMOTE_USER_PASSWORD=" & PRINTER_TYPE002_REMOTE_USER_PASSWORD)
        myWriter.Close()
    End Sub
    ''' <summary>
    ''' Writes the black-and-white image as a run-length text stream, either to the RoboPro file or
    ''' to the print buffer beside the program. It starts with an empty line and three "-1000"
    ''' lines; then, column by column from the rightmost, each black pixel writes its row distance
    ''' from the previous black pixel in that column, and each column ends with "-1000". Optional
    ''' form-feed markers and a closing "-1001" follow.
    ''' </summary>
    Private Sub WritePrinterFile(ByVal WayOfWorking As String)
        Dim myWriter As Object = Nothing
        Dim myImageHeight, myImageWidth As Integer
        Dim myImage As Object
        Dim myPixelCount, x, y As Integer
        Dim i As Double

        If WayOfWorking = "RoboPro" Then
            ' The status text shows the full path, adding a backslash when the folder lacks one.
            If Not Right(APP_ROBO_PRO_PRINTER_FILE_PATH, 1) = "\" Then
                ToolStripStatusLabel2.Text = LanguagePack.Item(19) & " (" & APP_ROBO_PRO_PRINTER_FILE_PATH & "\" & APP_ROBO_PRO_PRINTER_FILE_NAME & ") "
            Else
                ToolStripStatusLabel2.Text = LanguagePack.Item(19) & " (" & APP_ROBO_PRO_PRINTER_FILE_PATH & APP_ROBO_PRO_PRINTER_FILE_NAME & ") "
            End If
        End If
        If WayOfWorking = "ftRoboRemote" Then ToolStripStatusLabel2.Text = LanguagePack.Item(26)
        myImageHeight = pbxPictureModBw.Image.Height
        myImageWidth = pbxPictureModBw.Image.Width
        ToolStripProgressBar1.Visible = True
        ' Maximum is (height + 1) * (width + 1), above the height * width increments the loop
        ' makes, so Value stays in range.
        ToolStripProgressBar1.Maximum = (myImageHeight + 1) * (myImageWidth + 1)
        ToolStripProgressBar1.Value = 0
        Application.DoEvents()
        ' Copy of the shown image; its pixels are read late bound below.
        myImage = New Bitmap(pbxPictureModBw.Image)

        If WayOfWorking = "RoboPro" Then
            If Not Right(APP_ROBO_PRO_PRINTER_FILE_PATH, 1) = "\" Then
                ' Append set to False, so an earlier file of that name is replaced.
                myWriter = My.Computer.FileSystem.OpenTextFileWriter(APP_ROBO_PRO_PRINTER_FILE_PATH & "\" & APP_ROBO_PRO_PRINTER_FILE_NAME, False)
            Else
                myWriter = My.Computer.FileSystem.OpenTextFileWriter(APP_ROBO_PRO_PRINTER_FILE_PATH & APP_ROBO_PRO_PRINTER_FILE_NAME, False)
            End If
        End If
        If WayOfWorking = "ftRoboRemote" Then myWriter = My.Computer.FileSystem.OpenTextFileWriter(Application.StartupPath & "\ftPrinterFace.PrintBuffer.fpr", False)

        myWriter.WriteLine("")
        myWriter.WriteLine("-1000")
        myWriter.WriteLine("-1000")
        myWriter.WriteLine("-1000")

        ' Outer loop over columns, rightmost first; here x is the column, unlike in
        ' ConvertPictureBw.
        For x = myImageWidth - 1 To 0 Step -1
            myPixelCount = 0
            For y = 0 To myImageHeight - 1
                ToolStripProgressBar1.Value = ToolStripProgressBar1.Value + 1
                Application.DoEvents()
                ' Only R is tested: ConvertPictureBw sets only pure black or white, so R = 0 means
                ' black.
                If myImage.GetPixel(x, y).R = 0 Then
                    ' The first black pixel writes its row index, counted from before row 0, and
                    ' later ones the distance from the previous black; black at rows 2 and 5
                    ' writes 2, then 3. White rows after the last black write nothing.
                    myWriter.WriteLine(myPixelCount)
                    myPixelCount = 1
                Else
                    myPixelCount = myPixelCount + 1
                End If
            Next y
            myWriter.WriteLine("-1000")
        Next x

        ' One extra empty column per pixel width of the feed length, the same count cmdFF_Click
        ' uses, e.g. 100 / 3 gives 33 "-1000" lines.
        If APP_ROBO_PRO_PRINTER_FILE_FORM_FEED = "TRUE" Then
            For i = 1 To Int(Val(APP_CURRENT_PRINTER_FORM_FEED_LENGHT) / Val(APP_CURRENT_PRINTER_PIXEL_WIDTH))
                myWriter.WriteLine("-1000")
            Next i
        End If
        ' "-1001" closes the stream.
        myWriter.WriteLine("-1001")
        myWriter.Close()

        ' Two one-second pauses on the UI thread before the finished message.
        Threading.Thread.Sleep(1000)
        Application.DoEvents()
        Threading.Thread.Sleep(1000)
        ToolStripProgressBar1.Visible = False
        ToolStripProgressBar1.Value = 0
        If WayOfWorking = "RoboPro" Then ToolStripStatusLabel2.Text = LanguagePack.Item(10)
        If WayOfWorking = "ftRoboRemote" Then ToolStripStatusLabel2.Text = LanguagePack.Item(27)
        Application.DoEvents()
    End Sub


    Private Sub ConvertPictureSize()
        Dim myOutputImageHeight As Integer = Int(Val(APP_CURRENT_PRINTER_PIXEL_MAX_Y))
        Dim myPrinterPixelFactor As Single = APP_CURRENT_PRINTER_PIXEL_HEIGHT / APP_CURRENT_PRINTER_PIXEL_WIDTH
        Dim mySourceImageFactor As Single = pbxPictureInput.Image.Height / pbxPictureInput.Image.Width
        Dim myOutputImage As Object = New Bitmap(pbxPictureInput.Image, Int(myOutputImageHeight * myPrinterPixelFactor / mySourceImageFactor), myOutputImageHeight)
        pbxPictureModSize.Image = myOutputImage
    End Sub

    ''' <summary>
    ''' Reads ftPrinterFace.Devices.par twice: first to count lines for the progress bar, then to
    ''' ping each listed address and add the reachable ones to cboDevices. Both passes skip two
    ''' header lines and stop at the first empty line or end of file. On Error Resume Next carries
    ''' on past a failing line or ping.
    ''' </summary>
    Sub LoadActiveDevices()
        On Error Resume Next
        cboDevices.Items.Clear()
        Me.Cursor = Cursors.WaitCursor
        Dim myActualLine As String
        Dim myTesting As Object
        Dim myPrinterLines As Int16 = 0
        Using myCountReader As New System.IO.StreamReader(Application.StartupPath & "\ftPrinterFace.Devices.par")
            myActualLine = myCountReader.ReadLine() ' DEVICE NAME
            myActualLine = myCountReader.ReadLine() ' NOTHING
            Do
                myActualLine = myCountReader.ReadLine() ' START OF INTEREST (ANOTHER DEVICE)
                ' The count includes the final empty read, matching the increments of the second
                ' pass.
                myPrinterLines = myPrinterLines + 1
            Loop Until (Len(myActualLine) = 0)
        End Using
        ToolStripStatusLabel2.Text = LanguagePack.Item(18)
        ToolStripProgressBar1.Visible = True
        ToolStripProgressBar1.Maximum = myPrinterLines
        ToolStripProgressBar1.Value = 0
        Application.DoEvents()


        Using myDeviceReader As New System.IO.StreamReader(Application.StartupPath & "\ftPrinterFace.Devices.par")
            myActualLine = myDeviceReader.ReadLine() ' DEVICE NAME
            myActualLine = myDeviceReader.ReadLine() ' NOTHING
            Do
                myActualLine = myDeviceReader.ReadLine() ' START OF INTEREST (ANOTHER DEVICE)
                ToolStripProgressBar1.Value = ToolStripProgressBar1.Value + 1
                If Len(myActualLine) > 0 Then
                    ' Text from "ID:" on is cut off and spaces removed, so "host1 ID:7" gives
                    ' "host1"; a line without "ID:" is used as read.
                    myTesting = InStr(myActualLine, "ID:")
                    If myTesting > 0 Then
                        myActualLine = Left(myActualLine, myTesting - 1)
                        myActualLine = Replace(myActualLine, " ", "")
                    End If
                    ' Each device waits at most 1 ms for a reply.
                    If My.Computer.Network.Ping(myActualLine, 1) = True Then
                        cboDevices.Items.Add(myActualLine)

                        ' The first reachable device becomes the choice while the combo text is
                        ' empty.
                        If IsNothing(cboDevices.Text) = True Or cboDevices.Text = "" Then
                            cboDevices.Text = myActualLine
                        End If
                    End If
                End If
            Loop Until (Len(myActualLine) = 0)
        End Using
        ' Half a second pause on the UI thread before the bar is hidden.
        Threading.Thread.Sleep(500)
        ToolStripProgressBar1.Visible = False
        ToolStripProgressBar1.Value = 0
        ToolStripStatusLabel2.Text = ""
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Copies language items onto control texts by fixed index; the handlers read other items
    ''' directly for status texts and dialogs, and items 22 and 23 also serve as folder dialog
    ''' descriptions.
    ''' </summary>
    Private Sub LanguageRefesh()
        lblFindNewDevice.Text = LanguagePack.Item(2)
        lblLanguage.Text = LanguagePack.Item(1)
        lblOutputPathModifiedBitmap.Text = LanguagePack.Item(23)
        lblOutputPathRoboProPrinterFile.Text = LanguagePack.Item(22)

        cmdSearchNewDevice.Text = LanguagePack.Item(3)
        cmdConnect.Text = LanguagePack.Item(4)
        cmdDisconnect.Text = LanguagePack.Item(5)
        cmdFlipOrientation.Text = LanguagePack.Item(6)
        cmdOpenPictureFile.Text = LanguagePack.Item(7)
        cmdWritePrintFile.Text = LanguagePack.Item(8)
        cmdSendToPrinter.Text = LanguagePack.Item(9)
        cmdQuitProgram.Text = LanguagePack.Item(20)
        cmdPrinterPause.Text = LanguagePack.Item(28)
        cmdPrinterStop.Text = LanguagePack.Item(29)
        cmdSearchOutputPathModifiedBitmap.Text = LanguagePack.Item(21)
        cmdSearchOutputPathRoboProPrinterFile.Text = LanguagePack.Item(21)
        cmdLF.Text = LanguagePack.Item(24)
        cmdFF.Text = LanguagePack.Item(25)
    End Sub

End Class
