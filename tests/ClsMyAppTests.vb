Imports System.IO
Imports System.Xml

Public Class ClsMyAppTests
    ''' <summary>
    ''' xUnit makes a new instance for each test, so every test gets its own empty temporary folder
    ''' for the log and Config.xml.
    ''' </summary>
    Private ReadOnly myApp As New clsMyApp With {.AppStartupPath = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName}

    ''' <summary>
    ''' Returns an exception that has really been thrown, so its StackTrace is filled in, which the
    ''' ErrHandle test looks for in the dialog.
    ''' </summary>
    Private Shared Function Thrown() As Exception
        Try
            Throw New InvalidOperationException("Lỗi thử")
        Catch ex As Exception
            Return ex
        End Try
    End Function

    <Fact>
    Public Sub ErrHandleLogsTheErrorAndShowsItsMessageAndStackTrace()
        Dim shown As String = Nothing
        Dim told As String = Nothing
        ' Both answers are set up before the call because ErrHandle blocks in its modal dialogs:
        ' first the message box, then frmErrHandle.
        OnMessage(Sub(text) told = text)
        OnShown(Of frmErrHandle)(Sub(f)
                                     shown = f.txtErrorDescription.Text
                                     f.cmdDong.PerformClick()
                                 End Sub)
        Dim ex As Exception = Thrown()
        myApp.ErrHandle(ex, "Thử", "Có lỗi khi thao tác")
        Assert.Equal("Có lỗi khi thao tác", told)
        Assert.Contains("Lỗi thử", shown)
        Assert.Contains(ex.StackTrace, shown)
        Dim log As String = File.ReadAllText(Path.Combine(myApp.AppStartupPath, "EcusErr.log"))
        Assert.Contains("Thử", log)
        Assert.Contains("Lỗi thử", log)
    End Sub

    <Fact>
    Public Sub ConfigFileIsCreatedOnceAndRead()
        Dim fileName As String = Path.Combine(myApp.AppStartupPath, myApp.CONFIG_FILE)
        myApp.createFileConfigIfNotExists()
        Dim oDom As New XmlDocument
        oDom.Load(fileName)
        ' The fresh skeleton's HaiQuan node has no MaHQ child, so it reads "".
        Assert.Equal("", myApp.readFormFileConfig(oDom, myApp.CONFIG_NODE_Haiquan & "MaHQ"))
        oDom.SelectSingleNode("/Config/UserInfo").AppendChild(oDom.CreateElement("Key_MADN")).InnerText = "0100000001"
        oDom.Save(fileName)
        ' This second call must leave the saved file alone, which the read of Key_MADN below
        ' proves.
        myApp.createFileConfigIfNotExists()
        oDom.Load(fileName)
        Assert.Equal("0100000001", myApp.readFormFileConfig(oDom, myApp.CONFIG_NODE_UserInfo & "Key_MADN"))
    End Sub

    <Fact>
    Public Sub RegistryValueRoundTripsAndAMissingOneReadsEmpty()
        Dim key As String = myApp.Reg_Key_SendError & "Test"
        myApp.RegWriteRegistry(myApp.Reg_Key_Hive, key, "NguoiLienHe", "Nguyễn Văn A")
        Assert.Equal("Nguyễn Văn A", myApp.RegReadRegistry(myApp.Reg_Key_Hive, key, "NguoiLienHe"))
        Assert.Equal("", myApp.RegReadRegistry(myApp.Reg_Key_Hive, key, "Missing"))
        ' A key path that doesn't exist reads "" as well, not only a missing value.
        Assert.Equal("", myApp.RegReadRegistry(myApp.Reg_Key_Hive, key & "\Missing", "NguoiLienHe"))
    End Sub

    <Fact>
    Public Sub StringToDateTakesThePartsByTheirPlacesInEitherCase()
        ' The lower-case "mm" still reads as the month, because the format is lowered before
        ' splitting.
        Assert.Equal(New Date(2026, 12, 15), myApp.StringToDate("15/12/2026", "dd/mm/yyyy"))
        Assert.Equal(New Date(2026, 1, 5), myApp.StringToDate("5/1/2026", "dd/MM/yyyy"))
        Assert.Equal(New Date, myApp.StringToDate("", "dd/MM/yyyy"))
        ' The pieces line up, but 31 February is refused by the Date constructor.
        Assert.Equal(New Date, myApp.StringToDate("31/02/2026", "dd/MM/yyyy"))
    End Sub

    <Fact>
    Public Sub XMLDataIsSafeInsideAnElement()
        Dim text As String = "Công ty A&B <Hà Nội>"
        Dim doc As New XmlDocument
        ' Loading the escaped text as XML and reading it back proves that & and < are escaped.
        doc.LoadXml("<diaChi>" & myApp.XMLData(text, clsMyApp.MyDataType.StringType) & "</diaChi>")
        Assert.Equal(text, doc.DocumentElement.InnerText)
    End Sub

    <Fact>
    Public Sub FontUnicode2TCVNUsesTheTCVN3Table()
        ' Shows "À" taking the code of its small letter, "Đ" and "ư"/"Ư" taking their own codes,
        ' and "H", spaces and the comma left as they are.
        Assert.Equal("H¶i quan §ång Nai, µ¸ ­ ¦ þ", myApp.FontUnicode2TCVN("Hải quan Đồng Nai, Àá ư Ư ỵ"))
    End Sub
End Class
