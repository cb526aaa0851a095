' Drives a remote controller over SSH and SFTP through Shared methods that share arrays of
' connection slots. ConnectTXT logs into a numbered slot, reads the host name, starts a Python
' interpreter, imports ftrobopy and creates the object txt. Each method of the nested TXT class
' then writes Python statements to that interpreter, waits for its >>> prompt, and either returns
' a status text or cuts values out of the reply by fixed character offsets into Shared result
' classes. CloseTXT ends the online mode and closes the slot, while the file helpers open their
' own short-lived shell or SFTP connection and close it before returning. Most methods report
' their outcome as text ending in OK or error, and exceptions not caught by a method's own handler
' reach the caller.
Imports System.IO
Imports System.IO.FileInfo
Imports Tamir.SharpSsh


''' <summary>
''' All members are Shared, so every caller in the process uses the same connection arrays and
''' result fields. A session opened in a slot by ConnectTXT stays usable by any later call that
''' passes the same ComputerNo until CloseTXT closes it.
''' </summary>
Public Class ftRoboRemote

    ''' <summary>
    ''' Every ComputerNo check accepts 1 to MaxConnect, and MaxConnect + 1 is the extra slot used by
    ''' the one-shot shell methods.
    ''' </summary>
    Public Const MaxConnect As Short = 10
    ''' <summary>
    ''' Holds one shell per slot, indexed 0 to MaxConnect + 1. Slots 1 to MaxConnect hold the
    ''' sessions opened by ConnectTXT or ShutdownTXT and driven by the TXT methods. Slot MaxConnect
    ''' + 1 (11) is used only by getFileNames, deleteFile and discoverFile, so their short-lived
    ''' shells never replace a numbered session. No method here uses slot 0, because every
    ''' ComputerNo check rejects values below 1.
    ''' </summary>
    Private Shared ssh(MaxConnect + 1) As SshShell
    ''' <summary>
    ''' Indexed by ComputerNo like the shell slots. Each transfer creates, connects and closes its
    ''' own Sftp object here, so a slot keeps only the last, closed connection.
    ''' </summary>
    Private Shared sftp(MaxConnect + 1) As Sftp
    ''' <summary>
    ''' ConnectTXT fills an entry with the name parsed from the remote reply, and CloseTXT resets it
    ''' to "not defined". Entries for slots that were never connected stay Nothing.
    ''' </summary>
    Public Shared RemoteHostname(MaxConnect) As String
    ''' <summary>
    ''' Output of getFileNames. Entry 0 holds the number of names found, as text, and the names go
    ''' in entries 1 upward. Entries above that count keep values from earlier calls, so readers
    ''' should stop at the count. A listing with more than 500 names raises an index error, which
    ''' getFileNames turns into its error result.
    ''' </summary>
    Public Shared getFileNamesResult(500) As String

#Region "Users of TXT-controller"

    ''' <summary>
    ''' Example: the path it's/a becomes 'it'\''s/a'. The single quote ends the quoted part, the
    ''' backslash-escaped quote adds a literal quote, and a new quoted part continues. Every shell
    ''' command in this class that is built from a caller's path goes through this function.
    ''' </summary>
    Private Shared Function QuoteShellArgument(ByVal value As String) As String
        'Quotes a value so that the remote shell treats it as one literal argument
        Return "'" & Strings.Replace(value, "'", "'\''") & "'"
    End Function

    ''' <summary>
    ''' Runs one listing on a fresh login and leaves the names in getFileNamesResult; the returned
    ''' text only says whether the sequence finished. Any error raised on the way, from the login to
    ''' the parsing, jumps to getFileNamesError, which closes the shell and returns the error text.
    ''' </summary>
    Public Shared Function getFileNames(ByVal ComputerIP As String, _
                        ByVal FolderPath As String, _
                        Optional ByVal ComputerUser As String = "ROBOPro", _
                        Optional ByVal ComputerUserPW As String = "ROBOPro") As String
        'This method starts the ssh shell and log into TXT remote with user and pw
        'example of react on reply from Expect
        'List the folder content and close connection afterwards
        On Error GoTo getFileNamesError
        Dim returnString As String = "getFileNames error"
        ' Slot MaxConnect + 1 is shared with deleteFile and discoverFile and lies outside the
        ' range 1 to MaxConnect that the session methods accept.
        Dim Index As Object = MaxConnect + 1
        Dim read As Object
        Dim dummy As Object

        Dim posStart As Integer
        Dim posStop As Integer
        ' fileCounter keeps the end position of the last name taken. A search result that is not
        ' past it ends the loop.
        Dim fileCounter As Integer
        Dim Count As Integer


        Count = 1
        ' A listing that finds no name reports 0, not the count of the previous call.
        getFileNamesResult(0) = 0
        posStart = 1
        posStop = 1
        Dim breakflag As Boolean
        breakflag = False

        ' The new shell replaces whatever was left in the one-shot slot. Connect opens the
        ' connection with the given user and password.
        ssh(Index) = New SshShell(ComputerIP, ComputerUser, ComputerUserPW)
        ssh(Index).Connect()

        System.Threading.Thread.Sleep(1000)

        ' Expect blocks until the banner text arrives, so the command below is sent only once the
        ' login shell is ready. The text read here is not used.
        dummy = ssh(Index).Expect("Welcome to FT-txt")
        ssh(Index).RedirectToConsole()

        'Send command to read response
        ssh(Index).WriteLine("ls " & QuoteShellArgument(FolderPath) & " -1")

        System.Threading.Thread.Sleep(100)
        ' The root prompt ends in # and the prompt of other users in $, so this wait matches the
        ' prompt that follows the listing. Everything received up to that prompt, including the
        ' listing, is kept in read.
        If LCase(ComputerUser) = "root" Then
            read = ssh(Index).Expect("#")
        Else
            read = ssh(Index).Expect("$")
        End If

        ' Names are cut out from between colour escape sequences in the listing. Each name follows
        ' ESC[0;0m and ends at the next [0m, and the loop repeats until a search fails to move
        ' past the last name.
        Do
            ' ESC[0;0m is 6 characters long, so adding 6 to its position gives the first character
            ' of the name. When no further sequence is found, InStr returns 0 and posStart falls
            ' back to 6, so the next search finds an earlier marker or none at all.
            posStart = 6 + InStr(posStart, read, Chr(27) & "[0;0m")
            posStop = InStr(posStart, read, "[0m")
            ' Example: with ESC at 10 and the name a.txt at 16 to 20, the closing ESC sits at 21
            ' and [0m at 22. posStart is then 16, posStop is 22, and the length 22 - 1 - 16 = 5
            ' yields a.txt. A posStop of 0, or one not beyond the previous name's end, sets
            ' breakflag instead.
            If fileCounter < posStop Then
                fileCounter = posStop
                getFileNamesResult(Count) = Mid(read, posStart, posStop - 1 - posStart)
                ' The count is written back after each name, so entry 0 equals the number of names
                ' stored so far even if a later step fails.
                getFileNamesResult(0) = Count
                Count = Count + 1
            Else
                breakflag = True
            End If
        Loop Until breakflag

        ssh(Index).Close()
        Return "getFileNames OK"

getFileNamesError:
        ' The shell is closed here too; an error while closing it is ignored.
        On Error GoTo -1
        ' On Error GoTo -1 clears the error being handled so that the new Resume Next can take
        ' effect inside this handler.
        On Error Resume Next
        ssh(Index).Close()
        ' No path changes returnString, so it still holds its initial error text here.
        Return returnString

    End Function

    ''' <summary>
    ''' Logs in on the one-shot slot, sends rm for the quoted path and waits for the prompt. The
    ''' reply is read but never inspected, so "deleteFile OK" means the command was sent and the
    ''' prompt came back, whether or not rm removed anything. Only an exception leads to the error
    ''' result.
    ''' </summary>
    Public Shared Function deleteFile(ByVal ComputerIP As String, _
                        ByVal PathFilename As String, _
                        Optional ByVal ComputerUser As String = "ROBOPro", _
                        Optional ByVal ComputerUserPW As String = "ROBOPro") As String

        'This method starts the ssh shell and log into TXT remote with user and pw
        'Send command to delete the file
        On Error GoTo deleteFileError
        Dim returnString As String = "deleteFile error"
        Dim Index As Object = MaxConnect + 1
        Dim read As Object

        ssh(Index) = New SshShell(ComputerIP, ComputerUser, ComputerUserPW)
        ssh(Index).Connect()

        System.Threading.Thread.Sleep(1000)

        read = ssh(Index).Expect("Welcome to FT-txt")
        ssh(Index).RedirectToConsole()

        'Send command to read response
        ssh(Index).WriteLine("rm " & QuoteShellArgument(PathFilename))

        System.Threading.Thread.Sleep(100)

        ' Waiting for the prompt keeps the shell open until rm has returned, so Close comes only
        ' after the command has finished.
        If LCase(ComputerUser) = "root" Then
            read = ssh(Index).Expect("#")
        Else
            read = ssh(Index).Expect("$")
        End If

        ssh(Index).Close()

        Return "deleteFile OK"

deleteFileError:
        ' The shell is closed here too; an error while closing it is ignored.
        On Error GoTo -1
        On Error Resume Next
        ssh(Index).Close()
        Return returnString

    End Function


    ''' <summary>
    ''' Decides existence by listing the exact path and searching the reply for the shell's error
    ''' text. Any other reply, including a different error message, counts as present. If an
    ''' exception occurs, the handler closes the shell and returns result, which is still False
    ''' unless the exception came after it was set.
    ''' </summary>
    Public Shared Function discoverFile(ByVal ComputerIP As String, _
                        ByVal PathFilename As String, _
                        Optional ByVal ComputerUser As String = "ROBOPro", _
                        Optional ByVal ComputerUserPW As String = "ROBOPro") As Boolean

        'This method starts the ssh shell and log into TXT remote with user and pw
        'Send command to detect whether file exists
        On Error GoTo discoverFileError
        Dim Index As Object = MaxConnect + 1
        Dim result As Boolean
        ssh(Index) = New SshShell(ComputerIP, ComputerUser, ComputerUserPW)
        ssh(Index).Connect()

        System.Threading.Thread.Sleep(1000)
        Dim read As Object

        read = ssh(Index).Expect("Welcome to FT-txt")
        ssh(Index).RedirectToConsole()

        'Send command to read response
        ssh(Index).WriteLine("ls " & QuoteShellArgument(PathFilename))

        System.Threading.Thread.Sleep(100)
        If LCase(ComputerUser) = "root" Then
            read = ssh(Index).Expect("#")
        Else
            read = ssh(Index).Expect("$")
        End If

        ' InStr returns the match position, and any nonzero position converts to True, so a match
        ' anywhere in the reply means the file is missing.
        If InStr(read, "No such file or directory") Then
            result = False
        Else
            result = True
        End If


        ssh(Index).Close()

        Return result

discoverFileError:
        ' The shell is closed here too; an error while closing it is ignored.
        On Error GoTo -1
        On Error Resume Next
        ssh(Index).Close()
        Return result

    End Function

    Public Shared Function checkPicture(ByVal checkPath As String) As String
        'This method checks whether file has a minimum size and thus is a valid picture
        'Method works also similar for audio files!

        Dim returnString As String = "checkPicture error"
        Dim info As New FileInfo(checkPath)
        ' Decides by size alone: a file longer than 100 bytes passes, and one of 100 bytes or less
        ' fails. No header or format is read. A missing file makes FileInfo.Length throw
        ' FileNotFoundException, which this method does not catch.
        If info.Length > 100 Then returnString = "checkPicture OK"
        Return returnString
    End Function

    ''' <summary>
    ''' Downloads the fixed remote image to targetPath over a new SFTP connection stored in the
    ''' caller's slot. Only an out-of-range ComputerNo yields the error text. An exception from
    ''' Connect escapes without Close, and one from Get closes the connection in Finally and then
    ''' still reaches the caller.
    ''' </summary>
    Public Shared Function transferPicture( _
                        ByVal ComputerNo As Short, _
                        ByVal ComputerIP As String, _
                        ByVal targetPath As String, _
                        Optional ByVal ComputerUser As String = "ROBOPro", _
                        Optional ByVal ComputerUserPW As String = "ROBOPro") As String

        'This method transfer the recent picture from the remote RoboTXT
        Dim returnString As String = "transferPicture error"
        'Check ComputerNo for limits
        If ComputerNo < 1 Or ComputerNo > MaxConnect Then Return returnString

        ' The pauses around Connect are fixed 100 ms delays and do not wait for any reply.
        sftp(ComputerNo) = New Sftp(ComputerIP, ComputerUser, ComputerUserPW)

        System.Threading.Thread.Sleep(100)
        sftp(ComputerNo).Connect()
        System.Threading.Thread.Sleep(100)
        ' This is the fixed path that getCameraFrame reports, so a frame must be grabbed before
        ' this transfer.
        ' The connection is closed also when the transfer throws.
        Try
            sftp(ComputerNo).Get("/opt/knobloch/ftrobopy/PICTURES/txtimg.jpg", targetPath)
            System.Threading.Thread.Sleep(100)
        Finally
            sftp(ComputerNo).Close()
        End Try

        Return "transferPicture OK"

    End Function

    ''' <summary>
    ''' Direction 1 downloads the remote sourcePath to the local targetPath, and 2 uploads the local
    ''' sourcePath to the remote targetPath. Any other value connects, transfers nothing, closes and
    ''' still returns "transferFile OK". Unlike transferPicture, errors from Connect or from the
    ''' transfer are caught here and turned into the error text after the connection is closed.
    ''' </summary>
    Public Shared Function transferFile( _
                        ByVal ComputerNo As Short, _
                        ByVal ComputerIP As String, _
                        ByVal sourcePath As String, _
                        ByVal targetPath As String, _
                        Optional ByVal ComputerUser As String = "ROBOPro", _
                        Optional ByVal ComputerUserPW As String = "ROBOPro", _
                        Optional ByVal Direction As Integer = 1) As String
        'This method transfers a file from or to the remote RoboTXT
        Dim returnString As String = "transferFile error"
        ' The handler is set before the range check, but that check returns without raising, so an
        ' invalid ComputerNo never reaches transferFileError.
        On Error GoTo transferFileError
        'Check ComputerNo for limits
        If ComputerNo < 1 Or ComputerNo > MaxConnect Then Return returnString

        sftp(ComputerNo) = New Sftp(ComputerIP, ComputerUser, ComputerUserPW)
        System.Threading.Thread.Sleep(100)
        sftp(ComputerNo).Connect()
        System.Threading.Thread.Sleep(100)
        ' The two checks are independent, and Direction holds only one value, so at most one of
        ' them runs.
        If Direction = 1 Then sftp(ComputerNo).Get(sourcePath, targetPath)
        If Direction = 2 Then sftp(ComputerNo).Put(sourcePath, targetPath)
        System.Threading.Thread.Sleep(100)

        sftp(ComputerNo).Close()

        Return "transferFile OK"

transferFileError:
        ' The connection is closed here too; an error while closing it is ignored.
        On Error GoTo -1
        On Error Resume Next
        sftp(ComputerNo).Close()
        Return "transferFile error"

    End Function

#End Region

#Region "TXT"

    ''' <summary>
    ''' Opens the long-lived session for one slot and turns it into a Python prompt holding the
    ''' ftrobopy object txt, which CloseTXT and every method of the nested TXT class address. All of
    ''' them require this method to have returned OK for the same ComputerNo. There is no error
    ''' handler, so a failed login or a missing prompt reaches the caller as an exception. The new
    ''' shell replaces any shell already stored in the slot.
    ''' </summary>
    Public Shared Function ConnectTXT(ByVal ComputerNo As Short, _
                        ByVal ComputerIP As String, _
                        Optional ByVal ComputerUser As String = "ROBOPro", _
                        Optional ByVal ComputerUserPW As String = "ROBOPro") As String
        'This method starts the ssh shell and log into TXT remote with user and pw
        'Read remote hostname and start an online session
        Dim returnString As String = "ConnectTXT error"
        'Check ComputerNo for limits
        If ComputerNo < 1 Or ComputerNo > MaxConnect Then Return returnString

        ssh(ComputerNo) = New SshShell(ComputerIP, ComputerUser, ComputerUserPW)
        ssh(ComputerNo).Connect()

        System.Threading.Thread.Sleep(1000)

        Dim read As String
        read = ssh(ComputerNo).Expect("Welcome to FT-txt")
        ssh(ComputerNo).RedirectToConsole()

        'Send command to read response
        ssh(ComputerNo).WriteLine("hostname")
        System.Threading.Thread.Sleep(200)

        If LCase(ComputerUser) = "root" Then
            read = ssh(ComputerNo).Expect("#")
        Else
            read = ssh(ComputerNo).Expect("$")
        End If

        'Hostname is readed
        'Just idea how to extract the hostname from the TXT reply
        'This method has not been used in the experiments for my PhD.

        Dim Code1, Code2 As Short
        ' The name is cut by fixed offsets. It starts 10 characters after the echoed word hostname
        ' (its 8 letters and two more) and ends two characters before the first prompt sign.
        ' Example: hostname at 1 and $ at 16 give start 11 and length 16 - 1 - 12 = 3, that is,
        ' the characters 11 to 13.
        Code1 = InStr(read, "hostname")
        If LCase(ComputerUser) = "root" Then
            Code2 = InStr(read, "#")
        Else
            Code2 = InStr(read, "$")
        End If

        RemoteHostname(ComputerNo) = Mid(read, Code1 + 10, (Code2 - Code1) - 12)

        ' Now start python shell to initiate an online session
        If LCase(ComputerUser) = "root" Then
            ' For root, the shell first moves to the parent directory and starts the interpreter
            ' by a path relative to it; other users start bin/python relative to their login
            ' directory. Both branches end by waiting for the >>> prompt, and after that every
            ' line written is a Python statement.
            ssh(ComputerNo).WriteLine("cd ..")
            System.Threading.Thread.Sleep(200)
            read = ssh(ComputerNo).Expect("#")
            ssh(ComputerNo).WriteLine("opt/knobloch/bin/python")
            System.Threading.Thread.Sleep(200)
            read = ssh(ComputerNo).Expect(">>>")
        Else
            ssh(ComputerNo).WriteLine("bin/python")
            System.Threading.Thread.Sleep(200)
            read = ssh(ComputerNo).Expect(">>>")
        End If
        ' Imports the library into the interpreter. Its object is created next and stays in the
        ' Python variable txt for the life of the session.
        ssh(ComputerNo).WriteLine("import ftrobopy")
        System.Threading.Thread.Sleep(200)
        read = ssh(ComputerNo).Expect(">>>")

        ' The controller's own address is passed together with the fixed second argument, and
        ' startOnline is sent right after it. A single one-second pause covers both statements
        ' before the prompt is awaited.
        ssh(ComputerNo).WriteLine("txt = ftrobopy.ftTXT('" & ComputerIP & "', 65000)")
        ssh(ComputerNo).WriteLine("txt.startOnline()")
        System.Threading.Thread.Sleep(1000)

        read = ssh(ComputerNo).Expect(">>>")

        Return "ConnectTXT OK"

    End Function

    ''' <summary>
    ''' Logs in as root into the caller's slot and starts the power-off script. It neither waits for
    ''' a prompt nor closes the shell. The shell object stays in the slot and replaces any session
    ''' reference stored there.
    ''' </summary>
    Public Shared Function ShutdownTXT(ByVal ComputerNo As Short, _
                            ByVal ComputerIP As String, _
                            ByVal ComputerRootPW As String) As String
        'This method starts the ssh shell and log into TXT remote as root
        'Send the command to power off the TXT
        Dim returnString As String = "ShutdownTXT error"
        'Check ComputerNo for limits
        If ComputerNo < 1 Or ComputerNo > MaxConnect Then Return returnString

        ssh(ComputerNo) = New SshShell(ComputerIP, "root", ComputerRootPW)
        ssh(ComputerNo).Connect()

        System.Threading.Thread.Sleep(1000)

        Dim read As String
        read = ssh(ComputerNo).Expect("Welcome to FT-txt")
        ssh(ComputerNo).RedirectToConsole()

        'Send command to read response
        ssh(ComputerNo).WriteLine("/usr/share/txt-utils/power-off")
        System.Threading.Thread.Sleep(200)

        Return "ShutdownTXT OK"

    End Function

    ''' <summary>
    ''' Requires the slot to hold the session from ConnectTXT. An empty slot makes the first
    ''' WriteLine raise NullReferenceException, which is not caught. After Close, the hostname entry
    ''' is reset, but the closed shell object remains in the array.
    ''' </summary>
    Public Shared Function CloseTXT(ByVal ComputerNo As Short) As String
        'This method stop the online session and close the ssh shell
        'We have to stop online mode otherwise we can not close the python shell
        Dim returnString As String = "CloseTXT error"
        'Check ComputerNo for limits
        If ComputerNo < 1 Or ComputerNo > MaxConnect Then Return returnString

        ssh(ComputerNo).WriteLine("txt.stopOnline()")
        System.Threading.Thread.Sleep(100)
        Dim read = ssh(ComputerNo).Expect(">>>")

        ssh(ComputerNo).Close()

        RemoteHostname(ComputerNo) = "not defined"
        Return "CloseTXT OK"
    End Function

    ''' <summary>
    ''' Each method here sends one or more Python statements to the interpreter that ConnectTXT
    ''' opened in slot ComputerNo, addressing the object txt. None of them opens a connection, so
    ''' ConnectTXT must come first. An out-of-range ComputerNo returns the method's error text
    ''' before anything is sent, while a slot in range that was never connected raises when the
    ''' shell is used.
    ''' </summary>
    Public Class TXT
        ''' <summary>
        ''' Several names share a value: C_OUTPUT, C_VOLTAGE and C_ANALOG are 0, and C_MOTOR,
        ''' C_SWITCH, C_RESISTOR and C_DIGITAL are 1. A value alone therefore does not show which of
        ''' these names produced it.
        ''' </summary>
        Public Const C_OUTPUT As Short = 0
        Public Const C_MOTOR As Short = 1
        Public Const C_VOLTAGE As Short = 0
        Public Const C_SWITCH As Short = 1
        Public Const C_RESISTOR As Short = 1
        Public Const C_ULTRASONIC As Short = 3
        Public Const C_ANALOG As Short = 0
        Public Const C_DIGITAL As Short = 1


        ''' <summary>
        ''' Sends one statement, pauses 100 ms and waits for the prompt. The reply is not checked,
        ''' so OK means only that the prompt came back; most of the command methods below follow the
        ''' same pattern.
        ''' </summary>
        Public Shared Function startCameraOnline(ByVal ComputerNo As Short) As String
            'Starts online capturing
            Dim returnString As String = "startCameraOnline error"
            'Check ComputerNo for limits
            If ComputerNo < 1 Or ComputerNo > MaxConnect Then Return returnString

            ssh(ComputerNo).WriteLine("txt.startCameraOnline()")
            System.Threading.Thread.Sleep(100)
            Dim read = ssh(ComputerNo).Expect(">>>")
            Return "startCameraOnline OK"
        End Function

        ''' <summary>
        ''' Tries up to five times. Each attempt pauses a second, asks the library for a frame,
        ''' pauses another second and reads up to the prompt. A reply shorter than 100 characters
        ''' counts as success. Five long replies leave the error text in place after about ten
        ''' seconds.
        ''' </summary>
        Public Shared Function getCameraFrame(ByVal ComputerNo As Short) As String
            'Grabs picture from capturing stream and stores it on txt
            Dim returnString As String = "getCameraFrame error"
            Dim read As Object
            Dim ErrorCount As Integer

            'Check ComputerNo for limits
            If ComputerNo < 1 Or ComputerNo > MaxConnect Then Return returnString

            For ErrorCount = 1 To 5
                System.Threading.Thread.Sleep(1000)
                ssh(ComputerNo).WriteLine("pic = txt.getCameraFrame()")
                System.Threading.Thread.Sleep(1000)
                read = ssh(ComputerNo).Expect(">>>")
                If Len(read) < 100 Then
                    ' Setting ErrorCount to 5 makes Next raise it to 6 and end the loop after this
                    ' successful attempt.
                    ErrorCount = 5
                    returnString = "getCameraFrame OK, picture is on RoboTXT /opt/knobloch/ftrobopy/PICTURES/txtimg.jpg"
                Else

                End If
            Next ErrorCount

            Return returnString

        End Function

        Public Shared Function stopCameraOnline(ByVal ComputerNo As Short) As String
            'Stops online capturing
            Dim returnString As String = "stopCameraOnline error"
            'Check ComputerNo for limits
            If ComputerNo < 1 Or ComputerNo > MaxConnect Then Return returnString

            ssh(ComputerNo).WriteLine("txt.stopCameraOnline()")
            System.Threading.Thread.Sleep(1000)
            Dim read = ssh(ComputerNo).Expect(">>>")
            Return "stopCameraOnline OK"
        End Function

        ''' <summary>
        ''' Shared storage filled by getCurrentIr. raw holds the 26 numbers of the last reply in
        ''' order, and processed holds the 16 values derived from them. Because the fields are
        ''' Shared, each call overwrites the values for all readers.
        ''' </summary>
        Public Class getCurrentIrResult
            ''' <summary>
            ''' Fields 1 to 5 are compared with the later blocks 6 to 10, 11 to 15, 16 to 20 and 21
            ''' to 25; field26 is stored but not used in that comparison.
            ''' </summary>
            Public Class raw
                Public Shared field01 As Short
                Public Shared field02 As Short
                Public Shared field03 As Short
                Public Shared field04 As Short
                Public Shared field05 As Short
                Public Shared field06 As Short
                Public Shared field07 As Short
                Public Shared field08 As Short
                Public Shared field09 As Short
                Public Shared field10 As Short
                Public Shared field11 As Short
                Public Shared field12 As Short
                Public Shared field13 As Short
                Public Shared field14 As Short
                Public Shared field15 As Short
                Public Shared field16 As Short
                Public Shared field17 As Short
                Public Shared field18 As Short
                Public Shared field19 As Short
                Public Shared field20 As Short
                Public Shared field21 As Short
                Public Shared field22 As Short
                Public Shared field23 As Short
                Public Shared field24 As Short
                Public Shared field25 As Short
                Public Shared field26 As Short
            End Class

            ''' <summary>
            ''' Each value is reset to 0 on every call and set only when the first block agrees with
            ''' the block that field05 selects.
            ''' </summary>
            Public Class processed
                Public Shared Pdl_00_LH As Short
                Public Shared Pdl_00_LV As Short
                Public Shared Pdl_00_RH As Short
                Public Shared Pdl_00_RV As Short
                Public Shared Pdl_10_LH As Short
                Public Shared Pdl_10_LV As Short
                Public Shared Pdl_10_RH As Short
                Public Shared Pdl_10_RV As Short
                Public Shared Pdl_01_LH As Short
                Public Shared Pdl_01_LV As Short
                Public Shared Pdl_01_RH As Short
                Public Shared Pdl_01_RV As Short
                Public Shared Pdl_11_LH As Short
                Public Shared Pdl_11_LV As Short
                Public Shared Pdl_11_RH As Short
                Public Shared Pdl_11_RV As Short
            End Class
        End Class

        ''' <summary>
        ''' Parses the reply to txt.getCurrentIr() into raw.field01 to field26 and then derives
        ''' processed from them. A missing comma makes InStr return 0 and gives Mid a negative
        ''' length, which raises; no handler is set in this method.
        ''' </summary>
        Public Shared Function getCurrentIr(ByVal ComputerNo As Short) As String
            Dim returnString As String = "getCurrentIr error"
            'Check ComputerNo for limits
            If ComputerNo < 1 Or ComputerNo > MaxConnect Then Return returnString
            ssh(ComputerNo).WriteLine("txt.getCurrentIr()")
            System.Threading.Thread.Sleep(100)
            Dim read = ssh(ComputerNo).Expect(">>>")
            '"txt.getCurrentIr()", ("0000000000000000")

            Dim Code1, Code2 As Short
            ' The first value starts after the 18-character echoed call with 3 characters skipped,
            ' and runs up to the first comma. Val reads only the leading number, so trailing
            ' brackets or spaces are dropped and text without a number gives 0. The result is
            ' converted to Short.
            Code1 = InStr(read, "txt.getCurrentIr()")
            Code2 = InStr(read, ",")
            getCurrentIrResult.raw.field01 = Val(Mid(read, Code1 + 18 + 3, (Code2 - Code1) - 18 - 3))
            ' A search that starts at Code2, which is a comma, finds that same comma, so Code1
            ' becomes the previous value's closing comma. The value starts 2 characters later,
            ' after the comma and a space, and ends just before the next comma.
            Code1 = InStr(Code2, read, ",")
            Code2 = InStr(Code1 + 1, read, ",")
            getCurrentIrResult.raw.field02 = Val(Mid(read, Code1 + 2, (Code2 - Code1) - 2))
            Code1 = InStr(Code2, read, ",")
            Code2 = InStr(Code1 + 1, read, ",")
            getCurrentIrResult.raw.field03 = Val(Mid(read, Code1 + 2, (Code2 - Code1) - 2))
            Code1 = InStr(Code2, read, ",")
            Code2 = InStr(Code1 + 1, read, ",")
            getCurrentIrResult.raw.field04 = Val(Mid(read, Code1 + 2, (Code2 - Code1) - 2))
            Code1 = InStr(Code2, read, ",")
            Code2 = InStr(Code1 + 1, read, ",")
            getCurrentIrResult.raw.field05 = Val(Mid(read, Code1 + 2, (Code2 - Code1) - 2))
            Code1 = InStr(Code2, read, ",")
            Code2 = InStr(Code1 + 1, read, ",")
            getCurrentIrResult.raw.field06 = Val(Mid(read, Code1 + 2, (Code2 - Code1) - 2))
            Code1 = InStr(Code2, read, ",")
            Code2 = InStr(Code1 + 1, read, ",")
            getCurrentIrResult.raw.field07 = Val(Mid(read, Code1 + 2, (Code2 - Code1) - 2))
            Code1 = InStr(Code2, read, ",")
            Code2 = InStr(Code1 + 1, read, ",")
            getCurrentIrResult.raw.field08 = Val(Mid(read, Code1 + 2, (Code2 - Code1) - 2))
            Code1 = InStr(Code2, read, ",")
            Code2 = InStr(Code1 + 1, read, ",")
            getCurrentIrResult.raw.field09 = Val(Mid(read, Code1 + 2, (Code2 - Code1) - 2))
            Code1 = InStr(Code2, read, ",")
            Code2 = InStr(Code1 + 1, read, ",")
            getCurrentIrResult.raw.field10 = Val(Mid(read, Code1 + 2, (Code2 - Code1) - 2))
            Code1 = InStr(Code2, read, ",")
            Code2 = InStr(Code1 + 1, read, ",")
            getCurrentIrResult.raw.field11 = Val(Mid(read, Code1 + 2, (Code2 - Code1) - 2))
            Code1 = InStr(Code2, read, ",")
            Code2 = InStr(Code1 + 1, read, ",")
            getCurrentIrResult.raw.field12 = Val(Mid(read, Code1 + 2, (Code2 - Code1) - 2))
            Code1 = InStr(Code2, read, ",")
            Code2 = InStr(Code1 + 1, read, ",")
            getCurrentIrResult.raw.field13 = Val(Mid(read, Code1 + 2, (Code2 - Code1) - 2))
            Code1 = InStr(Code2, read, ",")
            Code2 = InStr(Code1 + 1, read, ",")
            getCurrentIrResult.raw.field14 = Val(Mid(read, Code1 + 2, (Code2 - Code1) - 2))
            Code1 = InStr(Code2, read, ",")
            Code2 = InStr(Code1 + 1, read, ",")
            getCurrentIrResult.raw.field15 = Val(Mid(read, Code1 + 2, (Code2 - Code1) - 2))
            Code1 = InStr(Code2, read, ",")
            Code2 = InStr(Code1 + 1, read, ",")
            getCurrentIrResult.raw.field16 = Val(Mid(read, Code1 + 2, (Code2 - Code1) - 2))
            Code1 = InStr(Code2, read, ",")
            Code2 = InStr(Code1 + 1, read, ",")
            getCurrentIrResult.raw.field17 = Val(Mid(read, Code1 + 2, (Code2 - Code1) - 2))
            Code1 = InStr(Code2, read, ",")
            Code2 = InStr(Code1 + 1, read, ",")
            getCurrentIrResult.raw.field18 = Val(Mid(read, Code1 + 2, (Code2 - Code1) - 2))
            Code1 = InStr(Code2, read, ",")
            Code2 = InStr(Code1 + 1, read, ",")
            getCurrentIrResult.raw.field19 = Val(Mid(read, Code1 + 2, (Code2 - Code1) - 2))
            Code1 = InStr(Code2, read, ",")
            Code2 = InStr(Code1 + 1, read, ",")
            getCurrentIrResult.raw.field20 = Val(Mid(read, Code1 + 2, (Code2 - Code1) - 2))
            Code1 = InStr(Code2, read, ",")
            Code2 = InStr(Code1 + 1, read, ",")
            getCurrentIrResult.raw.field21 = Val(Mid(read, Code1 + 2, (Code2 - Code1) - 2))
            Code1 = InStr(Code2, read, ",")
            Code2 = InStr(Code1 + 1, read, ",")
            getCurrentIrResult.raw.field22 = Val(Mid(read, Code1 + 2, (Code2 - Code1) - 2))
            Code1 = InStr(Code2, read, ",")
            Code2 = InStr(Code1 + 1, read, ",")
            getCurrentIrResult.raw.field23 = Val(Mid(read, Code1 + 2, (Code2 - Code1) - 2))
            Code1 = InStr(Code2, read, ",")
            Code2 = InStr(Code1 + 1, read, ",")
            getCurrentIrResult.raw.field24 = Val(Mid(read, Code1 + 2, (Code2 - Code1) - 2))
            Code1 = InStr(Code2, read, ",")
            Code2 = InStr(Code1 + 1, read, ",")
            getCurrentIrResult.raw.field25 = Val(Mid(read, Code1 + 2, (Code2 - Code1) - 2))
            Code1 = InStr(Code2, read, ",")
            ' The last value ends at the prompt instead of at a comma. The length Code2 - Code1 -
            ' 5 leaves out the 3 characters before the prompt.
            Code2 = InStr(Code1 + 1, read, ">>>")
            getCurrentIrResult.raw.field26 = Val(Mid(read, Code1 + 2, (Code2 - Code1) - 5))

            ' Clearing first means that any Pdl value whose block does not match reads 0 rather
            ' than the value from the previous call.
            getCurrentIrResult.processed.Pdl_00_LH = 0
            getCurrentIrResult.processed.Pdl_00_LV = 0
            getCurrentIrResult.processed.Pdl_00_RH = 0
            getCurrentIrResult.processed.Pdl_00_RV = 0
            getCurrentIrResult.processed.Pdl_10_LH = 0
            getCurrentIrResult.processed.Pdl_10_LV = 0
            getCurrentIrResult.processed.Pdl_10_RH = 0
            getCurrentIrResult.processed.Pdl_10_RV = 0
            getCurrentIrResult.processed.Pdl_01_LH = 0
            getCurrentIrResult.processed.Pdl_01_LV = 0
            getCurrentIrResult.processed.Pdl_01_RH = 0
            getCurrentIrResult.processed.Pdl_01_RV = 0
            getCurrentIrResult.processed.Pdl_11_LH = 0
            getCurrentIrResult.processed.Pdl_11_LV = 0
            getCurrentIrResult.processed.Pdl_11_RH = 0
            getCurrentIrResult.processed.Pdl_11_RV = 0

            ' field05 selects the block to check: 0 uses fields 6 to 10, 4 uses 11 to 15, 8 uses
            ' 16 to 20, and 12 uses 21 to 25. The fifth field of that block must also equal
            ' field05. A value from fields 1 to 4 is copied only where the matching field of that
            ' block holds the same number. Example: field05 = 4, field15 = 4, field01 = 7 and
            ' field11 = 7 set Pdl_10_LH to 7. Since field05 holds one value, at most one group is
            ' filled per call.
            If getCurrentIrResult.raw.field05 = 0 And getCurrentIrResult.raw.field10 = 0 Then
                If getCurrentIrResult.raw.field01 = getCurrentIrResult.raw.field06 Then getCurrentIrResult.processed.Pdl_00_LH = getCurrentIrResult.raw.field01
                If getCurrentIrResult.raw.field02 = getCurrentIrResult.raw.field07 Then getCurrentIrResult.processed.Pdl_00_LV = getCurrentIrResult.raw.field02
                If getCurrentIrResult.raw.field03 = getCurrentIrResult.raw.field08 Then getCurrentIrResult.processed.Pdl_00_RH = getCurrentIrResult.raw.field03
                If getCurrentIrResult.raw.field04 = getCurrentIrResult.raw.field09 Then getCurrentIrResult.processed.Pdl_00_RV = getCurrentIrResult.raw.field04
            End If

            If getCurrentIrResult.raw.field05 = 4 And getCurrentIrResult.raw.field15 = 4 Then
                If getCurrentIrResult.raw.field01 = getCurrentIrResult.raw.field11 Then getCurrentIrResult.processed.Pdl_10_LH = getCurrentIrResult.raw.field01
                If getCurrentIrResult.raw.field02 = getCurrentIrResult.raw.field12 Then getCurrentIrResult.processed.Pdl_10_LV = getCurrentIrResult.raw.field02
                If getCurrentIrResult.raw.field03 = getCurrentIrResult.raw.field13 Then getCurrentIrResult.processed.Pdl_10_RH = getCurrentIrResult.raw.field03
                If getCurrentIrResult.raw.field04 = getCurrentIrResult.raw.field14 Then getCurrentIrResult.processed.Pdl_10_RV = getCurrentIrResult.raw.field04
            End If

            If getCurrentIrResult.raw.field05 = 8 And getCurrentIrResult.raw.field20 = 8 Then
                If getCurrentIrResult.raw.field01 = getCurrentIrResult.raw.field16 Then getCurrentIrResult.processed.Pdl_01_LH = getCurrentIrResult.raw.field01
                If getCurrentIrResult.raw.field02 = getCurrentIrResult.raw.field17 Then getCurrentIrResult.processed.Pdl_01_LV = getCurrentIrResult.raw.field02
                If getCurrentIrResult.raw.field03 = getCurrentIrResult.raw.field18 Then getCurrentIrResult.processed.Pdl_01_RH = getCurrentIrResult.raw.field03
                If getCurrentIrResult.raw.field04 = getCurrentIrResult.raw.field19 Then getCurrentIrResult.processed.Pdl_01_RV = getCurrentIrResult.raw.field04
            End If

            If getCurrentIrResult.raw.field05 = 12 And getCurrentIrResult.raw.field25 = 12 Then
                If getCurrentIrResult.raw.field01 = getCurrentIrResult.raw.field21 Then getCurrentIrResult.processed.Pdl_11_LH = getCurrentIrResult.raw.field01
                If getCurrentIrResult.raw.field02 = getCurrentIrResult.raw.field22 Then getCurrentIrResult.processed.Pdl_11_LV = getCurrentIrResult.raw.field02
                If getCurrentIrResult.raw.field03 = getCurrentIrResult.raw.field23 Then getCurrentIrResult.processed.Pdl_11_RH = getCurrentIrResult.raw.field03
                If getCurrentIrResult.raw.field04 = getCurrentIrResult.raw.field24 Then getCurrentIrResult.processed.Pdl_11_RV = getCurrentIrResult.raw.field04
            End If

            Return "getCurrentIr OK, results are in getCurrentIrResult"

        End Function

        ''' <summary>
        ''' The slave number is clamped to 1 to 4 and sent zero-based, while the master number is
        ''' clamped to 0 to 4 and sent unchanged. Example: slave 2 and master 1 send
        ''' txt.setMotorSyncMaster(1, 1), and slave 9 is sent as 3.
        ''' </summary>
        Public Shared Function setMotorSyncMaster(ByVal ComputerNo As Short, ByVal slaveMotorID As Short, ByVal masterMotorID As Short) As String
            Dim returnString As String = "setMotorSyncMaster error"
            Dim read As String
            'Check ComputerNo for limits
            If ComputerNo < 1 Or ComputerNo > MaxConnect Then Return returnString
            If slaveMotorID < 1 Then slaveMotorID = 1
            If slaveMotorID > 4 Then slaveMotorID = 4
            If masterMotorID < 0 Then masterMotorID = 0
            If masterMotorID > 4 Then masterMotorID = 4
            slaveMotorID = slaveMotorID - 1
            Dim strTMP As String = "txt.setMotorSyncMaster(" & slaveMotorID & ", " & masterMotorID & ")"
            ssh(ComputerNo).WriteLine(strTMP)
            System.Threading.Thread.Sleep(100)
            read = ssh(ComputerNo).Expect(">>>")
            Return "setMotorSyncMaster OK"
        End Function


        ''' <summary>
        ''' The caller's motor numbers 1 to 4 become 0 to 3. Out-of-range numbers are clamped first,
        ''' so 0 addresses index 0 and 7 addresses index 3.
        ''' </summary>
        Public Shared Function incrMotorCmdId(ByVal ComputerNo As Short, ByVal motor As Short) As String
            Dim returnString As String = "incrMotorCmdId error"
            Dim read As String
            'Check ComputerNo for limits
            If ComputerNo < 1 Or ComputerNo > MaxConnect Then Return returnString
            If motor < 1 Then motor = 1
            If motor > 4 Then motor = 4
            motor = motor - 1
            Dim strTMP As String = "txt.incrMotorCmdId(" & motor & ")"
            ssh(ComputerNo).WriteLine(strTMP)
            System.Threading.Thread.Sleep(100)
            read = ssh(ComputerNo).Expect(">>>")
            Return "incrMotorCmdId OK"
        End Function

        ''' <summary>
        ''' The motor number is clamped and made zero-based as in incrMotorCmdId, and a negative
        ''' encoderSteps becomes 0. Example: motor 2 with 100 steps sends txt.setMotorDistance(1,
        ''' 100).
        ''' </summary>
        Public Shared Function setMotorDistance(ByVal ComputerNo As Short, ByVal motor As Short, ByVal encoderSteps As Short) As String
            Dim returnString As String = "setMotorDistance error"
            Dim read As String
            'Check ComputerNo for limits
            If ComputerNo < 1 Or ComputerNo > MaxConnect Then Return returnString
            If motor < 1 Then motor = 1
            If motor > 4 Then motor = 4
            If encoderSteps < 0 Then encoderSteps = 0
            If encoderSteps > 32767 Then encoderSteps = 32767
            motor = motor - 1
            Dim strTMP As String = "txt.setMotorDistance(" & motor & ", " & encoderSteps & ")"
            ssh(ComputerNo).WriteLine(strTMP)
            System.Threading.Thread.Sleep(100)
            read = ssh(ComputerNo).Expect(">>>")
            Return "setMotorDistance OK"
        End Function

        Public Shared Function getHost(ByVal ComputerNo As Short) As String
            'Did not work in my trials
            Dim returnString As String = "getHost error"
            'Check ComputerNo for limits
            If ComputerNo < 1 Or ComputerNo > MaxConnect Then Return returnString
            ssh(ComputerNo).WriteLine("txt.getHost()")
            System.Threading.Thread.Sleep(100)
            Dim read = ssh(ComputerNo).Expect(">>>")

            Dim Code1, Code2 As Short
            ' Returns the text found after the 13-character echoed call, with 3 characters
            ' skipped, and stops 3 characters before the prompt.
            Code1 = InStr(read, "txt.getHost()")
            Code2 = InStr(read, ">>>")
            Return Mid(read, Code1 + 16, (Code2 - Code1) - 19)

        End Function

        ''' <summary>
        ''' Input numbers 1 to 4 become 0 to 3 after clamping.
        ''' </summary>
        Public Shared Function incrCounterCmdId(ByVal ComputerNo As Short, ByVal InputID As Short) As String
            Dim returnString As String = "incrCounterCmdId error"
            'Check ComputerNo for limits
            If ComputerNo < 1 Or ComputerNo > MaxConnect Then Return returnString
            If InputID < 1 Then InputID = 1
            If InputID > 4 Then InputID = 4
            InputID = InputID - 1
            Dim strTMP As String = "txt.incrCounterCmdId(" & InputID & ")"
            ssh(ComputerNo).WriteLine(strTMP)
            System.Threading.Thread.Sleep(100)
            Dim read = ssh(ComputerNo).Expect(">>>")
            Return "incrCounterCmdId OK"
        End Function

        ''' <summary>
        ''' InputID is clamped to 0 to 4 and then lowered by one. 0 becomes -1, which asks for all
        ''' counters: their four values go into getCurrentCounterValueResult and the status text is
        ''' returned. 1 to 4 ask for one counter, index 0 to 3, and return its reply text directly.
        ''' Example: InputID 2 sends txt.getCurrentCounterValue(1).
        ''' </summary>
        Public Shared Function getCurrentCounterValue(ByVal ComputerNo As Short, ByVal InputID As Short) As String
            Dim returnString As String = "getCurrentCounterValue error"
            'Check ComputerNo for limits
            If ComputerNo < 1 Or ComputerNo > MaxConnect Then Return returnString
            If InputID < 0 Then InputID = 0
            If InputID > 4 Then InputID = 4
            InputID = InputID - 1
            Dim strZSP As String
            If InputID = -1 Then
                strZSP = "txt.getCurrentCounterValue()"
            Else
                strZSP = "txt.getCurrentCounterValue(" & InputID & ")"
            End If

            ssh(ComputerNo).WriteLine(strZSP)
            System.Threading.Thread.Sleep(100)
            ' Waits for the echoed method name, not for the >>> prompt used elsewhere.
            Dim read = ssh(ComputerNo).Expect("getCurrentCounterValue")

            If InputID = -1 Then
                returnString = "getCurrentCounterValue OK, results are in getCurrentCounterValueResult"
                Dim Code1, Code2 As Short
                Code1 = InStr(read, "txt.getCurrentCounterValue()")
                Code2 = InStr(read, ",")
                ' The offsets follow getCurrentIr. The first value starts after the echoed call,
                ' whose length comes from strZSP, with 3 characters skipped. Later values start 2
                ' characters after each comma.
                getCurrentCounterValueResult.Counter1 = Val(Mid(read, Code1 + Len(strZSP) + 3, (Code2 - Code1) - Len(strZSP) - 3))
                Code1 = InStr(Code2, read, ",")
                Code2 = InStr(Code1 + 1, read, ",")
                getCurrentCounterValueResult.Counter2 = Val(Mid(read, Code1 + 2, (Code2 - Code1) - 2))
                Code1 = InStr(Code2, read, ",")
                Code2 = InStr(Code1 + 1, read, ",")
                getCurrentCounterValueResult.Counter3 = Val(Mid(read, Code1 + 2, (Code2 - Code1) - 2))
                Code1 = InStr(Code2, read, ",")
                Code2 = InStr(Code1 + 1, read, ">>>")
                getCurrentCounterValueResult.Counter4 = Val(Mid(read, Code1 + 2, (Code2 - Code1) - 5))
            Else
                Dim Code1, Code2 As Short
                Code1 = InStr(read, strZSP)
                Code2 = InStr(read, ">>>")
                ' The single value starts after the echoed call with 2 characters skipped, and
                ' leaves out the 2 characters before the prompt. Example: a 29-character strZSP at
                ' 1 and the prompt at 40 give start 32 and length 40 - 1 - 29 - 4 = 6, that is,
                ' positions 32 to 37.
                Return Mid(read, Code1 + Len(strZSP) + 2, (Code2 - Code1) - Len(strZSP) - 4)
            End If
            Return returnString
        End Function

        ''' <summary>
        ''' repeat is sent as given, without the clamping applied to motor and output numbers.
        ''' </summary>
        Public Shared Function setSoundRepeat(ByVal ComputerNo As Short, ByVal repeat As Short) As String
            Dim returnString As String = "setSoundRepeat error"
            'Check ComputerNo for limits
            If ComputerNo < 1 Or ComputerNo > MaxConnect Then Return returnString
            ssh(ComputerNo).WriteLine("txt.setSoundRepeat(" & repeat & ")")
            System.Threading.Thread.Sleep(100)
            Dim read = ssh(ComputerNo).Expect(">>>")
            Return "setSoundRepeat OK"
        End Function

        ''' <summary>
        ''' SoundNo is sent as given and is not checked against any range.
        ''' </summary>
        Public Shared Function setSoundIndex(ByVal ComputerNo As Short, ByVal SoundNo As Short) As String
            Dim returnString As String = "setSoundIndex error"
            'Check ComputerNo for limits
            If ComputerNo < 1 Or ComputerNo > MaxConnect Then Return returnString
            ssh(ComputerNo).WriteLine("txt.setSoundIndex(" & SoundNo & ")")
            System.Threading.Thread.Sleep(100)
            Dim read = ssh(ComputerNo).Expect(">>>")
            Return "setSoundIndex OK"
        End Function

        ''' <summary>
        ''' Filled only by the all-counters branch of getCurrentCounterValue; calls for a single
        ''' counter leave it unchanged.
        ''' </summary>
        Public Class getCurrentCounterValueResult
            Public Shared Counter1 As Short
            Public Shared Counter2 As Short
            Public Shared Counter3 As Short
            Public Shared Counter4 As Short
        End Class

        ''' <summary>
        ''' Uses the same scheme as getCurrentCounterValue, with eight inputs. InputID 0 reads all
        ''' of them into getCurrentInputResult. InputID 1 to 8 sends index 0 to 7 and returns that
        ''' one reply text. Example: InputID 3 sends txt.getCurrentInput(2).
        ''' </summary>
        Public Shared Function getCurrentInput(ByVal ComputerNo As Short, ByVal InputID As Short) As String
            'Example:
            'read = ssh(ComputerNo).Expect("txt.getCurrentInput()")
            '"txt.getCurrentInput()", (433, 345, 444, 267, 234, 234, 432, 434)
            Dim returnString As String = "getCurrentInput error"
            'Check ComputerNo for limits
            If ComputerNo < 1 Or ComputerNo > MaxConnect Then Return returnString
            If InputID < 0 Then InputID = 0
            If InputID > 8 Then InputID = 8
            InputID = InputID - 1
            Dim strZSP As String
            If InputID = -1 Then
                strZSP = "txt.getCurrentInput()"
            Else
                strZSP = "txt.getCurrentInput(" & InputID & ")"
            End If

            ssh(ComputerNo).WriteLine(strZSP)
            System.Threading.Thread.Sleep(100)
            Dim read = ssh(ComputerNo).Expect("getCurrentInput")

            If InputID = -1 Then
                returnString = "getCurrentInput OK, results are in getCurrentInputResult"
                Dim Code1, Code2 As Short
                Code1 = InStr(read, "txt.getCurrentInput()")
                Code2 = InStr(read, ",")
                ' With strZSP being the 21-character txt.getCurrentInput(), the first value starts
                ' 24 characters after the start of the echo.
                getCurrentInputResult.In1 = Val(Mid(read, Code1 + Len(strZSP) + 3, (Code2 - Code1) - Len(strZSP) - 3))
                Code1 = InStr(Code2, read, ",")
                Code2 = InStr(Code1 + 1, read, ",")
                getCurrentInputResult.In2 = Val(Mid(read, Code1 + 2, (Code2 - Code1) - 2))
                Code1 = InStr(Code2, read, ",")
                Code2 = InStr(Code1 + 1, read, ",")
                getCurrentInputResult.In3 = Val(Mid(read, Code1 + 2, (Code2 - Code1) - 2))
                Code1 = InStr(Code2, read, ",")
                Code2 = InStr(Code1 + 1, read, ",")
                getCurrentInputResult.In4 = Val(Mid(read, Code1 + 2, (Code2 - Code1) - 2))
                Code1 = InStr(Code2, read, ",")
                Code2 = InStr(Code1 + 1, read, ",")
                getCurrentInputResult.In5 = Val(Mid(read, Code1 + 2, (Code2 - Code1) - 2))
                Code1 = InStr(Code2, read, ",")
                Code2 = InStr(Code1 + 1, read, ",")
                getCurrentInputResult.In6 = Val(Mid(read, Code1 + 2, (Code2 - Code1) - 2))
                Code1 = InStr(Code2, read, ",")
                Code2 = InStr(Code1 + 1, read, ",")
                getCurrentInputResult.In7 = Val(Mid(read, Code1 + 2, (Code2 - Code1) - 2))
                Code1 = InStr(Code2, read, ",")
                Code2 = InStr(Code1 + 1, read, ">>>")
                ' The eighth value ends at the prompt and leaves out the 3 characters before it.
                getCurrentInputResult.In8 = Val(Mid(read, Code1 + 2, (Code2 - Code1) - 5))
            Else
                Dim Code1, Code2 As Short
                Code1 = InStr(read, strZSP)
                Code2 = InStr(read, ">>>")
                Return Mid(read, Code1 + Len(strZSP) + 2, (Code2 - Code1) - Len(strZSP) - 4)
            End If
            Return returnString

        End Function

        ''' <summary>
        ''' Shared like the other result classes, so each all-inputs call overwrites the values for
        ''' every reader. Calls for a single input leave them unchanged.
        ''' </summary>
        Public Class getCurrentInputResult
            Public Shared In1 As Short
            Public Shared In2 As Short
            Public Shared In3 As Short
            Public Shared In4 As Short
            Public Shared In5 As Short
            Public Shared In6 As Short
            Public Shared In7 As Short
            Public Shared In8 As Short
        End Class
        Public Shared Function stopAll(ByVal ComputerNo As Short) As String
            Dim returnString As String = "stopAll error"
            'Check ComputerNo for limits
            If ComputerNo < 1 Or ComputerNo > MaxConnect Then Return returnString
            ' Sends one statement and waits for the prompt. The reply is not checked.
            ssh(ComputerNo).WriteLine("txt.StopAll()")
            System.Threading.Thread.Sleep(100)
            Dim read = ssh(ComputerNo).Expect(">>>")
            Return "stopAll OK"
        End Function


        Public Shared Function incrSoundCmdId(ByVal ComputerNo As Short) As String
            Dim returnString As String = "incrSoundCmdId error"
            'Check ComputerNo for limits
            If ComputerNo < 1 Or ComputerNo > MaxConnect Then Return returnString
            ssh(ComputerNo).WriteLine("txt.incrSoundCmdId()")
            System.Threading.Thread.Sleep(100)
            Dim read = ssh(ComputerNo).Expect(">>>")
            Return "incrSoundCmdId OK"
        End Function

        Public Shared Function getFirmwareVersion(ByVal ComputerNo As Short) As String
            Dim returnString As String = "getFirmwareVersion error"
            'Check ComputerNo for limits
            If ComputerNo < 1 Or ComputerNo > MaxConnect Then Return returnString
            ssh(ComputerNo).WriteLine("txt.getFirmwareVersion()")

            System.Threading.Thread.Sleep(100)
            Dim read = ssh(ComputerNo).Expect(">>>")

            Dim Code1, Code2 As Short
            ' The version text starts 20 characters after the end of the 24-character echoed call
            ' and stops 3 characters before the prompt.
            Code1 = InStr(read, "txt.getFirmwareVersion()")
            Code2 = InStr(read, ">>>")
            Return Mid(read, Code1 + 20 + 24, (Code2 - Code1) - 23 - 24)

        End Function

        Public Shared Function getVersionNumber(ByVal ComputerNo As Short) As String
            Dim returnString As String = "getVersionNumber error"
            'Check ComputerNo for limits
            If ComputerNo < 1 Or ComputerNo > MaxConnect Then Return returnString

            ' print(hex(...)) makes the interpreter print the number as hexadecimal text, so the
            ' returned string is that text, not a number.
            ssh(ComputerNo).WriteLine("print(hex(txt.getVersionNumber()))")
            System.Threading.Thread.Sleep(100)
            Dim read = ssh(ComputerNo).Expect(">>>")

            Dim Code1, Code2 As Short
            Code1 = InStr(read, "txt.getVersionNumber()))")
            Code2 = InStr(read, ">>>")
            ' The matched text is 24 characters including the closing brackets; the value starts 2
            ' after it and ends three before the prompt.
            Return Mid(read, Code1 + 2 + 24, (Code2 - Code1) - 4 - 24)

        End Function

        Public Shared Function getDevicename(ByVal ComputerNo As Short) As String
            Dim returnString As String = "getDevicename error"
            'Check ComputerNo for limits
            If ComputerNo < 1 Or ComputerNo > MaxConnect Then Return returnString
            ssh(ComputerNo).WriteLine("txt.getDevicename()")
            System.Threading.Thread.Sleep(100)
            Dim read = ssh(ComputerNo).Expect(">>>")

            Dim Code1, Code2 As Short
            ' The name starts after the 19-character echoed call with 4 characters skipped, and
            ' stops 3 characters before the prompt.
            Code1 = InStr(read, "txt.getDevicename()")
            Code2 = InStr(read, ">>>")
            Return Mid(read, Code1 + 3 + 20, (Code2 - Code1) - 6 - 20)

        End Function

        Public Shared Function queryStatus(ByVal ComputerNo As Short) As String
            Dim returnString As String = "queryStatus error"
            'Check ComputerNo for limits
            If ComputerNo < 1 Or ComputerNo > MaxConnect Then Return returnString
            ' Only assigns the reply to the Python variables name and version inside the session.
            ' Nothing is parsed or returned, so only later statements in the same interpreter can
            ' use them.
            ssh(ComputerNo).WriteLine("name, version = txt.queryStatus()")
            System.Threading.Thread.Sleep(100)
            Dim read = ssh(ComputerNo).Expect(">>>")
            Return "queryStatus OK"
        End Function

        Public Shared Function M(ByVal ComputerNo As Short, ByVal Motor1 As Short, ByVal Motor2 As Short, ByVal Motor3 As Short, ByVal Motor4 As Short) As String
            Dim returnString As String = "DefineM error"
            'Check ComputerNo for limits
            If ComputerNo < 1 Or ComputerNo > MaxConnect Then Return returnString
            ' Defines the Python list M from the four motor values as given. setConfig sends M
            ' together with I, so both must have been sent in this session before setConfig is
            ' called.
            ssh(ComputerNo).WriteLine("M = [" & Motor1 & ", " & Motor2 & ", " & Motor3 & ", " & Motor4 & "]")
            System.Threading.Thread.Sleep(100)
            Dim read = ssh(ComputerNo).Expect(">>>")
            Return "DefineM OK"
        End Function

        Public Shared Function I(ByVal ComputerNo As Short, ByVal Input1Type As Short, ByVal Input1Mode As Short, ByVal Input2Type As Short, ByVal Input2Mode As Short, ByVal Input3Type As Short, ByVal Input3Mode As Short, ByVal Input4Type As Short, ByVal Input4Mode As Short, ByVal Input5Type As Short, ByVal Input5Mode As Short, ByVal Input6Type As Short, ByVal Input6Mode As Short, ByVal Input7Type As Short, ByVal Input7Mode As Short, ByVal Input8Type As Short, ByVal Input8Mode As Short) As String
            Dim returnString As String = "DefineI error"
            'Check ComputerNo for limits
            If ComputerNo < 1 Or ComputerNo > MaxConnect Then Return returnString
            ssh(ComputerNo).WriteLine("I = [" & _
                "(" & Input1Type & ", " & Input1Mode & "),(" & _
                Input2Type & ", " & Input2Mode & "),(" & _
                Input3Type & ", " & Input3Mode & "),(" & _
                Input4Type & ", " & Input4Mode & "),(" & _
                Input5Type & ", " & Input5Mode & "),(" & _
                Input6Type & ", " & Input6Mode & "),(" & _
                Input7Type & ", " & Input7Mode & "),(" & _
                Input8Type & ", " & Input8Mode & ")]")

            System.Threading.Thread.Sleep(100)
            Dim read = ssh(ComputerNo).Expect(">>>")
            Return "DefineI OK"
        End Function

        Public Shared Function setConfig(ByVal ComputerNo As Short) As String
            Dim returnString As String = "setConfig error"
            'Check ComputerNo for limits
            If ComputerNo < 1 Or ComputerNo > MaxConnect Then Return returnString
            ssh(ComputerNo).WriteLine("txt.setConfig(M, I)")
            System.Threading.Thread.Sleep(200)
            Dim read = ssh(ComputerNo).Expect(">>>")
            Return "setConfig OK"
        End Function

        Public Shared Function updateConfig(ByVal ComputerNo As Short) As String
            'This command triggers JSON write and read!
            'Because it is implemented into the propertygrid setConfig should be used.
            Dim returnString As String = "updateConfig error"
            'Check ComputerNo for limits
            If ComputerNo < 1 Or ComputerNo > MaxConnect Then Return returnString
            ssh(ComputerNo).WriteLine("txt.updateConfig()")
            System.Threading.Thread.Sleep(200)
            Dim read = ssh(ComputerNo).Expect(">>>")
            Return "updateConfig OK"
        End Function

        'Start of new methods based on newest ftrobopy.py
        Public Shared Function setPwm(ByVal ComputerNo As Short, ByVal Out As Short, ByVal Value As Short) As String

            ' Output numbers 1 to 8 become index 0 to 7, and the value is clamped to 0 to 512.
            ' Example: Out 3 with Value 600 sends txt.setPwm(2,512).
            Dim returnString As String = "setPwm error"
            'Check ComputerNo for limits
            If ComputerNo < 1 Or ComputerNo > MaxConnect Then Return returnString
            If Out < 1 Then Out = 1
            If Out > 8 Then Out = 8
            If Value < 0 Then Value = 0
            If Value > 512 Then Value = 512
            Out = Out - 1
            ssh(ComputerNo).WriteLine("txt.setPwm(" & Out & "," & Value & ")")
            System.Threading.Thread.Sleep(100)
            Dim read = ssh(ComputerNo).Expect(">>>")
            Return "setPwm OK"

        End Function

        Public Shared Function setPwmPulse(ByVal ComputerNo As Short, ByVal Out As Short, ByVal Value As Short, ByVal Pulse As Short) As String

            ' Uses the same clamping as setPwm. Pulse is raised to at least 1 and has no upper
            ' limit.
            Dim returnString As String = "setPwmPulse error"
            'Check ComputerNo for limits
            If ComputerNo < 1 Or ComputerNo > MaxConnect Then Return returnString
            If Out < 1 Then Out = 1
            If Out > 8 Then Out = 8
            If Value < 0 Then Value = 0
            If Value > 512 Then Value = 512
            If Pulse <1 then Pulse = 1
            Out = Out - 1
            ssh(ComputerNo).WriteLine("txt.setPwmPulse(" & Out & "," & Value & "," & Pulse & ")")
            System.Threading.Thread.Sleep(100)
            Dim read = ssh(ComputerNo).Expect(">>>")
            Return "setPwmPulse OK"

        End Function

        Public Shared Function setPwmRamp(ByVal ComputerNo As Short, ByVal Out As Short, ByVal ValueBegin As Short, ByVal ValueEnd As Short, ByVal Duration As Short) As String

            ' Produces a ramp from the caller's side by sending a series of absolute setPwm
            ' values, one per step, and then the end value once more. The output and both values
            ' are clamped as in setPwm, and Duration is clamped to 0 to 60 seconds.
            Dim returnString As String = "setPwmRamp error"
            'Check ComputerNo for limits
            If ComputerNo < 1 Or ComputerNo > MaxConnect Then Return returnString
            If Out < 1 Then Out = 1
            If Out > 8 Then Out = 8
            Out = Out - 1
            If ValueBegin < 0 Then ValueBegin = 0
            If ValueBegin > 512 Then ValueBegin = 512
            If ValueEnd < 0 Then ValueEnd = 0
            If ValueEnd > 512 Then ValueEnd = 512
            If Duration < 0 Then Duration = 0
            If Duration > 60 Then Duration = 60
            Dim DurationX10 As Short
            ' DurationX10 is the intended number of steps. Each step takes 100 ms plus the prompt
            ' wait, so the ramp lasts about Duration seconds.
            DurationX10 = Duration * 10
            ' A duration of 0 goes from begin to end in one step.
            If DurationX10 = 0 Then DurationX10 = 1
            Dim SpeedInt As Short
            ' Int rounds toward negative infinity, so a falling ramp takes the larger step.
            ' Example: 512 to 0 over 1 second gives -512 / 10 = -51.2 and SpeedInt -52, which
            ' sends 512, 460, ..., 44. Rising example: 0 to 512 over 2 seconds gives 25.6 and
            ' SpeedInt 25, which sends 0, 25, ..., 500.
            SpeedInt = Int((ValueEnd - ValueBegin) / DurationX10)
            'A step of zero would never reach the end value
            If SpeedInt = 0 Then
                ' Example: 100 to 105 over 1 second gives 0.5, which Int makes 0, so the step
                ' becomes 1. Equal begin and end values also give a step of 1 and a single pass
                ' through the loop.
                If ValueEnd < ValueBegin Then SpeedInt = -1 Else SpeedInt = 1
            End If

            ' Each pass sends an absolute value rather than a change, so the output always holds
            ' the latest value sent.
            For i As Short = ValueBegin To ValueEnd Step SpeedInt
                ssh(ComputerNo).WriteLine("txt.setPwm(" & Out & "," & i & ")")
                System.Threading.Thread.Sleep(100)
                Dim read = ssh(ComputerNo).Expect(">>>")
            Next i

            'Set last value also if no increment is equal to end
            ssh(ComputerNo).WriteLine("txt.setPwm(" & Out & "," & ValueEnd & ")")
            System.Threading.Thread.Sleep(100)
            Dim read2 = ssh(ComputerNo).Expect(">>>")

            Return "setPwmRamp OK"

        End Function
        
        ' End of very recent new methods based on newest ftrobopy.py

        Public Shared Function isOnline(ByVal ComputerNo As Short) As String
            'Checks whether RoboTXT
            Dim returnString As String = "error"
            If ComputerNo < 1 Or ComputerNo > MaxConnect Then Return returnString
            ssh(ComputerNo).WriteLine("print(txt.isOnline())")
            System.Threading.Thread.Sleep(200)
            Dim read = ssh(ComputerNo).Expect(">>>")

            Dim Code1, Code2 As Short
            ' Code2 searches from Code1 + 1, so only a prompt after the echoed statement counts.
            ' The answer runs from 2 characters after the 21-character echo to 2 characters before
            ' that prompt.
            Code1 = InStr(read, "print(txt.isOnline())")
            Code2 = InStr(Code1 + 1, read, ">>>")
            'CloseLoop if sqecific expeption "iOError: [Errno 2] No such file or directory" occurs
            On Error Resume Next
            ' If a marker is missing, the length turns negative and Mid raises. Resume Next skips
            ' the assignment, so returnString stays "error".
            returnString = Mid(read, Code1 + 23, (Code2 - Code1) - 25)
            Return returnString

        End Function

    End Class

#End Region

    ''' <summary>
    ''' Calls the module that ConnectTXT imported rather than the txt object.
    ''' </summary>
    Public Class ftrobopy
        Public Shared Function version(ByVal ComputerNo As Short) As String
            'Returns version of ftrobopy installed on RoboTXT CFW
            'txt.version()
            'Data read:
            'u"'0.0.27\n'", ('>>>')
            On Error GoTo Error1
            Dim returnString As String = "error"
            ' The handler is active from the start, so an empty slot also ends in "error " plus
            ' the exception's message, unlike in the TXT methods.
            If ComputerNo < 1 Or ComputerNo > MaxConnect Then Return returnString
            ssh(ComputerNo).WriteLine("ftrobopy.version()")
            System.Threading.Thread.Sleep(100)
            ' Reading stops at the first single quote, so the version must be the first quoted
            ' text in the reply.
            Dim read = ssh(ComputerNo).Expect("'")
            Dim Code1, Code2 As Short
            Code1 = InStr(read, "'")
            ' The version is the text between the first and second quote. If the second quote is
            ' missing, Code2 is 0 and the length is negative, so Mid raises and Error1 returns the
            ' error text with the exception's description.
            Code2 = InStr(Code1 + 1, read, "'")

            Return Mid(read, Code1 + 1, (Code2 - Code1) - 1)
Error1:
            Return "error " & Err.Description
        End Function

    End Class

End Class
