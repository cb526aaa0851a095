Imports System.IO

''' <summary>
''' The window's jobs on the controller stand-in, each run in a child in the program's folder.
''' </summary>
<Collection("program")>
Public Class PrinterTests

    Private Shared Function Connected() As frmHello
        Dim frm As frmHello = Window.Open()
        frm.cboDevices.Text = "127.0.0.1"
        frm.cmdConnect.PerformClick()
        Assert.Equal("ONLINE", frm.ToolStripStatusLabel1.Text)
        Return frm
    End Function

    ''' <summary>
    ''' Connected, with a 2 x 4 picture whose black pixels are (0, 1), (1, 0) and (1, 2).
    ''' </summary>
    Private Shared Function ReadyToPrint() As frmHello
        Dim frm As frmHello = Connected()
        APP_CURRENT_PRINTER_PIXEL_MAX_Y = "4"
        Window.OpenPicture(frm, Window.Picture(2, 4, New Point(0, 1), New Point(1, 0), New Point(1, 2)))
        Assert.True(frm.cmdSendToPrinter.Enabled)
        Return frm
    End Function

    <Fact>
    Public Sub ConnectLogsInWhileARefusingDeviceChangesNothing()
        If ChildRun.Started(Me) Then Return
        Dim frm As frmHello = Window.Open()
        frm.cboDevices.Text = "127.0.0.1"
        Dim password As String = APP_CURRENT_PRINTER_REMOTE_USER_PASSWORD
        APP_CURRENT_PRINTER_REMOTE_USER_PASSWORD = "wrong"
        frm.cmdConnect.PerformClick()
        Assert.Equal("Connection to 127.0.0.1 failed", frm.ToolStripStatusLabel2.Text)
        Assert.Equal("OFFLINE", frm.ToolStripStatusLabel1.Text)
        Assert.Equal("OFFLINE", APP_CURRENT_PRINTER_REMOTE_HOST_NAME)
        Assert.True(frm.cmdConnect.Enabled)
        Assert.False(frm.cmdDisconnect.Enabled)
        APP_CURRENT_PRINTER_REMOTE_USER_PASSWORD = password
        frm.cmdConnect.PerformClick()
        Assert.Equal("ONLINE", frm.ToolStripStatusLabel1.Text)
        Assert.Equal("Connected to 127.0.0.1 (txt-printer)", frm.ToolStripStatusLabel2.Text)
        Assert.False(frm.cmdConnect.Enabled Or frm.cboDevices.Enabled Or frm.cmdSearchNewDevice.Enabled)
        Assert.True(frm.cmdDisconnect.Enabled And frm.cmdLF.Enabled And frm.cmdFF.Enabled)
        Assert.False(frm.cmdSendToPrinter.Enabled)
    End Sub

    <Fact>
    Public Sub DisconnectEndsTheSession()
        If ChildRun.Started(Me) Then Return
        Dim frm As frmHello = Connected()
        Dim since As Integer = Controller.LogText().Length
        frm.cmdDisconnect.PerformClick()
        Assert.True(Controller.Logged(since, "txt.stopOnline()"))
        Assert.Equal("OFFLINE", frm.ToolStripStatusLabel1.Text)
        Assert.Equal("OFFLINE", APP_CURRENT_PRINTER_REMOTE_HOST_NAME)
        Assert.True(frm.cmdConnect.Enabled And frm.cmdSearchNewDevice.Enabled)
        Assert.False(frm.cmdDisconnect.Enabled Or frm.cmdLF.Enabled Or frm.cmdFF.Enabled Or frm.cmdSendToPrinter.Enabled)
    End Sub

    <Fact>
    Public Sub LineAndFormFeedMoveThePaper()
        If ChildRun.Started(Me) Then Return
        Dim frm As frmHello = Connected()
        Dim since As Integer = Controller.LogText().Length
        frm.cmdLF.PerformClick()
        ' One pixel of 5 steps.
        Assert.True(Controller.Logged(since, "M1 stopped after 5 steps"))
        since = Controller.LogText().Length
        frm.cmdFF.PerformClick()
        ' Int(30 / 2) pixels of 5 steps.
        Assert.True(Controller.Logged(since, "M1 stopped after 75 steps"))
        Assert.True(frm.cmdLF.Enabled And frm.cmdFF.Enabled)
        Assert.False(frm.cmdSendToPrinter.Enabled)
    End Sub

    ''' <summary>
    ''' The dots printed since the given count, each paper and head position in steps.
    ''' </summary>
    Private Shared Function DotsAfter(ByVal count As Integer) As Integer()()
        Return Controller.Dots().Skip(count).Select(Function(l) l.Split(" "c).Select(Function(v) CInt(v)).ToArray()).ToArray()
    End Function

    <Fact>
    Public Sub SendToPrinterPrintsTheBlackPixelsColumnByColumn()
        If ChildRun.Started(Me) Then Return
        Dim frm As frmHello = ReadyToPrint()
        Dim before As Integer = Controller.Dots().Length
        frm.cmdSendToPrinter.PerformClick()
        Dim dots As Integer()() = DotsAfter(before)
        ' The right column first, (1, 0) and (1, 2) with the head going out; then (0, 1) further on
        ' the paper with the head back home first.
        Assert.Equal(3, dots.Length)
        Assert.Equal(dots(0)(0), dots(1)(0))
        Assert.True(dots(1)(1) > dots(0)(1) And dots(2)(1) < dots(1)(1), String.Join(" ", dots.Select(Function(d) d(0) & "/" & d(1))))
        Assert.True(dots(2)(0) > dots(1)(0))
        Assert.Equal(100, APP_RUN_PRINT_PROGRESS)
        Assert.Equal("Printing 100%", frm.ToolStripStatusLabel2.Text)
        Assert.Equal("FALSE", APP_RUN_PRINT_PROCESS)
        Assert.True(frm.cmdOpenPictureFile.Enabled And frm.cmdDisconnect.Enabled)
        Assert.False(frm.cmdPrinterPause.Enabled Or frm.cmdPrinterStop.Enabled Or frm.ToolStripProgressBar1.Visible Or frm.tmrPrintProgress.Enabled)
    End Sub

    <Fact>
    Public Sub PausingWaitsAndBlinksUntilResumed()
        If ChildRun.Started(Me) Then Return
        Dim frm As frmHello = ReadyToPrint()
        Dim before As Integer = Controller.Dots().Length
        Dim pausedAt As Date = Date.MaxValue.AddDays(-1)
        Dim dotsPaused As Integer = -1
        Dim dotsResumed As Integer = -1
        Dim blinked As Boolean
        Window.WhenThen(Function() Controller.Dots().Length > before,
                        Sub()
                            frm.cmdPrinterPause.PerformClick()
                            pausedAt = Now
                        End Sub)
        Window.WhenThen(Function() frm.cmdPrinterPause.BackColor = Color.DarkOrange, Sub() blinked = True)
        Window.WhenThen(Function() Now > pausedAt.AddSeconds(2), Sub() dotsPaused = Controller.Dots().Length)
        Window.WhenThen(Function() Now > pausedAt.AddSeconds(5),
                        Sub()
                            dotsResumed = Controller.Dots().Length
                            frm.cmdPrinterPause.PerformClick()
                        End Sub)
        frm.cmdSendToPrinter.PerformClick()
        Assert.True(blinked)
        Assert.Equal(dotsPaused, dotsResumed)
        Assert.Equal(3, DotsAfter(before).Length)
        Assert.NotEqual(Color.DarkOrange, frm.cmdPrinterPause.BackColor)
    End Sub

    <Fact>
    Public Sub StopEndsPrintingAtOnce()
        If ChildRun.Started(Me) Then Return
        Dim frm As frmHello = ReadyToPrint()
        Dim before As Integer = Controller.Dots().Length
        Dim stoppedAt As Date
        Window.WhenThen(Function() Controller.Dots().Length > before,
                        Sub()
                            frm.cmdPrinterStop.PerformClick()
                            stoppedAt = Now
                        End Sub)
        frm.cmdSendToPrinter.PerformClick()
        Assert.True(Now < stoppedAt.AddSeconds(3))
        Assert.Equal(1, DotsAfter(before).Length)
        Assert.Equal("Printing stopped", frm.ToolStripStatusLabel2.Text)
        Assert.False(frm.cmdPrinterStop.Enabled Or frm.tmrPrintProgress.Enabled)
    End Sub

    <Fact>
    Public Sub QuitWhileConnectedClosesTheSessionAndSavesTheSettings()
        If Not ChildRun.InChild Then
            Dim since As Integer = Controller.LogText().Length
            Dim run As ChildRun = ChildRun.Start(Me, NameOf(QuitWhileConnectedClosesTheSessionAndSavesTheSettings))
            Assert.True(run.ExitCode = 0, run.Output)
            Assert.True(Controller.Logged(since, "txt.stopOnline()"))
            Assert.Contains("APP_ROBO_PRO_PRINTER_FILE_NAME=quit.fpr", File.ReadAllLines(Path.Combine(run.Folder, "ftPrinterFace.Setup.par")))
            Return
        End If
        Dim frm As frmHello = Connected()
        frm.txtOutputNameRoboProPrinterFile.Text = "quit.fpr"
        frm.cmdQuitProgram.PerformClick()
        Assert.True(False, "the program did not end")
    End Sub

End Class
