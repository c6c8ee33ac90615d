Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Text
Imports Microsoft.Win32

Public Class UpdaterTests
    ''' <summary>
    ''' The server publishes these bytes as the installer, and the download must match them exactly.
    ''' </summary>
    Private Shared ReadOnly Installer() As Byte = Encoding.ASCII.GetBytes("MZ installer stand-in")

    ''' <summary>
    ''' Also removes DateDownload (no error if absent), so each test starts with no recorded
    ''' download.
    ''' </summary>
    Private Shared Sub SetInstalled(ByVal lastUpdate As String)
        Using k As RegistryKey = Registry.LocalMachine.CreateSubKey(mdUpdateOnline.Reg_Key_ECUSVAR)
            k.SetValue("LastUpdate", lastUpdate)
            k.DeleteValue("DateDownload", False)
        End Using
    End Sub

    Private Shared Function DateDownload() As String
        Return mdUpdateOnline.RegReadRegistry(Registry.LocalMachine, mdUpdateOnline.Reg_Key_ECUSVAR, "DateDownload")
    End Function

    Private Shared ReadOnly Downloaded As String = Path.Combine(Application.StartupPath, "ECUSSIGNUpdateAuto.exe")

    <Fact>
    Public Sub ASecondUpdaterEndsAtOnce()
        Dim folder As String = Repo("003_ECUSSIGNUpdater/src/bin/Debug/net48")
        ' The same start information is used for both instances, so they differ only in which one
        ' started first.
        Dim start As New ProcessStartInfo(Path.Combine(folder, "ECUSSIGNUpdater"), "ECUSSIGNUpdater.exe") With {.WorkingDirectory = folder, .UseShellExecute = False}
        Dim first As Process = Process.Start(start)
        Try
            ' Gives the first instance time to start before the second one is launched.
            Threading.Thread.Sleep(3000)
            Dim second As Process = Process.Start(start)
            ' The second instance must end by itself within 10 s with exit code 0 while the first
            ' keeps running; the first is always killed afterwards.
            Assert.True(second.WaitForExit(10000))
            Assert.Equal(0, second.ExitCode)
            Assert.False(first.HasExited)
        Finally
            first.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub TheTimedCheckDownloadsANewerInstallerBesideTheProgram()
        ' The server date 20/12 is newer than the installed 01/12, and the version 10.0.0 is above
        ' the running program's, so a download is due and its date is recorded as DateDownload.
        Publish("20/12/2026", Installer)
        SetInstalled("01/12/2026")
        File.Delete(Downloaded)
        Assert.True(New frmMain().checkUpdateProduct())
        Assert.Equal(Installer, File.ReadAllBytes(Downloaded))
        Assert.Equal("20/12/2026", DateDownload())
    End Sub

    <Fact>
    Public Sub TheTimedCheckDownloadsNothingWhenCurrentOlderOrOffline()
        Publish("20/12/2026", Installer)
        ' With equal dates nothing is due, and a reachable server leaves isInternetError False.
        SetInstalled("20/12/2026")
        File.Delete(Downloaded)
        Assert.False(New frmMain().checkUpdateProduct())
        Assert.False(isInternetError)
        ' A newer date but a version 1.0.0 below the running program's still downloads nothing.
        Publish("20/12/2026", Installer, "1.0.0")
        SetInstalled("01/12/2026")
        Call New frmMain().checkUpdateProduct()
        Assert.False(File.Exists(Downloaded))
        ' With the server unreachable the check returns False, sets isInternetError and records no
        ' DateDownload.
        Down()
        SetInstalled("01/12/2026")
        Assert.False(New frmMain().checkUpdateProduct())
        Assert.True(isInternetError)
        Assert.False(File.Exists(Downloaded))
        Assert.Equal("", DateDownload())
    End Sub

    ' Answers Mono's message box by the button that reads answer, and tells what it asked.
    Private Shared Sub Answer(ByVal answer As String, ByVal asked As Action(Of String))
        OnShown(Of Form)(Sub(f)
                             ' Strips "&" because a button's text may hold a mnemonic marker, and
                             ' the answer is matched without it.
                             asked(f.Text & " " & String.Join(" ", f.Controls.Cast(Of Control).Select(Function(c) c.Text)))
                             For Each c As Control In f.Controls
                                 If c.Text.Replace("&", "") = answer Then CType(c, Button).PerformClick()
                             Next
                         End Sub)
    End Sub

    <Fact>
    Public Sub TheTrayMenuShowsProductInformationAndExitsOnYesOnly()
        Dim frm As New frmMain
        frm.Show()
        Dim product As String = Nothing
        OnShown(Of frmThongTinSP)(Sub(f)
                                      product = f.lblSanPham.Text & " " & f.lblPhienBan.Text
                                      f.cmdDong.PerformClick()
                                  End Sub)
        frm.ThôngTinSảnPhẩmToolStripMenuItem.PerformClick()
        Assert.Equal(Application.ProductName & " Phiên bản: " & Application.ProductVersion, product)
        Dim asked As String = ""
        ' Answering No leaves the main form open; answering Yes disposes it.
        Answer("No", Sub(text) asked = text)
        frm.mnuThoat.PerformClick()
        Assert.Equal("0 Yes No", asked)
        Assert.False(frm.IsDisposed)
        Answer("Yes", Sub(text) asked = text)
        frm.mnuThoat.PerformClick()
        Assert.True(frm.IsDisposed)
    End Sub

    <Fact>
    Public Sub DoubleClickingTheTrayIconOpensTheUpdateScreenAndMinimisingHidesTheMainForm()
        Dim frm As New frmMain
        frm.Show()
        Dim opened As Boolean
        OnShown(Of frmSYS_UpdateOnline)(Sub(f)
                                            opened = True
                                            f.cmdDong.PerformClick()
                                        End Sub)
        ' NotifyIcon offers no public way to raise a double click, so the non-public
        ' OnMouseDoubleClick is invoked with a left-button event of two clicks.
        GetType(NotifyIcon).GetMethod("OnMouseDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm.NotifyIcon1, {New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0)})
        Assert.True(opened)
        frm.Visible = True
        frm.WindowState = FormWindowState.Normal
        frm.WindowState = FormWindowState.Minimized
        ' Lets the form handle the resize to Minimized before Visible is checked.
        Application.DoEvents()
        Assert.False(frm.Visible)
        frm.Close()
    End Sub

    ' Opens the online update screen as the tray icon does and returns it once it has asked the server.
    Private Shared Function OpenUpdateScreen() As frmSYS_UpdateOnline
        Dim frm As New frmSYS_UpdateOnline
        frm.Show()
        frm.ThongBaoPhienBanMoi()
        Return frm
    End Function

    <Fact>
    Public Sub TheUpdateScreenOffersANewerVersion()
        Publish("20/12/2026", Installer)
        SetInstalled("01/12/2026")
        Using frm As frmSYS_UpdateOnline = OpenUpdateScreen()
            ' The message quotes the installed date from the registry and the server's date, and
            ' updating is enabled.
            Assert.Contains("đang dùng cập nhật ngày 01/12/2026", frm.txtMsg.Text)
            Assert.Contains("mới nhất cập nhật ngày 20/12/2026", frm.txtMsg.Text)
            Assert.True(frm.cmdCapNhat.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub TheUpdateScreenSaysCurrentOrNoInternet()
        Publish("20/12/2026", Installer)
        SetInstalled("20/12/2026")
        Using frm As frmSYS_UpdateOnline = OpenUpdateScreen()
            ' Equal dates give the up-to-date message, and updating is disabled.
            Assert.Contains("Phiên bản bạn đang dùng là phiên bản mới nhất.", frm.txtMsg.Text)
            Assert.False(frm.cmdCapNhat.Enabled)
        End Using
        ' With the server unreachable, only the "no information" message shows, and updating stays
        ' disabled.
        Down()
        SetInstalled("01/12/2026")
        Using frm As frmSYS_UpdateOnline = OpenUpdateScreen()
            Assert.Contains("Không lấy được thông tin về phiên bản mới", frm.txtMsg.Text)
            Assert.False(frm.cmdCapNhat.Enabled)
        End Using
    End Sub

    ' Thực hiện ends the process that runs it, so a test clicks it in a child runner that runs that
    ' test alone, with the installer of this version published, and returns what the installer
    ' wrote in the folder Update, or Nothing when it did not run.
    Private Shared Function ClickThucHienInAChild(ByVal test As String, ByVal version As String, ByVal stale As Boolean) As String
        ' The Update folder is recreated empty, so an ECUSSIGNUpdateAuto.ran found there was
        ' written during this run.
        Dim update As String = Path.Combine(Application.StartupPath, "Update")
        If Directory.Exists(update) Then Directory.Delete(update, True)
        Directory.CreateDirectory(update)
        Dim installer As String = Repo("stubs/ECUSSIGNUpdateAuto/bin/Debug/net48/ECUSSIGNUpdateAuto.exe")
        ' The stale copy writes its .ran file in Update too if it is started, so a Nothing result
        ' proves it was not.
        If stale Then File.Copy(installer, Path.Combine(update, "ECUSSIGNUpdateAuto.exe"))
        Dim start As New ProcessStartInfo("mono", "xunit.console.exe Tests.dll -noappdomain -method " & GetType(UpdaterTests).FullName & "." & test) With {.WorkingDirectory = Application.StartupPath, .UseShellExecute = False}
        start.EnvironmentVariables("ECUS_THUC_HIEN") = "1"
        ' Publish calls Up, which sets DefaultWebProxy, so it must come before the proxy address
        ' is copied into the child's http_proxy.
        Publish("20/12/2026", File.ReadAllBytes(installer), version)
        start.EnvironmentVariables("http_proxy") = CType(Net.WebRequest.DefaultWebProxy, Net.WebProxy).Address.ToString()
        ' 01/12 is older than the published 20/12, so the child sees a newer version.
        SetInstalled("01/12/2026")
        Dim child As Process = Process.Start(start)
        Assert.True(child.WaitForExit(60000))
        Dim ran As String = Path.Combine(update, "ECUSSIGNUpdateAuto.ran")
        ' The installer runs as its own process and may finish after the child exits, so this
        ' waits up to 50 × 200 ms = 10 s for its file.
        For i As Integer = 1 To 50
            If File.Exists(ran) Then Return File.ReadAllText(ran)
            Threading.Thread.Sleep(200)
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' In the parent this returns False and the test body runs; in the child it clicks Thực hiện on
    ''' a screen that has already asked the server, then returns True so the test stops there.
    ''' </summary>
    Private Shared Function InTheChild() As Boolean
        If Environment.GetEnvironmentVariable("ECUS_THUC_HIEN") <> "1" Then Return False
        OpenUpdateScreen().cmdCapNhat.PerformClick()
        Return True
    End Function

    ' A running ECUSSIGN (here a copy of sleep by that name) is ended, so that the installer can
    ' replace its files.
    <Fact>
    Public Sub ThucHienStartsTheDownloadedInstallerAndEndsTheProgramAndECUSSIGN()
        If InTheChild() Then Return
        Dim ecussign As String = Path.Combine(Folder, "ECUSSIGN")
        ' The process named ECUSSIGN sleeps for 60 s, so it only ends within 5 s if the updater
        ' ends it.
        File.Copy("/bin/sleep", ecussign, True)
        Dim running As Process = Process.Start(ecussign, "60")
        ' The installer started by the child got "1" as its arguments.
        Assert.Equal("1", ClickThucHienInAChild(MethodBase.GetCurrentMethod().Name, "10.0.0", False))
        Assert.True(running.WaitForExit(5000))
    End Sub

    <Fact>
    Public Sub ThucHienRunsNoStaleInstallerWhenNothingNewerWasDownloaded()
        If InTheChild() Then Return
        ' With version 1.0.0 published, nothing newer is downloaded, and the stale installer in
        ' Update must not be started.
        Assert.Null(ClickThucHienInAChild(MethodBase.GetCurrentMethod().Name, "1.0.0", True))
    End Sub

    <Fact>
    Public Sub ADownloadErrorGoesToTheErrorDialog()
        Publish("20/12/2026", Installer)
        Dim shown As String = Nothing
        OnShown(Of frmErrHandle)(Sub(f)
                                     shown = f.txtErrorDescription.Text
                                     f.cmdDong.PerformClick()
                                 End Sub)
        ' The server answers 404 for a file it doesn't have; the download returns False, and the
        ' error dialog shows that status.
        Assert.False(New frmMain().CopyURLToFile("http://updates.example/ecus/Missing.EXE"))
        Assert.Contains("404", shown)
    End Sub

    <Fact>
    Public Sub ErrorLogGivesTheFirewallHintWhenTheServerCantBeReached()
        Dim told As String = Nothing
        OnMessage(Sub(text) told = text)
        OnShown(Of frmErrHandle)(Sub(f) f.cmdDong.PerformClick())
        ' With "Unable to connect to the remote server" as the inner exception, the message the
        ' user sees starts with the connection hint naming the server and mentions the firewall
        ' and proxy settings.
        ErrorLog.ErrHandle(New Exception("Lỗi", New Exception("Unable to connect to the remote server")), "Thử", Nothing, "Lời của nơi gọi")
        Assert.StartsWith("Không thể kết nối tới Hải quan với địa chỉ [updates.example]", told)
        Assert.Contains("tường lửa[Fire wall] hoặc thiết lập proxy", told)
    End Sub
End Class
