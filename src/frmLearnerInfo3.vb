' Captures counts of male, non-LSEN learners by age and level for the current EMIS number, capture
' and year, and edits them in a spreadsheet grid. On load the grid is laid out, filled from
' tbl_Learner_AgeEnrolment by GetAge, and then GetColumns locks the level columns that have no
' enrolment totals. Saving runs Audit first, which compares the grid's total row with the figures
' it checks against. Only when every figure matches does SaveAge delete the stored rows and insert
' them again. Key presses turn the Save button yellow and SaveAge restores its colour, while
' closeApplicationFlag decides whether closing the form exits the application.
Option Strict Off
Option Explicit On
Public Class frmLearnerInfo3
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Used by GetAge. GetColumns declares a local recordset with the same name and does not use
    ''' this field.
    ''' </summary>
    Dim rs As ADODB.Recordset
    ''' <summary>
    ''' Indexes 0 to 9, but only entries 1 to 8 are used. Each one flags whether that LevelCD has
    ''' enrolment totals: GetColumns sets it to 1, and FormClosed resets it to 0.
    ''' </summary>
    Dim vtotal(9) As Short
    Private Sub frmLearnerInfo3_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' Stays True unless a navigation button clears it, so closing the window directly makes
        ' FormClosing exit the application.
        closeApplicationFlag = True
        EnumerateYearAge(gridAge, 7, 1, 11)
        Me.Left = (Screen.PrimaryScreen.WorkingArea.Width - Me.Width) / 2
        Me.Top = (Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 2
        Me.Text = "" & gYear & " CLCs Annual Survey [LEARNER INFORMATION]" & " - " & "(Emis Number = " & gEmisnumber & ", " & " CaptureID = " & gcaptureCD & ")"
        gridAge.SetText(1, 1, "EMIS NUMBER: " & gEmisnumber) 'Col,Row
        gridAge.SetText(1, 2, "Learner Information")
        gridAge.SetText(1, 45, "<=1963")
        gridAge.SetText(11, 45, ">=53")
        ' The connection must be open before GetAge and GetColumns read through cn. FormClosed
        ' closes it again.
        OpenCon()
        Call GetAge()
        ' Runs after GetAge, so loaded values in columns for levels without totals are then passed
        ' to ClearLockedColumns for rows 7 to 48.
        Call GetColumns()
        ' Rows 1 and 2 hold the EMIS number and the heading. They stay hidden on screen and are
        ' shown only while printing.
        gridAge.Row = 1
        gridAge.RowHidden = True
        gridAge.Row = 2
        gridAge.RowHidden = True
        gridAge.Height = 512

    End Sub
    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        ' Nothing is deleted or written unless every total matches.
        If Audit() Then
            SaveAge()
            ''''''''''if they don't match then
        Else
            UserMessage("THE TOTALS FOR TABLE 3.2.1 MUST EQUAL THE TOTAL OF MALES IN ROW 2.3.1 IN TABLE 2.3")
            Exit Sub
        End If

    End Sub

    Private Sub cmdNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        closeApplicationFlag = False
        ' The flag is cleared first so that closing this form while moving to another does not
        ' exit the application. The form is disposed only when CheckSaveButton returns True.
        If CheckSaveButton(Me.cmdSave, Me) = True Then
            Call Dispose()
            frmLearnerInfo4.Show()
        End If

    End Sub

    Private Sub cmdPrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPrevious.Click
        closeApplicationFlag = False
        If CheckSaveButton(Me.cmdSave, Me) = True Then
            Call Dispose()
            frmLearnerInfo2_1.Show()
        End If
    End Sub

    Private Sub cmdMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMenu.Click
        closeApplicationFlag = False
        If CheckSaveButton(Me.cmdSave, Me) = True Then
            frmSelectSchool.Show()
            Call Dispose()
        End If

    End Sub

    Private Sub cmdPrintPage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPrintPage.Click
        Dim ans As System.Windows.Forms.DialogResult
        ''''''''''''''''
        Try
            Dim doc As New System.Drawing.Printing.PrintDocument
            Dim PrintDialog1 As New System.Windows.Forms.PrintDialog

            PrintDialog1.Document = doc
            ' Rows 1 and 2 are unhidden only for the print and hidden again afterwards, then the
            ' handler returns.
            If (PrintDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                gridAge.Row = 1
                gridAge.RowHidden = False
                gridAge.Row = 2
                gridAge.RowHidden = False
                gridAge.PrinterSettings = doc.PrinterSettings
                gridAge.PrintSheet()
                gridAge.Row = 1
                gridAge.RowHidden = True
                gridAge.Row = 2
                gridAge.RowHidden = True

                Return
            End If

            If ans = DialogResult.Cancel Then
                Exit Sub
            End If
        Catch ex As Exception
            ErrorMessage("frmLearnerInfo3", Err.Description, "Print Routine", Err.Number)
        End Try
    End Sub

    Private Sub SaveAge()

        Dim row As Short
        Dim col As Short
        Dim vStd As Object
        Dim age As Object
        Dim vGrade As Object
        '''''''''''''''''''''
        Try

            ''''''''First delete what is already there
            cn.Execute("Delete from tbl_Learner_AgeEnrolment Where LSEN_YN = 0 and GenderCD = 1 and NatEMIS = " & gEmisnumber & " and CaptureCD = " & gcaptureCD & " and DataYear =" & gYear)
            ' Age rows 7 to 47 only. Row 48 holds the level totals that Audit reads, and it is
            ' never stored.
            For row = 7 To 47
                ' The stored Age is the row plus 8, e.g. row 7 is age 15 and row 47 is age 55.
                ' GetAge reverses this with Age - 8.
                age = row + 8
                ' Level columns 2 to 9 map to LevelCD 1 to 8 via col - 1. Column 10 holds the
                ' totals and is not stored.
                For col = 2 To 9
                    ' Reset for every cell so that an empty cell does not keep the previous cell's
                    ' value; only cells that return a value are inserted. For example, column 4
                    ' gives LevelCD 3.
                    vStd = Nothing
                    vGrade = col - 1
                    gridAge.GetText((col), (row), vStd)
                    If Not vStd Is Nothing Then
                        Dim cmdInsert As New ADODB.Command
                        cmdInsert.ActiveConnection = cn
                        cmdInsert.CommandText = "INSERT INTO tbl_Learner_AgeEnrolment(NatEMIS,CaptureCD,ProvinceCD,Age,levelCD,GenderCD,LSEN_YN,Quantity,DataYear)VALUES (" & gEmisnumber & "," & gcaptureCD & "," & gProvCD & "," & age & "," & vGrade & ",1,0,?," & gYear & ")"
                        ' Only the quantity goes in as a parameter, typed adDouble. The other
                        ' values are joined into the SQL text.
                        cmdInsert.Parameters.Append(cmdInsert.CreateParameter("Quantity", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, 0, vStd))
                        cmdInsert.Execute()
                    End If

                Next
            Next
            ' Restoring the control colour undoes the yellow set by a key press in the grid.
            cmdSave.BackColor = System.Drawing.SystemColors.Control
            ' The save is logged only after every insert has run without an exception.
            SaveLogData(g_user, g_usercode, "tbl_Learner_AgeEnrolment", gEmisnumber, Now)

        Catch ex As Exception
            ErrorMessage("frmLearnerInfo3", Err.Description, "SaveAgeNotSNEMale Routine", Err.Number)
            Exit Sub
        End Try

    End Sub

    Private Sub GetAge()
        Dim vCol As Short
        Dim vRow As Short
        ''''''''''''''''''
        Try
            rs = New ADODB.Recordset
            ' Uses the same filter as the delete in SaveAge, so it loads exactly the rows that a
            ' save replaces.
            rs.Open("SELECT * from tbl_Learner_AgeEnrolment Where LSEN_YN = 0 and GenderCD = 1 and NatEMIS = " & gEmisnumber & " and CaptureCD = " & gcaptureCD & " and DataYear =" & gYear, cn)
            Do While Not rs.EOF
                ' Reverses the mapping in SaveAge: LevelCD 3 with Age 18 lands in column 4, row
                ' 10.
                vCol = rs.Fields("LevelCD").Value + 1
                vRow = rs.Fields("Age").Value - 8
                '  val () returns 0 if the field value is not a number
                If Not IsDBNull(rs.Fields("Quantity").Value) Then
                    If Val(rs.Fields("Quantity").Value) <> 0 Then
                        gridAge.SetText(vCol, vRow, rs.Fields("Quantity").Value)
                    End If
                End If
                rs.MoveNext()
            Loop
            rs.Close()

        Catch ex As Exception
            ErrorMessage("frmLearnerInfo3", Err.Description, "Load Data Routine", Err.Number)
            Exit Sub
        End Try
    End Sub

    Private Sub frmLearnerInfo3_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim i As Short
        ' Clears the level flags and closes the connection opened on load.
        For i = 1 To 8
            vtotal(i) = 0
        Next
        CloseCon()
    End Sub
    Private Sub GetColumns()
        ' ADO OBJECTS.
        Dim rs As ADODB.Recordset
        ' OPEN AGE RECORDSET.
        rs = New ADODB.Recordset
        ' GET GRADE
        rs.Open("SELECT tbl_Learner_Enrolled.NatEmis,  Sum(tbl_Learner_Enrolled.Quantity) AS Total, tbl_Learner_Enrolled.LevelCD FROM tbl_Learner_Enrolled where natemis = " & gEmisnumber & " and CaptureCD = " & gcaptureCD & " and DataYear =" & gYear & " GROUP BY tbl_Learner_Enrolled.NatEmis,  tbl_Learner_Enrolled.LevelCD", cn)
        ' With no enrolment rows, Save is disabled. The loop below then sets no flags, so all
        ' eight level columns get locked.
        If rs.EOF Then

            UserMessage("You cannot continue as you have not entered your control totals in Question 2.3")
            cmdSave.Enabled = False
        End If
        Do While Not rs.EOF
            ' A level is flagged once it appears in the grouped result at all, even if its summed
            ' quantity is zero.
            vtotal(rs.Fields("levelCD").Value) = 1
            rs.MoveNext()
        Loop
        rs.Close()
        'disable the columns for the levels that were not recorded against
        Dim i As Short
        For i = 1 To 8
            If Me.vtotal(i) = 0 Then
                ' Level i sits in column i + 1, the same offset SaveAge uses.
                Me.gridAge.Col = i + 1
                Me.gridAge.Lock = True
                Me.gridAge.BackColor = GetDefaultBackColor()
                ClearLockedColumns(Me.gridAge, 7, Me.gridAge.Col, 48, Me.gridAge.Col)
            End If
        Next
    End Sub


    Private Sub gridAge_KeyPressEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxFPSpread._DSpreadEvents_KeyPressEvent) Handles gridAge.KeyPressEvent
        ' A yellow Save button marks unsaved edits; SaveAge resets it.
        Me.cmdSave.BackColor = System.Drawing.Color.Yellow
    End Sub

    Private Function Audit() As Boolean
        Dim vTotValue As Object
        Dim vTot As Object = Nothing
        ' The grand total in column 10, row 48 is read here and checked last, after the level
        ' totals.
        gridAge.GetText(10, 48, vTot) 'Col,Row

        '*******New AUDIT ROUTINES*************
        SetTotals_2p3()

        '*************************************

        vTotValue = Nothing
        ' Columns 2 to 9 of row 48 are compared in turn with L1M through SDM, and the first
        ' mismatch returns False. CInt of Nothing is 0, so an empty total cell counts as zero.
        gridAge.GetText(2, 48, vTotValue) 'Col,Row
        If CInt(vTotValue) <> L1M Then
            Return False
        End If
        vTotValue = Nothing
        gridAge.GetText(3, 48, vTotValue) 'Col,Row
        If CInt(vTotValue) <> L2M Then
            Return False
        End If
        vTotValue = Nothing
        gridAge.GetText(4, 48, vTotValue) 'Col,Row
        If CInt(vTotValue) <> L3M Then
            Return False
        End If
        vTotValue = Nothing
        gridAge.GetText(5, 48, vTotValue) 'Col,Row
        If CInt(vTotValue) <> L4M Then
            Return False
        End If
        vTotValue = Nothing
        gridAge.GetText(6, 48, vTotValue) 'Col,Row
        If CInt(vTotValue) <> G10M Then
            Return False
        End If
        vTotValue = Nothing
        gridAge.GetText(7, 48, vTotValue) 'Col,Row
        If CInt(vTotValue) <> G11M Then
            Return False
        End If
        vTotValue = Nothing
        gridAge.GetText(8, 48, vTotValue) 'Col,Row
        If CInt(vTotValue) <> G12M Then
            Return False
        End If
        vTotValue = Nothing
        gridAge.GetText(9, 48, vTotValue) 'Col,Row
        If CInt(vTotValue) <> SDM Then
            Return False
        End If


        ' Reached only when all eight level totals match.
        If CInt(vTot) <> Grand_total_males Then
            Return False
        End If
        ''''if all match then return true
        Return True
    End Function

    Private Sub frmLearnerInfo3_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The flag is cleared before Application.Exit, because Exit raises FormClosing again on
        ' open forms and this handler would otherwise call Exit a second time.
        If closeApplicationFlag Then
            closeApplicationFlag = False
            Application.Exit()
        End If

    End Sub
End Class
