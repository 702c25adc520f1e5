' Loads and saves one school's learner headcounts for the current capture and year through a
' spreadsheet grid. On load the form opens the connection and fills the grid from the enrolment,
' levels-offered and citizenship tables, then hides the two heading rows. Closing the form closes
' the connection. Saving first checks that the citizenship totals match the enrolment totals and
' that each level has headcounts or a Not Applicable mark, then deletes and reinserts the stored
' rows. The read routines add the same column and row offsets that the save routines subtract, so
' the two must change together. The Save button turns yellow on typing and returns to normal after
' an enrolment save.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Public Class frmLearnerInfo2
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Shared by both read routines, which open it for one query at a time and close it before
	''' opening the next.
	''' </summary>
	Dim rs As ADODB.Recordset
	
	Private Sub frmLearnerInfo2_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Set True on load; the save and navigation handlers set it False before they act, and the
        ' print handler leaves it alone.
        closeApplicationFlag = True

		'SET FORM TO BE CENTRED
		Me.Left = (System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - Me.Width) / 2
		Me.Top = (System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 2
		
		'FORM HEADING
		Me.Text = "" & gYear.ToString & " CLCs Annual Survey [LEARNER INFORMATION] - (Emis Number = " & gEmisnumber & ",  CaptureID = " & gcaptureCD & ")"
		
		'SET UP THE GRID
		gridEnrolment.SetText(1, 1, "EMIS NUMBER: " & gEmisnumber)
		gridEnrolment.SetText(1, 2, "Learner Information")
		
		'CONNECT TO DATABASE
		OpenCon()
		
		' Both reads use cn, so they must follow OpenCon; they fill separate rows, so their order
		' between themselves does not matter.
		GetEnrolment()
		GetCitezenshipData()
		
		' Rows 1 and 2 hold the EMIS and title text set above; they stay hidden on screen and are
		' shown only while printing.
		gridEnrolment.Row = 1
		gridEnrolment.RowHidden = True
		gridEnrolment.Row = 2
		gridEnrolment.RowHidden = True
	End Sub
	
	Private Sub frmLearnerInfo2_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		'CLOSE DATABASE
		CloseCon()
	End Sub
	
	Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Dim A As Short
        Dim betweento As Object
        Dim Answer As Object
        Dim Msg As String

        closeApplicationFlag = False

        ' Audit runs before the per-level check, so a mismatched total blocks the save even when a
        ' level is also incomplete.
        If Audit() = False Then
            Msg = "THE SUM OF THE TOTALS OF 2.4.1 AND 2.4.2 MUST EQUAL THE TOTALS FROM 2.3"
            UserMessage(Msg)
        Else
            Try
                'CHECK THAT THERE IS ENROLLMENT DATA FOR THE GRADES
                For A = 2 To 9
                    Answer = Nothing
                    betweento = Nothing
                    ' Only cases 2 to 9 are reached, so column 2 is named "AET Level 1", column 6
                    ' is "NSC Grade 10", column 8 is "NSC Grade 12" and column 9 is "Other".
                    Select Case A 'CATER FOR GRADES
                        Case Is = 1, 2, 3, 4, 5
                            betweento = "AET Level " & A - 1
                        Case Is = 6, 7, 8
                            betweento = "NSC Grade " & A + 4
                        Case Is = 9
                            betweento = "Other"
                    End Select

                    ' Row 9 is the Not Applicable mark. When it is blank, row 10 must hold a
                    ' number and row 11 must hold a number or non-empty text. For example, column
                    ' 4 with row 10 = 12 and row 11 blank stops the save with "AET Level 3".
                    gridEnrolment.GetText(A, 9, Answer)
                    'CHECK FOR NA FOR ALL LEVELS
                    If Answer = "" Then
                        Answer = Nothing
                        gridEnrolment.GetText(A, 10, Answer)
                        If TypeOf Answer Is Double = True Then
                            Answer = Nothing
                            gridEnrolment.GetText(A, 11, Answer)
                            If TypeOf Answer Is Double = False Then
                                If Answer = "" Then
                                    Msg = "You must enter headcount data or mark the grade/level as Not Applicable for " & betweento & " before you can save."
                                    UserMessage(Msg)
                                    Exit Sub
                                End If
                            End If
                        Else
                            Msg = "You must enter headcount data or mark the grade/level as Not Applicable for " & betweento & " before you can save."
                            UserMessage(Msg)
                            Exit Sub
                        End If
                    End If
                Next A

                'SAVE ENROLMENT DATA
                SaveEnrolment()
                ' SaveEnrolment traps its own errors, so the citizenship save still runs after a
                ' failed enrolment save.
                SaveCitizenshipStudents()
            Catch myerror As Exception
                MessageBox.Show(myerror.ToString)
            End Try
        End If


	End Sub
	
	Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext.Click

        closeApplicationFlag = False

        ' The next form is shown only when CheckSaveButton returns True, and this form is disposed
        ' once it is shown.
        If CheckSaveButton(cmdSave, Me) Then
            frmLearnerInfo2_1.Show()
            Me.Dispose()
        End If


    End Sub
	
	Private Sub cmdPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrevious.Click

        closeApplicationFlag = False

        If CheckSaveButton(cmdSave, Me) Then
            frmStaff.Show()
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
	
	Private Sub cmdPrintPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrintPage.Click
		
		Dim result As System.Windows.Forms.DialogResult
		
		Try
            Dim doc As New System.Drawing.Printing.PrintDocument
            Dim printDialog1 As New PrintDialog()
            printDialog1.Document = doc

            If (printDialog1.ShowDialog() = DialogResult.OK) Then
                ' The heading rows are unhidden only for PrintSheet, then hidden again so the
                ' on-screen layout is unchanged.
                gridEnrolment.Row = 1
                gridEnrolment.RowHidden = False
                gridEnrolment.Row = 2
                gridEnrolment.RowHidden = False

                gridEnrolment.PrinterSettings = doc.PrinterSettings
                gridEnrolment.PrintSheet()
                gridEnrolment.Row = 1
                gridEnrolment.RowHidden = True
                gridEnrolment.Row = 2
                gridEnrolment.RowHidden = True

            ElseIf result = DialogResult.Cancel Then
                Exit Sub
            End If

        Catch ex As Exception
            ErrorMessage("frmLearnerInfo2", Err.Description, "Print Routine", Err.Number)
        End Try
		
	End Sub
	
	''' <summary>
	''' Renders GroupBox2 at its on-screen size and draws it at the top-left corner of the page
	''' margins, with no scaling to fit.
	''' </summary>
	Private Sub Doc_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
		Dim screen_x As Single = e.MarginBounds.Left
		Dim screen_y As Single = e.MarginBounds.Top
		
		Dim bmap As New Bitmap(Me.GroupBox2.Width, Me.GroupBox2.Height)
		
		'get screen shot and insert into bmap
		Me.GroupBox2.DrawToBitmap(bmap, New Rectangle(0, 0, Me.GroupBox2.Width, Me.GroupBox2.Height))
		
		e.Graphics.DrawImage(bmap, screen_x, screen_y)
		
		
	End Sub
	
	Private Sub SaveEnrolment()
		Dim row As Object
		Dim genderCD As Short
		Dim Q As Object
		Dim A As Short
		Dim levelCD As Object
		Dim Intans As Short
		
		Try
			' Both deletes run first, so the save replaces everything stored for this school,
			' capture and year; a cell left blank leaves no row behind.
			cn.Execute("Delete from tbl_Learner_Enrolled Where NatEMIS = " & gEmisnumber & " and CaptureCD = " & gcaptureCD & " and DataYear =" & gYear)
			cn.Execute("Delete from tbl_Levels_Offered Where NatEMIS = " & gEmisnumber & " and CaptureCD = " & gcaptureCD & " and DataYear =" & gYear)
			
			' Row 10 gives genderCD 1 and row 11 gives 2, and column A gives levelCD A-1; for
			' example, column 5 in row 11 is stored as level 4, gender 2.
			For row = 10 To 11
				genderCD = row - 9
				For A = 2 To 9
					Q = Nothing
					levelCD = A - 1
					gridEnrolment.GetText(A, row, Q)
					If Not Q Is Nothing Then
						ExecuteWithQuantity("INSERT INTO tbl_Learner_Enrolled(NatEMIS,CaptureCD,ProvinceCD,levelCD,GenderCD,Quantity,DataYear)VALUES (" & gEmisnumber & "," & gcaptureCD & "," & gProvCD & "," & levelCD & "," & genderCD & ",?," & gYear & ")", Q)
					End If
				Next A
			Next row
			
			' Every column from 2 to 9 gets a levels-offered row: answer 2 when row 9 holds "X"
			' and 1 otherwise, blank included. GetEnrolment reads 2 back as the mark.
			For A = 2 To 9
				Q = Nothing
				levelCD = A - 1
				gridEnrolment.GetText(A, 9, Q)
				
				If Q = "X" Then
					Intans = 2
				End If
				
				If Q <> "X" Then
					Intans = 1
				End If
				
				cn.Execute("INSERT INTO tbl_Levels_offered(NatEMIS,CaptureCD,ProvinceCD,levelCD,Answer,DataYear)VALUES (" & gEmisnumber & "," & gcaptureCD & "," & gProvCD & "," & levelCD & "," & Intans & "," & gYear & ")")
			Next A
            ' Clears the unsaved yellow set by the key-press handler, even though the citizenship
            ' save has not run yet.
            cmdSave.BackColor = System.Drawing.SystemColors.Control
            SaveLogData(g_user, g_usercode, "tbl_Learner_Enrolled", gEmisnumber, Now)
            SaveLogData(g_user, g_usercode, "tbl_Levels_Offered", gEmisnumber, Now)
		Catch myerror As Exception
			ErrorMessage("frmLearnerInfo2", Err.Description, "Save Enrolment Data Routine", Err.Number)
		End Try
	End Sub
	
	Private Sub GetEnrolment()
		
		Dim M As Short
		Dim level As Short
		
		Try
			'DEAL WITH TOTALS FOR THE LEVELS
			rs = New ADODB.Recordset
			rs.Open("SELECT * from tbl_Learner_Enrolled Where NatEMIS = " & gEmisnumber & " and CaptureCD = " & gcaptureCD & " and DataYear =" & gYear, cn)
			Do While rs.EOF = False
				' Reverses the save mapping; for example, GenderCD 2 with LevelCD 4 fills row 11,
				' column 5.
				M = Val(rs.Fields("Gendercd").Value) + 9
				
				level = rs.Fields("LevelCD").Value + 1
				gridEnrolment.SetText(level, M, rs.Fields("Quantity").Value)
				rs.MoveNext()
			Loop 
			rs.Close()
			
			rs.Open("SELECT * from tbl_Levels_Offered Where NatEMIS = " & gEmisnumber & " and CaptureCD = " & gcaptureCD & " and DataYear =" & gYear, cn)
			Do While rs.EOF = False
				level = rs.Fields("LevelCD").Value + 1
				
				' Only answer 2 changes the grid, so a level stored with answer 1 loads with a
				' blank mark and editable cells.
				If rs.Fields("answer").Value = 2 Then
					gridEnrolment.SetText(level, 9, "X")
					
					' Lock acts on the cell chosen by the Col and Row properties, so both must be
					' set before each Lock.
					gridEnrolment.Col = level
					gridEnrolment.Row = 10
					gridEnrolment.Lock = True
					gridEnrolment.Col = level
					gridEnrolment.Row = 11
					gridEnrolment.Lock = True
				End If
				
				rs.MoveNext()
			Loop 
			rs.Close()
		Catch myerror As Exception
			ErrorMessage("frmLearnerInfo2", Err.Description, "Get Enrolment Data Routine", Err.Number)
		End Try
	End Sub
	
	''' <summary>
	''' Any key press in the grid marks the page unsaved, whether or not it changes a value.
	''' </summary>
	Private Sub gridEnrolment_KeyPressEvent(ByVal sender As System.Object, ByVal e As AxFPSpread._DSpreadEvents_KeyPressEvent) Handles gridEnrolment.KeyPressEvent
		'shades yellow if not saved
        cmdSave.BackColor = System.Drawing.Color.Yellow
	End Sub
	
	Private Sub gridEnrolment_EditChange(ByVal sender As System.Object, ByVal e As AxFPSpread._DSpreadEvents_EditChangeEvent) Handles gridEnrolment.EditChange
		Dim Q As Object
		Dim row As Short
		Dim col As Short
		
		Q = Nothing
		
		row = gridEnrolment.ActiveRow
		col = gridEnrolment.ActiveCol
		' Only edits in the Not Applicable row are handled; headcount edits need no action here.
		Select Case row
			Case Is = 9 'IF NA CELL IS CHECKED OFF THEN LOCK THE CELL BELOW
				gridEnrolment.GetText(col, 9, Q)
				' "X" or "x" is stored as "X", the column's two headcounts are cleared and locked.
				' The ElseIf condition holds for any value, so any other entry blanks the mark and
				' unlocks both cells.
				If Q = "X" Or Q = "x" Then
					gridEnrolment.SetText(col, 9, "X")
					gridEnrolment.SetText(col, 10, "")
					gridEnrolment.SetText(col, 11, "")
					
					gridEnrolment.Col = col
					gridEnrolment.Row = 10
					gridEnrolment.Lock = True
					gridEnrolment.Col = col
					gridEnrolment.Row = 11
					gridEnrolment.Lock = True
				ElseIf Q <> "X" Or Q <> "x" Then 
					gridEnrolment.SetText(col, 9, "")
					
					gridEnrolment.Col = col
					gridEnrolment.Row = 10
					gridEnrolment.Lock = False
					gridEnrolment.Col = col
					gridEnrolment.Row = 11
					gridEnrolment.Lock = False
				End If
		End Select
	End Sub
	
	''' <summary>
	''' Rows 18/19 hold citizenship code 1 and rows 24/25 hold code 2. Columns 4 to 11 map to levels
	''' 1 to 8, an offset of 3 rather than the enrolment grid's 1; for example, column 6 in row 25
	''' is level 3, gender 2, code 2.
	''' </summary>
	Private Sub SaveCitizenshipStudents()
		Dim row As Object
		Dim genderCD As Short
		Dim Q As Object
		Dim A As Short
		Dim levelCD As Object
		
		Try
			' One delete clears both citizenship codes before either block is reinserted.
			cn.Execute("Delete from tbl_Learner_Enrolled_Citizenship Where NatEMIS = " & gEmisnumber & " and CaptureCD = " & gcaptureCD & " and DataYear =" & gYear)
			
			For row = 18 To 19
				genderCD = row - 17
				For A = 4 To 11
					Q = Nothing
					levelCD = A - 3
					gridEnrolment.GetText(A, row, Q)
					If Not Q Is Nothing Then
						ExecuteWithQuantity("INSERT INTO tbl_Learner_Enrolled_Citizenship(NatEMIS,ProvinceCD,CaptureCD,GenderCD,levelCD,Quantity,DataYear,CitezenshipCD)VALUES (" & gEmisnumber & "," & gProvCD & "," & gcaptureCD & "," & genderCD & "," & levelCD & ",?," & gYear & ",1)", Q)
					End If
				Next A
			Next row
			
			For row = 24 To 25
				genderCD = row - 23
				For A = 4 To 11
					Q = Nothing
					levelCD = A - 3
					gridEnrolment.GetText(A, row, Q)
					If Not Q Is Nothing Then
						ExecuteWithQuantity("INSERT INTO tbl_Learner_Enrolled_Citizenship(NatEMIS,ProvinceCD,CaptureCD,GenderCD,levelCD,Quantity,DataYear,CitezenshipCD)VALUES (" & gEmisnumber & "," & gProvCD & "," & gcaptureCD & "," & genderCD & "," & levelCD & ",?," & gYear & ",2)", Q)
					End If
				Next A
			Next row
            ' Logged only when every insert above succeeds; any failure jumps to the catch first.
            SaveLogData(g_user, g_usercode, "tbl_Learner_Enrolled_Citizenship", gEmisnumber, Now)
        Catch myerror As Exception
            ' SaveEnrolment clears the yellow after its own save; a failed citizenship save marks the
            ' page unsaved again.
            cmdSave.BackColor = System.Drawing.Color.Yellow
			ErrorMessage("frmLearnerInfo2", Err.Description, "Save Enrolment Data Routine", Err.Number)
		End Try
	End Sub
	
	Private Sub GetCitezenshipData()
		
		Dim M As Short
		Dim level As Short
		
		Try
			'DEAL WITH SOUTH African
			rs = New ADODB.Recordset
			rs.Open("SELECT * from tbl_Learner_Enrolled_Citizenship Where NatEMIS = " & gEmisnumber & " and CaptureCD = " & gcaptureCD & " and CitezenshipCD = 1 and DataYear =" & gYear, cn)
			Do While rs.EOF = False
				' The offsets 17 and 3 reverse the save mapping for code 1; for example, GenderCD
				' 1 with LevelCD 2 fills row 18, column 5.
				M = Val(rs.Fields("Gendercd").Value) + 17
				
				level = rs.Fields("LevelCD").Value + 3
				gridEnrolment.SetText(level, M, rs.Fields("Quantity").Value)
				rs.MoveNext()
			Loop 
			rs.Close()
			
			'NON SA
			rs = New ADODB.Recordset
			rs.Open("SELECT * from tbl_Learner_Enrolled_Citizenship Where NatEMIS = " & gEmisnumber & " and CaptureCD = " & gcaptureCD & " and CitezenshipCD = 2 and DataYear =" & gYear, cn)
			Do While rs.EOF = False
				' Code 2 uses the row offset 23 so its rows land at 24 and 25.
				M = Val(rs.Fields("Gendercd").Value) + 23
				
				level = rs.Fields("LevelCD").Value + 3
				gridEnrolment.SetText(level, M, rs.Fields("Quantity").Value)
				rs.MoveNext()
			Loop 
			rs.Close()
		Catch myerror As Exception
			ErrorMessage("frmLearnerInfo2", Err.Description, "Get Enrolment Data Routine", Err.Number)
		End Try
	End Sub
	
	''' <summary>
	''' Only the headcount is bound, as an adDouble parameter for the single "?" in sql; every other
	''' value is already joined into the text, so callers must supply exactly one placeholder.
	''' </summary>
	Private Sub ExecuteWithQuantity(ByVal sql As String, ByVal quantity As Object)
		Dim cmd As New ADODB.Command
		cmd.ActiveConnection = cn
		cmd.CommandText = sql
		cmd.CommandType = ADODB.CommandTypeEnum.adCmdText
		cmd.Parameters.Append(cmd.CreateParameter("Quantity", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, , quantity))
		cmd.Execute()
	End Sub
	
	''' <summary>
	''' Compares per gender: column 10 of rows 10 and 11 against column 12 of the two citizenship
	''' blocks. For example, 40 in row 10 passes when row 18 holds 35 and row 24 holds 5. A mismatch
	''' for either gender returns False.
	''' </summary>
	Private Function Audit() As Boolean
		Dim Total As Object
		Dim Total2 As Object
		Dim Anbm As Object
		Dim Anbf As Object
		Dim Anwm As Object
		Dim Anwf As Object
		
		Total = Nothing
		Total2 = Nothing
		Anbm = Nothing
		Anbf = Nothing
		Anwm = Nothing
		Anwf = Nothing
		'GET THE INTEGER OF 2.3 FROM BOX 2.4
		gridEnrolment.GetText(10, 10, Total)
		gridEnrolment.GetText(10, 11, Total2)
		'GET THE INTEGER OF 2.4.1 ADDED TO 2.4.2
		gridEnrolment.GetText(12, 18, Anbm)
		gridEnrolment.GetText(12, 19, Anbf)
		gridEnrolment.GetText(12, 24, Anwm)
		gridEnrolment.GetText(12, 25, Anwf)
		
		If ((CInt(Anbm) + CInt(Anwm)) <> CInt(Total)) Or ((CInt(Anbf) + CInt(Anwf)) <> CInt(Total2)) Then
			Audit = False
		Else
			Audit = True
		End If
	End Function
End Class
