' Stand-in for Sftp of the Tamir.SharpSsh library, which no registry serves: only the members that
' ftRoboRemote calls. The transfers are handed on to SSH.NET.
Imports Renci.SshNet

''' <summary>
''' Copies one file at a time from or to the host over SFTP on port 22.
''' </summary>
Public Class Sftp

    Private ReadOnly client As SftpClient

    Public Sub New(ByVal host As String, ByVal user As String, ByVal password As String)
        client = New SftpClient(host, user, password)
    End Sub

    Public Sub Connect()
        client.Connect()
    End Sub

    Public Sub [Get](ByVal remotePath As String, ByVal localPath As String)
        Using target As System.IO.Stream = System.IO.File.Create(localPath)
            client.DownloadFile(remotePath, target)
        End Using
    End Sub

    Public Sub Put(ByVal localPath As String, ByVal remotePath As String)
        Using source As System.IO.Stream = System.IO.File.OpenRead(localPath)
            client.UploadFile(source, remotePath)
        End Using
    End Sub

    Public Sub Close()
        client.Disconnect()
        client.Dispose()
    End Sub

End Class
