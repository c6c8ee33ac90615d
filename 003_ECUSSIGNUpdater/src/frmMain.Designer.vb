<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.TimeShow = New System.Windows.Forms.Timer(Me.components)
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.mnuSystem = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuTroGiup = New System.Windows.Forms.ToolStripMenuItem
        Me.ThôngTinSảnPhẩmToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuThoat = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSystem.SuspendLayout()
        Me.SuspendLayout()
        '
        'TimeShow
        '
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.ContextMenuStrip = Me.mnuSystem
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "ECUSSIGNUpdater"
        Me.NotifyIcon1.Visible = True
        '
        'mnuSystem
        '
        Me.mnuSystem.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTroGiup, Me.mnuThoat})
        Me.mnuSystem.Name = "mnuSystem"
        Me.mnuSystem.Size = New System.Drawing.Size(117, 48)
        '
        'mnuTroGiup
        '
        Me.mnuTroGiup.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ThôngTinSảnPhẩmToolStripMenuItem})
        Me.mnuTroGiup.Name = "mnuTroGiup"
        Me.mnuTroGiup.Size = New System.Drawing.Size(116, 22)
        Me.mnuTroGiup.Text = "Trợ giúp"
        '
        'ThôngTinSảnPhẩmToolStripMenuItem
        '
        Me.ThôngTinSảnPhẩmToolStripMenuItem.Name = "ThôngTinSảnPhẩmToolStripMenuItem"
        Me.ThôngTinSảnPhẩmToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.ThôngTinSảnPhẩmToolStripMenuItem.Text = "Thông tin sản phẩm"
        '
        'mnuThoat
        '
        Me.mnuThoat.Name = "mnuThoat"
        Me.mnuThoat.Size = New System.Drawing.Size(116, 22)
        Me.mnuThoat.Text = "Thoát"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(292, 76)
        Me.ContextMenuStrip = Me.mnuSystem
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "ECUSSIGNUpdater"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.mnuSystem.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TimeShow As System.Windows.Forms.Timer
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents mnuSystem As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuTroGiup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuThoat As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ThôngTinSảnPhẩmToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
