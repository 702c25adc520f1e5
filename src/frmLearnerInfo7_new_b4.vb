' Shows up to ten learning-programme rows for the selected centre, capture and year in a
' spreadsheet grid and saves them back to tbl_LearningProgramme. Load opens the shared connection
' cn, fills the grid through GetProgrames and hides the two header rows, which are shown only
' while printing. Any key press in the grid turns Save yellow, and a successful save turns it
' back. The navigation buttons pass through CheckSaveButton before showing another page and
' disposing this one. Every query uses the shared globals gEmisnumber, gcaptureCD and gYear as its
' key.
Option Strict Off
Option Explicit On
Imports ADODB
Public Class frmLearnerInfo7_new_b4
    Inherits System.Windows.Forms.Form
    Private vtotal(9) As Short
    ''' <summary>
    ''' Holds the records read by GetProgrames, which closes it once the loop reaches EOF.
    ''' </summary>
    Dim rs As ADODB.Recordset
    Private Sub frmLearnerInfo7_new_b4_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ''Sets the Closeapplication flag to true
        closeApplicationFlag = True

        Me.Text = "" & gYear & " CLCs Annual Survey [LEARNER INFORMATION] - (Emis Number = " & gEmisnumber & ",  CaptureID = " & gcaptureCD & ")"

        ' Rows 1 and 2 carry a print header in column 1; they are hidden below and shown again
        ' only during PrintSheet.
        gridProgram.SetText(1, 1, "EMIS NUMBER: " & gEmisnumber)

        gridProgram.SetText(1, 2, "Learner Information")

        ' Must run before GetProgrames, because CreateCommand binds every command to cn.
        OpenCon()

        GetProgrames()

        gridProgram.Row = 1
        gridProgram.RowHidden = True
        gridProgram.Row = 2
        gridProgram.RowHidden = True

    End Sub

    Private Sub frmLearnerInfo7_new_b4_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        CloseCon()

    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        ' Each button handler clears this flag before saving or leaving the page, undoing the True
        ' set at load.
        closeApplicationFlag = False
        SaveLearnerProgram()
    End Sub
    Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        closeApplicationFlag = False
        ' Navigation goes ahead only when CheckSaveButton returns True for this form's Save
        ' button.
        If CheckSaveButton(Me.cmdSave, Me) = True Then
            frmLearnerInfo7.Show()
            ' Dispose raises no FormClosed, so CloseCon does not run and the page shown next keeps
            ' the shared connection open.
            Me.Dispose()
        End If

    End Sub
    Private Sub cmdPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrevious.Click
        closeApplicationFlag = False
        If CheckSaveButton(Me.cmdSave, Me) = True Then

            frmLearnerInfo6.Show()
            Me.Dispose()
        End If
    End Sub

    Private Sub cmdMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMenu.Click
        closeApplicationFlag = False

        If CheckSaveButton(Me.cmdSave, Me) = True Then
            frmSelectSchool.Show()
            Me.Dispose()
        End If
    End Sub
    Private Sub cmdPrintPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrintPage.Click
        Try
            Dim dlgResult As DialogResult

            Dim pdPrintDoc As New System.Drawing.Printing.PrintDocument

            Dim pdPrint As New PrintDialog

            pdPrint.Document = pdPrintDoc

            ' The header rows are unhidden just for PrintSheet and hidden again afterwards, so the
            ' printed sheet carries the EMIS number while the screen does not.
            If pdPrint.ShowDialog = System.Windows.Forms.DialogResult.OK Then

                gridProgram.Row = 1
                gridProgram.RowHidden = False
                gridProgram.Row = 2
                gridProgram.RowHidden = False
                gridProgram.PrinterSettings = pdPrintDoc.PrinterSettings
                gridProgram.PrintSheet()
                gridProgram.Row = 1
                gridProgram.RowHidden = True
                gridProgram.Row = 2
                gridProgram.RowHidden = True

            ElseIf dlgResult = System.Windows.Forms.DialogResult.Cancel Then

                Exit Sub

            End If

        Catch ex As Exception

            ErrorMessage("frmLearnerInfo7_new_b4", Err.Description, "Print Routine", Err.Number)

        End Try
    End Sub
    Private Sub gridSNELOLT_KeyDown(ByRef KeyCode As Short, ByRef Shift As Short)
        Me.cmdSave.BackColor = System.Drawing.Color.Yellow
    End Sub

    Private Sub gridSNELOLT_MouseDown(ByRef Button As Short, ByRef Shift As Short, ByRef X As Single, ByRef Y As Single)
        Me.cmdSave.BackColor = System.Drawing.Color.Yellow
    End Sub
    ''' <summary>
    ''' A yellow Save button marks unsaved edits, and SaveLearnerProgram resets it to the control
    ''' colour only after a commit.
    ''' </summary>
    Private Sub gridProgram_KeyPressEvent(ByVal sender As Object, ByVal e As AxFPSpread._DSpreadEvents_KeyPressEvent) Handles gridProgram.KeyPressEvent
        Me.cmdSave.BackColor = System.Drawing.Color.Yellow
    End Sub


    Private Sub SaveLearnerProgram()

        Dim Pname As Object = Nothing
        Dim Cname As Object = Nothing
        Dim NQFLevel As Object = Nothing
        Dim Nqffield As Object = Nothing
        Dim Credit As Object = Nothing
        Dim Credit_bearing As Object = Nothing
        Dim Enrolment As Object = Nothing
        Dim rowcount As Short
        Dim transactionLevel As Integer = 0

        Try

            ' The save replaces every stored programme for this centre, capture and year. All
            ' stored rows are deleted first, then each valid grid row is inserted, in one
            ' transaction, so a refused or failed save rolls back and keeps the stored rows.
            transactionLevel = cn.BeginTrans()
            Dim deleteParams As Object = New Object() {gEmisnumber, CInt(gcaptureCD), CInt(gYear)}
            CreateCommand("Delete from tbl_LearningProgramme Where NatEMIS = ? and CaptureCD = ? and DataYear = ?").Execute(Nothing, deleteParams)

            ' Grid rows 6 to 15 hold the ten programme rows, and messages report rowcount - 5, so
            ' grid row 9 appears as "ROW 4".
            For rowcount = 6 To 6 + 9

                Pname = Nothing
                gridProgram.GetText(2, rowcount, Pname)

                Cname = Nothing
                gridProgram.GetText(5, rowcount, Cname)

                NQFLevel = Nothing
                gridProgram.GetText(8, rowcount, NQFLevel)
                ' A zero in any numeric column counts as empty, so entering 0 is the same as
                ' leaving the cell blank for the checks below.
                If CInt(NQFLevel) = 0 Then NQFLevel = Nothing

                Nqffield = Nothing
                gridProgram.GetText(9, rowcount, Nqffield)
                If CInt(Nqffield) = 0 Then Nqffield = Nothing

                Credit = Nothing
                gridProgram.GetText(10, rowcount, Credit)
                If CInt(Credit) = 0 Then Credit = Nothing

                Credit_bearing = Nothing
                gridProgram.GetText(11, rowcount, Credit_bearing)
                If CInt(Credit_bearing) = 0 Then Credit_bearing = Nothing

                Enrolment = Nothing
                gridProgram.GetText(12, rowcount, Enrolment)
                If CInt(Enrolment) = 0 Then Enrolment = Nothing

                ' A row with any nonzero number but a blank programme or course name stops the
                ' save here, and the rows inserted above this one are rolled back with the delete.
                If (IsNothing(Pname) OrElse CStr(Pname).Trim = "" OrElse IsNothing(Cname) OrElse CStr(Cname).Trim = "") And (Not IsNothing(NQFLevel) Or Not IsNothing(Nqffield) Or Not IsNothing(Credit) Or Not IsNothing(Credit_bearing) Or Not IsNothing(Enrolment)) Then
                    UserMessage("YOU ARE TRYING TO SAVE A RECORD WITH BLANKS IN THE NAME FIELD. PLEASE ENTER THE PROGRAMME NAME AND COURSE NAME BEFORE SAVING")
                    cn.RollbackTrans()
                    Exit Sub
                ElseIf (IsNothing(Pname) OrElse CStr(Pname).Trim = "") And (IsNothing(Cname) OrElse CStr(Cname).Trim = "") And (IsNothing(NQFLevel) Or CInt(NQFLevel) = 0) And (IsNothing(Nqffield) Or CInt(Nqffield) = 0) And (IsNothing(Credit) Or CInt(Credit) = 0) And (IsNothing(Credit_bearing) Or CInt(Credit_bearing) = 0) And (IsNothing(Enrolment) Or CInt(Enrolment) = 0) Then
                    '** if the whole row has no entry it will ignore saving the row

                ElseIf IsNothing(NQFLevel) Then
                    UserMessage("YOU NEED TO ENTER A VALUE FOR NQF LEVEL ON ROW " & rowcount - 5)
                    cn.RollbackTrans()
                    Exit Sub

                ElseIf IsNothing(Nqffield) Then
                    UserMessage("YOU NEED TO ENTER A VALUE FOR NQF FIELD ON ROW " & rowcount - 5)
                    cn.RollbackTrans()
                    Exit Sub

                ElseIf IsNothing(Credit) Then
                    UserMessage("YOU NEED TO ENTER A VALUE FOR CREDIT ON ROW " & rowcount - 5)
                    cn.RollbackTrans()
                    Exit Sub

                ElseIf IsNothing(Credit_bearing) Then
                    UserMessage("YOU NEED TO ENTER A VALUE FOR CREDIT BEARING ON ROW " & rowcount - 5)
                    cn.RollbackTrans()
                    Exit Sub

                ElseIf IsNothing(Enrolment) Then
                    UserMessage("YOU NEED TO ENTER A VALUE FOR ENROLMENT TOTAL ON ROW " & rowcount - 5)
                    cn.RollbackTrans()
                    Exit Sub

                Else
                    ' The order of these values must match the column list in the INSERT below,
                    ' because CreateCommand's placeholders are positional.
                    Dim insertParams As Object = New Object() {gEmisnumber, CInt(gProvCD), CInt(gcaptureCD), CStr(Pname), CStr(Cname), NQFLevel, Nqffield, gYear, Credit, Credit_bearing, Enrolment}
                    CreateCommand("INSERT INTO tbl_LearningProgramme(NatEMIS,ProvinceCD,CaptureCD,ProgramName,CourseName,NQF_Level,NQF_Field,DataYear,Credit,Cedit_bearing,Quantity)" & "VALUES (?,?,?,?,?,?,?,?,?,?,?)").Execute(Nothing, insertParams)

                End If
            Next
            ' Only reached when every row is either blank or complete, so the delete and all
            ' inserts are committed together.
            cn.CommitTrans()
            ' Runs only after a successful commit, so refused or failed saves are not logged.
            SaveLogData(g_user, g_usercode, "tbl_LearningProgramme", gEmisnumber, Now)
            cmdSave.BackColor = System.Drawing.SystemColors.Control

        Catch ex As Exception

            ' BeginTrans returns the nesting level, so a value above zero shows a transaction was
            ' opened and needs rolling back before the error is reported.
            If transactionLevel > 0 Then cn.RollbackTrans()
            ErrorMessage("frmLearnerInfo7", Err.Description, "SaveFirstTimeEnrolment Routine", Err.Number)

        End Try

    End Sub

    Private Sub GetProgrames()

        ' Starts at grid row 6, the same first data row that the save loop reads.
        Dim rowCount As Short = 6

        Try
            Dim selectParams As Object = New Object() {gEmisnumber, CInt(gcaptureCD), CInt(gYear)}
            rs = CreateCommand("SELECT * from tbl_LearningProgramme Where NatEMIS = ? and CaptureCD = ? and DataYear = ?").Execute(Nothing, selectParams)
            Do While Not rs.EOF

                ' Stored rows with Quantity 0 are skipped, and the rest fill consecutive grid
                ' rows, so a row left blank between two others closes up on reload.
                If CInt(rs.Fields("Quantity").Value) = 0 Then
                    rs.MoveNext()
                Else
                    Me.gridProgram.SetText(2, rowCount, CStr(rs.Fields("ProgramName").Value))
                    Me.gridProgram.SetText(5, rowCount, CStr(rs.Fields("CourseName").Value))
                    Me.gridProgram.SetText(8, rowCount, (CInt(rs.Fields("NQF_Level").Value)))
                    Me.gridProgram.SetText(9, rowCount, (CInt(rs.Fields("NQF_Field").Value)))
                    Me.gridProgram.SetText(10, rowCount, (CInt(rs.Fields("Credit").Value)))
                    Me.gridProgram.SetText(11, rowCount, (CInt(rs.Fields("Cedit_bearing").Value)))
                    Me.gridProgram.SetText(12, rowCount, (CInt(rs.Fields("Quantity").Value)))
                    rowCount = rowCount + 1
                    rs.MoveNext()
                End If
            Loop
            rs.Close()

        Catch ex As Exception

            ErrorMessage("frmLearnerInfo7", Err.Description, "GetFirstTimeEnrolment Routine", Err.Number)

        End Try

    End Sub

    ''' <summary>
    ''' Builds a text command on the shared connection; each ? is filled positionally from the array
    ''' passed to Execute, as in the delete, insert and select calls above.
    ''' </summary>
    Private Function CreateCommand(ByVal sql As String) As ADODB.Command
        Dim cmd As New ADODB.Command
        cmd.ActiveConnection = cn
        cmd.CommandText = sql
        cmd.CommandType = CommandTypeEnum.adCmdText
        Return cmd
    End Function
End Class
