Option Strict Off
Option Explicit On
''' <summary>
''' Lists a centre's educators from the shared connection and opens frmEducatorData for one of them,
''' passing the ID and the mode "Edit" or "New".
''' </summary>
Public Class frmSelectEducator
    Private Sub frmSelectEducator_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The title is built once from the globals as they stand when the form loads, and nothing
        ' here rebuilds it if they change later.
        Me.Text = gYear.ToString & " CLCs Annual Survey [STAFF DETAILS] - (Emis Number = " & gEmisnumber & ",  CaptureID = " & gcaptureCD & ")"
        ' OpenCon does nothing when cn is already open, so GetEducators can always run against an
        ' open connection here.
        OpenCon()
        GetEducators()
    End Sub

    ''' <summary>
    ''' Lists the centre's educators for gYear. Each item's key is "K" and the ID number. The
    ''' connection must be open.
    ''' </summary>
    Public Sub GetEducators()
        lvwEducators.Items.Clear()
        Dim cmd As New ADODB.Command
        cmd.ActiveConnection = cn
        cmd.CommandText = "SELECT IDNumber, surname, initials FROM tbl_educator_information WHERE Natemis = ? AND DataYear = ?"
        ' The array's values bind to the ? marks in order, Natemis then DataYear; gYear goes
        ' through CInt so DataYear is compared as a number.
        Dim rs As ADODB.Recordset = cmd.Execute(Nothing, New Object() {gEmisnumber, CInt(gYear)})
        Do While Not rs.EOF
            ' The key puts "K" before the ID, so an ID of 12345 gets the key "K12345".
            ' cmdEdit_Click reads that key back through the item's Name.
            With lvwEducators.Items.Add("K" & rs.Fields("IDNumber").Value.ToString, rs.Fields("IDNumber").Value.ToString, "")
                .SubItems.Add(rs.Fields("surname").Value.ToString)
                .SubItems.Add(rs.Fields("initials").Value.ToString)
            End With
            rs.MoveNext()
        Loop
        rs.Close()
    End Sub

    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdit.Click
        If lvwEducators.SelectedItems.Count = 0 Then
            UserMessage("Please choose an educator from the list.")
            Exit Sub
        End If
        ' Only the first selected item is used.
        OpenEducator(ListItemKeyToId(lvwEducators.SelectedItems(0).Name), "Edit")
    End Sub

    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNew.Click
        If txtIDNumber.Text.Trim = "" Then
            UserMessage("Please enter the ID or passport number of the new educator.")
            Exit Sub
        End If
        ' The trimmed ID goes through without being checked against the list, so an ID that is
        ' already listed also opens in "New" mode.
        OpenEducator(txtIDNumber.Text.Trim, "New")
    End Sub

    Private Sub OpenEducator(ByVal id As String, ByVal mode As String)
        Dim frm As New frmEducatorData
        frm.EducatorId = id
        frm.EmisNumber = gEmisnumber
        frm.FormMode = mode
        ' Show returns at once, so nothing here reloads the list after the educator page closes;
        ' GetEducators is public and can be called again.
        frm.Show()
    End Sub
End Class
