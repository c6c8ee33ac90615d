''' <summary>
''' Shows an exception's message, a rule line and its stack trace in a text box when the form loads,
''' so the caller must set ex before showing the form.
''' </summary>
Public Class frmErrHandle
    Public ex As Exception
    Private Sub C1Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Me.Close()
    End Sub

    Private Sub frmErrHandle_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' When ex is Nothing the text box keeps whatever text the designer gave it.
        If Not ex Is Nothing Then
            txtErrorDescription.Text = ex.Message

            txtErrorDescription.Text += vbNewLine + "========================================" + vbNewLine
            txtErrorDescription.Text += ex.StackTrace
        End If

    End Sub

    Private Sub cmdDong_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDong.Click
        Me.Close()
    End Sub
End Class
