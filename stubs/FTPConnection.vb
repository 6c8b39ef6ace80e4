' Stand-in for edtFTPnet's FTPConnection: hands each call on to FluentFTP's FtpClient.
Imports FluentFTP

Namespace EnterpriseDT.Net.Ftp
    Public Class FTPConnection
        Implements IDisposable

        Public ServerAddress As String
        Public ServerPort As Integer
        Public UserName As String
        Public Password As String
        ''' <summary>Connect and read time-out in milliseconds.</summary>
        Public Timeout As Integer
        Private client As FtpClient

        Public Sub Connect()
            client = New FtpClient(ServerAddress, UserName, Password, ServerPort)
            client.Config.ConnectTimeout = Timeout
            client.Config.ReadTimeout = Timeout
            client.Connect()
        End Sub

        Public ReadOnly Property IsConnected As Boolean
            Get
                Return client IsNot Nothing AndAlso client.IsConnected
            End Get
        End Property

        Public Function Exists(ByVal remoteFile As String) As Boolean
            Return client.FileExists(remoteFile)
        End Function

        Public Sub DeleteFile(ByVal remoteFile As String)
            client.DeleteFile(remoteFile)
        End Sub

        Public Sub UploadFile(ByVal localPath As String, ByVal remoteFile As String)
            client.UploadFile(localPath, remoteFile)
        End Sub

        Public Sub Close()
            client.Disconnect()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If client IsNot Nothing Then client.Dispose()
        End Sub
    End Class
End Namespace
