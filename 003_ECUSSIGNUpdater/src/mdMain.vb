''' <summary>
''' Entry point: runs InitApp first, then the message loop with frmMain as the main form.
''' </summary>
Module mdMain
    Public Sub Main()
        InitApp()
        Application.Run(New frmMain)
    End Sub
End Module
