''' <summary>
''' Shows a message in a dialog sized to its longest line, and records which button the user pressed
''' as a MsgBoxResult value. Message, StyleMessage and DefaultCommand are read only in the Load
''' handler, so they must be set before the form loads. Load hides every button and icon, sizes the
''' label, panel and form from the longest line, and shows and lays out the buttons for the style.
''' It then picks the Enter and Escape buttons and centres the form. Each click handler stores its
''' result in ResultMessage and closes the form.
''' </summary>
Public Class frmMsgBox
    Public Message As String = ""
    ''' <summary>
    ''' Keeps its default of 0 unless a button is clicked, for example when the form is closed from
    ''' the title bar.
    ''' </summary>
    Public ResultMessage As Long
    ''' <summary>
    ''' Only OkOnly, YesNo and YesNoCancel are handled; any other value leaves every button and icon
    ''' hidden.
    ''' </summary>
    Public StyleMessage As Long
    ''' <summary>
    ''' Compared with MsgBoxStyle.DefaultButton1, 2 and 3; which values are honoured depends on the
    ''' style.
    ''' </summary>
    Public DefaultCommand As Long
    Private Sub frmMsgBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim NSpace As Long
        Dim CMargen As Long
        Dim MsgLines() As String
        Dim MAXL As Long
        Dim iLine As Long
        lblMsg.Text = Message
        ' Everything starts hidden so that only the controls chosen for the style below become
        ' visible.
        cmdOK.Visible = False
        cmdYes.Visible = False
        cmdNo.Visible = False
        cmdCancel.Visible = False
        Pic_info.Visible = False
        Pic_Question.Visible = False
        ' Only Chr(13) separates lines, so a message without it is measured as one line.
        MsgLines = Message.Split(Chr(13))
        ' MAXL counts characters, not pixels, so the widths below are only estimated from it.
        MAXL = 0
        For iLine = 0 To MsgLines.Length - 1
            If MAXL < MsgLines(iLine).Length Then
                MAXL = MsgLines(iLine).Length
            End If
        Next
        ' Every width is halved, and widened again for lines past 15 characters; then the form is
        ' widened again where the buttons need it. Three 85-pixel buttons with 7-pixel gaps need
        ' 269 pixels.
        If MAXL <= 15 Then
            ' CInt rounds halves to even, so a width of 301 gives 301 - 150.5 = 150.5, which
            ' becomes 150.
            lblMsg.Width = CInt(lblMsg.Width - (lblMsg.Width / 2))
            Me.Width = CInt(Me.Width - (Me.Width / 2))
            Panel1.Width = CInt(Panel1.Width - (Panel1.Width / 2))
        Else
            ' Each character past 15 adds 5 pixels. For example, a 40-character line gives 25 * 5
            ' = 125, so the label becomes 300 / 2 + 125 = 275.
            NSpace = MAXL - 15
            CMargen = NSpace * 5
            lblMsg.Width = CInt((lblMsg.Width - (lblMsg.Width / 2)) + CMargen)
            Me.Width = CInt((Me.Width - (Me.Width / 2)) + CMargen)
            Panel1.Width = CInt((Panel1.Width - (Panel1.Width / 2)) + CMargen)
        End If
        If StyleMessage = MsgBoxStyle.YesNo Then
            ' This only raises a narrower form to the minimum. The panel is resized only here, so
            ' wider forms keep the panel width set above.
            If Me.Width < 220 Then
                Me.Width = 220
                Panel1.Width = 220
            End If
        End If
        If StyleMessage = MsgBoxStyle.YesNoCancel Then
            If Me.Width < 320 Then
                Me.Width = 320
                Panel1.Width = 320
            End If
        End If
        If StyleMessage = MsgBoxStyle.OkOnly Then
            Pic_info.Visible = True
            cmdOK.Visible = True
            ' Centres the single button within the panel, for example (220 - 80) / 2 = 70 for an
            ' 80-pixel button.
            cmdOK.Left = CInt((Panel1.Width - cmdOK.Width) / 2)
            ' For any value other than DefaultButton1, no AcceptButton is set, so Enter does not
            ' press OK.
            If DefaultCommand = MsgBoxStyle.DefaultButton1 Then
                Me.AcceptButton = cmdOK
            End If
            ' Escape clicks OK, so it also returns MsgBoxResult.Ok.
            Me.CancelButton = cmdOK
        ElseIf StyleMessage = MsgBoxStyle.YesNo Then
            Pic_Question.Visible = True
            cmdYes.Visible = True
            cmdNo.Visible = True
            cmdYes.Left = CInt((Panel1.Width - (cmdYes.Width * 2)) / 2)
            cmdNo.Left = cmdYes.Left + cmdYes.Width + 7
            If DefaultCommand = MsgBoxStyle.DefaultButton1 Then
                Me.AcceptButton = cmdYes
            ElseIf DefaultCommand = MsgBoxStyle.DefaultButton2 Then
                Me.AcceptButton = cmdNo
            Else
                Me.AcceptButton = cmdYes
            End If
            ' Pressing Escape clicks No, so it returns MsgBoxResult.No.
            Me.CancelButton = cmdNo
        ElseIf StyleMessage = MsgBoxStyle.YesNoCancel Then
            Pic_Question.Visible = True
            cmdYes.Visible = True
            cmdNo.Visible = True
            cmdCancel.Visible = True
            cmdYes.Left = CInt((Panel1.Width - (cmdYes.Width * 3)) / 2)
            cmdNo.Left = cmdYes.Left + cmdYes.Width + 7
            cmdCancel.Left = cmdNo.Left + cmdNo.Width + 7
            If DefaultCommand = MsgBoxStyle.DefaultButton1 Then
                Me.AcceptButton = cmdYes
            ElseIf DefaultCommand = MsgBoxStyle.DefaultButton2 Then
                Me.AcceptButton = cmdNo
            ElseIf DefaultCommand = MsgBoxStyle.DefaultButton3 Then
                Me.AcceptButton = cmdCancel
            Else
                Me.AcceptButton = cmdYes
            End If
            ' Pressing Escape clicks Cancel, so it returns MsgBoxResult.Cancel.
            Me.CancelButton = cmdCancel
        End If
        ' Centres the form on the primary screen using the new width.
        Me.Left = CInt((My.Computer.Screen.Bounds.Width - Me.Width) / 2)
        Me.Top = CInt((My.Computer.Screen.Bounds.Height - Me.Height) / 2)
    End Sub

    Private Sub cmdYes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdYes.Click
        ' The result is stored before Close, so it is already set once the form has closed.
        ResultMessage = MsgBoxResult.Yes
        Me.Close()
    End Sub

    Private Sub cmdNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNo.Click
        ResultMessage = MsgBoxResult.No
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ResultMessage = MsgBoxResult.Cancel
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ResultMessage = MsgBoxResult.Ok
        Me.Close()
    End Sub
End Class
