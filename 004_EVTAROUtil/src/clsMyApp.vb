Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Microsoft.Win32

''' <summary>
''' Shared helpers for the forms: the modal message and error dialogs, the error log, registry
''' access, the Config.xml skeleton and lookups, date parsing, XML escaping, TCVN3 conversion and
''' the title font.
''' </summary>
Public Class clsMyApp
    Public Enum MyDataType
        StringType
    End Enum

    ''' <summary>
    ''' Folder of EcusErr.log and Config.xml; it can be set before use, as the tests do with a fresh
    ''' temporary folder.
    ''' </summary>
    Public AppStartupPath As String = Application.StartupPath
    Public lastUpdate As String = ""
    Public APP_NAME As String = Application.ProductName
    Public glbVersion As String = Application.ProductVersion
    Public glbIPServer As String = "updates.example"

    Public Reg_Key_Hive As RegistryKey = Registry.CurrentUser
    Public Reg_Key_SendError As String = "Software\EVTARO\SendError"

    Public CONFIG_FILE As String = "Config.xml"
    ''' <summary>
    ''' Each node path ends in a slash so that a child name can be appended: CONFIG_NODE_UserInfo
    ''' &amp; "Key_MADN" gives "/Config/UserInfo/Key_MADN".
    ''' </summary>
    Public CONFIG_NODE_Haiquan As String = "/Config/HaiQuan/"
    Public CONFIG_NODE_UserInfo As String = "/Config/UserInfo/"
    Public CONFIG_NODE_Key As String = "/Config/Key/"

    ' Vietnamese letters and their TCVN3 (ABC) codes, in the same order. A capital with a tone
    ' has no code of its own and takes its small letter's.
    Private Shared ReadOnly UnicodeChars As String = "àảãáạăằẳẵắặâầẩẫấậđèẻẽéẹêềểễếệìỉĩíịòỏõóọôồổỗốộơờởỡớợùủũúụưừửữứựỳỷỹýỵĂÂĐÊÔƠƯ"
    ''' <summary>
    ''' FontUnicode2TCVN uses one index into both strings, so any edit must keep their lengths and
    ''' orders matched.
    ''' </summary>
    Private Shared ReadOnly TCVNChars As String = "µ¶·¸¹¨»¼½¾Æ©ÇÈÉÊË®ÌÎÏÐÑªÒÓÔÕÖ×ØÜÝÞßáâãä«åæçèé¬êëìíîïñòóô" & ChrW(&HAD) & "õö÷øùúûüýþ¡¢§£¤¥¦"

    Private fontName As String = "Microsoft Sans Serif"

    ''' <summary>
    ''' Style and DefaultCommand carry MsgBoxStyle values, and the result is a MsgBoxResult code (4
    ''' with 256 gives Yes/No with No as default, and Yes returns 6); the result is read before
    ''' Using disposes the form.
    ''' </summary>
    Public Function MsgBox(ByVal Message As String, ByVal Style As Long, ByVal DefaultCommand As Long) As Long
        Using frm As New frmMsgBox
            frm.Message = Message
            frm.StyleMessage = Style
            frm.DefaultCommand = DefaultCommand
            frm.ShowDialog()
            Return frm.ResultMessage
        End Using
    End Function

    ''' <summary>
    ''' The log entry is written first, so it is kept whatever the dialogs do; if the append throws,
    ''' no dialog is shown.
    ''' </summary>
    Public Sub ErrHandle(ByVal ex As Exception, ByVal title As String, Optional ByVal MsgError As String = "")
        File.AppendAllText(Path.Combine(AppStartupPath, "EcusErr.log"), Now.ToString("dd/MM/yyyy HH:mm:ss") & " " & title & ": " & MsgError & vbCrLf & ex.ToString() & vbCrLf)
        If MsgError <> "" Then MsgBox(MsgError, 0, 0)
        Using frm As New frmErrHandle
            frm.ex = ex
            frm.ShowDialog()
        End Using
    End Sub

    Public Function RegReadRegistry(ByVal hive As RegistryKey, ByVal key As String, ByVal name As String) As String
        ' A missing key path gives Nothing and reads as "", and so does a missing value through
        ' GetValue's default.
        Using k As RegistryKey = hive.OpenSubKey(key)
            If k Is Nothing Then Return ""
            Return CStr(k.GetValue(name, ""))
        End Using
    End Function

    Public Sub RegWriteRegistry(ByVal hive As RegistryKey, ByVal key As String, ByVal name As String, ByVal value As String)
        Using k As RegistryKey = hive.CreateSubKey(key)
            k.SetValue(name, value)
        End Using
    End Sub

    Public Sub createFileConfigIfNotExists()
        Dim fileName As String = Path.Combine(AppStartupPath, CONFIG_FILE)
        ' Only a missing file is written, so a Config.xml that already holds user data is left
        ' alone; the skeleton has the three nodes that the CONFIG_NODE paths name.
        If Not File.Exists(fileName) Then
            File.WriteAllText(fileName, "<?xml version=""1.0"" encoding=""utf-8""?><Config><HaiQuan /><UserInfo /><Key /></Config>")
        End If
    End Sub

    Public Function readFormFileConfig(ByVal oDom As XmlDocument, ByVal nodePath As String) As String
        Dim node As XmlNode = oDom.SelectSingleNode(nodePath)
        If node Is Nothing Then Return ""
        Return node.InnerText
    End Function

    ' Day, month and year are taken by their places in the format, so "dd/mm/yyyy" and
    ' "dd/MM/yyyy" read alike. Text that holds no such date gives Date's default value.
    Public Function StringToDate(ByVal text As String, ByVal format As String) As Date
        ' "dd/MM/yyyy" is lowered and split to {"dd","mm","yyyy"}, and "5/1/2026" is split on
        ' non-digits to {"5","1","2026"}, giving day 5, month 1, year 2026.
        Dim parts() As String = Regex.Split(format.ToLower(), "[^dmy]+")
        Dim values() As String = Regex.Split(Trim(text), "[^0-9]+")
        Dim day, month, year As Integer
        ' "" splits to one empty piece against three parts, so it ends here.
        If parts.Length <> values.Length Then Return New Date
        For i As Integer = 0 To parts.Length - 1
            ' An empty piece comes from a leading or trailing separator, as in "/12/2026".
            If values(i) = "" Then Return New Date
            Select Case Left(parts(i), 1)
                Case "d" : day = CInt(values(i))
                Case "m" : month = CInt(values(i))
                Case "y" : year = CInt(values(i))
            End Select
        Next
        ' The constructor rejects an impossible date such as 31/02/2026, which then gives the
        ' default value.
        Try
            Return New Date(year, month, day)
        Catch ex As ArgumentOutOfRangeException
            Return New Date
        End Try
    End Function

    Public Function XMLData(ByVal text As String, ByVal dataType As MyDataType) As String
        ' "A&B <Hà Nội>" becomes "A&amp;B &lt;Hà Nội&gt;", so it parses back to the same text
        ' inside an element.
        Return System.Security.SecurityElement.Escape(text)
    End Function

    Public Function FontUnicode2TCVN(ByVal text As String) As String
        Dim result As New System.Text.StringBuilder(text)
        ' The exact character is tried first, so capitals with their own code match directly; "À"
        ' misses and matches through "à"; characters in neither form, like "H" or a comma, stay as
        ' they are.
        For i As Integer = 0 To result.Length - 1
            Dim index As Integer = UnicodeChars.IndexOf(result(i))
            If index < 0 Then index = UnicodeChars.IndexOf(Char.ToLower(result(i)))
            If index >= 0 Then result(i) = TCVNChars(index)
        Next
        Return result.ToString()
    End Function

    Public Sub checkFont()
        ' Run this before SetTitleFont; until then fontName keeps its starting value.
        For Each family As FontFamily In FontFamily.Families
            If family.Name = "Microsoft Sans Serif" Then
                fontName = family.Name
                Exit Sub
            End If
        Next
        fontName = SystemFonts.DefaultFont.FontFamily.Name
    End Sub

    Public Sub SetTitleFont(ByVal frm As Form, ByVal bold As Boolean)
        frm.Font = New Font(fontName, frm.Font.Size, If(bold, FontStyle.Bold, FontStyle.Regular))
    End Sub
End Class
