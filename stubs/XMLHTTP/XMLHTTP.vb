' Stand-in for the COM class Msxml2.XMLHTTP, which Mono doesn't have: CreateObject("Msxml2.XMLHTTP")
' finds it by its ProgId in an assembly that the program references. It has only the members that
' frmSendError.SendMessage calls, and makes the request for real with WebClient, so that http_proxy
' takes it where the run sends it.
Imports System.Net
Imports System.Runtime.InteropServices

<ProgId("Msxml2.XMLHTTP")>
Public Class XMLHTTP
    Private ReadOnly client As New WebClient With {.Encoding = Text.Encoding.UTF8}
    Private method As String
    Private url As String
    Private response As String = ""

    Public Sub Open(ByVal method As String, ByVal url As String, ByVal async As Boolean)
        Me.method = method
        Me.url = url
    End Sub

    Public Sub setRequestHeader(ByVal name As String, ByVal value As String)
        client.Headers(name) = value
    End Sub

    Public Sub send(ByVal body As String)
        response = client.UploadString(url, method, body)
    End Sub

    Public ReadOnly Property responseText As String
        Get
            Return response
        End Get
    End Property
End Class
