Imports System.IO
Imports Tamir.SharpSsh

Imports ftRoboRemote
''' <summary>
''' Holds two nested classes, Type001 and Type002, whose shared methods have the same bodies; they
''' differ only in which PRINTER_TYPE00n constants FillCurrentParameterSet copies into the
''' APP_CURRENT_PRINTER_* globals that the move and print methods read.
''' </summary>
Public Class PrinterCmd

    ''' <summary>
    ''' Every method here is Shared and works through TXT calls that always pass 1 as first
    ''' argument, plus global APP_* state; FillCurrentParameterSet has to run before PrintBufferData
    ''' or the move methods, which read APP_CURRENT_PRINTER_PIXEL_X_STEPS, PIXEL_Y_STEPS, PRINT_TIME
    ''' and PAUSE_TIME.
    ''' </summary>
    Public Class Type001
        ''' <summary>
        ''' Applies the configuration with setConfig followed by updateConfig, then sets PWM
        ''' channels 1 to 5 to 0, the same off value the move methods use when they stop; each
        ''' string a TXT call returns is kept in tmp and never checked.
        ''' </summary>
        Public Shared Sub InitInOut()
            Dim tmp As String
            tmp = TXT.M(1, TXT.C_MOTOR, TXT.C_MOTOR, TXT.C_OUTPUT, TXT.C_OUTPUT)
            tmp = TXT.I(1, TXT.C_VOLTAGE, TXT.C_ANALOG, _
                TXT.C_SWITCH, TXT.C_DIGITAL, TXT.C_SWITCH, TXT.C_DIGITAL, TXT.C_SWITCH, TXT.C_DIGITAL, _
                TXT.C_SWITCH, TXT.C_DIGITAL, TXT.C_SWITCH, TXT.C_DIGITAL, TXT.C_SWITCH, TXT.C_DIGITAL, TXT.C_SWITCH, TXT.C_DIGITAL)
            tmp = TXT.setConfig(1)
            tmp = TXT.updateConfig(1)
            tmp = TXT.setPwm(1, 1, 0)
            tmp = TXT.setPwm(1, 2, 0)
            tmp = TXT.setPwm(1, 3, 0)
            tmp = TXT.setPwm(1, 4, 0)
            tmp = TXT.setPwm(1, 5, 0)
        End Sub
        ''' <summary>
        ''' Channel 5 is set to 0 first so each call starts one new pulse, then setPwmPulse drives
        ''' it at 512, the on value used throughout this file, for PrintTime.
        ''' </summary>
        Public Shared Sub PrintDot(ByVal PrintTime As Integer)
            Dim tmp As String
            tmp = TXT.setPwm(1, 5, 0)
            tmp = TXT.setPwmPulse(1, 5, 512, PrintTime)
        End Sub
        ''' <summary>
        ''' Plays a buffer file whose first line is skipped and whose later lines are number
        ''' commands, reading it twice: once to count lines for progress, once to run them. Either
        ''' pass stops at end of file or at the first empty line, since Len gives 0 for both.
        ''' APP_RUN_PRINT_PROCESS is polled throughout: "FALSE" returns at once, "PAUSE" holds
        ''' before the next command.
        ''' </summary>
        Public Shared Sub PrintBufferData(ByVal BufferPathFilename As String)
            Dim i As Integer
            Dim SubLineNumber, Read_Lines As Integer
            Dim PrintTime As Integer
            Dim ReadData As String
            Dim ReadDataOld As String
            ' ReadDataOld starts as the string "0", so the first -1000 line always differs from it
            ' and always calls MoveY_Pos0.
            ReadDataOld = 0
            Read_Lines = 0
            SubLineNumber = 0
            'Read the count
            Using rsd = New StreamReader(BufferPathFilename)
                ' Skips the first line, as the processing pass does too, so both passes see the
                ' same lines.
                ReadData = rsd.ReadLine
                Do
                    ReadData = rsd.ReadLine
                    ' The terminating read is counted as well: a header plus three data lines
                    ' gives Read_Lines = 4, one per iteration of the processing loop below.
                    Read_Lines = Read_Lines + 1
                Loop Until Len(ReadData) = Nothing
            End Using
            'Process the Lines
            Using rsd = New StreamReader(BufferPathFilename)
                ReadData = rsd.ReadLine
                Do
                    ReadData = rsd.ReadLine
                    SubLineNumber = SubLineNumber + 1
                    ' The division is done in floating point; with Read_Lines = 4 the four
                    ' iterations report 25, 50, 75 and 100, and the clamps below keep the value
                    ' within 0 to 100.
                    APP_RUN_PRINT_PROGRESS = 100 * (SubLineNumber / Read_Lines)
                    If APP_RUN_PRINT_PROGRESS > 100 Then APP_RUN_PRINT_PROGRESS = 100
                    If APP_RUN_PRINT_PROGRESS < 0 Then APP_RUN_PRINT_PROGRESS = 0
                    If APP_RUN_PRINT_PROCESS = "FALSE" Then
                        'Printing canceled
                        Exit Sub
                    End If
                    ' The body runs before its test, so every line waits at least 500 ms even when
                    ' not paused; while the flag stays "PAUSE" it keeps waiting in 500 ms steps,
                    ' with DoEvents keeping window messages processed.
                    Do
                        Application.DoEvents()
                        Threading.Thread.Sleep(500)
                        Application.DoEvents()
                    Loop Until APP_RUN_PRINT_PROCESS <> "PAUSE"
                    ' Values from 0 to 32767 move the paper forward by that many pixels and then
                    ' fire the pin. For 0, PrintTime keeps the previous line's value, or 0 at the
                    ' start. The end of the file, read as Nothing, is no value and prints nothing.
                    If Len(ReadData) > 0 And Val(ReadData) >= 0 And Val(ReadData) <= 32767 Then
                        ' MoveY forward
                        If Val(ReadData) > 1 Then
                            'Smooth the paper move
                            For i = 1 To 20
                                Application.DoEvents()
                                ' Only steps greater than 1 get this pause; it is split into 20
                                ' waits so a cancel is noticed within one slice, e.g. a pause time
                                ' of "400" gives 20 ms per wait. Val yields a Double, converted to
                                ' Integer for Sleep.
                                Threading.Thread.Sleep(Val(APP_CURRENT_PRINTER_PAUSE_TIME) / 20)
                                If APP_RUN_PRINT_PROCESS = "FALSE" Then
                                    'Printing canceled
                                    Exit Sub
                                End If
                                Application.DoEvents()
                            Next
                        End If
                        If APP_RUN_PRINT_PROCESS = "FALSE" Then
                            'Printing canceled
                            Exit Sub
                        End If
                        ' Val stops at the first non-numeric character, so "12abc" advances 12 and
                        ' "abc" counts as 0; the move completes before the pin is fired.
                        MoveY_StepsForward(Val(ReadData))
                        ' With a print time of "20", a line "1" pulses for 20 and a line "5" for
                        ' 60.
                        If Val(ReadData) = 1 Then PrintTime = Val(APP_CURRENT_PRINTER_PRINT_TIME)
                        If Val(ReadData) > 1 Then PrintTime = Val(APP_CURRENT_PRINTER_PRINT_TIME) * 3
                        If APP_RUN_PRINT_PROCESS = "FALSE" Then
                            'Printing canceled
                            Exit Sub
                        End If
                        PrintDot(PrintTime)
                    ElseIf Val(ReadData) <= -1 And Val(ReadData) >= -499 Then
                        'MoveY backwerds
                    ElseIf Val(ReadData) = -1000 Then
                        'Repeate last line
                        If ReadDataOld <> ReadData Then
                            'Smooth the paper move
                            For i = 1 To 20
                                Application.DoEvents()
                                Threading.Thread.Sleep(Val(APP_CURRENT_PRINTER_PAUSE_TIME) / 20)
                                If APP_RUN_PRINT_PROCESS = "FALSE" Then
                                    'Printing canceled
                                    Exit Sub
                                End If
                                Application.DoEvents()
                            Next
                            If APP_RUN_PRINT_PROCESS = "FALSE" Then
                                'Printing canceled
                                Exit Sub
                            End If
                            ' Runs only when the previous line was not -1000, after the same
                            ' 20-slice pause; a run of consecutive -1000 lines calls MoveY_Pos0
                            ' once and afterwards only advances X.
                            MoveY_Pos0()
                        End If
                        If APP_RUN_PRINT_PROCESS = "FALSE" Then
                            'Printing canceled
                            Exit Sub
                        End If
                        ' Every -1000 line advances X by one, i.e. PIXEL_X_STEPS counter steps,
                        ' whether or not MoveY_Pos0 ran.
                        MoveX_StepsForward(1)
                    ElseIf Val(ReadData) = -1001 Then
                        'Repeate last clumns
                    End If
                    ' Stored after every line, ignored values such as 40000 or -700 included, and
                    ' compared as raw text, so any other line between two -1000 lines makes the
                    ' second one call MoveY_Pos0 again.
                    ReadDataOld = ReadData
                Loop Until Len(ReadData) = Nothing
            End Using
        End Sub

        ''' <summary>
        ''' Of the values copied here, the methods in this class use only PIXEL_X_STEPS,
        ''' PIXEL_Y_STEPS, PRINT_TIME and PAUSE_TIME.
        ''' </summary>
        Public Shared Sub FillCurrentParameterSet()
        ' ----- Fill the current ( run actual ) parameter/settings
            APP_CURRENT_PRINTER_PIXEL_WIDTH = PRINTER_TYPE001_PIXEL_WIDTH
            APP_CURRENT_PRINTER_PIXEL_HEIGHT = PRINTER_TYPE001_PIXEL_HEIGHT
            APP_CURRENT_PRINTER_PIXEL_MAX_Y = PRINTER_TYPE001_PIXEL_MAX_Y
            APP_CURRENT_PRINTER_FORM_FEED_LENGHT = PRINTER_TYPE001_FORM_FEED_LENGHT
            APP_CURRENT_PRINTER_LINE_FEED_BUTTON = PRINTER_TYPE001_LINE_FEED_BUTTON
            APP_CURRENT_PRINTER_FORM_FEED_BUTTON = PRINTER_TYPE001_FORM_FEED_BUTTON
            ' PRINT_TIME and PAUSE_TIME are passed through Val wherever used, so they may hold
            ' numeric text.
            APP_CURRENT_PRINTER_PRINT_TIME = PRINTER_TYPE001_PRINT_TIME
            APP_CURRENT_PRINTER_PAUSE_TIME = PRINTER_TYPE001_PAUSE_TIME

            APP_CURRENT_PRINTER_PIXEL_X_STEPS = PRINTER_TYPE001_PIXEL_X_STEPS
            APP_CURRENT_PRINTER_PIXEL_Y_STEPS = PRINTER_TYPE001_PIXEL_Y_STEPS
            APP_CURRENT_PRINTER_DRIVE_SPEED_X = PRINTER_TYPE001_DRIVE_SPEED_X
            APP_CURRENT_PRINTER_DRIVE_SPEED_Y = PRINTER_TYPE001_DRIVE_SPEED_Y

            APP_CURRENT_PRINTER_REMOTE_USER_NAME = PRINTER_TYPE001_REMOTE_USER_NAME
            APP_CURRENT_PRINTER_REMOTE_USER_PASSWORD = PRINTER_TYPE001_REMOTE_USER_PASSWORD
        End Sub
        ''' <summary>
        ''' Drives channel 4 at 512 with channel 3 at 0, the reverse of the channel 3/4 pair in
        ''' MoveY_StepsForward, and polls every 500 ms until getCurrentInput(1, 1) reads below 500;
        ''' both channels are set to 0 afterwards in either case.
        ''' </summary>
        Public Shared Sub MoveY_Pos0()
            Dim tmp As String
            Dim h As Integer
            tmp = TXT.setPwm(1, 3, 0)
            tmp = TXT.setPwm(1, 4, 512)
            For h = 1 To 300 'Wait to reach the Pos 0
                Application.DoEvents()
                Threading.Thread.Sleep(500)
                Application.DoEvents()
                ' Assigning 300 makes Next step h to 301 and end the loop; if the reading never
                ' drops below 500 it still stops after 300 polls, about 150 seconds.
                If 500 > TXT.getCurrentInput(1, 1) Then h = 300
            Next
            tmp = TXT.setPwm(1, 3, 0)
            tmp = TXT.setPwm(1, 4, 0)
        End Sub
        ''' <summary>
        ''' Converts a count to counter steps, e.g. 2 with PIXEL_X_STEPS of 10 gives mCount 20; the
        ''' distance is set and channel 2 driven at 512 before incrMotorCmdId, then counter 1 is
        ''' polled every 500 ms until it reaches mCount, after which both channels and the distance
        ''' go back to 0.
        ''' </summary>
        Public Shared Sub MoveX_StepsForward(ByVal XPosCount As Integer)
            Dim mCount As Integer
            Dim tmp As String
            mCount = XPosCount * APP_CURRENT_PRINTER_PIXEL_X_STEPS
            tmp = TXT.setMotorDistance(1, 1, mCount)
            tmp = TXT.setPwm(1, 1, 0)
            tmp = TXT.setPwm(1, 2, 512)
            tmp = TXT.incrMotorCmdId(1, 1)
            Do  'Wait to reach the destination
                Application.DoEvents()
                Threading.Thread.Sleep(500)
                Application.DoEvents()
            Loop Until TXT.getCurrentCounterValue(1, 1) >= mCount
            tmp = TXT.setPwm(1, 1, 0)
            tmp = TXT.setPwm(1, 2, 0)
            tmp = TXT.setMotorDistance(1, 1, 0)
        End Sub
        ''' <summary>
        ''' Same sequence as MoveX_StepsForward on counter 2 with channel 3 driven and channel 4 at
        ''' 0; a line "3" with PIXEL_Y_STEPS of 4 waits for counter 2 to reach 12.
        ''' </summary>
        Public Shared Sub MoveY_StepsForward(ByVal YPosCount As Integer)
            Dim mCount As Integer
            Dim tmp As String
            mCount = YPosCount * APP_CURRENT_PRINTER_PIXEL_Y_STEPS
            tmp = TXT.setMotorDistance(1, 2, mCount)
            tmp = TXT.setPwm(1, 3, 512)
            tmp = TXT.setPwm(1, 4, 0)
            tmp = TXT.incrMotorCmdId(1, 2)
            Do  'Wait to reach the destination
                Application.DoEvents()
                Threading.Thread.Sleep(500)
                Application.DoEvents()
            Loop Until TXT.getCurrentCounterValue(1, 2) >= mCount
            tmp = TXT.setPwm(1, 3, 0)
            tmp = TXT.setPwm(1, 4, 0)
            tmp = TXT.setMotorDistance(1, 2, 0)
        End Sub
    End Class
    ''' <summary>
    ''' Line for line the same as Type001 except FillCurrentParameterSet, which loads the
    ''' PRINTER_TYPE002_* constants, so a change to the print or move logic has to be made in both
    ''' classes to keep them matching.
    ''' </summary>
    Public Class Type002
        ''' <summary>
        ''' Leaves the configuration applied and PWM channels 1 to 5 at 0 before any printing, as
        ''' Type001.InitInOut does.
        ''' </summary>
        Public Shared Sub InitInOut()
            Dim tmp As String
            tmp = TXT.M(1, TXT.C_MOTOR, TXT.C_MOTOR, TXT.C_OUTPUT, TXT.C_OUTPUT)
            tmp = TXT.I(1, TXT.C_VOLTAGE, TXT.C_ANALOG, _
                TXT.C_SWITCH, TXT.C_DIGITAL, TXT.C_SWITCH, TXT.C_DIGITAL, TXT.C_SWITCH, TXT.C_DIGITAL, _
                TXT.C_SWITCH, TXT.C_DIGITAL, TXT.C_SWITCH, TXT.C_DIGITAL, TXT.C_SWITCH, TXT.C_DIGITAL, TXT.C_SWITCH, TXT.C_DIGITAL)
            tmp = TXT.setConfig(1)
            tmp = TXT.updateConfig(1)
            tmp = TXT.setPwm(1, 1, 0)
            tmp = TXT.setPwm(1, 2, 0)
            tmp = TXT.setPwm(1, 3, 0)
            tmp = TXT.setPwm(1, 4, 0)
            tmp = TXT.setPwm(1, 5, 0)
        End Sub
        Public Shared Sub PrintDot(ByVal PrintTime As Integer)
            Dim tmp As String
            tmp = TXT.setPwm(1, 5, 0)
            tmp = TXT.setPwmPulse(1, 5, 512, PrintTime)
        End Sub
        ''' <summary>
        ''' Handles the same commands as Type001.PrintBufferData: 0 to 32767 advance Y and fire,
        ''' -1000 advances X by one, -1 to -499 and -1001 do nothing, anything else is ignored.
        ''' </summary>
        Public Shared Sub PrintBufferData(ByVal BufferPathFilename As String)
            Dim i As Integer
            Dim SubLineNumber, Read_Lines As Integer
            Dim PrintTime As Integer
            Dim ReadData As String
            Dim ReadDataOld As String
            ReadDataOld = 0
            Read_Lines = 0
            SubLineNumber = 0
            'Read the count
            Using rsd = New StreamReader(BufferPathFilename)
                ReadData = rsd.ReadLine
                Do
                    ReadData = rsd.ReadLine
                    ' An empty line ends counting early, and the processing loop also stops there,
                    ' so progress reaches 100 at that line and the lines after it never run.
                    Read_Lines = Read_Lines + 1
                Loop Until Len(ReadData) = Nothing
            End Using
            'Process the Lines
            Using rsd = New StreamReader(BufferPathFilename)
                ReadData = rsd.ReadLine
                Do
                    ReadData = rsd.ReadLine
                    SubLineNumber = SubLineNumber + 1
                    ' A header-only file gives Read_Lines = 1, so the single iteration reports 100
                    ' and prints nothing.
                    APP_RUN_PRINT_PROGRESS = 100 * (SubLineNumber / Read_Lines)
                    If APP_RUN_PRINT_PROGRESS > 100 Then APP_RUN_PRINT_PROGRESS = 100
                    If APP_RUN_PRINT_PROGRESS < 0 Then APP_RUN_PRINT_PROGRESS = 0
                    If APP_RUN_PRINT_PROCESS = "FALSE" Then
                        'Printing canceled
                        Exit Sub
                    End If
                    ' Each line therefore costs at least 500 ms before its command runs.
                    Do
                        Application.DoEvents()
                        Threading.Thread.Sleep(500)
                        Application.DoEvents()
                    Loop Until APP_RUN_PRINT_PROCESS <> "PAUSE"
                    ' Val accepts a leading sign and stops at the first non-numeric character, so
                    ' "-1000 x" still lands in the -1000 branch below.
                    If Len(ReadData) > 0 And Val(ReadData) >= 0 And Val(ReadData) <= 32767 Then
                        ' MoveY forward
                        If Val(ReadData) > 1 Then
                            'Smooth the paper move
                            For i = 1 To 20
                                Application.DoEvents()
                                ' A cancel seen during this pause returns before
                                ' MoveY_StepsForward is called, leaving the paper where it was.
                                Threading.Thread.Sleep(Val(APP_CURRENT_PRINTER_PAUSE_TIME) / 20)
                                If APP_RUN_PRINT_PROCESS = "FALSE" Then
                                    'Printing canceled
                                    Exit Sub
                                End If
                                Application.DoEvents()
                            Next
                        End If
                        If APP_RUN_PRINT_PROCESS = "FALSE" Then
                            'Printing canceled
                            Exit Sub
                        End If
                        MoveY_StepsForward(Val(ReadData))
                        If Val(ReadData) = 1 Then PrintTime = Val(APP_CURRENT_PRINTER_PRINT_TIME)
                        ' The tripled time applies to every step above 1, whatever its size: steps
                        ' 2 and 300 both print for three times the base.
                        If Val(ReadData) > 1 Then PrintTime = Val(APP_CURRENT_PRINTER_PRINT_TIME) * 3
                        If APP_RUN_PRINT_PROCESS = "FALSE" Then
                            'Printing canceled
                            Exit Sub
                        End If
                        PrintDot(PrintTime)
                    ElseIf Val(ReadData) <= -1 And Val(ReadData) >= -499 Then
                        'MoveY backwerds
                    ElseIf Val(ReadData) = -1000 Then
                        'Repeate last line
                        If ReadDataOld <> ReadData Then
                            'Smooth the paper move
                            For i = 1 To 20
                                Application.DoEvents()
                                Threading.Thread.Sleep(Val(APP_CURRENT_PRINTER_PAUSE_TIME) / 20)
                                If APP_RUN_PRINT_PROCESS = "FALSE" Then
                                    'Printing canceled
                                    Exit Sub
                                End If
                                Application.DoEvents()
                            Next
                            If APP_RUN_PRINT_PROCESS = "FALSE" Then
                                'Printing canceled
                                Exit Sub
                            End If
                            ' Blocks for up to 300 half-second polls before the X step below.
                            MoveY_Pos0()
                        End If
                        If APP_RUN_PRINT_PROCESS = "FALSE" Then
                            'Printing canceled
                            Exit Sub
                        End If
                        MoveX_StepsForward(1)
                    ElseIf Val(ReadData) = -1001 Then
                        'Repeate last clumns
                    End If
                    ReadDataOld = ReadData
                Loop Until Len(ReadData) = Nothing
            End Using
        End Sub

        ''' <summary>
        ''' Writes the same fourteen globals as Type001.FillCurrentParameterSet, so whichever of the
        ''' two runs last decides every current value.
        ''' </summary>
        Public Shared Sub FillCurrentParameterSet()
        ' ----- Fill the current ( run actual ) parameter/settings
            APP_CURRENT_PRINTER_PIXEL_WIDTH = PRINTER_TYPE002_PIXEL_WIDTH
            APP_CURRENT_PRINTER_PIXEL_HEIGHT = PRINTER_TYPE002_PIXEL_HEIGHT
            APP_CURRENT_PRINTER_PIXEL_MAX_Y = PRINTER_TYPE002_PIXEL_MAX_Y
            APP_CURRENT_PRINTER_FORM_FEED_LENGHT = PRINTER_TYPE002_FORM_FEED_LENGHT
            APP_CURRENT_PRINTER_LINE_FEED_BUTTON = PRINTER_TYPE002_LINE_FEED_BUTTON
            APP_CURRENT_PRINTER_FORM_FEED_BUTTON = PRINTER_TYPE002_FORM_FEED_BUTTON
            APP_CURRENT_PRINTER_PRINT_TIME = PRINTER_TYPE002_PRINT_TIME
            APP_CURRENT_PRINTER_PAUSE_TIME = PRINTER_TYPE002_PAUSE_TIME

            APP_CURRENT_PRINTER_PIXEL_X_STEPS = PRINTER_TYPE002_PIXEL_X_STEPS
            APP_CURRENT_PRINTER_PIXEL_Y_STEPS = PRINTER_TYPE002_PIXEL_Y_STEPS
            APP_CURRENT_PRINTER_DRIVE_SPEED_X = PRINTER_TYPE002_DRIVE_SPEED_X
            APP_CURRENT_PRINTER_DRIVE_SPEED_Y = PRINTER_TYPE002_DRIVE_SPEED_Y

            APP_CURRENT_PRINTER_REMOTE_USER_NAME = PRINTER_TYPE002_REMOTE_USER_NAME
            APP_CURRENT_PRINTER_REMOTE_USER_PASSWORD = PRINTER_TYPE002_REMOTE_USER_PASSWORD
        End Sub
        Public Shared Sub MoveY_Pos0()
            Dim tmp As String
            Dim h As Integer
            tmp = TXT.setPwm(1, 3, 0)
            tmp = TXT.setPwm(1, 4, 512)
            For h = 1 To 300 'Wait to reach the Pos 0
                Application.DoEvents()
                Threading.Thread.Sleep(500)
                Application.DoEvents()
                ' Ends the loop after the current poll once input 1 reads below 500, the same
                ' threshold Type001 uses.
                If 500 > TXT.getCurrentInput(1, 1) Then h = 300
            Next
            tmp = TXT.setPwm(1, 3, 0)
            tmp = TXT.setPwm(1, 4, 0)
        End Sub
        ''' <summary>
        ''' Blocks the caller, with DoEvents every 500 ms, until counter 1 reaches the target; for
        ''' the single step a -1000 line requests, mCount equals PIXEL_X_STEPS.
        ''' </summary>
        Public Shared Sub MoveX_StepsForward(ByVal XPosCount As Integer)
            Dim mCount As Integer
            Dim tmp As String
            mCount = XPosCount * APP_CURRENT_PRINTER_PIXEL_X_STEPS
            tmp = TXT.setMotorDistance(1, 1, mCount)
            tmp = TXT.setPwm(1, 1, 0)
            tmp = TXT.setPwm(1, 2, 512)
            tmp = TXT.incrMotorCmdId(1, 1)
            Do  'Wait to reach the destination
                Application.DoEvents()
                Threading.Thread.Sleep(500)
                Application.DoEvents()
            Loop Until TXT.getCurrentCounterValue(1, 1) >= mCount
            tmp = TXT.setPwm(1, 1, 0)
            tmp = TXT.setPwm(1, 2, 0)
            tmp = TXT.setMotorDistance(1, 1, 0)
        End Sub
        Public Shared Sub MoveY_StepsForward(ByVal YPosCount As Integer)
            Dim mCount As Integer
            Dim tmp As String
            mCount = YPosCount * APP_CURRENT_PRINTER_PIXEL_Y_STEPS
            tmp = TXT.setMotorDistance(1, 2, mCount)
            tmp = TXT.setPwm(1, 3, 512)
            tmp = TXT.setPwm(1, 4, 0)
            tmp = TXT.incrMotorCmdId(1, 2)
            Do  'Wait to reach the destination
                Application.DoEvents()
                Threading.Thread.Sleep(500)
                Application.DoEvents()
            Loop Until TXT.getCurrentCounterValue(1, 2) >= mCount
            tmp = TXT.setPwm(1, 3, 0)
            tmp = TXT.setPwm(1, 4, 0)
            ' Clearing the distance to 0 after stopping mirrors MoveX_StepsForward, which does the
            ' same for counter 1.
            tmp = TXT.setMotorDistance(1, 2, 0)
        End Sub
    End Class
End Class
