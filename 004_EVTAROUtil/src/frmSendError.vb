Imports System.Runtime.InteropServices
Imports System.Xml

''' <summary>
''' Windows Forms dialog that collects a contact name, phone, email and a description of a failure,
''' then posts an XML error report over HTTP and tells the user whether it arrived. The caller sets
''' key_ErrorDescription, and optionally objfrmErr, before showing the form; Load hides that other
''' form, shows the technical text and prefills the contact boxes from the registry. The send button
''' checks the required boxes, writes the contact details back to the registry, advances the
''' progress bar and calls sendError. sendError reads company and product details from the XML
''' config file, builds the report as one XML string with the log file embedded as base64, and
''' passes it to SendMessage. SendMessage posts it synchronously and returns the reply text, or an
''' empty string on failure, which the caller treats as the failure signal; sendError1 builds a
''' similar report node by node through the DOM.
''' </summary>
Public Class frmSendError
    Inherits System.Windows.Forms.Form
    Private Declare Sub keybd_event Lib "user32" (ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwFlags As Long, ByVal dwExtraInfo As Long)
    ''' <summary>
    ''' Endpoint that SendMessage posts every report to.
    ''' </summary>
    Private Const cmsSOAPListener As String = "http://errors.example/ServiceError/ServiceError.asp"
    ''' <summary>
    ''' Name written into the logFile element by sendError1; sendError writes the same name
    ''' literally and reads that file from the startup folder.
    ''' </summary>
    Private Const LogFile = "EcusErr.log"

    ''' <summary>
    ''' Must be set before the form loads: Load copies it into txtErrTechnical, and sendError sends
    ''' the text box, while sendError1 sends this field directly.
    ''' </summary>
    Public key_ErrorDescription As String
    ''' <summary>
    ''' Each dialog makes its own clsMyApp for registry access, config reading, XML escaping and
    ''' message boxes.
    ''' </summary>
    Dim myApp As New clsMyApp()
    ''' <summary>
    ''' Optional form that Load hides while this dialog is open.
    ''' </summary>
    Public WithEvents objfrmErr As frmErrHandle
    Const VK_MENU = &H12
    Const VK_SNAPSHOT = &H2C
    Const KEYEVENTF_KEYUP = &H2

    Private Sub cmdDong_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDong.Click
        Me.Close()
    End Sub

    Private Sub frmSendError_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
    End Sub

    Private Sub frmSendError_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both checks are needed because the caller may leave objfrmErr unset or may already have
        ' closed it; touching Visible on a disposed form throws ObjectDisposedException.
        If (Not objfrmErr Is Nothing) AndAlso (Not objfrmErr.IsDisposed) Then
            objfrmErr.Visible = False
        End If
        txtErrTechnical.Text = key_ErrorDescription
        ' These registry values are the ones cmdGuiLoi_Click saves, so contact details typed once
        ' come back the next time the dialog opens.
        txtNguoiLienHe.Text = myApp.RegReadRegistry(myApp.Reg_Key_Hive, myApp.Reg_Key_SendError, "NguoiLienHe")
        txtDienThoai.Text = myApp.RegReadRegistry(myApp.Reg_Key_Hive, myApp.Reg_Key_SendError, "DienThoai")
        txtEmail.Text = myApp.RegReadRegistry(myApp.Reg_Key_Hive, myApp.Reg_Key_SendError, "Email")
    End Sub

    Private Sub cmdGuiLoi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGuiLoi.Click
        ' Each check shows its message and focuses the empty box, and the first empty box ends the
        ' click, so email is the one contact field that may stay blank.
        If Me.CheckEmptyText(txtNguoiLienHe, "Bạn phải nhập người liên hệ") = False Then Exit Sub
        If Me.CheckEmptyText(txtDienThoai, "Bạn phải nhập điện thoại người liên hệ") = False Then Exit Sub
        If Me.CheckEmptyText(txtErrComment, "Bạn phải nhập nội dung mô tả thao tác lỗi") = False Then Exit Sub
        Try
            ' Contact details are saved before the send starts, so they are kept even if sending
            ' fails afterwards.
            myApp.RegWriteRegistry(myApp.Reg_Key_Hive, myApp.Reg_Key_SendError, "NguoiLienHe", txtNguoiLienHe.Text)
            myApp.RegWriteRegistry(myApp.Reg_Key_Hive, myApp.Reg_Key_SendError, "DienThoai", txtDienThoai.Text)
            myApp.RegWriteRegistry(myApp.Reg_Key_Hive, myApp.Reg_Key_SendError, "Email", txtEmail.Text)
            ProgressBar1.Visible = True
            ' The bar starts at 10 and gains 10 on each of five 200 ms pauses, reaching 60;
            ' SendMessage adds three more steps to 90 and then sets 100. Refresh is needed because
            ' the loop blocks the UI thread and nothing would repaint otherwise.
            ProgressBar1.Value = 10
            For idx As Integer = 1 To 5
                System.Threading.Thread.Sleep(200)
                ProgressBar1.Value = ProgressBar1.Value + 10
                Me.Refresh()
            Next
            Call sendError()
        Catch ex As Exception
            ' Inside a Catch, Err.Description holds the caught exception's message; sendError
            ' traps its own failures, so this covers the registry writes and the progress steps.
            Me.myApp.MsgBox("Có lỗi khi gửi thông tin " & vbCrLf & Err.Description, 0, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the report through DOM calls instead of a string, so InnerText escapes each value and
    ''' no XMLData pass is needed. Besides the fields sendError sends, it embeds error.rar, and it
    ''' adds Tempts\Error.HTML when that file exists.
    ''' </summary>
    Public Sub sendError1()
        Dim moTaLoi As String
        Dim maDoanhNghiep As String
        Dim tenDoanhNghiep As String
        Dim dienThoaiFax As String
        Dim email As String
        Dim productionKey As String
        Dim maHQ As String
        Dim tenHQ As String
        Dim diaChi As String
        Dim thongTinDoanhNghiep As String
        Dim dtNLH As String
        Dim nguoiLienHe As String
        Dim dateStartUse As String
        Dim lastUpdate As String
        Try
            Dim oDom As New XmlDocument
            Dim oBinHexNode As XmlElement
            Dim oHeaderNode, oNodeNew As XmlNode
            Dim oBodyNode As XmlElement

            ' Called before Load, because XmlDocument.Load throws when the file is missing.
            myApp.createFileConfigIfNotExists()
            oDom.Load(myApp.AppStartupPath + "\" & myApp.CONFIG_FILE)
            maHQ = myApp.readFormFileConfig(oDom, myApp.CONFIG_NODE_Haiquan & "MaHQ")
            tenHQ = myApp.readFormFileConfig(oDom, myApp.CONFIG_NODE_Haiquan & "TenHQ")
            maDoanhNghiep = myApp.readFormFileConfig(oDom, myApp.CONFIG_NODE_UserInfo & "Key_MADN")
            tenDoanhNghiep = myApp.readFormFileConfig(oDom, myApp.CONFIG_NODE_UserInfo & "Key_TenDN")
            diaChi = myApp.readFormFileConfig(oDom, myApp.CONFIG_NODE_UserInfo & "DiaChiDNGC")
            dienThoaiFax = myApp.readFormFileConfig(oDom, myApp.CONFIG_NODE_UserInfo & "DTFAXDNGC")
            email = myApp.readFormFileConfig(oDom, myApp.CONFIG_NODE_UserInfo & "EMail")
            dtNLH = myApp.readFormFileConfig(oDom, myApp.CONFIG_NODE_UserInfo & "DT_NLH")
            nguoiLienHe = myApp.readFormFileConfig(oDom, myApp.CONFIG_NODE_UserInfo & "NguoiLH")
            productionKey = myApp.readFormFileConfig(oDom, myApp.CONFIG_NODE_Key & "ProductKey")
            ' Writes the loaded document back to the same path after the reads, so any change made
            ' to it while reading ends up on disk.
            oDom.Save(myApp.AppStartupPath + "\" & myApp.CONFIG_FILE)
            lastUpdate = myApp.lastUpdate
            dateStartUse = ""
            thongTinDoanhNghiep = ""
            ' Plain-text summary with a literal <BR> marker and CRLF after each line; the same
            ' text becomes the text of the thongTinDoanhNghiep element.
            thongTinDoanhNghiep &= "SanPham:" + myApp.APP_NAME & "<BR>" & vbCrLf
            thongTinDoanhNghiep &= "Version:" + myApp.glbVersion & "<BR>" & vbCrLf
            thongTinDoanhNghiep &= "lastUpdate:" + lastUpdate & "<BR>" & vbCrLf
            thongTinDoanhNghiep &= "dateStartUse:" + dateStartUse & "<BR>" & vbCrLf
            thongTinDoanhNghiep &= "maHQ:" + maHQ & "<BR>" & vbCrLf
            thongTinDoanhNghiep &= "tenHQ:" + tenHQ & "<BR>" & vbCrLf
            thongTinDoanhNghiep &= "MaDN:" + maDoanhNghiep & "<BR>" & vbCrLf
            thongTinDoanhNghiep &= "TenDN:" + tenDoanhNghiep & "<BR>" & vbCrLf
            thongTinDoanhNghiep &= "DiaChi:" + diaChi & "<BR>" & vbCrLf
            thongTinDoanhNghiep &= "DienThoaiFax:" + dienThoaiFax & "<BR>" & vbCrLf
            thongTinDoanhNghiep &= "Email:" + email & "<BR>" & vbCrLf
            thongTinDoanhNghiep &= "NguoiLH:" + nguoiLienHe & "<BR>" & vbCrLf
            thongTinDoanhNghiep &= "DT_NLH:" + dtNLH & "<BR>" & vbCrLf
            thongTinDoanhNghiep &= "ProductionKey:" + productionKey & "<BR>" & vbCrLf
            moTaLoi = thongTinDoanhNghiep
            moTaLoi &= "====================KHACH HANG MO TA LOI ====================<BR>"
            moTaLoi &= Me.txtErrComment.Text
            moTaLoi &= "<BR>====================Technical error====================<BR>"
            moTaLoi &= Err.Description

            Dim doc As New XmlDocument
            ' On an empty document ChildNodes.Item(0) is Nothing, and InsertBefore with a Nothing
            ' reference appends, so the declaration becomes the first child.
            oHeaderNode = doc.CreateProcessingInstruction("xml", "version='1.0'")
            oHeaderNode = doc.InsertBefore(oHeaderNode, doc.ChildNodes.Item(0))
            ' The root is built detached and only appended to the document once every child is in
            ' place, so it follows the declaration.
            oBodyNode = doc.CreateElement("root")
            ' Declares the dt prefix used for the bin.base64 type markers on the file data
            ' elements.
            oBodyNode.SetAttribute("xmlns:dt", "urn:schemas-microsoft-com:datatypes")

            oHeaderNode = doc.CreateElement("app")
            oHeaderNode.InnerText = myApp.APP_NAME
            oBodyNode.AppendChild(oHeaderNode)

            oHeaderNode = doc.CreateElement("version")
            oHeaderNode.InnerText = myApp.glbVersion
            oBodyNode.AppendChild(oHeaderNode)

            oHeaderNode = doc.CreateElement("lastUpdate")
            oHeaderNode.InnerText = lastUpdate
            oBodyNode.AppendChild(oHeaderNode)

            oHeaderNode = doc.CreateElement("dateStartUse")
            oHeaderNode.InnerText = dateStartUse
            oBodyNode.AppendChild(oHeaderNode)

            oHeaderNode = doc.CreateElement("maDoanhNghiep")
            oHeaderNode.InnerText = maDoanhNghiep
            oBodyNode.AppendChild(oHeaderNode)

            oHeaderNode = doc.CreateElement("maHQ")
            oHeaderNode.InnerText = maHQ
            oBodyNode.AppendChild(oHeaderNode)

            oHeaderNode = doc.CreateElement("tenHQ")
            oHeaderNode.InnerText = tenHQ
            oBodyNode.AppendChild(oHeaderNode)

            ' thong tin doanh nghiep
            oHeaderNode = doc.CreateElement("thongTinDoanhNghiep")
            ' Setting InnerText first and then appending maDN and the following fields gives mixed
            ' content, the summary text followed by one child per field, the same shape sendError
            ' writes.
            oHeaderNode.InnerText = thongTinDoanhNghiep
            oBodyNode.AppendChild(oHeaderNode)

            oNodeNew = doc.CreateElement("maDN")
            oNodeNew.InnerText = maDoanhNghiep
            oHeaderNode.AppendChild(oNodeNew)

            oNodeNew = doc.CreateElement("tenDN")
            oNodeNew.InnerText = tenDoanhNghiep
            oHeaderNode.AppendChild(oNodeNew)

            oNodeNew = doc.CreateElement("diaChi")
            oNodeNew.InnerText = diaChi
            oHeaderNode.AppendChild(oNodeNew)

            oNodeNew = doc.CreateElement("dienThoaiFax")
            oNodeNew.InnerText = dienThoaiFax
            oHeaderNode.AppendChild(oNodeNew)

            oNodeNew = doc.CreateElement("email")
            oNodeNew.InnerText = email
            oHeaderNode.AppendChild(oNodeNew)

            oNodeNew = doc.CreateElement("nguoiLH")
            oNodeNew.InnerText = nguoiLienHe
            oHeaderNode.AppendChild(oNodeNew)

            oNodeNew = doc.CreateElement("DT_NLH")
            oNodeNew.InnerText = dtNLH
            oHeaderNode.AppendChild(oNodeNew)

            oNodeNew = doc.CreateElement("productionKey")
            oNodeNew.InnerText = productionKey
            oHeaderNode.AppendChild(oNodeNew)
            ' end thong tin doanh nghiep
            oHeaderNode = doc.CreateElement("moTaLoi")
            ' Joins the contact details typed in the dialog with the user's description; the <B>
            ' and <BR> markers are escaped by InnerText and travel as text.
            oHeaderNode.InnerText = "Nguoi lien he: <B>" & txtNguoiLienHe.Text & "</B><BR>Dien thoai: <B>" & txtDienThoai.Text & "</B><BR>Email: <B>" & txtEmail.Text & "</B><BR>====================KHACH HANG MO TA LOI ====================<BR>" & txtErrComment.Text
            oBodyNode.AppendChild(oHeaderNode)

            oHeaderNode = doc.CreateElement("errorDescription")
            oHeaderNode.InnerText = key_ErrorDescription
            oBodyNode.AppendChild(oHeaderNode)

            oHeaderNode = doc.CreateElement("logFile")
            oHeaderNode.InnerText = LogFile
            oBodyNode.AppendChild(oHeaderNode)
            oHeaderNode = doc.CreateElement("logFileData")
            oBodyNode.AppendChild(oHeaderNode)
            oBinHexNode = oHeaderNode
            ' Marks the element's text as base64 so the receiver can decode the embedded file.
            oBinHexNode.SetAttribute("dt", "urn:schemas-microsoft-com:datatypes", "bin.base64")
            ' ReadFileAsByteArray throws when the file is missing, which jumps to the outer Catch
            ' and abandons the whole send.
            oHeaderNode.InnerText = System.Convert.ToBase64String(ReadFileAsByteArray(myApp.AppStartupPath & "\EcusErr.log"))

            oHeaderNode = doc.CreateElement("errorFile")
            oHeaderNode.InnerText = "error.rar"
            oBodyNode.AppendChild(oHeaderNode)

            oHeaderNode = doc.CreateElement("errorFileData")
            oBodyNode.AppendChild(oHeaderNode)
            oBinHexNode = oHeaderNode
            oBinHexNode.SetAttribute("dt", "urn:schemas-microsoft-com:datatypes", "bin.base64")
            oHeaderNode.InnerText = System.Convert.ToBase64String(ReadFileAsByteArray(myApp.AppStartupPath & "\error.rar"))

            ' The server-side error page is attached only when it exists, so its absence does not
            ' stop the report.
            If FileIO.FileSystem.FileExists(myApp.AppStartupPath & "\Tempts\Error.HTML") Then
                oHeaderNode = doc.CreateElement("logFileServer")
                oHeaderNode.InnerText = "Error.HTML"
                oBodyNode.AppendChild(oHeaderNode)
                oHeaderNode = doc.CreateElement("logFileServerData")
                oBodyNode.AppendChild(oHeaderNode)
                oBinHexNode = oHeaderNode
                oHeaderNode.InnerText = System.Convert.ToBase64String(ReadBinData(myApp.AppStartupPath & "\Tempts\Error.HTML"))
            End If

            doc.AppendChild(oBodyNode)

            Dim svalue As String
            svalue = Me.SendMessage(doc)
            Me.ProgressBar1.Visible = False
            If svalue <> "" Then
                ' The reply is parsed only to confirm it is XML; a non-XML reply throws into the
                ' Catch, so the thank-you message appears only for a parseable reply.
                doc.LoadXml(svalue)
                myApp.MsgBox("Đã gửi xong, cám ơn bạn đã gửi thông tin lỗi đến nhà cung cấp ", 0, 0)
            Else
                ' the Server fail
                myApp.MsgBox("sendError1 Có lỗi khi gửi thông tin lỗi", 0, 0)
            End If
        Catch ex As Exception
            myApp.MsgBox("sendError2 Có lỗi khi gửi thông tin lỗi" & vbCrLf & Err.Description, 0, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Active send path: builds the report as one string and parses it before posting, so a
    ''' malformed report never leaves the machine.
    ''' </summary>
    Public Sub sendError()
        Dim moTaLoi As String
        Dim maDoanhNghiep As String
        Dim tenDoanhNghiep As String
        Dim dienThoaiFax As String
        Dim email As String
        Dim productionKey As String
        Dim maHQ As String
        Dim tenHQ As String
        Dim diaChi As String
        Dim thongTinDoanhNghiep As String
        Dim dtNLH As String
        Dim nguoiLienHe As String
        Dim dateStartUse As String
        Dim lastUpdate As String
        Dim doc As XmlDocument
        Try
            ' Busy cursor for the duration; it is reset on the success path and in the Catch.
            Me.myMouseBusy(Me)
            Dim oDom As New XmlDocument
            myApp.createFileConfigIfNotExists()
            oDom.Load(myApp.AppStartupPath + "\" & myApp.CONFIG_FILE)
            maHQ = myApp.readFormFileConfig(oDom, myApp.CONFIG_NODE_Haiquan & "MaHQ")
            tenHQ = myApp.readFormFileConfig(oDom, myApp.CONFIG_NODE_Haiquan & "TenHQ")
            maDoanhNghiep = myApp.readFormFileConfig(oDom, myApp.CONFIG_NODE_UserInfo & "Key_MADN")
            tenDoanhNghiep = myApp.readFormFileConfig(oDom, myApp.CONFIG_NODE_UserInfo & "Key_TenDN")
            diaChi = myApp.readFormFileConfig(oDom, myApp.CONFIG_NODE_UserInfo & "DiaChiDNGC")
            dienThoaiFax = myApp.readFormFileConfig(oDom, myApp.CONFIG_NODE_UserInfo & "DTFAXDNGC")
            email = myApp.readFormFileConfig(oDom, myApp.CONFIG_NODE_UserInfo & "EMail")
            dtNLH = myApp.readFormFileConfig(oDom, myApp.CONFIG_NODE_UserInfo & "DT_NLH")
            nguoiLienHe = myApp.readFormFileConfig(oDom, myApp.CONFIG_NODE_UserInfo & "NguoiLH")
            productionKey = myApp.readFormFileConfig(oDom, myApp.CONFIG_NODE_Key & "ProductKey")
            oDom.Save(myApp.AppStartupPath + "\" & myApp.CONFIG_FILE)
            lastUpdate = myApp.lastUpdate
            dateStartUse = ""
            doc = New XmlDocument
            ' Config and typed values pass through XMLData with StringType before concatenation,
            ' while APP_NAME and glbVersion go in as they are, and tenHQ is first converted by
            ' FontUnicode2TCVN. Inside thongTinDoanhNghiep and moTaLoi the <BR> and <B> markers
            ' are written pre-escaped, so after parsing they are text, not elements. The log comes
            ' from ReadBinData, which returns one byte instead of throwing when it cannot read,
            ' and errorFileData holds a fixed literal.
            Dim xml As String = "<root xmlns:dt='urn:schemas-microsoft-com:datatypes'><app>" & myApp.APP_NAME & "</app><version>" & myApp.glbVersion & "</version>  <lastUpdate>" & myApp.XMLData(lastUpdate, clsMyApp.MyDataType.StringType) & "</lastUpdate><dateStartUse></dateStartUse><maDoanhNghiep>" & myApp.XMLData(maDoanhNghiep, clsMyApp.MyDataType.StringType) & "</maDoanhNghiep> <maHQ>" & myApp.XMLData(maHQ, clsMyApp.MyDataType.StringType) & "</maHQ><tenHQ>" & myApp.XMLData(myApp.FontUnicode2TCVN(tenHQ), clsMyApp.MyDataType.StringType) & "</tenHQ><thongTinDoanhNghiep>SanPham:" & myApp.APP_NAME & "&lt;BR&gt;Version:" & myApp.glbVersion & "&lt;BR&gt;lastUpdate:" & myApp.XMLData(lastUpdate, clsMyApp.MyDataType.StringType) & "&lt;BR&gt;dateStartUse:" & dateStartUse & "&lt;BR&gt;maHQ:" & myApp.XMLData(maHQ, clsMyApp.MyDataType.StringType) & "&lt;BR&gt;tenHQ:" & myApp.XMLData(myApp.FontUnicode2TCVN(tenHQ), clsMyApp.MyDataType.StringType) & "&lt;BR&gt;MaDN:" & myApp.XMLData(maDoanhNghiep, clsMyApp.MyDataType.StringType) & "&lt;BR&gt;TenDN:" & myApp.XMLData(tenDoanhNghiep, clsMyApp.MyDataType.StringType) & "&lt;BR&gt;DiaChi:" & myApp.XMLData(diaChi, clsMyApp.MyDataType.StringType) & "&lt;BR&gt;DienThoaiFax:" & myApp.XMLData(dienThoaiFax, clsMyApp.MyDataType.StringType) & "&lt;BR&gt;Email:" & myApp.XMLData(email, clsMyApp.MyDataType.StringType) & "&lt;BR&gt;NguoiLH:" & myApp.XMLData(nguoiLienHe, clsMyApp.MyDataType.StringType) & "&lt;BR&gt;DT_NLH:" & myApp.XMLData(dtNLH, clsMyApp.MyDataType.StringType) & "&lt;BR&gt;ProductionKey:" & myApp.XMLData(productionKey, clsMyApp.MyDataType.StringType) & "&lt;BR&gt;<maDN>" & myApp.XMLData(maDoanhNghiep, clsMyApp.MyDataType.StringType) & "</maDN><tenDN>" & myApp.XMLData(tenDoanhNghiep, clsMyApp.MyDataType.StringType) & "</tenDN><diaChi>" & myApp.XMLData(diaChi, clsMyApp.MyDataType.StringType) & "</diaChi><dienThoaiFax>" & myApp.XMLData(dienThoaiFax, clsMyApp.MyDataType.StringType) & "</dienThoaiFax><email>" & myApp.XMLData(email, clsMyApp.MyDataType.StringType) & "</email><nguoiLH>" & myApp.XMLData(nguoiLienHe, clsMyApp.MyDataType.StringType) & "</nguoiLH><DT_NLH>" & myApp.XMLData(dtNLH, clsMyApp.MyDataType.StringType) & "</DT_NLH><productionKey>" & myApp.XMLData(productionKey, clsMyApp.MyDataType.StringType) & "</productionKey></thongTinDoanhNghiep><moTaLoi>Nguoi lien he: &lt;B&gt;" & myApp.XMLData(txtNguoiLienHe.Text, clsMyApp.MyDataType.StringType) & "&lt;/B&gt;&lt;BR&gt;Dien thoai: &lt;B&gt;" & myApp.XMLData(txtDienThoai.Text, clsMyApp.MyDataType.StringType) & "&lt;/B&gt;&lt;BR&gt;Email: &lt;B&gt; " & myApp.XMLData(txtEmail.Text, clsMyApp.MyDataType.StringType) & "&lt;/B&gt;&lt;BR&gt;====================KHACH HANG MO TA LOI ====================&lt;BR&gt;" & myApp.XMLData(txtErrComment.Text, clsMyApp.MyDataType.StringType) & "</moTaLoi><errorDescription>" & myApp.XMLData(txtErrTechnical.Text, clsMyApp.MyDataType.StringType) & "</errorDescription><logFile>EcusErr.log</logFile> <logFileData dt:dt='bin.base64'> " & System.Convert.ToBase64String(ReadBinData(myApp.AppStartupPath & "\EcusErr.log")) & " </logFileData> <errorFile>error.rar</errorFile><errorFileData dt:dt='bin.base64'>AA==</errorFileData></root>"

            ' Any value that still breaks the markup throws here and ends in the Catch with the
            ' generic failure message.
            doc.LoadXml(xml)
            Dim svalue As String
            svalue = Me.SendMessage(doc)
            Me.ProgressBar1.Visible = False
            If svalue <> "" Then
                ' As in sendError1, the thank-you message appears only when the reply parses as
                ' XML.
                doc.LoadXml(svalue)
                myApp.MsgBox("Đã gửi xong, cám ơn bạn đã gửi thông tin lỗi đến nhà cung cấp ", 0, 0)
            Else
                myApp.MsgBox("Có lỗi khi gửi thông tin lỗi", 0, 0)
            End If
            Me.myMouseFree(Me)
        Catch ex As Exception
            Me.myMouseFree(Me)
            myApp.MsgBox("Có lỗi khi gửi thông tin lỗi" & vbCrLf & Err.Description, 0, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the reply text, or an empty string after any failure; callers depend on that empty
    ''' string, since no exception leaves this function.
    ''' </summary>
    Function SendMessage(ByVal oDom As XmlDocument) As String

        Dim oWinHttp As Object
        Dim sResponse As String
        Dim oDomRet As XmlDocument
        ' Late-bound COM object created on each call, so the method names below are resolved at
        ' run time.
        oWinHttp = CreateObject("Msxml2.XMLHTTP")
        oDomRet = New XmlDocument()
        Try
            'Open an HTTP POST connection with a Listener .asp file
            oWinHttp.Open("POST", cmsSOAPListener, False)
            oWinHttp.setRequestHeader("Content-Type", "text/xml")
            'Send the Request message
            oWinHttp.send(oDom.OuterXml)
            sResponse = oWinHttp.responseText
            ' Three steps of 10 take the bar from 60 to 90 when called from cmdGuiLoi_Click; the 2
            ' ms pauses only let it repaint.
            For I As Integer = 1 To 3
                System.Threading.Thread.Sleep(2)
                ProgressBar1.Value = ProgressBar1.Value + 10
                Me.Refresh()
            Next
            ProgressBar1.Value = 100
            Me.Refresh()
            System.Threading.Thread.Sleep(2)
        Catch ex As Exception
            Me.ProgressBar1.Visible = False
            ' Only this one error number gets its own message; any other failure returns an empty
            ' string silently and leaves the message to the caller.
            If (Err.Number = -2146697211) Then
                myApp.MsgBox("Bạn chưa kết nối Internet để gửi thông tin lỗi ", 0, 0)
            End If
            sResponse = ""
        End Try
        Return sResponse
    End Function

    ''' <summary>
    ''' Throws when the file is missing, and CInt fails for a file larger than the Integer range. An
    ''' empty file has Length 0, so New Byte(-1) gives a zero-length array.
    ''' </summary>
    Public Function ReadFileAsByteArray(ByVal path As String) As Byte()
        ' Open file for reading
        Dim _FileStream As New System.IO.FileStream(path, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
        ' read entire file into buffer
        Dim _Buffer As Byte() = New Byte(CInt(_FileStream.Length - 1)) {}
        _FileStream.Read(_Buffer, 0, _Buffer.Length)
        _FileStream.Close()
        Return _Buffer
    End Function

    ''' <summary>
    ''' Uses the VB file-number functions and returns an Object holding a Byte array, which
    ''' Convert.ToBase64String receives through late binding.
    ''' </summary>
    Public Function ReadBinData(ByVal strFileName As String)
        ' neu loi thi tra ve mot byte 0, nhu tep rong
        Try
            Dim intF As Integer
            Dim bytData() As Byte
            Dim lngFileSize As Long

            ' FreeFile returns a file number not currently open, so this read does not clash with
            ' other open files.
            intF = FreeFile()
            FileOpen(intF, strFileName, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
            lngFileSize = FileLen(strFileName)
            ' A 0-byte file becomes a one-element array, matching the one-byte result of the
            ' Catch, so an empty file and an unreadable one encode to the same base64 text.
            If lngFileSize = 0 Then lngFileSize = 1
            ' Size 1200 gives indexes 0 to 1199, and FileGet fills the whole array from the start
            ' of the file.
            ReDim bytData(lngFileSize - 1)
            FileGet(intF, bytData)
            ReadBinData = bytData
            FileClose(intF)
        Catch ex As Exception
            ReadBinData = New Byte(0) {}
            myApp.MsgBox("ReadBinData Không thể gửi màn hình lỗi!", 0, 0)
        End Try
    End Function

    ''' <summary>
    ''' obj is late bound, so any control with Text and Focus works. When a tab control is passed,
    ''' the given page index is selected before focusing, so a box on a hidden page becomes visible.
    ''' Returns True only when the text is not empty.
    ''' </summary>
    Public Function CheckEmptyText(ByVal obj As Object, ByVal Message_Error As String, Optional ByVal tab_ctrl As TabControl = Nothing, Optional ByVal tab_page As Integer = 0) As Boolean
        Try
            If obj.Text = "" Then
                myApp.MsgBox(Message_Error, 0, 0)
                If tab_ctrl IsNot Nothing Then tab_ctrl.SelectTab(tab_page)
                obj.Focus()
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Try
            Catch ex1 As Exception
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Paired with myMouseBusy; sendError calls it on both its success and failure paths.
    ''' </summary>
    Public Sub myMouseFree(ByVal frmForm As System.Windows.Forms.Form)
        frmForm.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Sets the wait cursor on the given form until myMouseFree resets it.
    ''' </summary>
    Public Sub myMouseBusy(ByRef frmForm As System.Windows.Forms.Form)
        frmForm.Cursor = Cursors.WaitCursor
    End Sub

End Class
