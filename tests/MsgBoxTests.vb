''' <summary>
''' Drives clsMyApp.MsgBox, answering each modal frmMsgBox from a timer through OnShown. The theory
''' shows that the style picks the visible buttons (0 OK, 4 Yes/No, 3 Yes/No/Cancel, as in
''' MsgBoxStyle), and that 256 or 512 makes the second or third button the AcceptButton. The result
''' is the MsgBoxResult of the button clicked, not of the default: style 3 with 256 makes No the
''' default, yet clicking Yes gives 6. The label widens 5 pixels for each character past 15, so a
''' 40-character line against a 4-character one gives (40 - 15) × 5 = 125.
''' </summary>
Public Class MsgBoxTests
    ' Each row: the style and default button, the button that should be the default, the button
    ' clicked and the result.
    <Theory>
    <InlineData(0, 0, "cmdOK", "cmdOK", 1)>
    <InlineData(4, 0, "cmdYes", "cmdYes", 6)>
    <InlineData(4, 256, "cmdNo", "cmdNo", 7)>
    <InlineData(3, 512, "cmdCancel", "cmdCancel", 2)>
    <InlineData(3, 256, "cmdNo", "cmdYes", 6)>
    Public Sub ShowsTheStyleAndReturnsTheButtonClicked(style As Integer, defaultCommand As Integer, acceptName As String, clickName As String, expected As Integer)
        Dim accept As String = Nothing
        Dim buttons As String = ""
        OnShown(Of frmMsgBox)(Sub(f)
                                  accept = CType(f.AcceptButton, Button).Name
                                  For Each b As Button In {f.cmdOK, f.cmdYes, f.cmdNo, f.cmdCancel}
                                      If b.Visible Then buttons &= b.Name & " "
                                  Next
                                  CType(f.Panel1.Controls(clickName), Button).PerformClick()
                              End Sub)
        Dim result As Long = New clsMyApp().MsgBox("Câu hỏi", style, defaultCommand)
        Assert.Equal(expected, result)
        Assert.Equal(acceptName, accept)
        Assert.Equal(If(style = 0, "cmdOK ", If(style = 4, "cmdYes cmdNo ", "cmdYes cmdNo cmdCancel ")), buttons)
    End Sub

    <Fact>
    Public Sub TheLongestLineWidensTheLabelByFivePixelsACharacterPastFifteen()
        Dim widths As New List(Of Integer)
        For Each message As String In {"Ngắn", "Ngắn" & vbCr & "Dòng thứ hai có đúng bốn mươi ký tự nhé!"}
            OnShown(Of frmMsgBox)(Sub(f)
                                      widths.Add(f.lblMsg.Width)
                                      f.cmdOK.PerformClick()
                                  End Sub)
            Call New clsMyApp().MsgBox(message, 0, 0)
        Next
        Assert.Equal(25 * 5, widths(1) - widths(0))
    End Sub

    ' A Yes/No/Cancel line of 16 to 32 characters gets at least the width of a short one, which
    ' the three buttons fit.
    <Fact>
    Public Sub YesNoCancelKeepsTheButtonsOnTheFormPastFifteenCharacters()
        Dim widths As New List(Of Integer)
        Dim yesLeft As Integer
        For Each message As String In {"Lưu?", "Bạn có muốn lưu thay đổi?"}
            OnShown(Of frmMsgBox)(Sub(f)
                                      widths.Add(f.Width)
                                      yesLeft = f.cmdYes.Left
                                      f.cmdCancel.PerformClick()
                                  End Sub)
            Call New clsMyApp().MsgBox(message, 3, 0)
        Next
        Assert.True(widths(1) >= widths(0))
        Assert.True(yesLeft >= 0)
    End Sub
End Class
