Imports System.IO
Imports System.Net
Imports System.Net.Sockets

' Starts the update server stand-in once and sends the code's fixed URLs to it, as http_proxy does
' for the program.
Module Server
    Public ReadOnly Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString(), "ecus")).Parent.FullName
    Private ReadOnly Port As Integer = FreePort()
    Private server As Stubs.UpdateServer

    Private Function FreePort() As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        FreePort = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
    End Function

    Public Sub Up()
        If server Is Nothing Then
            server = New Stubs.UpdateServer(Port, Folder)
            server.Start()
        End If
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & Port)
    End Sub

    ' Sends the requests where nothing listens, as when the server is down.
    Public Sub Down()
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & FreePort())
    End Sub

    ' The version is the installer's, which the updater compares with the running program's
    ' (in tests xunit.console, 2.9.3.0).
    Public Sub Publish(ByVal lastUpdate As String, ByVal installer() As Byte, Optional ByVal version As String = "10.0.0")
        Up()
        File.WriteAllText(Path.Combine(Folder, "ecus", "LastUpdate.txt"), lastUpdate)
        File.WriteAllText(Path.Combine(Folder, "ecus", "ECUSSIGNUpdateAuto.txt"), version & "|ECUSSIGN")
        File.WriteAllBytes(Path.Combine(Folder, "ecus", "ECUSSIGNUpdateAuto.EXE"), installer)
    End Sub

    Public Function Repo(ByVal relativePath As String) As String
        Return Path.GetFullPath(Path.Combine(Application.StartupPath, "..", "..", "..", "..", relativePath))
    End Function
End Module
