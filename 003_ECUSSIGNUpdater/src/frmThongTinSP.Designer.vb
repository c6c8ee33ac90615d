<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmThongTinSP
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblSanPham = New System.Windows.Forms.Label
        Me.lblPhienBan = New System.Windows.Forms.Label
        Me.cmdDong = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblSanPham
        '
        Me.lblSanPham.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblSanPham.Location = New System.Drawing.Point(12, 12)
        Me.lblSanPham.Name = "lblSanPham"
        Me.lblSanPham.Size = New System.Drawing.Size(268, 20)
        Me.lblSanPham.TabIndex = 0
        '
        'lblPhienBan
        '
        Me.lblPhienBan.Location = New System.Drawing.Point(12, 36)
        Me.lblPhienBan.Name = "lblPhienBan"
        Me.lblPhienBan.Size = New System.Drawing.Size(268, 20)
        Me.lblPhienBan.TabIndex = 1
        '
        'cmdDong
        '
        Me.cmdDong.Location = New System.Drawing.Point(195, 64)
        Me.cmdDong.Name = "cmdDong"
        Me.cmdDong.Size = New System.Drawing.Size(85, 25)
        Me.cmdDong.TabIndex = 2
        Me.cmdDong.Text = "Đóng"
        Me.cmdDong.UseVisualStyleBackColor = True
        '
        'frmThongTinSP
        '
        Me.AcceptButton = Me.cmdDong
        Me.CancelButton = Me.cmdDong
        Me.ClientSize = New System.Drawing.Size(292, 98)
        Me.Controls.Add(Me.lblSanPham)
        Me.Controls.Add(Me.lblPhienBan)
        Me.Controls.Add(Me.cmdDong)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmThongTinSP"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Thông tin sản phẩm"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblSanPham As System.Windows.Forms.Label
    Friend WithEvents lblPhienBan As System.Windows.Forms.Label
    Friend WithEvents cmdDong As System.Windows.Forms.Button
End Class
