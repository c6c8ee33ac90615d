Imports System.Net
Imports Microsoft.Win32

Module mdUpdateOnline
    Public APP_NAME_AUTO As String = "ECUSSIGNUpdater"
    Public isShow As Boolean
    ''' <summary>
    ''' Set by the update check when the server can't be reached; the tests read it after
    ''' checkUpdateProduct to tell "no Internet" apart from "nothing newer".
    ''' </summary>
    Public isInternetError As Boolean
    Public Reg_Key_LocalMachine As RegistryKey = Registry.LocalMachine
    ''' <summary>
    ''' Under Registry.LocalMachine, this key holds values such as LastUpdate and DateDownload, read
    ''' and written through the wrappers below.
    ''' </summary>
    Public Reg_Key_ECUSVAR As String = "Software\ECUSSIGN"

    ' The date (dd/MM/yyyy) of the newest ECUSSIGN, published beside its installer; "" when the
    ' update server can't be reached, which the callers take as no Internet.
    Public Function GetLastUpdate() As String
        Try
            Using client As New WebClient
                ' Trim drops the trailing newline or spaces, so the text can be parsed as a bare
                ' date.
                Return client.DownloadString("http://updates.example/ecus/LastUpdate.txt").Trim()
            End Using
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' The module's registry, date and font calls only forward to myApp, so both share one
    ''' behaviour.
    ''' </summary>
    Public Function RegReadRegistry(ByVal hive As RegistryKey, ByVal key As String, ByVal name As String) As String
        Return myApp.RegReadRegistry(hive, key, name)
    End Function

    Public Sub RegWriteRegistry(ByVal hive As RegistryKey, ByVal key As String, ByVal name As String, ByVal value As String)
        myApp.RegWriteRegistry(hive, key, name, value)
    End Sub

    Public Function StringToDate(ByVal text As String, ByVal format As String) As Date
        Return myApp.StringToDate(text, format)
    End Function

    Public Sub checkFont()
        myApp.checkFont()
    End Sub
End Module
