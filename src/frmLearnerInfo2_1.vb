' Captures learner counts by group, gender and level for one school, capture and year in a spread
' grid, and stores them in tbl_Learner_Race. Load fills the grid from stored rows and then locks
' every level whose vtotal is zero. Key presses turn the Save button yellow. Save first runs Audit
' against the headcount totals and only then replaces the stored rows. The navigation buttons go
' through CheckSaveButton before moving on, and closing the form resets vtotal and closes the
' connection.
Option Strict Off
Option Explicit On
Public Class frmLearnerInfo2_1
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Opened by GetRace on the shared connection cn and closed once every row has been copied into
    ''' the grid.
    ''' </summary>
    Dim rs As ADODB.Recordset


    Private Sub frmLearnerInfo2_1_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' Load sets this True; the Save, Next, Previous and Menu handlers each set it False before
        ' acting.
        closeApplicationFlag = True

        ' Centres the form in the primary screen's working area.
        Me.Left = (System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - Me.Width) / 2
        Me.Top = (System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 2


        Me.Text = gYear.ToString & " CLCs Annual Survey [LEARNER INFORMATION] - (Emis Number = " & gEmisnumber & ",  CaptureID = " & gcaptureCD & ")"
        ' Rows 1 and 2 hold a header that is hidden on screen and shown only while printing.
        gridRace.SetText(1, 1, "EMIS NUMBER: " & gEmisnumber)
        gridRace.SetText(1, 2, "Learner Information")
        ' GetRace reads through cn, so the connection is opened before the grid is filled.
        OpenCon()
        GetLevelTotals(Me)
        GetRace()

        ' Column 3, row 6 is the first entry cell: level 1, group 1, gender 1.
        gridRace.SetActiveCell(3, 6)
        Dim j As Int16
        ' A level with a zero vtotal gets its column locked, reset to the default colour and
        ' cleared in rows 6 to 16; for example vtotal(4) = 0 locks column 6. GetRace has already
        ' run, so stored counts for that level are wiped from the grid and are not re-inserted by
        ' the next save.
        For j = 1 To 8
            If vtotal(j) = 0 Then
                gridRace.Col = j + 2
                gridRace.Lock = True
                gridRace.BackColor = GetDefaultBackColor()
                ClearLockedColumns(gridRace, 6, gridRace.Col, 16, gridRace.Col)
            End If
        Next j

        gridRace.Row = 1
        gridRace.RowHidden = True
        gridRace.Row = 2
        gridRace.RowHidden = True

    End Sub

    Private Sub cmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSave.Click

        closeApplicationFlag = False
        Dim msg As String

        ' Nothing is deleted or written unless every level balances.
        If Audit() = False Then
            msg = "Your total does not balance with the headcount total for this level entered in Question 2.3" & vbCrLf & "You cannot save your data unless your totals balance."
            UserMessage(msg)
            Exit Sub
        Else
            SaveRace()
        End If


    End Sub

    Private Sub cmdNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNext.Click
        closeApplicationFlag = False
        ' A False result from CheckSaveButton keeps this form open and shows nothing else.
        If CheckSaveButton(cmdSave, Me) Then
            frmLearnerInfo3.Show()
            Me.Dispose()
        Else
            Exit Sub
        End If
    End Sub

    Private Sub cmdPrevious_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrevious.Click
        closeApplicationFlag = False
        ' Same gate as Next, leading back to the previous form.
        If CheckSaveButton(cmdSave, Me) Then
            frmLearnerInfo2.Show()
            Me.Dispose()
        Else
            Exit Sub
        End If
    End Sub

    Private Sub cmdMenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMenu.Click
        closeApplicationFlag = False
        ' Same gate, returning to school selection.
        If CheckSaveButton(cmdSave, Me) Then
            frmSelectSchool.Show()
            Me.Dispose()
        Else
            Exit Sub
        End If
    End Sub

    Private Sub cmdPrintPage_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrintPage.Click
        Dim Response As System.Windows.Forms.DialogResult
        Dim PrintDoc As System.Drawing.Printing.PrintDocument
        Dim PrintDia As PrintDialog
        On Error GoTo cmdPrintPage_Click_Error

        PrintDoc = New System.Drawing.Printing.PrintDocument
        PrintDia = New PrintDialog

        PrintDia.Document = PrintDoc
        If PrintDia.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' The header rows are unhidden only for the print run and hidden again afterwards.
            gridRace.Row = 1
            gridRace.RowHidden = False
            gridRace.Row = 2
            gridRace.RowHidden = False

            gridRace.PrinterSettings = PrintDoc.PrinterSettings
            gridRace.PrintSheet()

            gridRace.Row = 1
            gridRace.RowHidden = True
            gridRace.Row = 2
            gridRace.RowHidden = True
        ElseIf Response = System.Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If


        On Error GoTo 0
        Exit Sub

cmdPrintPage_Click_Error:

        ErrorMessage("frmLearnerInfo2_1", Err.Description, "Print Routine", Err.Number)
    End Sub

    Private Sub SaveRace()
        Dim rowCount As Int16
        Dim columnCount As Int16
        Dim raceCD As Int16
        Dim genderCD As Int16
        Dim Quant As Object
        On Error GoTo SaveRace_Error

        ' Stored rows with LSEN_YN = No for this school, capture and year are removed first, so
        ' the save fully replaces them, and a cell left blank ends up with no row.
        cn.Execute("Delete from tbl_Learner_Race Where LSEN_YN = No and  NatEMIS =" & gEmisnumber & " and CaptureCD = " & gcaptureCD & " and DataYear =" & gYear)

        ' Rows 6 to 15 hold five groups of two gender rows each. The group code is (row - 4) \ 2,
        ' and the gender code is 1 for even rows and 2 for odd ones.
        For rowCount = 6 To 15

            Select Case rowCount
                Case 6, 7
                    raceCD = 1
                Case 8, 9
                    raceCD = 2
                Case 10, 11
                    raceCD = 3
                Case 12, 13
                    raceCD = 4
                Case 14, 15
                    raceCD = 5
            End Select

            Select Case rowCount
                Case 6, 8, 10, 12, 14
                    genderCD = 1
                Case Else
                    genderCD = 2
            End Select

            ' Columns 3 to 10 hold levels 1 to 8, so LevelCD is the column minus 2.
            For columnCount = 3 To 10
                ' Reset on each pass so that a value from the previous cell cannot carry into this
                ' one.
                Quant = Nothing
                Dim lCD As Int16
                lCD = columnCount - 2
                gridRace.GetText(columnCount, rowCount, Quant)
                ' Blank cells are skipped, but a cell holding 0 is still inserted.
                If Quant = vbNullString Then GoTo nextit
                Dim cmdInsert As New ADODB.Command
                cmdInsert.ActiveConnection = cn
                ' Only Quantity goes through a parameter; the key values are concatenated and
                ' LSEN_YN is written as 0. For example, row 9, column 5 inserts RaceCD 2, GenderCD
                ' 2, LevelCD 3.
                cmdInsert.CommandText = "INSERT INTO tbl_Learner_Race(NatEMIS,CaptureCD,ProvinceCD,RaceCD,GenderCD,LevelCD,LSEN_YN,Quantity,DataYear)" & "VALUES (" & gEmisnumber & "," & gcaptureCD & "," & gProvCD & "," & raceCD & "," & genderCD & "," & lCD & " ,0,?," & gYear & ")"
                cmdInsert.Parameters.Append(cmdInsert.CreateParameter("Quantity", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, Quant))
                cmdInsert.Execute()
nextit:
            Next columnCount
        Next rowCount
        ' The button goes back to the normal colour only after all inserts succeed; an error jumps
        ' past this and past the log entry, so the button stays yellow.
        cmdSave.BackColor = System.Drawing.SystemColors.Control
        SaveLogData(g_user, g_usercode, "tbl_Learner_Race", gEmisnumber, Now)
        On Error GoTo 0
        Exit Sub

SaveRace_Error:
        ErrorMessage("frmLearnerInfo2", Err.Description, "SaveRaceNotSNE Routine", Err.Number)
    End Sub

    Private Sub GetRace()
        On Error GoTo GetRace_Error
        Dim col As Int16
        Dim row As Int16

        rs = New ADODB.Recordset
        rs.Open("SELECT * FROM tbl_Learner_Race Where LSEN_YN = No and  NatEMIS =" & gEmisnumber & " and CaptureCD = " & gcaptureCD & " and DataYear =" & gYear, cn)

        While rs.EOF = False
            ' LevelCD 1 to 8 maps back to columns 3 to 10.
            col = CShort(Val(rs.Fields("LevelCD").Value)) + 2
            ' Inverse of the save mapping: row = 2 * RaceCD + GenderCD + 3, so RaceCD 1 with
            ' GenderCD 1 lands in row 6, and RaceCD 5 with GenderCD 2 lands in row 15.
            row = CShort((2 * Val(rs.Fields("RaceCD").Value) + Val(rs.Fields("Gendercd").Value) + 3))
            ' Null and "0" quantities leave the cell blank, so a saved 0 shows as empty after a
            ' reload.
            If IsDBNull(rs.Fields("Quantity").Value) Or rs.Fields("Quantity").Value.ToString().Trim() = "0" Then
            Else
                gridRace.SetText(col, row, rs.Fields("Quantity").Value)
            End If
            rs.MoveNext()
        End While
        rs.Close()
        On Error GoTo 0
        Exit Sub

GetRace_Error:
        ErrorMessage("frmLearnerInfo2", Err.Description, "GetRaceNotSNE Routine", Err.Number)
    End Sub

    Private Sub frmLearnerInfo2_1_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim j As Int16
        ' vtotal is shared, and zeroing it keeps this school's totals from lingering after the
        ' form closes.
        For j = 1 To 8
            vtotal(j) = 0
        Next j
        CloseCon()
    End Sub

    Private Sub gridRace_KeyPressEvent(ByVal sender As Object, ByVal e As AxFPSpread._DSpreadEvents_KeyPressEvent) Handles gridRace.KeyPressEvent
        ' Yellow marks unsaved edits; SaveRace resets the colour after a successful save.
        cmdSave.BackColor = Color.Yellow
    End Sub

    ''' <summary>
    ''' For each level column, even rows add up to the gender 1 total and odd rows to the gender 2
    ''' total. Both must match that level's headcounts. For example, 4, 3, 0, 2 and 1 in column 3's
    ''' even rows give 10, which must equal L1M. The first level that fails returns False.
    ''' </summary>
    Private Function Audit() As Boolean
        ' Runs before the loop because the comparisons below read L1M through SDF.
        SetTotals_2p3()

        Dim c As Int16
        For c = 1 To 8

            Dim maleTotal As Int32 = 0
            Dim femaleTotal As Int32 = 0
            Dim v As Int16
            For v = 6 To 15
                ' Even rows count as gender 1 here, which matches genderCD 1 in SaveRace.
                If v Mod 2 = 0 Then
                    Dim tmpvalue2 As Object = Nothing
                    gridRace.GetText(c + 2, v, tmpvalue2)
                    maleTotal = maleTotal + CInt(tmpvalue2)

                Else

                    Dim tmpvalue As Object = Nothing
                    gridRace.GetText(c + 2, v, tmpvalue)
                    femaleTotal = femaleTotal + CInt(tmpvalue)
                End If
            Next

            ' Columns for levels 1 to 4 compare with L1 to L4, levels 5 to 7 with G10 to G12, and
            ' level 8 with SD.
            Select Case c
                Case 1
                    If maleTotal <> L1M Or femaleTotal <> L1F Then Return False
                Case 2
                    If maleTotal <> L2M Or femaleTotal <> L2F Then Return False
                Case 3
                    If maleTotal <> L3M Or femaleTotal <> L3F Then Return False
                Case 4
                    If maleTotal <> L4M Or femaleTotal <> L4F Then Return False
                Case 5
                    If maleTotal <> G10M Or femaleTotal <> G10F Then Return False
                Case 6
                    If maleTotal <> G11M Or femaleTotal <> G11F Then Return False
                Case 7
                    If maleTotal <> G12M Or femaleTotal <> G12F Then Return False
                Case 8
                    If maleTotal <> SDM Or femaleTotal <> SDF Then Return False
                Case Else
                    Return False
            End Select

        Next

        Return True
    End Function
End Class
