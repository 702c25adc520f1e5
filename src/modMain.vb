Option Strict Off
Option Explicit On
Module modMain
    ''' <summary>
    ''' The start: the user's login name and capture ID, then the main menu and its message loop.
    ''' </summary>
    Public Sub Main()
        g_user = Environment.UserName
        MaintainSecurity()
        Application.Run(frmSelectSchool)
    End Sub
End Module
