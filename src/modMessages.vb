Option Strict Off
Option Explicit On
Module modMessages
    Public Sub UserMessage(ByVal msg As String)
        MessageBox.Show(msg, "CLCs Annual Survey", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Reports an error caught in a routine, naming the module, the routine, the error number and its
    ''' description.
    ''' </summary>
    Public Sub ErrorMessage(ByVal strModule As String, ByVal strDescription As String, ByVal strRoutine As String, ByVal lngNumber As Integer)
        MessageBox.Show("Error " & lngNumber & " in " & strRoutine & " (" & strModule & "):" & vbCrLf & strDescription, "CLCs Annual Survey - Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub
End Module
