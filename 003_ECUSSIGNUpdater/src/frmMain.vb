Imports System.IO
Imports System.Net

Public Class frmMain
    ''' <summary>
    ''' Counts timer ticks so the check runs once per ten ticks: it starts at 0, so the first tick
    ''' checks and resets it to 1, ticks two to ten raise it to 10, and the eleventh tick checks
    ''' again.
    ''' </summary>
    Dim CountToCheck As Long = 0
    ''' <summary>
    ''' Set around the download in checkUpdateProduct; while it is True, TimeShow_Tick skips the
    ''' check.
    ''' </summary>
    Dim isDownloading As Boolean
    Dim CurrentProduct As String
    Dim currentDate, newDate, DateDownload As Date

    Private Sub TimeShow_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimeShow.Tick
        ''Thực hiện hiển thị thông tin sản phẩm sau một khoảng xác định
        If CountToCheck Mod 10 = 0 Then
            CountToCheck = 1
        Else
            CountToCheck = CountToCheck + 1
            Exit Sub
        End If

        If isDownloading = True Then Exit Sub

        ' isShow is set True in the constructor, and the check runs only while it stays True.
        If isShow = False Then Exit Sub

        checkUpdateProduct()
    End Sub

    Public Function checkUpdateProduct() As Boolean
        'Return check result
        'If nothing is updated to system => return false
        Try
            CurrentProduct = RegReadRegistry(Reg_Key_LocalMachine, Reg_Key_ECUSVAR, "LastUpdate")
            currentDate = StringToDate(CurrentProduct, "dd/mm/yyyy")
            Dim tmpUpdateDate As String
            tmpUpdateDate = RegReadRegistry(Reg_Key_LocalMachine, Reg_Key_ECUSVAR, "DateDownload")
            ' With no recorded download date, the installed date stands in, so any newer remote
            ' date counts as not yet downloaded.
            If tmpUpdateDate = "" Then
                DateDownload = currentDate
            Else
                DateDownload = StringToDate(tmpUpdateDate, "dd/mm/yyyy")
            End If
            Dim returnDownload As Boolean = False
            Dim LastUpdateNotice As String = "Đã có phiên bản cập nhật mới nhất của ECUSSIGN " + "ngày " + CurrentProduct + ", bạn hãy click chuột vào đây để lấy bản cập nhật mới nhất về"
            ' An empty result from GetLastUpdate is treated as a connection failure and sets
            ' isInternetError; no download happens then.
            LastUpdateNotice = GetLastUpdate()
            If LastUpdateNotice <> "" Then
                newDate = StringToDate(LastUpdateNotice, "dd/mm/yyyy")
                ' A download needs a remote date later than both the installed date and the last
                ' downloaded date, so with installed 01/03, downloaded 15/03 and remote 15/03
                ' nothing is fetched again.
                If newDate > currentDate Then
                    If DateDownload < newDate Then
                        LastUpdateNotice = "Phiên bản ECUSSIGN của bạn cập nhật ngày " + CurrentProduct + ControlChars.CrLf + " Đã có phiên bản cập nhật mới nhất của ECUSSIGN  ngày " + LastUpdateNotice + ", bạn hãy click chuột vào đây để lấy bản mới nhất về"
                        returnDownload = True
                    End If
                Else
                    returnDownload = False
                End If
                isInternetError = False
            Else
                isInternetError = True

            End If
            isDownloading = True
            If returnDownload = True Then
                Me.Text = "Auto Updater ECUSSIGN (Downloading...)"
                CopyURLToFile("http://updates.example/ecus/ECUSSIGNUpdateAuto.EXE")
                Me.Text = "Auto Updater ECUSSIGN"
            End If
            isDownloading = False
            ' Reports whether a download was attempted; CopyURLToFile's own result is not used
            ' here.
            checkUpdateProduct = returnDownload

            Exit Function
        Catch ex As Exception
            ' If reporting the error throws too, that error is ignored and the function returns
            ' False.
            Try
                ErrHandle(ex, "checkUpdateProduct")
            Catch
            End Try

        End Try
    End Function
    ''' <summary>
    ''' Fetches the installer only when its published version is higher than the running program's
    ''' version, and returns True only after the file is saved and the date is recorded.
    ''' </summary>
    Public Function CopyURLToFile(ByVal RemoteUri As String) As Boolean
        CopyURLToFile = False

        Dim objWebclient As New WebClient
        Try
            ' The installer's version text (version|...) is published beside it, as a .txt file.
            Dim line As String
            Using objStreamReader As New StreamReader(objWebclient.OpenRead(Path.ChangeExtension(RemoteUri, "txt")))
                line = objStreamReader.ReadToEnd()
            End Using
            If line <> "" Then
                Dim aStr() As String = Split(line, "|")
                If New Version(aStr(0)) > Reflection.Assembly.GetEntryAssembly.GetName.Version Then
                    ' Any earlier copy is deleted before the new installer is written to the
                    ' startup folder.
                    If FileIO.FileSystem.FileExists(Application.StartupPath + "\ECUSSIGNUpdateAuto.exe") Then
                        Kill(Application.StartupPath + "\ECUSSIGNUpdateAuto.exe")
                    End If
                    objWebclient.DownloadFile(RemoteUri, Application.StartupPath + "\ECUSSIGNUpdateAuto.exe")
                    ' Records newDate, which checkUpdateProduct sets, so this must run after that
                    ' assignment.
                    RegWriteRegistry(Reg_Key_LocalMachine, Reg_Key_ECUSVAR, "DateDownload", Format(newDate, "dd/MM/yyyy"))
                    CopyURLToFile = True
                End If
            End If
        Catch ex As Exception
            Try
                ErrHandle(ex, "CopyURLFile")
            Catch
            End Try
            CopyURLToFile = False
        Finally
            ' Runs on both success and failure.
            objWebclient.Dispose()
        End Try
        Return CopyURLToFile
    End Function

    Private Function IsCheckProcess(ByVal namePro As String) As Boolean
        Dim returnFunc As Boolean = False
        Try
            Dim mp() As Process = Process.GetProcessesByName(namePro)

            ' The count includes the calling process, so only a second running copy makes this
            ' True.
            If Not (mp Is Nothing) AndAlso mp.Length > 1 Then
                returnFunc = True
                Exit Try
            End If
        Catch ex As Exception
        End Try
        Return returnFunc
    End Function
    ''' <summary>
    ''' A second copy ends here before the form is built; otherwise the timer fires every 60000 ms,
    ''' so checks run about every ten minutes.
    ''' </summary>
    Public Sub New()

        ' check process exist
        If IsCheckProcess(APP_NAME_AUTO) Then
            End
        End If
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        TimeShow.Interval = 6000 * 10

        isShow = True
        TimeShow.Start()
    End Sub
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        checkFont()
        ' The window is hidden as soon as it loads.
        Me.Visible = False
    End Sub

    Private Sub frmMain_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Minimizing hides the window and shows the tray icon in its place.
        If Me.WindowState = FormWindowState.Minimized Then
            NotifyIcon1.Visible = True
            Me.Visible = False
        End If
    End Sub
    Private Sub mnuThoat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuThoat.Click
        ' The form closes only when the user answers Yes.
        If MsgBox("Bạn có chắc chắn thoát khỏi chương trình không?", vbYesNo, 0) = vbYes Then
            Me.Close()
        End If
    End Sub

    Private Sub NotifyIcon1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        frmSYS_UpdateOnline.ShowDialog()
    End Sub

    Private Sub ThôngTinSảnPhẩmToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ThôngTinSảnPhẩmToolStripMenuItem.Click
        frmThongTinSP.ShowDialog()
    End Sub
End Class
