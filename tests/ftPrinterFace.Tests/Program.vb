Imports System.IO
Imports System.Runtime.CompilerServices

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program reads its files beside the exe that started the process (Application.StartupPath),
''' and the test host is started from elsewhere. So a test of the window runs its body again in a
''' child process, this exe started from a fresh copy of the test folder, where the program's files
''' lie. Main is that child's entry: it runs one test method and exits 0 when it passes.
''' </summary>
Public Module Program

    Public Function Main(ByVal args() As String) As Integer
        Try
            Dim testClass As Type = GetType(Program).Assembly.GetType(args(0))
            testClass.GetMethod(args(1)).Invoke(Activator.CreateInstance(testClass), Nothing)
            ' Disposed here, Mono's finalizers of the window's drawing buffers do not run at exit.
            For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList()
                frm.Dispose()
            Next
            Return 0
        Catch ex As Reflection.TargetInvocationException
            Console.Error.WriteLine(ex.InnerException.ToString())
            Return 1
        End Try
    End Function

End Module

Public Class ChildRun
    Public ExitCode As Integer
    Public Output As String
    ''' <summary>
    ''' The program folder of the child.
    ''' </summary>
    Public Folder As String

    Private Const ChildVariable As String = "FTPRINTERFACE_TEST_CHILD"

    Public Shared ReadOnly Property InChild As Boolean
        Get
            Return Environment.GetEnvironmentVariable(ChildVariable) IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' In the test host: runs the calling test in a child and returns True once it has passed there.
    ''' In the child: returns False, and the test goes on.
    ''' </summary>
    Public Shared Function Started(ByVal test As Object, <CallerMemberName> Optional ByVal name As String = "") As Boolean
        If InChild Then Return False
        Dim run As ChildRun = Start(test, name)
        Assert.True(run.ExitCode = 0, run.Output)
        Return True
    End Function

    Public Shared Function Start(ByVal test As Object, ByVal name As String) As ChildRun
        Controller.EnsureRunning()
        Dim run As New ChildRun()
        run.Folder = Directory.CreateDirectory(Path.Combine(Controller.Work, Guid.NewGuid().ToString("N"))).FullName
        For Each file As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            System.IO.File.Copy(file, Path.Combine(run.Folder, Path.GetFileName(file)))
        Next
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(run.Folder, "ftPrinterFace.Tests.exe") & """ " & test.GetType().FullName & " " & name)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.RedirectStandardError = True
        info.Environment(ChildVariable) = "1"
        info.Environment(Controller.FolderVariable) = Controller.Folder
        Using child As Process = Process.Start(info)
            Dim output = child.StandardOutput.ReadToEndAsync()
            Dim errors = child.StandardError.ReadToEndAsync()
            If Not child.WaitForExit(240000) Then child.Kill()
            child.WaitForExit()
            run.ExitCode = child.ExitCode
            ' What the shell sends goes to the standard output; a failure to the error output.
            run.Output = errors.Result
        End Using
        Return run
    End Function

End Class

''' <summary>
''' The controller stand-in of stubs/txt, started once for the tests and again after a power-off.
''' </summary>
Public Class Controller
    Implements IDisposable

    Public Const FolderVariable As String = "FTPRINTERFACE_TEST_TXT"
    Public Const RootPassword As String = "txt-root"
    ''' <summary>
    ''' The folder that stands for the controller's "/".
    ''' </summary>
    Public Shared ReadOnly Folder As String = If(Environment.GetEnvironmentVariable(FolderVariable), Path.Combine(Path.GetTempPath(), "ftPrinterFace.Tests." & Guid.NewGuid().ToString("N"), "root"))
    ''' <summary>
    ''' Holds the controller's folder, its log and the children's program folders; removed at the end.
    ''' </summary>
    Public Shared ReadOnly Work As String = Path.GetDirectoryName(Folder)
    Public Shared ReadOnly Log As String = Path.Combine(Work, "txt.log")
    Private Shared device As Process

    Public Shared Sub EnsureRunning()
        If device IsNot Nothing AndAlso Not device.HasExited Then Return
        Directory.CreateDirectory(Folder)
        Dim info As New ProcessStartInfo("/usr/bin/python3", "-u -W ignore """ & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "txt", "txt.py") & """ """ & Folder & """ txt-printer ""TXT Printer"" ROBOPro " & RootPassword)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.RedirectStandardError = True
        Dim since As Integer = LogText().Length
        device = Process.Start(info)
        AddHandler device.OutputDataReceived, AddressOf Received
        AddHandler device.ErrorDataReceived, AddressOf Received
        device.BeginOutputReadLine()
        device.BeginErrorReadLine()
        If Logged(since, "listening") Then Return
        Throw New Exception("The controller stand-in did not start: " & LogText())
    End Sub

    Private Shared Sub Received(ByVal sender As Object, ByVal e As DataReceivedEventArgs)
        If e.Data Is Nothing Then Return
        SyncLock Log
            System.IO.File.AppendAllText(Log, e.Data & vbLf)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Whether the stand-in has logged the text after the first since characters, waiting a little for
    ''' its output to come.
    ''' </summary>
    Public Shared Function Logged(ByVal since As Integer, ByVal text As String) As Boolean
        For i = 1 To 50
            If LogText().Substring(since).Contains(text) Then Return True
            Threading.Thread.Sleep(100)
        Next
        Return False
    End Function

    Public Shared Function LogText() As String
        SyncLock Log
            If Not System.IO.File.Exists(Log) Then Return ""
            Return System.IO.File.ReadAllText(Log)
        End SyncLock
    End Function

    ''' <summary>
    ''' The dots printed so far, each "paper head" in steps.
    ''' </summary>
    Public Shared Function Dots() As String()
        Dim file As String = Path.Combine(Folder, "dots.txt")
        If Not System.IO.File.Exists(file) Then Return New String() {}
        Return System.IO.File.ReadAllLines(file)
    End Function

    Public Shared ReadOnly Property Running As Boolean
        Get
            Return device IsNot Nothing AndAlso Not device.HasExited
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        If Running Then device.Kill()
        Directory.Delete(Work, True)
    End Sub

End Class

<CollectionDefinition("program")>
Public Class ProgramCollection
    Implements ICollectionFixture(Of Controller)
End Class

''' <summary>
''' The window as the program starts it, in the child.
''' </summary>
Public Class Window

    Public Shared Function Open() As frmHello
        Dim frm As New frmHello()
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function

    ''' <summary>
    ''' Once condition holds, does action; checked while the window handles its events.
    ''' </summary>
    Public Shared Sub WhenThen(ByVal condition As Func(Of Boolean), ByVal action As Action)
        Dim timer As New Timer()
        timer.Interval = 200
        AddHandler timer.Tick, Sub()
                                   If Not condition() Then Return
                                   timer.Stop()
                                   action()
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>
    ''' Accepts the next dialog as it stands, as a user's click on Open or OK.
    ''' </summary>
    Public Shared Sub AcceptDialog()
        Dim dialog As Func(Of Form) = Function() Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Modal And f.Visible)
        WhenThen(Function() dialog() IsNot Nothing, Sub() dialog().AcceptButton.PerformClick())
    End Sub

    ''' <summary>
    ''' Opens a picture through cmdOpenPictureFile and its dialog.
    ''' </summary>
    Public Shared Sub OpenPicture(ByVal frm As frmHello, ByVal picture As Bitmap)
        Dim file As String = Path.Combine(Application.StartupPath, "picture.png")
        picture.Save(file, Imaging.ImageFormat.Png)
        frm.OpenFileDialog1.FileName = file
        AcceptDialog()
        frm.cmdOpenPictureFile.PerformClick()
    End Sub

    ''' <summary>
    ''' A white picture with the given pixels black.
    ''' </summary>
    Public Shared Function Picture(ByVal width As Integer, ByVal height As Integer, ByVal ParamArray black() As Point) As Bitmap
        Dim bmp As New Bitmap(width, height)
        For x = 0 To width - 1
            For y = 0 To height - 1
                bmp.SetPixel(x, y, If(black.Contains(New Point(x, y)), Color.Black, Color.White))
            Next
        Next
        Return bmp
    End Function

End Class
