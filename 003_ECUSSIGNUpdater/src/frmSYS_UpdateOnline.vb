Imports System.Net
Imports System.IO
Imports System.Reflection

Public Class frmSYS_UpdateOnline
    Dim myApp As New clsMyApp
    Dim CurrentDateUpdate As Date
    Dim NewDateUpdate As Date
    Private strMsg As String
    Public lastUpdate As String
    Private Sub cmdDong_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDong.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only when CopyURLToFile reports a download and the file exists under Update beneath the
    ''' startup path does this kill another running ECUSSIGNUpdater, start the installer with
    ''' argument 1, kill another ECUSSIGN process and end the application. Otherwise both buttons
    ''' stay disabled and only the cursor is reset.
    ''' </summary>
    Private Sub cmdCapNhat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCapNhat.Click
        Try
            Dim myFile As New Microsoft.VisualBasic.FileIO.FileSystem
            cmdRefresh.Enabled = False
            cmdCapNhat.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            txtMsg.Text = txtMsg.Text & vbCrLf & "Downloading ECUSSIGNUpdate ..."
            strMsg = txtMsg.Text
            lblTotalByte.Visible = True
            Dim downloaded As Boolean = CopyURLToFile("http://www.updates.example/ecus/ECUSSIGNUpdateAuto.EXE")
            ' The bar is filled to its maximum whether or not anything was downloaded.
            ProgressBar1.Value = ProgressBar1.Maximum
            txtMsg.Text = txtMsg.Text & vbCrLf & "Thực hiện update ECUSSIGNUpdate ..."
            If downloaded AndAlso myFile.FileExists(Application.StartupPath & "\Update\ECUSSIGNUpdateAuto.exe") Then
                ' GetaProcess skips the current process, so this kill never targets the process
                ' running this form, even if it has the same name.
                Dim myRunUpdate As Process = GetaProcess("ECUSSIGNUpdater")
                If myRunUpdate IsNot Nothing Then
                    myRunUpdate.Kill()
                End If

                Process.Start(Application.StartupPath & "\Update\ECUSSIGNUpdateAuto.exe", 1)

                ' End stops this process right after the kill, so the cursor reset below runs only
                ' when no installer was started.
                myRunUpdate = GetaProcess("ECUSSIGN")
                If myRunUpdate IsNot Nothing Then
                    myRunUpdate.Kill()
                End If
                End
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            Try
                ErrHandle(ex, "Save")
            Catch
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Returns True only when the version in the .txt file beside the remote file is higher than
    ''' the entry assembly's version and the download then finishes. Any failure, such as an
    ''' unreachable server or text that Version cannot parse, goes to ErrHandle and yields False.
    ''' </summary>
    Public Function CopyURLToFile(ByVal RemoteUri As String) As Boolean
        ' Tạo đối tượng lấy assembly
        Dim appAssembly As System.Reflection.Assembly = _
           System.Reflection.Assembly.GetEntryAssembly()

        ' Tạo biến kết quả
        Dim bDownloaded As Boolean = False
        Dim mWebClient As WebClient = New WebClient()
        Try
            Dim strCheck As String

            ' Thông tin phiên bản (version|...) của bản cài đặt nằm cạnh nó, trong tệp .txt
            Using mReadStream As New IO.StreamReader(mWebClient.OpenRead(Path.ChangeExtension(RemoteUri, "txt")))
                strCheck = mReadStream.ReadToEnd
            End Using
            If strCheck <> "" Then
                ' Only the field before the first '|' is used. Version compares each part as a
                ' number, so "2.10" counts as newer than a running 2.9.
                Dim arrCheck() As String = Split(strCheck, "|")
                If New Version(arrCheck(0)) > appAssembly.GetName().Version Then
                    mWebClient.DownloadFile(RemoteUri, Application.StartupPath & "\Update\ECUSSIGNUpdateAuto.exe")
                    bDownloaded = True
                End If
            End If
        Catch ex As Exception
            bDownloaded = False
            Try
                ErrHandle(ex, "CopyURLFile")
            Catch
            End Try
        Finally
            ' Runs on both success and failure, so the WebClient is always disposed.
            mWebClient.Dispose()
        End Try
        Return bDownloaded
    End Function
    Private Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRefresh.Click
        ThongBaoPhienBanMoi()
    End Sub
    ''' <summary>
    ''' Compares dates, not assembly versions, and relies on Load having filled myApp.lastUpdate.
    ''' Both dates are parsed as dd/MM/yyyy, and cmdCapNhat is enabled only when the installed date
    ''' is strictly earlier. For example, 05/03/2020 against 12/03/2020 enables it, while equal
    ''' dates leave it disabled.
    ''' </summary>
    Public Sub ThongBaoPhienBanMoi()
        Dim myDate, newDate As Date
        newDate = New Date
        myDate = New Date
        Dim strUpdate As String
        Try
            Me.Cursor = Cursors.WaitCursor
            cmdRefresh.Enabled = False
            txtMsg.Text = "Phiên bản ECUSSIGN đang dùng cập nhật ngày " & myApp.lastUpdate

            strUpdate = mdUpdateOnline.GetLastUpdate
            txtMsg.Text = txtMsg.Text & vbCrLf & "Phiên bản ECUSSIGN mới nhất cập nhật ngày " & strUpdate
            ' An empty result from GetLastUpdate is treated as a failed lookup, which disables
            ' updating and shows the connection hint.
            If strUpdate <> "" Then
                newDate = myApp.StringToDate(strUpdate, "dd/MM/yyyy")
                myDate = myApp.StringToDate(myApp.lastUpdate, "dd/MM/yyyy")
                If myDate < newDate Then
                    cmdCapNhat.Enabled = True
                    txtMsg.Text = txtMsg.Text & vbCrLf & vbCrLf & "Lưu ý: Đóng hết các chức năng đang mở trước khi cập nhật chương trình mới"
                Else
                    txtMsg.Text = txtMsg.Text & vbCrLf & "Phiên bản bạn đang dùng là phiên bản mới nhất."
                    cmdCapNhat.Enabled = False
                End If
            Else
                txtMsg.Text = txtMsg.Text & vbCrLf & vbCrLf & "Không lấy được thông tin về phiên bản mới, hãy đảm bảo bạn đang kết nối INTERNET để thực hiện chức năng này(Kiểm tra lại máy tính của bạn có cài tường lửa(Firewall) hoặc proxy)"
                cmdCapNhat.Enabled = False
            End If
            cmdRefresh.Enabled = True
            myMouseFree()
        Catch ex As Exception
            myMouseFree()
            cmdRefresh.Enabled = True
        End Try
    End Sub
    Private Sub frmSYS_UpdateOnline_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        myApp.checkFont()
        myApp.SetTitleFont(Me, False)
        ' This registry value is the installed date that ThongBaoPhienBanMoi compares against the
        ' online date.
        myApp.lastUpdate = RegReadRegistry(Reg_Key_LocalMachine, Reg_Key_ECUSVAR, "LastUpdate")
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' The timer is turned off before the check so that each enabling triggers only one check.
        Timer1.Enabled = False
        ThongBaoPhienBanMoi()
    End Sub


    Private Sub frmSYS_UpdateOnline_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
    End Sub
    ''' <summary>
    ''' Lấy tiến trình theo tên (không có đuôi .exe), trừ tiến trình này
    ''' </summary>
    ''' <param name="processname"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetaProcess(ByVal processname As String) As Process
        ' When several processes match, the first element of the filtered array is returned.
        Dim processes As Process() = Array.FindAll(Process.GetProcessesByName(processname), Function(p) p.Id <> Process.GetCurrentProcess().Id)
        If processes.Length > 0 Then
            GetaProcess = processes(0)
        Else
            GetaProcess = Nothing
        End If
    End Function
    Public Sub myMouseFree()
        Me.Cursor = Cursors.Default
    End Sub
End Class
