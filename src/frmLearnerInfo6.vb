' Captures learner counts per language and level on one survey page, both for home language (type
' 1) and for language of learning and teaching (type 2). On load it reads stored
' tbl_Learner_language rows into gridHomeLang, with levels as columns 2 to 9, home languages in
' rows 6 to 18 and LOLT in rows 24 to 36. It then locks every level column whose total in vtotal
' is zero. Saving rewrites both sets of rows, and the home language part commits only when each
' level's total row matches vtotal. Typing marks the save button yellow, and navigation buttons
' consult CheckSaveButton before moving on.
Imports ADODB
Partial Public Class frmLearnerInfo6
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Shared by GetHomelanguage and GetLOLT; each one replaces it with a new recordset and closes
    ''' it after reading.
    ''' </summary>
    Dim rs As Recordset

    Private Sub frmLearnerInfo6_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' This flag stays True only while no button is navigating, so closing the window itself
        ' ends the whole application in FormClosing; every navigation button clears it before it
        ' disposes the form.
        closeApplicationFlag = True
        Me.Text = gYear.ToString & " CLCs Annual Survey [LEARNER INFORMATION] - (Emis Number = " & gEmisnumber & ",  CaptureID = " & gcaptureCD & ")"

        ' Header text goes in rows 1 and 2, which stay hidden on screen and are shown only while
        ' printing.
        gridHomeLang.SetText(1, 1, "EMIS NUMBER: " & gEmisnumber)
        gridHomeLang.SetText(1, 2, "Learner Information")

        ' The connection must be open before both readers run, and FormClosed closes it.
        ' GetLevelTotals is called before the loop below reads vtotal, and SaveHomelanguage
        ' compares against vtotal later.
        OpenCon()
        GetHomelanguage()
        GetLOLT()
        GetLevelTotals(Me)

        Dim vcol As Short
        ' vtotal(1..8) maps to level columns 2..9. For example, vtotal(3) = 0 locks column 4 and
        ' passes rows 6 to 37 of that column to ClearLockedColumns.
        For vcol = 1 To 8
            If vtotal(vcol) = 0 Then
                gridHomeLang.Col = vcol + 1
                gridHomeLang.Lock = True
                gridHomeLang.BackColor = GetDefaultBackColor()
                ClearLockedColumns(gridHomeLang, 6, gridHomeLang.Col, 37, gridHomeLang.Col)
            End If
        Next vcol

        gridHomeLang.Row = 1
        gridHomeLang.RowHidden = True
        gridHomeLang.Row = 2
        gridHomeLang.RowHidden = True
    End Sub
    Private Sub frmLearnerInfo6_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim vcol As Short

        ' vtotal is shared module state, so it is zeroed here to leave no totals from this form
        ' for later readers.
        For vcol = 1 To 8
            vtotal(vcol) = 0
        Next vcol
        CloseCon()
    End Sub
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        ' The rows selected by code 11 are deleted here, before SaveLOLT reinserts them. This
        ' delete and the LOLT inserts run outside the transaction in SaveHomelanguage, so they
        ' stay in place even if the home language balance check rolls back.
        DeleteRec("tbl_Learner_Language", 11, "")

        'This routine saves the LOLT data
        SaveLOLT()

        'This routine saves the home language data
        SaveHomelanguage()

    End Sub
    Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        closeApplicationFlag = False

        If CheckSaveButton(cmdSave, Me) = True Then
            frmLearnerInfo7_new_b4.Show()
            Me.Dispose()
        End If
    End Sub
    Private Sub cmdPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrevious.Click
        closeApplicationFlag = False

        If CheckSaveButton(cmdSave, Me) = True Then
            frmLearnerInfo5_2.Show()
            Me.Dispose()
        End If
    End Sub
    Private Sub cmdMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMenu.Click
        closeApplicationFlag = False

        If CheckSaveButton(cmdSave, Me) = True Then
            frmSelectSchool.Show()
            Me.Dispose()
        End If
    End Sub
    Private Sub cmdPrintPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrintPage.Click
        Dim result As DialogResult
        Dim pd As Printing.PrintDocument
        Dim cdlPage As PrintDialog

        Try
            pd = New Printing.PrintDocument
            cdlPage = New PrintDialog
            cdlPage.Document = pd

            ' Rows 1 and 2 are unhidden only for the print, so the EMIS heading appears on paper,
            ' and are hidden again afterwards.
            If cdlPage.ShowDialog = DialogResult.OK Then
                gridHomeLang.Row = 1
                gridHomeLang.RowHidden = False
                gridHomeLang.Row = 2
                gridHomeLang.RowHidden = False
                gridHomeLang.PrinterSettings = pd.PrinterSettings
                gridHomeLang.PrintSheet()
                gridHomeLang.Row = 1
                gridHomeLang.RowHidden = True
                gridHomeLang.Row = 2
                gridHomeLang.RowHidden = True
            ElseIf result = DialogResult.Cancel Then
                Exit Sub
            End If

        Catch ex As Exception
            ErrorMessage("frmLearnerInfo6", Err.Description, "Print Routine", Err.Number)
        End Try
    End Sub
    Private Sub GetLOLT()

        Dim vRow, vCol As Short

        Try
            rs = New ADODB.Recordset
            rs.Open("SELECT * from tbl_Learner_language " & "Where languageTypecd = 2 and CaptureCD = " & gcaptureCD & " and LSEN_YN = 0 and NatEMIS = " & gEmisnumber & " and DataYear =" & gYear, cn)

            Do Until rs.EOF
                'The vCol variable puts the values in the correct column
                vCol = Val(rs.Fields("languageCd").Value) + 23
                ' SetText takes the column first, so the level becomes the column. For example,
                ' languageCd 1 at LevelCD 1 lands in row 24, column 2.
                vRow = rs.Fields("LevelCD").Value + 1
                ' Null and zero quantities are left blank, so untouched cells stay empty.
                If Not IsDBNull(rs.Fields("Quantity").Value) AndAlso rs.Fields("Quantity").Value.ToString().Trim() <> "0" Then
                    gridHomeLang.SetText(vRow, vCol, rs.Fields("Quantity").Value)
                End If
                rs.MoveNext()
            Loop

            rs.Close()

        Catch ex As Exception
            ErrorMessage("frmLearnerInfo6", Err.Description, "GetNotSNELOLT Routine", Err.Number)
            Exit Sub
        End Try
    End Sub
    Private Sub SaveLOLT()

        Dim vRow, vCol As Short
        Dim vQuantity As Object
        Dim vLanguageCd, vLevelCd As Short

        Try
            ' Rows 24 to 36 give language codes 1 to 13, and columns 2 to 9 give level codes 1 to
            ' 8. For example, row 30, column 5 inserts language 7 at level 4.
            For vCol = 24 To 36
                vLanguageCd = vCol - 23

                For vRow = 2 To 9
                    ' vbNullString is Nothing, so a cell that GetText leaves unset is skipped and
                    ' writes no row.
                    vQuantity = vbNullString
                    vLevelCd = vRow - 1
                    gridHomeLang.GetText(vRow, vCol, vQuantity)


                    If Not vQuantity Is Nothing Then
                        ' CDbl throws on non-numeric text; the catch then reports the error and
                        ' stops, and the rows already inserted stay.
                        cn.Execute("INSERT INTO tbl_Learner_language(NatEMIS,CaptureCD,ProvinceCD,LanguageCD,LanguageTypeCD,LevelCD,LSEN_YN,Quantity,DataYear)" & "VALUES (" & gEmisnumber & "," & gcaptureCD & "," & gProvCD & "," & vLanguageCd & ",2," & vLevelCd & ",0," & CDbl(vQuantity) & "," & gYear & ")")
                    End If
                Next vRow
            Next vCol

            'Save the log data
            SaveLogData(g_user, g_usercode, "tbl_Learner_language", gEmisnumber, Now)

        Catch ex As Exception
            ErrorMessage("frmLearnerInfo7", Err.Description, "SaveSNELOLT Routine", Err.Number)
            Exit Sub
        End Try
    End Sub
    Private Sub SaveHomelanguage()

        Dim vRow, vCol As Short
        Dim vLanguageCd As Short
        Dim vQuantity As Object
        Dim vLevelCd As Object
        Dim vSQL As String
        Dim transactionLevel As Integer = 0

        Try
            ' The stored home language rows are deleted in a transaction, so a refused or failed save
            ' rolls the delete back and keeps them.
            transactionLevel = cn.BeginTrans()
            DeleteRec("tbl_Learner_Language", 10, "")
            For vCol = 6 To 18
                vLanguageCd = vCol - 5

                For vRow = 2 To 9

                    vQuantity = vbNullString
                    vLevelCd = vbNullString

                    ' This label is used only in the message. For example, vRow 3 gives AET Level
                    ' 2 and vRow 7 gives NSC Grade 11.
                    Select Case vRow
                        Case 2 To 5
                            vLevelCd = "AET Level " & vRow - 1
                        Case 6 To 8
                            vLevelCd = "NSC Grade " & vRow + 4
                        Case 9
                            vLevelCd = "Skills Development"
                    End Select


                    ' Row 19 holds the home language total for this level column, and an empty
                    ' total counts as 0.
                    gridHomeLang.GetText(vRow, 19, vQuantity)

                    If vQuantity Is Nothing Then
                        vQuantity = 0
                    End If

                    'Display error message if the totals of the slected level and the re-grand total do not balance
                    If vQuantity <> vtotal(vRow - 1) Then
                        UserMessage("Your total in Column " & vLevelCd & " does not balance with the headcount total for this level entered in Question 2.3" & vbNewLine & "You cannot save your data unless your totals balance.")
                        ' The check runs inside the language loop, so a mismatch can come after
                        ' inserts for earlier languages. Rolling back removes those inserts and
                        ' restores the rows deleted above.
                        cn.RollbackTrans()
                        Exit Sub
                    End If

                    If Not vQuantity Is Nothing Then

                        vQuantity = vbNullString
                        gridHomeLang.GetText(vRow, vCol, vQuantity)

                        ' An empty home language cell is saved as quantity 0, unlike LOLT, where
                        ' empty cells are skipped.
                        If vQuantity Is Nothing Then
                            vQuantity = 0
                        End If

                        vLevelCd = vbNullString

                        ' The stored level code is the column minus one, replacing the text label
                        ' built for the message.
                        vLevelCd = vRow - 1
                        vSQL = "INSERT INTO tbl_Learner_language(NatEMIS,CaptureCD,ProvinceCD,LanguageCD,LanguageTypeCD,LevelCD,LSEN_YN,Quantity,DataYear)" & "VALUES (" & gEmisnumber & "," & gcaptureCD & "," & gProvCD & "," & vLanguageCd & ",1," & vLevelCd & ",0," & CDbl(vQuantity) & "," & gYear & ")"
                        cn.Execute(vSQL)

                    End If
                Next vRow
            Next vCol
            cn.CommitTrans()

            ' The yellow marker is cleared only after a commit, so a refused save leaves it
            ' showing.
            cmdSave.BackColor = System.Drawing.SystemColors.Control

            'Save the log data
            SaveLogData(g_user, g_usercode, "tbl_Learner_language", gEmisnumber, Now)

        Catch ex As Exception
            If transactionLevel > 0 Then cn.RollbackTrans()
            ErrorMessage("frmLearnerInfo5", Err.Description, "SaveNotSNEHomelanguage Routine", Err.Number)
            Exit Sub
        End Try
    End Sub
    Private Sub GetHomelanguage()
        Dim vRow, vCol As Short
        Dim vQuantity As Object

        Try
            rs = New ADODB.Recordset
            rs.Open("SELECT * from tbl_Learner_language " & "Where languagetypecd = 1  and CaptureCD = " & gcaptureCD & " and LSEN_YN = 0 and NatEMIS = " & gEmisnumber & " and DataYear =" & gYear, cn)

            Do Until rs.EOF
                'The vCol variable puts the values in the correct column
                vCol = Val(rs.Fields("languageCd").Value) + 5
                ' For example, languageCd 3 at LevelCD 8 goes to row 8, column 9.
                vRow = rs.Fields("LevelCD").Value + 1
                vQuantity = vbNullString

                ' Null, zero and non-numeric quantities (Val gives 0 for these) leave the cell
                ' blank.
                If Not IsDBNull(rs.Fields("Quantity").Value) Then
                    If Val(rs.Fields("Quantity").Value) <> 0 Then
                        vQuantity = rs.Fields("Quantity").Value
                        gridHomeLang.SetText(vRow, vCol, vQuantity)
                    End If
                End If

                rs.MoveNext()
            Loop

            rs.Close()

        Catch ex As Exception
            ErrorMessage("frmLearnerInfo5", Err.Description, "GetNotSNEHomelanguage Routine", Err.Number)
            Exit Sub
        End Try
    End Sub
    Private Sub gridHomeLang_KeyPressEvent(ByVal sender As System.Object, ByVal e As AxFPSpread._DSpreadEvents_KeyPressEvent) Handles gridHomeLang.KeyPressEvent
        ' Yellow marks unsaved edits until a home language save commits.
        cmdSave.BackColor = System.Drawing.Color.Yellow
    End Sub

    Private Sub frmLearnerInfo6_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If closeApplicationFlag = True Then
            ' The flag is cleared before exiting, so a second FormClosing raised during
            ' Application.Exit does not call Exit again.
            closeApplicationFlag = False
            System.Windows.Forms.Application.Exit()

        End If
    End Sub

End Class
