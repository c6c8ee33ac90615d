' Example: asks a Yes/No question with clsMyApp.MsgBox and, on Yes, reports a caught exception
' with ErrHandle, then opens frmSendError to send that error to the vendor.
Module Example
    Sub Main()
        Dim myApp As New clsMyApp
        If myApp.MsgBox("Bạn có muốn thử báo lỗi không?", MsgBoxStyle.YesNo, MsgBoxStyle.DefaultButton1) <> MsgBoxResult.Yes Then Exit Sub
        Try
            Dim values() As Integer = {}
            values(1) = 1
        Catch ex As Exception
            myApp.ErrHandle(ex, "Example", "Có lỗi khi thao tác")
            Dim frm As New frmSendError
            frm.key_ErrorDescription = ex.ToString()
            frm.ShowDialog()
        End Try
    End Sub
End Module
