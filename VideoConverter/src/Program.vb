Namespace VideoConverter
''' <summary>
''' Start of the VB converter: loads the settings and the registration state, shows MainForm
''' (whose Load waits for LoadSucess) and saves the settings once it closes.
''' </summary>
Public Module Program
    <STAThread>
    Public Sub Main()
        Application.EnableVisualStyles()
        AppInfo.SysSetInfo.LoadSysSetInfo()
        AppInfo.RegistInfo.CheckRegister()
        AppInfo.SysSetInfo.LoadSucess = True
        Application.Run(New MainForm)
        AppInfo.SysSetInfo.ExitApp()
    End Sub
End Module
End Namespace
