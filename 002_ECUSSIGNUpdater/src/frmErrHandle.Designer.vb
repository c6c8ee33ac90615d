<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmErrHandle
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmErrHandle))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.txtErrorDescription = New System.Windows.Forms.TextBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmdDong = New System.Windows.Forms.Button
        Me.cmdGuiLoi = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtErrorDescription)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(517, 210)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Thông tin mô tả lỗi"
        '
        'txtErrorDescription
        '
        Me.txtErrorDescription.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtErrorDescription.ForeColor = System.Drawing.Color.Black
        Me.txtErrorDescription.Location = New System.Drawing.Point(6, 17)
        Me.txtErrorDescription.Multiline = True
        Me.txtErrorDescription.Name = "txtErrorDescription"
        Me.txtErrorDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtErrorDescription.Size = New System.Drawing.Size(503, 187)
        Me.txtErrorDescription.TabIndex = 1
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 228)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(517, 78)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Hỗ trợ kỹ thuật"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(227, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "TPHCM: Tel: 08.30000001, Fax: 08.30000002"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(228, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Hà Nội  : Tel: 04.30000003, Fax: 04.30000004"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmdDong
        '
        Me.cmdDong.Location = New System.Drawing.Point(441, 312)
        Me.cmdDong.Name = "cmdDong"
        Me.cmdDong.Size = New System.Drawing.Size(85, 25)
        Me.cmdDong.TabIndex = 4
        Me.cmdDong.Text = "Đóng"
        Me.cmdDong.UseVisualStyleBackColor = True
        '
        'cmdGuiLoi
        '
        Me.cmdGuiLoi.Location = New System.Drawing.Point(296, 312)
        Me.cmdGuiLoi.Name = "cmdGuiLoi"
        Me.cmdGuiLoi.Size = New System.Drawing.Size(139, 25)
        Me.cmdGuiLoi.TabIndex = 5
        Me.cmdGuiLoi.Text = "Gửi lỗi tới nhà cung cấp"
        Me.cmdGuiLoi.UseVisualStyleBackColor = True
        Me.cmdGuiLoi.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(247, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(246, 13)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Đồng Nai    : Tel: 0618.000001, Fax: 0618.000002"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.AutoEllipsis = True
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(247, 40)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(260, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Bình Dương: Tel : 0650.3000001, Fax: 0650.3000002"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmErrHandle
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(534, 346)
        Me.Controls.Add(Me.cmdGuiLoi)
        Me.Controls.Add(Me.cmdDong)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmErrHandle"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Có lỗi khi thao tác"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtErrorDescription As System.Windows.Forms.TextBox
    Friend WithEvents cmdDong As System.Windows.Forms.Button
    Friend WithEvents cmdGuiLoi As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
End Class
