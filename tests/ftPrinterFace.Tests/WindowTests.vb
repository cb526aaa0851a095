Imports System.IO

''' <summary>
''' The window's jobs that need no controller, each run in a child in the program's folder.
''' </summary>
<Collection("program")>
Public Class WindowTests

    <Fact>
    Public Sub StartShowsSettingsPrintersAndLanguageOffline()
        If ChildRun.Started(Me) Then Return
        Dim frm As frmHello = Window.Open()
        Assert.Equal({"TYPE001 Dot Printer", "TYPE002 Fine Dot Printer"}, frm.cboPrinters.Items.Cast(Of String)())
        Assert.Equal("TYPE001 Dot Printer", frm.cboPrinters.Text)
        Assert.Equal("40", APP_CURRENT_PRINTER_PIXEL_MAX_Y)
        Assert.Equal({"Deutsch", "English"}, frm.cboLanguages.Items.Cast(Of String)())
        Assert.Equal("English", frm.cboLanguages.Text)
        Assert.Equal("Connect Device", frm.cmdConnect.Text)
        Assert.Equal("/tmp", frm.txtOutputPathRoboProPrinterFile.Text)
        Assert.Equal("ftPrinterFace.PrintFile.fpr", frm.txtOutputNameRoboProPrinterFile.Text)
        Assert.True(frm.txtOutputPathModifiedBitmap.Visible)
        Assert.True(frm.cmdLF.Visible)
        Assert.Equal("OFFLINE", frm.ToolStripStatusLabel1.Text)
    End Sub

    <Fact>
    Public Sub ChoosingALanguageChangesEveryText()
        If ChildRun.Started(Me) Then Return
        Dim frm As frmHello = Window.Open()
        frm.cboLanguages.SelectedItem = "Deutsch"
        Assert.Equal("Deutsch", APP_ACTIVE_LANGUAGE_NAME)
        Dim texts = New Control() {frm.lblLanguage, frm.lblFindNewDevice, frm.cmdSearchNewDevice, frm.cmdConnect,
            frm.cmdDisconnect, frm.cmdFlipOrientation, frm.cmdOpenPictureFile, frm.cmdWritePrintFile, frm.cmdSendToPrinter,
            frm.cmdQuitProgram, frm.cmdSearchOutputPathModifiedBitmap, frm.cmdSearchOutputPathRoboProPrinterFile,
            frm.lblOutputPathRoboProPrinterFile, frm.lblOutputPathModifiedBitmap, frm.cmdLF, frm.cmdFF,
            frm.cmdPrinterPause, frm.cmdPrinterStop}.Select(Function(c) c.Text)
        Assert.Equal({"Sprache wählen", "Gerät wählen", "Geräte suchen ...", "Gerät verbinden", "Gerät trennen",
            "Ausrichtung drehen", "Bilddatei öffnen", "Druckdatei schreiben", "An Drucker senden", "Programm beenden",
            "Suchen", "Suchen", "Ausgabepfad RoboPro-Druckdatei", "Ausgabepfad geändertes Bitmap", "Zeilenvorschub",
            "Seitenvorschub", "Druck anhalten", "Druck abbrechen"}, texts)
    End Sub

    <Fact>
    Public Sub OpeningAPictureShowsItScaledToThePrinterInBlackAndWhite()
        If ChildRun.Started(Me) Then Return
        Dim frm As frmHello = Window.Open()
        Dim black As New List(Of Point)
        For x = 0 To 3
            For y = 0 To 3
                black.Add(New Point(x, y))
            Next
        Next
        Window.OpenPicture(frm, Window.Picture(8, 4, black.ToArray()))
        Assert.Equal(New Size(8, 4), frm.pbxPictureInput.Image.Size)
        ' 40 rows high; 40 x (2 / 2) / (4 / 8) = 80 columns.
        Assert.Equal(New Size(80, 40), frm.pbxPictureModSize.Image.Size)
        Dim bw As Bitmap = frm.pbxPictureModBw.Image
        Assert.Equal(New Size(80, 40), bw.Size)
        For x = 0 To 79
            For y = 0 To 39
                Dim pixel As Color = bw.GetPixel(x, y)
                Assert.Contains(pixel.ToArgb(), {Color.Black.ToArgb(), Color.White.ToArgb()})
            Next
        Next
        Assert.Equal(Color.Black.ToArgb(), bw.GetPixel(10, 20).ToArgb())
        Assert.Equal(Color.White.ToArgb(), bw.GetPixel(70, 20).ToArgb())
        Assert.True(frm.cmdWritePrintFile.Enabled And frm.cmdFlipOrientation.Enabled And frm.trbLevelBW.Enabled)
        Assert.False(frm.cmdSendToPrinter.Enabled)
        Assert.Equal("picture TYPE001.bmp", frm.txtOutputNameModifiedBitmap.Text)
    End Sub

    <Fact>
    Public Sub ChoosingAPrinterMakesItsSetCurrentAndScalesThePictureAgain()
        If ChildRun.Started(Me) Then Return
        Dim frm As frmHello = Window.Open()
        Window.OpenPicture(frm, Window.Picture(8, 4))
        PRINTER_TYPE002_FORM_FEED_BUTTON = "FALSE"
        frm.cboPrinters.SelectedIndex = 1
        Assert.Equal("80", APP_CURRENT_PRINTER_PIXEL_MAX_Y)
        Assert.Equal("3", APP_CURRENT_PRINTER_PIXEL_X_STEPS)
        Assert.Equal(New Size(160, 80), frm.pbxPictureModSize.Image.Size)
        Assert.Equal(New Size(160, 80), frm.pbxPictureModBw.Image.Size)
        Assert.True(frm.cmdLF.Visible)
        Assert.False(frm.cmdFF.Visible)
        Assert.Equal("picture TYPE002.bmp", frm.txtOutputNameModifiedBitmap.Text)
    End Sub

    <Fact>
    Public Sub FlippingTurnsThePictureLeftAndConvertsItAgain()
        If ChildRun.Started(Me) Then Return
        Dim frm As frmHello = Window.Open()
        Window.OpenPicture(frm, Window.Picture(8, 4, New Point(0, 0), New Point(1, 0), New Point(0, 1), New Point(1, 1)))
        frm.cmdFlipOrientation.PerformClick()
        ' The top left corner is now at the bottom left.
        Dim input As Bitmap = frm.pbxPictureInput.Image
        Assert.Equal(New Size(4, 8), input.Size)
        Assert.Equal(Color.Black.ToArgb(), input.GetPixel(0, 7).ToArgb())
        Assert.Equal(Color.White.ToArgb(), input.GetPixel(0, 0).ToArgb())
        Assert.Equal(New Size(20, 40), frm.pbxPictureModBw.Image.Size)
        Dim bw As Bitmap = frm.pbxPictureModBw.Image
        Assert.Equal(Color.Black.ToArgb(), bw.GetPixel(2, 37).ToArgb())
        Assert.Equal(Color.White.ToArgb(), bw.GetPixel(2, 2).ToArgb())
    End Sub

    <Fact>
    Public Sub TheBlackAndWhiteLevelIsShownAndTheConversionRedone()
        If ChildRun.Started(Me) Then Return
        Dim frm As frmHello = Window.Open()
        Dim grey As New Bitmap(8, 4)
        Using g As Graphics = Graphics.FromImage(grey)
            g.Clear(Color.FromArgb(150, 150, 150))
        End Using
        Window.OpenPicture(frm, grey)
        Assert.Equal(Color.White.ToArgb(), CType(frm.pbxPictureModBw.Image, Bitmap).GetPixel(5, 5).ToArgb())
        frm.trbLevelBW.Value = 200
        GetType(TrackBar).GetMethod("OnScroll", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm.trbLevelBW, {EventArgs.Empty})
        Assert.Equal("200", frm.txtLevelBW.Text)
        Assert.Equal(Color.Black.ToArgb(), CType(frm.pbxPictureModBw.Image, Bitmap).GetPixel(5, 5).ToArgb())
    End Sub

    <Fact>
    Public Sub WritingThePrintFileWritesColumnsRightToLeftAndTheBitmapBesideIt()
        If ChildRun.Started(Me) Then Return
        Dim frm As frmHello = Window.Open()
        APP_CURRENT_PRINTER_PIXEL_MAX_Y = "4"
        Window.OpenPicture(frm, Window.Picture(2, 4, New Point(0, 1), New Point(1, 0), New Point(1, 2)))
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Application.StartupPath, "out")).FullName
        ChooseFolder(frm, frm.cmdSearchOutputPathRoboProPrinterFile, folder)
        ChooseFolder(frm, frm.cmdSearchOutputPathModifiedBitmap, folder)
        frm.txtOutputNameRoboProPrinterFile.Text = "mine.fpr"
        frm.cmdWritePrintFile.PerformClick()
        Dim printFile As String = Path.Combine(folder, "mine.fpr")
        Assert.Equal({"", "-1000", "-1000", "-1000", "0", "2", "-1000", "1", "-1000", "-1001"}, File.ReadAllLines(printFile))
        Assert.Equal("Print file written", frm.ToolStripStatusLabel2.Text)
        Using bitmap As New Bitmap(Path.Combine(folder, "picture TYPE001.bmp"))
            Assert.Equal(Color.Black.ToArgb(), bitmap.GetPixel(1, 2).ToArgb())
            Assert.Equal(Color.White.ToArgb(), bitmap.GetPixel(0, 0).ToArgb())
        End Using
        ' With the form feed on, one more column end for each printer pixel of the feed: 30 / 2.
        APP_ROBO_PRO_PRINTER_FILE_FORM_FEED = "TRUE"
        frm.cmdWritePrintFile.PerformClick()
        Dim lines As String() = File.ReadAllLines(printFile)
        Assert.Equal(10 + 15, lines.Length)
        Assert.Equal(Enumerable.Repeat("-1000", 16), lines.Skip(8).Take(16))
    End Sub

    Private Shared Sub ChooseFolder(ByVal frm As frmHello, ByVal search As Button, ByVal folder As String)
        frm.FolderBrowserDialog1.SelectedPath = folder
        Window.AcceptDialog()
        search.PerformClick()
    End Sub

    <Fact>
    Public Sub ChosenOutputFoldersAreShownAndSavedOnQuit()
        If Not ChildRun.InChild Then
            Dim run As ChildRun = ChildRun.Start(Me, NameOf(ChosenOutputFoldersAreShownAndSavedOnQuit))
            Assert.True(run.ExitCode = 0, run.Output)
            Dim settings As String() = File.ReadAllLines(Path.Combine(run.Folder, "ftPrinterFace.Setup.par"))
            Assert.Contains("APP_ROBO_PRO_PRINTER_FILE_PATH=/var/tmp", settings)
            Assert.Contains("APP_OUTPUT_BITMAP_FILE_PATH=" & run.Folder, settings)
            Return
        End If
        Dim frm As frmHello = Window.Open()
        ChooseFolder(frm, frm.cmdSearchOutputPathRoboProPrinterFile, "/var/tmp")
        ChooseFolder(frm, frm.cmdSearchOutputPathModifiedBitmap, Application.StartupPath)
        Assert.Equal("/var/tmp", frm.txtOutputPathRoboProPrinterFile.Text)
        Assert.Equal(Application.StartupPath, frm.txtOutputPathModifiedBitmap.Text)
        frm.cmdQuitProgram.PerformClick()
        Assert.True(False, "the program did not end")
    End Sub

    <Fact>
    Public Sub ClosingTheWindowSavesTheSettings()
        If Not ChildRun.InChild Then
            Dim run As ChildRun = ChildRun.Start(Me, NameOf(ClosingTheWindowSavesTheSettings))
            Assert.True(run.ExitCode = 0, run.Output)
            ' Written as shipped, but for the name edited in the window.
            Dim shipped As String() = File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ftPrinterFace.Setup.par"))
            Dim saved As String() = File.ReadAllLines(Path.Combine(run.Folder, "ftPrinterFace.Setup.par"))
            Assert.Equal(shipped.Select(Function(l) If(l.StartsWith("APP_ROBO_PRO_PRINTER_FILE_NAME="), "APP_ROBO_PRO_PRINTER_FILE_NAME=edited.fpr", l)), saved)
            Return
        End If
        Dim frm As frmHello = Window.Open()
        frm.txtOutputNameRoboProPrinterFile.Text = "edited.fpr"
        frm.Close()
        Assert.True(False, "the program did not end")
    End Sub

    <Fact>
    Public Sub FindingDevicesListsTheReachableOnes()
        If ChildRun.Started(Me) Then Return
        Dim frm As frmHello = Window.Open()
        frm.cmdSearchNewDevice.PerformClick()
        Assert.Equal({"127.0.0.1", "localhost"}, frm.cboDevices.Items.Cast(Of String)())
        Assert.Equal("127.0.0.1", frm.cboDevices.Text)
        Assert.False(frm.ToolStripProgressBar1.Visible)
    End Sub

    <Fact>
    Public Sub ResizingSharesTheWidthBetweenThePictures()
        If ChildRun.Started(Me) Then Return
        Dim frm As frmHello = Window.Open()
        frm.WindowState = FormWindowState.Normal
        frm.Size = New Size(1000, 600)
        Application.DoEvents()
        Dim width As Integer = frm.pbxPictureInput.Width
        Assert.Equal(CInt((1000 - frm.pbxPictureInput.Left) / 3 - 20), width)
        Assert.Equal(width, frm.pbxPictureModBw.Width)
        Assert.Equal(frm.pbxPictureInput.Left + width + 20, frm.pbxPictureModSize.Left)
        Assert.Equal(frm.pbxPictureModSize.Left + width + 20, frm.pbxPictureModBw.Left)
        Assert.Equal(frm.pbxPictureModBw.Left, frm.cmdSendToPrinter.Left)
        Assert.Equal(width, frm.cmdOpenPictureFile.Width)
        frm.Size = New Size(600, 300)
        Assert.Equal(New Size(800, 500), frm.Size)
    End Sub

End Class
