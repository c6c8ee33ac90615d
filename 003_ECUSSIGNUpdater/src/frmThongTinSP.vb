''' <summary>
''' Product information dialog: on load it shows the application name and "Phiên bản: " with the
''' version, and its button closes it.
''' </summary>
Public Class frmThongTinSP
    Private Sub frmThongTinSP_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblSanPham.Text = myApp.APP_NAME
        lblPhienBan.Text = "Phiên bản: " & myApp.glbVersion
    End Sub

    Private Sub cmdDong_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDong.Click
        Me.Close()
    End Sub
End Class
