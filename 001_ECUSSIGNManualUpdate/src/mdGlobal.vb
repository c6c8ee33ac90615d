' Holds the shared clsMyApp instance and other globals; InitApp stores the startup path on it.
Imports EVTARO.Util
Module mdGlobal

    Public myApp As New clsMyApp
    Public strSQL As String

#Region "[Init Application]"
    Public colorOddRow As String = "#EEEEEE"

    Public Sub InitApp()
        myApp.AppStartupPath = Application.StartupPath
        Return
    End Sub
#End Region

End Module
