' Captures the last block of Annexure A: four quantities in grid column 2, rows 4 to 7, stored in
' tbl_AnnexureA as country codes 181 to 184 (row plus 177). GetAnnexure fills the grid from the
' database on load and after each save. Each grid edit turns the save button yellow and recomputes
' the grand total in cell (5,7). Saving requires Audit to match that cell against the Table 2.4
' student totals, then deletes and reinserts this block's rows.
Imports ADODB

Public Class frmAnnexure4
    ''' <summary>
    ''' Sum of every saved quantity for this school, capture and year, set by GetAnnexure; it is
    ''' zero when the sum is null because no rows exist.
    ''' </summary>
    Private Property all_totals As Integer

    Private Sub cmdPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrevious.Click
        ' The form is disposed only after CheckSaveButton returns True; otherwise the user stays
        ' on this screen.
        If CheckSaveButton(cmdSave, Me) = True Then
            frmAnnexure3.Show()
            Me.Dispose()
        Else
            Exit Sub
        End If
    End Sub

    Private Sub cmdMainMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMainMenu.Click
        If CheckSaveButton(cmdSave, Me) = True Then
            frmSelectSchool.Show()
            Me.Dispose()
        Else
            Exit Sub
        End If
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click

        ' Audit runs before the yellow check, so the totals must balance even when nothing was
        ' edited since the last save.
        If Not Audit() Then
            UserMessage("The TOTALS in Annexure A MUST EQUAL the total number of students reported on in Table 2.4")
            Cursor = Cursors.Default
            Exit Sub
        End If


        ' Yellow is set by grid_EditChange and marks unsaved edits; without it the save is
        ' skipped.
        If cmdSave.BackColor <> Color.Yellow Then
            Exit Sub
        End If

        Cursor = Cursors.WaitCursor
        SaveAnnexure()
        ' Reloading shows what was actually stored, with zero entries left blank and the total
        ' recomputed from the table.
        GetAnnexure()
        Cursor = Cursors.Default

        cmdSave.BackColor = Control.DefaultBackColor
    End Sub
    Private Sub SaveAnnexure()

        Dim row As Integer = 0
        Dim countryCD As Integer
        Dim AddQuery As String
        Dim QTY As String
        Dim DeleteQuery As String

        Dim quantity As Integer

        OpenCon()
        ' Removing every code above 180 first means a cell cleared to zero loses its old row,
        ' since only nonzero values are reinserted.
        DeleteQuery = "Delete * from tbl_AnnexureA where NatEmis = " & gEmisnumber & " and CaptureCD = " & gcaptureCD & " and DataYear = " & gYear & " and CountryCD > 180"
        cn.Execute(DeleteQuery)
        QTY = ""
        countryCD = 0
        quantity = 0
        row = 4
        Do
            grid.row = row
            grid.col = 2
            QTY = grid.Value.ToString
            ' Blank or non-numeric text fails TryParse and leaves quantity at 0, so that row is
            ' not inserted.
            Integer.TryParse(QTY, quantity)
            If quantity <> 0 Then
                ' Row 4 gives code 181 and row 7 gives 184, the inverse of the mapping in
                ' GetAnnexure.
                countryCD = row + 177
                OpenCon()
                AddQuery = "Insert into tbl_AnnexureA(NatEmis,ProvinceCD,CaptureCD,CountryCD,DataYear,Quantity)VALUES(" & gEmisnumber & "," & gProvCD & "," & gcaptureCD & "," & countryCD & "," & gYear & "," & quantity & ")"
                cn.Execute(AddQuery)
                CloseCon()
            End If
            row = row + 1
            If row > 7 Then
                Exit Sub
            End If
        Loop

    End Sub
    Private Sub frmAnnexure4_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Text = gYear.ToString & " CLCs Annual Survey (Emis Number = " & gEmisnumber & ",  CaptureID = " & gcaptureCD & ") - Annexure A (ZIM - ZZZ)"
        GetAnnexure()
    End Sub

    Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub grid_EditChange(ByVal sender As System.Object, ByVal e As AxFPSpread._DSpreadEvents_EditChangeEvent) Handles grid.EditChange
        cmdSave.BackColor = Color.Yellow

        Dim Total_Students As UInt16 = 0
        Dim SQlTotals As String
        Dim savedTotal As UInt16 = 0
        Dim y As Byte = 4
        Dim Holdval As Object
        Do
            Holdval = Nothing
            grid.GetText(2, y, Holdval)
            ' Holdval is reset on each pass so an empty cell adds nothing; the UInt16 sum holds
            ' values up to 65535.
            Total_Students = Total_Students + Holdval
            y = y + 1
            If y > 7 Then
                GoTo altExit
            End If
        Loop
altExit:
        ' Codes up to 180 are the rest of Annexure A, so their saved sum plus the four cells here
        ' gives the grand total; the unnamed sum column is read as Expr1000.
        SQlTotals = "Select sum(Quantity) from tbl_AnnexureA where NatEMIS = " & gEmisnumber & " and CaptureCD = " & gcaptureCD & " and CountryCD <= 180 and DataYear = " & gYear
        Dim rs As New Recordset
        OpenCon()
        rs.Open(SQlTotals, cn)
        Do While Not rs.EOF
            If Not IsDBNull(rs.Fields("Expr1000").Value) Then
                savedTotal = CInt(rs.Fields("Expr1000").Value.ToString)
            Else
                savedTotal = 0
            End If
            Exit Do
        Loop
        rs.Close()
        CloseCon()
        ' Example: cells 3, 0, 5 and 2 with a saved sum of 90 put 100 in cell (5,7).
        Total_Students = Total_Students + savedTotal
        grid.SetText(5, 7, Total_Students)
    End Sub
    Private Sub GetAnnexure()
        ' Clears the input cells and column 5 so that values from an earlier load do not remain
        ' when no row exists.
        grid.ClearRange(2, 4, 2, 7, True)
        grid.ClearRange(5, 4, 5, 33, True)
        Dim sqlAnnexure1 As String
        Dim rs As New Recordset
        Dim rs2 As New Recordset
        Dim SQlTotals As String
        Dim row As Integer

        sqlAnnexure1 = "SELECT * from tbl_AnnexureA Where NatEMIS = " & gEmisnumber & " and CaptureCD = " & gcaptureCD & " and CountryCD > 180 and DataYear =" & gYear & "and ProvinceCD =" & gProvCD
        SQlTotals = "Select sum(Quantity) from tbl_AnnexureA where NatEMIS = " & gEmisnumber & " and CaptureCD = " & gcaptureCD & " and DataYear = " & gYear

        OpenCon()
        rs.Open(sqlAnnexure1, cn)
        Do While Not rs.EOF
            Select Case rs.Fields("CountryCD").Value.ToString
                Case "181", "182", "183", "184"
                    ' Code 181 maps to row 4 and 184 to row 7; other codes above 180 are ignored.
                    row = rs.Fields("CountryCD").Value.ToString - 177
                    If rs.Fields("Quantity").Value.ToString = "0" Then
                    Else
                        grid.SetText(2, row, rs.Fields("Quantity").Value.ToString)
                    End If
            End Select
            rs.MoveNext()
        Loop
        rs.Close()
        CloseCon()

        OpenCon()
        rs2.Open(SQlTotals, cn)
        Do While Not rs2.EOF
            ' Unlike the edit handler, this total covers every code, so it shows the saved state
            ' of all of Annexure A.
            grid.SetText(5, 7, rs2.Fields("Expr1000").Value.ToString)
            If Not IsDBNull(rs2.Fields("Expr1000").Value) Then
                all_totals = rs2.Fields("Expr1000").Value.ToString
            Else
                all_totals = 0
            End If
            Exit Do
        Loop
        rs2.Close()
        CloseCon()

    End Sub

    Private Sub cmdPrintPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrintPage.Click

        grid.PrintHeader = "TVET College " & g_CentreName & ": " & gEmisnumber.ToString

        grid.PrintMarginTop = 530
        grid.PrintMarginLeft = 490
        grid.PrintSheet()
    End Sub


    Private Function Audit() As Boolean
        SetTotals_2p3()
        Dim A As Object = Nothing
        grid.GetText(5, 7, A)

        ' Cell (5,7) must equal the grand female plus male totals prepared by SetTotals_2p3; any
        ' difference blocks the save.
        If A = Grand_total_females + Grand_total_males Then
            Return True
        End If
        Return False
    End Function
End Class
