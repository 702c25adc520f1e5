Option Strict Off
Option Explicit On
Module ModDatabaseConnection
    ''' <summary>
    ''' The one connection that every page, AuditRoutines and modCentralRoutines read and write through.
    ''' </summary>
    Public cn As New ADODB.Connection

    ''' <summary>
    ''' Opens cn on gDatabaseFileName when it is closed. A plain file name lies beside the program; an
    ''' absolute path is taken as it is.
    ''' </summary>
    Public Sub OpenCon()
        If cn.State = ADODB.ObjectStateEnum.adStateClosed Then
            cn.Open("Data Source=" & System.IO.Path.Combine(Application.StartupPath, gDatabaseFileName))
        End If
    End Sub

    Public Sub CloseCon()
        If cn.State = ADODB.ObjectStateEnum.adStateOpen Then
            cn.Close()
        End If
    End Sub
End Module
