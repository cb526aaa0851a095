' Stand-in for SshShell of the Tamir.SharpSsh library, which no registry serves: only the members
' that ftRoboRemote calls. The SSH work is handed on to SSH.NET.
Imports Renci.SshNet

''' <summary>
''' An interactive shell with a terminal on port 22, logged in with a password.
''' </summary>
Public Class SshShell

    Private ReadOnly client As SshClient
    Private shell As ShellStream
    ''' <summary>
    ''' Everything the shell has sent since the last Expect.
    ''' </summary>
    Private ReadOnly received As New System.Text.StringBuilder()
    Private redirect As Boolean
    Private closed As Boolean

    Public Sub New(ByVal host As String, ByVal user As String, ByVal password As String)
        client = New SshClient(host, user, password)
    End Sub

    ''' <summary>
    ''' Logs in and opens the shell; a wrong password or an unreachable host throws.
    ''' </summary>
    Public Sub Connect()
        client.Connect()
        shell = client.CreateShellStream("vt100", 80, 24, 800, 600, 4096)
        Dim reader As New System.Threading.Thread(AddressOf ReadShell)
        reader.IsBackground = True
        reader.Start()
    End Sub

    Private Sub ReadShell()
        Dim decoder As System.Text.Decoder = System.Text.Encoding.UTF8.GetDecoder()
        Dim bytes(4095) As Byte
        Dim chars(4095) As Char
        Do
            Dim text As String
            SyncLock received
                If closed OrElse Not client.IsConnected Then
                    System.Threading.Monitor.PulseAll(received)
                    Exit Do
                End If
                Dim count As Integer = shell.Read(bytes, 0, bytes.Length)
                text = New String(chars, 0, decoder.GetChars(bytes, 0, count, chars, 0))
                received.Append(text)
                System.Threading.Monitor.PulseAll(received)
            End SyncLock
            If text.Length = 0 Then System.Threading.Thread.Sleep(10)
            If redirect Then Console.Write(text)
        Loop
    End Sub

    Public Sub WriteLine(ByVal text As String)
        shell.Write(text & vbCr)
        shell.Flush()
    End Sub

    ''' <summary>
    ''' Waits until the plain text has come from the shell, then returns all received since the
    ''' last Expect, including what has arrived after the match by then.
    ''' </summary>
    Public Function Expect(ByVal text As String) As String
        SyncLock received
            Do Until received.ToString().Contains(text)
                If Not client.IsConnected Then Throw New Common.SshConnectionException("The shell has closed before """ & text & """ came.")
                System.Threading.Monitor.Wait(received, 100)
            Loop
            Expect = received.ToString()
            received.Clear()
        End SyncLock
    End Function

    Public Sub RedirectToConsole()
        redirect = True
    End Sub

    Public Sub Close()
        SyncLock received
            closed = True
        End SyncLock
        shell.Dispose()
        client.Disconnect()
        client.Dispose()
    End Sub

End Class
