' Provides the screen for capturing female, non-LSEN learner counts by age and level for one
' school, capture and data year. On load, GetAge fills the grid from tbl_Learner_AgeEnrolment, and
' GetColumns locks the level columns that have no enrolment in tbl_Learner_Enrolled. Saving first
' runs Audit, which compares the grid's column totals with the female control totals. Only if
' every total matches does SaveAge replace the stored rows. The navigation buttons and FormClosing
' share closeApplicationFlag, which decides whether closing the form ends the application.
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing
Imports VB = Microsoft.VisualBasic
Public Class frmLearnerInfo4
    ''' <summary>
    ''' Per-level flags indexed by LevelCD. GetColumns sets a flag to 1 when that level has
    ''' enrolment, and a flag of 0 makes the column read-only.
    ''' </summary>
    Dim rs As ADODB.Recordset
    Dim vtotal(9) As Short

    Private Sub frmLearnerInfo4_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' Stays True unless a navigation button clears it, so closing the window directly runs
        ' Application.Exit in FormClosing.
        closeApplicationFlag = True
        EnumerateYearAge(gridAge, 7, 1, 11)
        Text = "" + gYear.ToString + " CLCs Annual Survey [LEARNER INFORMATION] - (Emis Number = " + CStr(gEmisnumber) + ",  CaptureID = " + CStr(gcaptureCD) + ")"
        gridAge.SetText(1, 1, "EMIS NUMBER: " + CStr(gEmisnumber))
        gridAge.SetText(1, 2, "Learner Age Information")
        gridAge.SetText(1, 45, "<=1963")
        gridAge.SetText(11, 45, ">=53")
        OpenCon()
        GetAge()
        GetColumns()
        ' Rows 1 and 2 hold the EMIS number and the title; they are hidden on screen and only
        ' unhidden while printing.
        gridAge.Row = 1
        gridAge.RowHidden = True
        gridAge.Row = 2
        gridAge.RowHidden = True
    End Sub
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        If Not Audit() Then
            Dim Msg As String
            Msg = "THE TOTALS FOR TABLE 3.2.2 MUST EQUAL THE TOTAL OF FEMALES IN ROW 2.3.2 IN TABLE 2.3"
            UserMessage(Msg)
        Else



            SaveAge()
        End If
    End Sub
    Private Function Audit() As Boolean
        ' The grand total is read from column 10 of the totals row 48, before SetTotals_2p3 runs.
        Dim gt As Object = Nothing
        gridAge.GetText(10, 48, gt)
        ' The L1F…SDF and Grand_total_females values compared below are read after this call.
        SetTotals_2p3()


        Dim chk As Object = Nothing
        ' Each check pairs row-48 totals with level codes: column 2 (level 1) against L1F,
        ' continuing through column 9 (level 8) against SDF. The first mismatch fails the audit,
        ' and nothing is saved.
        gridAge.GetText(2, 48, chk)
        If CInt(chk) <> L1F Then
            Return False
        End If
        chk = Nothing
        gridAge.GetText(3, 48, chk)
        If CInt(chk) <> L2F Then
            Return False
        End If
        chk = Nothing
        gridAge.GetText(4, 48, chk)
        If CInt(chk) <> L3F Then
            Return False
        End If
        chk = Nothing
        gridAge.GetText(5, 48, chk)
        If CInt(chk) <> L4F Then
            Return False
        End If
        chk = Nothing
        gridAge.GetText(6, 48, chk)
        If CInt(chk) <> G10F Then
            Return False
        End If
        chk = Nothing
        gridAge.GetText(7, 48, chk)
        If CInt(chk) <> G11F Then
            Return False
        End If
        chk = Nothing
        gridAge.GetText(8, 48, chk)
        If CInt(chk) <> G12F Then
            Return False
        End If
        chk = Nothing
        gridAge.GetText(9, 48, chk)
        If CInt(chk) <> SDF Then
            Return False
        End If
        If CInt(gt) <> Grand_total_females Then
            Return False
        End If

        Return True


    End Function

    Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        ' Cleared before Dispose so that FormClosing does not exit the application while moving to
        ' another form.
        closeApplicationFlag = False

        If CheckSaveButton(cmdSave, Me) Then
            frmLearnerInfo5.Show()
            Me.Dispose()
        End If
    End Sub

    Private Sub cmdPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrevious.Click
        closeApplicationFlag = False

        If CheckSaveButton(cmdSave, Me) Then
            frmLearnerInfo3.Show()
            Me.Dispose()
        End If
    End Sub

    Private Sub cmdMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMenu.Click
        closeApplicationFlag = False

        If CheckSaveButton(cmdSave, Me) Then
            frmSelectSchool.Show()
            Me.Dispose()
        End If
    End Sub

    Private Sub cmdPrintPage_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrintPage.Click

        Dim PrintDialogResult As System.Windows.Forms.DialogResult

        Try
            Dim Doc As New PrintDocument
            Dim Dialog As New PrintDialog
            Dialog.Document = Doc
            If Dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then

                ' Shows the header rows only for the printout and hides them again afterwards, so
                ' the on-screen layout is unchanged.
                gridAge.Row = 1
                gridAge.RowHidden = False
                gridAge.Row = 2
                gridAge.RowHidden = False
                gridAge.PrinterSettings = Doc.PrinterSettings
                gridAge.PrintSheet()
                gridAge.Row = 1
                gridAge.RowHidden = True
                gridAge.Row = 2
                gridAge.RowHidden = True

            ElseIf PrintDialogResult = System.Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
            Exit Sub
        Catch ex As Exception

            ErrorMessage("frmLearnerInfo4", VB.Err.Description, "Print Routine", VB.Err.Number)
        End Try
    End Sub

    Private Sub SaveAge()
        Dim row As Short
        Dim col As Short
        Try

            ' Deletes all existing female, non-LSEN rows for this school, capture and year, then
            ' rebuilds them from the grid; cells that are now blank leave no row behind.
            cn.Execute("Delete from tbl_Learner_AgeEnrolment Where LSEN_YN = 0 and GenderCD = 2 and NatEMIS = " + CStr(gEmisnumber) + " and CaptureCD = " + CStr(gcaptureCD) + " and DataYear =" + CStr(gYear))

            Dim age As Object
            Dim quantity As Object
            ' Reverses GetAge's mapping: row r becomes age r+8 and column c becomes level c-1. For
            ' example, row 12 and column 4 give age 20 and level 3.
            For row = 7 To 47
                age = row + 8
                For col = 2 To 9
                    quantity = Nothing
                    Dim levelCD As Object = col - 1
                    gridAge.GetText(col, row, quantity)
                    ' Only cells that GetText fills are inserted, and the quantity is written as a
                    ' number through CDbl.
                    If (quantity) IsNot Nothing Then

                        cn.Execute("INSERT INTO tbl_Learner_AgeEnrolment(NatEMIS,CaptureCD,ProvinceCD,Age,levelCD,GenderCD,LSEN_YN,Quantity,DataYear)" _
                                   & "VALUES (" & gEmisnumber & "," & gcaptureCD & "," & gProvCD & "," & age & "," & levelCD & ",2,0," & CDbl(quantity) & "," & gYear & ")")

                    End If
                Next
            Next

            ' Resets the yellow unsaved marker only after the delete and every insert succeed; on
            ' an exception the marker stays and the error is reported.
            cmdSave.BackColor = System.Drawing.SystemColors.Control
            SaveLogData(g_user, g_usercode, "tbl_Learner_AgeEnrolment", gEmisnumber, Now)

        Catch ex As Exception

            ErrorMessage("frmLearnerInfo4", VB.Err.Description, "Save Data Routine", VB.Err.Number)
        End Try

    End Sub

    Private Sub GetAge()
        Dim col As Short
        Dim row As Short
        Try


            rs = New ADODB.Recordset
            rs.Open("SELECT * from tbl_Learner_AgeEnrolment Where LSEN_YN = 0 and GenderCD = 2 and NatEMIS = " + CStr(gEmisnumber) + " and CaptureCD = " + CStr(gcaptureCD) + " and DataYear =" + CStr(gYear), cn)

            While Not rs.EOF

                ' Maps a record to its cell: column = LevelCD+1 and row = Age-8, so age 20 at
                ' level 3 lands at column 4, row 12.
                col = rs.Fields("LevelCD").Value + 1
                row = rs.Fields("Age").Value - 8
                If Not IsDBNull(rs.Fields("Quantity").Value) Then
                    ' Null and zero quantities leave the cell blank, so zeros are not written back
                    ' on the next save.
                    If Val(rs.Fields("Quantity").Value) <> 0 Then

                        gridAge.SetText(col, row, rs.Fields("Quantity").Value)

                    End If
                End If

                rs.MoveNext()
            End While
            rs.Close()

        Catch ex As Exception

            ErrorMessage("frmLearnerInfo4", VB.Err.Description, "GetAgeFemale Routine", VB.Err.Number)
        End Try
    End Sub

    Private Sub frmLearnerInfo4_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim x As Short
        ' Clears the level flags set by GetColumns.
        For x = 1 To 8
            vtotal(x) = 0
        Next

        CloseCon()
    End Sub

    Private Sub GetColumns()
        Dim i As Short
        Dim rsCmd As New ADODB.Recordset

        ' Sums enrolment per level from the Question 2.3 data; only the presence of a level
        ' matters here, not its total.
        rsCmd.Open("SELECT tbl_Learner_Enrolled.NatEmis,  Sum(tbl_Learner_Enrolled.Quantity) AS Total, tbl_Learner_Enrolled.LevelCD FROM tbl_Learner_Enrolled where natemis = " + CStr(gEmisnumber) + " and CaptureCD = " + CStr(gcaptureCD) + " and DataYear =" + CStr(gYear) + " GROUP BY tbl_Learner_Enrolled.NatEmis,  tbl_Learner_Enrolled.LevelCD", cn)
        ' With no enrolment at all the user is warned and Save is disabled, but the form stays
        ' open.
        If rsCmd.EOF Then

            Dim Msg As String
            Msg = "You cannot continue as you have not entered your control totals in Question 2.3"
            UserMessage(Msg)
            cmdSave.Enabled = False
        End If
        While Not rsCmd.EOF
            vtotal(rsCmd.Fields("levelCD").Value) = 1
            rsCmd.MoveNext()

        End While


        rsCmd.Close()

        For i = 1 To 8


            ' A level with no enrolment gets its grid column locked, recoloured and cleared over
            ' rows 7 to 48, so no ages can be captured for it.
            If vtotal(i) = 0 Then
                gridAge.Col = i + 1

                gridAge.Lock = True
                gridAge.BackColor = GetDefaultBackColor
                ClearLockedColumns(gridAge, 7, gridAge.Col, 48, gridAge.Col)
            End If
        Next
    End Sub


    Private Sub gridAge_KeyPressEvent(ByVal sender As System.Object, ByVal e As AxFPSpread._DSpreadEvents_KeyPressEvent) Handles gridAge.KeyPressEvent
        ' Yellow marks unsaved edits; SaveAge restores the normal colour.
        cmdSave.BackColor = System.Drawing.Color.Yellow
    End Sub
    
    Private Sub frmLearnerInfo4_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Reached when the user closes the window rather than navigating; the flag is cleared
        ' before Application.Exit, which raises FormClosing again.
        If closeApplicationFlag Then
            closeApplicationFlag = False
            Application.Exit()
        End If
    End Sub

   
End Class
