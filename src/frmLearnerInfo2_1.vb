Option Strict Off
Option Explicit On
Public Class frmLearnerInfo2_1
    Inherits System.Windows.Forms.Form
    Dim rs As ADODB.Recordset


    Private Sub frmLearnerInfo2_1_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        closeApplicationFlag = True

        Me.Left = (System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width - Me.Width) / 2
        Me.Top = (System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 2


        Me.Text = gYear.ToString & " CLCs Annual Survey [LEARNER INFORMATION] - (Emis Number = " & gEmisnumber & ",  CaptureID = " & gcaptureCD & ")"
        gridRace.SetText(1, 1, "EMIS NUMBER: " & gEmisnumber)
        gridRace.SetText(1, 2, "Learner Information")
        OpenCon()
        GetLevelTotals(Me)
        GetRace()

        ' Row 3, column 6 is the first entry cell: level 1, group 1, gender 1.
        gridRace.SetActiveCell(3, 6)
        Dim j As Int16
        ' Where vtotal(j) is zero, column j + 2 is locked, greyed and passed to
        ' ClearLockedColumns.
        For j = 1 To 8
            If vtotal(j) = 0 Then
                gridRace.Col = j + 2
                gridRace.Lock = True
                gridRace.BackColor = GetDefaultBackColor()
                ClearLockedColumns(gridRace, 6, gridRace.Col, 16, gridRace.Col)
            End If
        Next j

        ' Rows 1 and 2 carry the EMIS number and title for the printout only; they are hidden on
        ' screen.
        gridRace.Row = 1
        gridRace.RowHidden = True
        gridRace.Row = 2
        gridRace.RowHidden = True

    End Sub

    Private Sub cmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSave.Click

        closeApplicationFlag = False
        Dim msg As String

        ' Nothing is written unless every level balances.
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
        If CheckSaveButton(cmdSave, Me) Then
            frmLearnerInfo3.Show()
            Me.Dispose()
        Else
            Exit Sub
        End If
    End Sub

    Private Sub cmdPrevious_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPrevious.Click
        closeApplicationFlag = False
        If CheckSaveButton(cmdSave, Me) Then
            frmLearnerInfo2.Show()
            Me.Dispose()
        Else
            Exit Sub
        End If
    End Sub

    Private Sub cmdMenu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdMenu.Click
        closeApplicationFlag = False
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
            ' The header rows are shown only around PrintSheet and hidden again afterwards.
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
        Dim columnCount As Int16
        Dim rowCount As Int16
        Dim SETA As Int16
        Dim gprov As Int16
        Dim Quant As Object
        On Error GoTo SaveRace_Error

        ' All non-LSEN rows for this centre, capture and year are deleted before the grid is
        ' re-inserted, so saving twice does not duplicate rows.
        cn.Execute("Delete from tbl_Learner_Race Where LSEN_YN = No and  NatEMIS =" & gEmisnumber & " and CaptureCD = " & gcaptureCD & " and DataYear =" & gYear)

        ' Columns 6 to 15 hold five groups of two gender columns each. The group code is (column -
        ' 4) \ 2, and the gender code is 1 for even columns and 2 for odd ones.
        For columnCount = 6 To 15

            Select Case columnCount
                Case 6, 7
                    SETA = 1
                Case 8, 9
                    SETA = 2
                Case 10, 11
                    SETA = 3
                Case 12, 13
                    SETA = 4
                Case 14, 15
                    SETA = 5
            End Select

            Select Case columnCount
                Case 6, 8, 10, 12, 14
                    gprov = 1
                Case Else
                    gprov = 2
            End Select

            ' Rows 3 to 10 hold levels 1 to 8, so LevelCD is the row minus 2.
            For rowCount = 3 To 10
                Quant = Nothing
                Dim lCD As Int16
                lCD = rowCount - 2
                gridRace.GetText(rowCount, columnCount, Quant)
                ' Blank cells get no row at all, so on reload they stay blank.
                If Quant = vbNullString Then GoTo nextit
                Dim cmdInsert As New ADODB.Command
                cmdInsert.ActiveConnection = cn
                cmdInsert.CommandText = "INSERT INTO tbl_Learner_Race(NatEMIS,CaptureCD,ProvinceCD,RaceCD,GenderCD,LevelCD,LSEN_YN,Quantity,DataYear)" & "VALUES (" & gEmisnumber & "," & gcaptureCD & "," & gProvCD & "," & SETA & "," & gprov & "," & lCD & " ,0,?," & gYear & ")"
                cmdInsert.Parameters.Append(cmdInsert.CreateParameter("Quantity", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 255, Quant))
                cmdInsert.Execute()
nextit:
            Next rowCount
        Next columnCount
        ' The Save highlight is cleared only after every insert has succeeded; an error jumps past
        ' this line.
        cmdSave.BackColor = System.Drawing.SystemColors.Control
        SaveLogData(g_user, g_usercode, "tbl_Learner_Race", gEmisnumber, Now)
        On Error GoTo 0
        Exit Sub

SaveRace_Error:
        ErrorMessage("frmLearnerInfo2", Err.Description, "SaveRaceNotSNE Routine", Err.Number)
    End Sub

    Private Sub GetRace()
        On Error GoTo GetRace_Error
        Dim g As Int16
        Dim c As Int16

        rs = New ADODB.Recordset
        rs.Open("SELECT * FROM tbl_Learner_Race Where LSEN_YN = No and  NatEMIS =" & gEmisnumber & " and CaptureCD = " & gcaptureCD & " and DataYear =" & gYear, cn)

        While rs.EOF = False
            g = CShort(Val(rs.Fields("LevelCD").Value)) + 2
            ' Inverse of the save mapping: column = 2 * RaceCD + GenderCD + 3, so RaceCD 1 with
            ' GenderCD 1 lands in column 6, and RaceCD 5 with GenderCD 2 lands in column 15.
            c = CShort((2 * Val(rs.Fields("RaceCD").Value) + Val(rs.Fields("Gendercd").Value) + 3))
            ' A null or "0" quantity leaves the cell blank, so a saved zero comes back empty.
            If IsDBNull(rs.Fields("Quantity").Value) Or rs.Fields("Quantity").Value.ToString().Trim() = "0" Then
            Else
                gridRace.SetText(g, c, rs.Fields("Quantity").Value)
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
        ' vtotal is cleared on close, because Load reads it again after GetLevelTotals.
        For j = 1 To 8
            vtotal(j) = 0
        Next j
        CloseCon()
    End Sub

    Private Sub gridRace_KeyPressEvent(ByVal sender As Object, ByVal e As AxFPSpread._DSpreadEvents_KeyPressEvent) Handles gridRace.KeyPressEvent
        ' Any keystroke in the grid marks the page as changed by turning Save yellow.
        cmdSave.BackColor = Color.Yellow
    End Sub

    ''' <summary>
    ''' For each level row, even columns add up to the gender 1 total and odd columns to the gender
    ''' 2 total. Both must match that level's headcounts. For example, 4, 3, 0, 2 and 1 in row 3's
    ''' even columns give 10, which must equal L1M. The first level that fails returns False.
    ''' </summary>
    Private Function Audit() As Boolean
        SetTotals_2p3()

        Dim c As Int16
        For c = 1 To 8

            Dim FT_Total As Int32 = 0
            Dim PT_Total As Int32 = 0
            Dim v As Int16
            For v = 6 To 15
                If v Mod 2 = 0 Then
                    Dim tmpvalue2 As Object = Nothing
                    gridRace.GetText(c + 2, v, tmpvalue2)
                    FT_Total = FT_Total + CInt(tmpvalue2)

                Else

                    Dim tmpvalue As Object = Nothing
                    gridRace.GetText(c + 2, v, tmpvalue)
                    PT_Total = PT_Total + CInt(tmpvalue)
                End If
            Next

            Select Case c
                Case 1
                    If FT_Total <> L1M Or PT_Total <> L1F Then Return False
                Case 2
                    If FT_Total <> L2M Or PT_Total <> L2F Then Return False
                Case 3
                    If FT_Total <> L3M Or PT_Total <> L3F Then Return False
                Case 4
                    If FT_Total <> L4M Or PT_Total <> L4F Then Return False
                Case 5
                    If FT_Total <> G10M Or PT_Total <> G10F Then Return False
                Case 6
                    If FT_Total <> G11M Or PT_Total <> G11F Then Return False
                Case 7
                    If FT_Total <> G12M Or PT_Total <> G12F Then Return False
                Case 8
                    If FT_Total <> SDM Or PT_Total <> SDF Then Return False
                Case Else
                    Return False
            End Select

        Next

        Return True
    End Function
End Class
