Imports System.IO
Imports System.Linq
Imports System.Text

Public Class SendErrorTests
    ''' <summary>
    ''' The server saves each POSTed report as a separate file in this folder.
    ''' </summary>
    Private Shared ReadOnly Reports As String = Path.Combine(Server.Folder, "ServiceError")

    ' Fills the form as the user does, clicks Gửi lỗi and returns the message that the user sees.
    Private Shared Function Send(ByVal contact As String, ByVal phone As String, ByVal description As String) As String
        ' Cleared before each send, so Single() and the Directory.Exists checks see only this
        ' send's report.
        If Directory.Exists(Reports) Then Directory.Delete(Reports, True)
        Dim told As String = Nothing
        ' The error text is set before Show; a successful send must carry it inside the
        ' errorDescription element.
        Using frm As New frmSendError With {.key_ErrorDescription = "System.Exception: Lỗi kỹ thuật"}
            frm.Show()
            frm.txtNguoiLienHe.Text = contact
            frm.txtDienThoai.Text = phone
            frm.txtEmail.Text = "a@b.example"
            frm.txtErrComment.Text = description
            ' Set up just before the click, because the click ends in a modal message box whose
            ' text this captures.
            OnMessage(Sub(text) told = text)
            frm.cmdGuiLoi.PerformClick()
        End Using
        Return told
    End Function

    <Fact>
    Public Sub AFilledReportReachesTheServerAndTheContactIsKept()
        Up()
        ' The log's content must reach the report as Base64 of its bytes, and deleting Config.xml
        ' checks that sending recreates it.
        File.WriteAllText(Path.Combine(Application.StartupPath, "EcusErr.log"), "EcusErr log line")
        File.Delete(Path.Combine(Application.StartupPath, "Config.xml"))
        Assert.Equal("Đã gửi xong, cám ơn bạn đã gửi thông tin lỗi đến nhà cung cấp ", Send("Nguyễn Văn A", "0901234567", "Bấm nút thì lỗi"))
        Assert.True(File.Exists(Path.Combine(Application.StartupPath, "Config.xml")))
        Dim report As String = File.ReadAllText(Directory.GetFiles(Reports).Single())
        Assert.Contains("Bấm nút thì lỗi", report)
        Assert.Contains("Nguyễn Văn A", report)
        Assert.Contains("<errorDescription>System.Exception: Lỗi kỹ thuật</errorDescription>", report)
        Assert.Contains(Convert.ToBase64String(Encoding.ASCII.GetBytes("EcusErr log line")), report)
        ' A new form opened after a successful send shows the contact and phone again, so they are
        ' kept between forms.
        Using frm As New frmSendError
            frm.Show()
            Assert.Equal("Nguyễn Văn A", frm.txtNguoiLienHe.Text)
            Assert.Equal("0901234567", frm.txtDienThoai.Text)
        End Using
    End Sub

    ' The phone that the user types and the company's name in Config.xml may hold & or <.
    <Fact>
    Public Sub AReportWithAnAmpersandIsSentAsWellFormedXml()
        Up()
        Dim config As String = Path.Combine(Application.StartupPath, "Config.xml")
        ' The company name is stored escaped; the report is loaded as XML later, which fails if
        ' either this or the phone's & and < reach it unescaped.
        File.WriteAllText(config, "<Config><HaiQuan /><UserInfo><Key_TenDN>Công ty A &amp; B</Key_TenDN></UserInfo><Key /></Config>")
        Try
            Assert.Equal("Đã gửi xong, cám ơn bạn đã gửi thông tin lỗi đến nhà cung cấp ", Send("Nguyễn Văn A", "0901 & <0902>", "Bấm nút thì lỗi"))
        Finally
            File.Delete(config)
        End Try
        Dim report As New Xml.XmlDocument
        report.Load(Directory.GetFiles(Reports).Single())
        Assert.Equal("Công ty A & B", report.SelectSingleNode("/root/thongTinDoanhNghiep/tenDN").InnerText)
        ' The "<B>" in moTaLoi's text comes back as text, so the markup is escaped inside that
        ' element and the phone's "& <0902>" stays readable.
        Assert.Contains("Dien thoai: <B>0901 & <0902></B>", report.SelectSingleNode("/root/moTaLoi").InnerText)
    End Sub

    <Theory>
    <InlineData("", "0901234567", "Bấm nút thì lỗi", "Bạn phải nhập người liên hệ")>
    <InlineData("Nguyễn Văn A", "", "Bấm nút thì lỗi", "Bạn phải nhập điện thoại người liên hệ")>
    <InlineData("Nguyễn Văn A", "0901234567", "", "Bạn phải nhập nội dung mô tả thao tác lỗi")>
    Public Sub AnEmptyRequiredFieldIsNamedAndNothingIsSent(ByVal contact As String, ByVal phone As String, ByVal description As String, ByVal message As String)
        Up()
        Assert.Equal(message, Send(contact, phone, description))
        ' No folder means the server received no POST.
        Assert.False(Directory.Exists(Reports))
    End Sub

    <Fact>
    Public Sub WithTheServerDownTheUserIsToldSendingFailed()
        ' Routes requests to a port where nothing listens.
        Down()
        Assert.Equal("Có lỗi khi gửi thông tin lỗi", Send("Nguyễn Văn A", "0901234567", "Bấm nút thì lỗi"))
        Assert.False(Directory.Exists(Reports))
    End Sub
End Class
