' Stand-in for the vendor's update server (updates.example, www.updates.example) and error service
' (errors.example). The program's fixed URLs reach it through http_proxy: it serves the files of the
' folder that it is given by their URL path, so a run puts ecus/LastUpdate.txt,
' ecus/ECUSSIGNUpdateAuto.EXE and its version text ecus/ECUSSIGNUpdateAuto.txt there, and it keeps
' each error report POSTed to /ServiceError/ServiceError.asp in the folder ServiceError there,
' answering with an acknowledgement.
' Usage: UpdateServer.exe PORT FOLDER
Imports System.IO
Imports System.Net

Public Class UpdateServer
    Private ReadOnly listener As New HttpListener
    Private ReadOnly folder As String

    Public Sub New(ByVal port As Integer, ByVal folder As String)
        Me.folder = folder
        listener.Prefixes.Add("http://*:" & port & "/")
    End Sub

    Public Sub Start()
        listener.Start()
        Dim worker As New Threading.Thread(AddressOf Serve) With {.IsBackground = True}
        worker.Start()
    End Sub

    Public Sub [Stop]()
        listener.Close()
    End Sub

    Private Sub Serve()
        Try
            Do
                Dim context As HttpListenerContext = listener.GetContext()
                Dim fileName As String = Path.Combine(folder, context.Request.Url.AbsolutePath.TrimStart("/"c))
                If context.Request.HttpMethod = "POST" AndAlso context.Request.Url.AbsolutePath = "/ServiceError/ServiceError.asp" Then
                    Dim reports As String = Directory.CreateDirectory(Path.GetDirectoryName(fileName)).FullName
                    Using reader As New StreamReader(context.Request.InputStream)
                        File.WriteAllText(Path.Combine(reports, "report-" & Now.Ticks & ".xml"), reader.ReadToEnd())
                    End Using
                    Dim data() As Byte = Text.Encoding.UTF8.GetBytes("<?xml version=""1.0""?><result>OK</result>")
                    context.Response.OutputStream.Write(data, 0, data.Length)
                ElseIf File.Exists(fileName) Then
                    Dim data() As Byte = File.ReadAllBytes(fileName)
                    context.Response.OutputStream.Write(data, 0, data.Length)
                Else
                    context.Response.StatusCode = 404
                End If
                context.Response.Close()
            Loop
        Catch ex As HttpListenerException
        Catch ex As ObjectDisposedException
        End Try
    End Sub

    Public Shared Sub Main(ByVal args() As String)
        Dim server As New UpdateServer(CInt(args(0)), args(1))
        server.Start()
        Console.WriteLine("Serving " & args(1) & " on port " & args(0))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Class
