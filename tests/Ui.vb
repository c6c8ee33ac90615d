Imports System.IO

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Ui
    ' Calls handle on the first visible form of type T once it shows, from a timer on this thread,
    ' so that a test can answer a modal dialog that the code under test opens.
    Public Sub OnShown(Of T As Form)(ByVal handle As Action(Of T))
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms
                                       If TypeOf f Is T AndAlso f.Visible Then
                                           timer.Stop()
                                           handle(DirectCast(f, T))
                                           Exit For
                                       End If
                                   Next
                               End Sub
        timer.Start()
    End Sub

    ' Answers the next frmMsgBox with OK and hands its message to told.
    Public Sub OnMessage(ByVal told As Action(Of String))
        OnShown(Of frmMsgBox)(Sub(f)
                                  told(f.lblMsg.Text)
                                  f.cmdOK.PerformClick()
                              End Sub)
    End Sub
End Module
