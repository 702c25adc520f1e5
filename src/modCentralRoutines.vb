' Shared session state and helpers for data-capture forms that use spread grid controls and an ADO
' connection. Forms first set the centre number, year and capture code held here. Those values
' then scope every delete, lookup and total query below. The grid helpers clear, copy and label
' cells inside row and column ranges, and they tell editable cells from shaded ones by background
' colour. A polling loop ends the application once its forms have closed.
Option Strict Off
Option Explicit On
Imports ADODB

Module modCentralRoutines
    ''' <summary>
    ''' Recordset used only by MaintainSecurity, which opens and closes it on each call.
    ''' </summary>
    Dim rs As ADODB.Recordset
    ''FarPoint Spreads
    ''Had to move some subroutines from frmGridDisplay because of FPSpread date changes
    ''Some of these variables were declared previously in ReportsAll
    Public gEmisnumber As Double
    ''' <summary>
    ''' Used as the DataYear filter in the queries and as the base year for the year/age rows.
    ''' </summary>
    Public gYear As Short = 2016
    Public gProvCD As Short
    ''' <summary>
    ''' Set by DisplayToSubject to the target row whose subject was last loaded into the source
    ''' grid.
    ''' </summary>
    Public selrow As Short
    Public g_user As String
    Public g_usercode As Integer
    ''' <summary>
    ''' Loaded from globalsec.captureID by MaintainSecurity, so queries filtered on captureCD depend
    ''' on that call having run first.
    ''' </summary>
    Public gcaptureCD As Short
    Public gprovince As String
    Public g_CentreName As String
    Public gDatabaseFileName As String = "CLCsAnnualPRIRIFEN2016.mdb"

    Dim flag As Boolean = False

    Public closeApplicationFlag As Boolean = True

    ''' <summary>
    ''' Filled lazily by YearAgeEnumeration with the birth years for ages 15 to 55.
    ''' </summary>
    Dim gridYears As New List(Of Short)

    Public Sub SuppressZero(ByRef grid As AxFPSpread.AxvaSpread, ByRef vrow As Short, ByRef vcol As Short, ByRef StartRow As Short, ByRef StartCol As Short)
        ''remove zeros from continuing education grid
        Dim r As Short
        Dim c As Short
        ' Rows and columns are inclusive on both ends. Only cells whose text is exactly "0" are
        ' blanked, so "00" or "0.0" stays.
        For r = StartRow To vrow
            For c = StartCol To vcol
                grid.Row = r
                grid.Col = c
                If grid.Text = "0" Then
                    grid.Text = ""
                End If
            Next c
        Next r
    End Sub

    Public Sub CleanGrid(ByRef grid As AxFPSpread.AxvaSpread, ByRef vrow As Short, ByRef vcol As Short, ByRef StartRow As Short, ByRef StartCol As Short)
        ''clean out the grid with border shade so you dont leave data from previous province
        Dim r As Short
        Dim c As Short
        For r = StartRow To vrow
            For c = StartCol To vcol
                With grid
                    .Row = r
                    .Col = c
                    ' Shaded (non-white) cells hold labels or locked values and are kept; only
                    ' white, editable cells are blanked.
                    If grid.BackColor.Equals(Color.White) Then
                        grid.Text = ""
                    End If
                End With
            Next c
        Next r

    End Sub

    ''Added IDNumber as a variable so it can delete learner records in vocational training

    Public Sub DeleteRec(ByRef vtablename As String, ByRef vDeletecontrol As Short, Optional ByRef vIDNumber As String = "")
        Try


            ' vDeletecontrol picks the WHERE filter, and every branch is scoped to the current
            ' centre's NatEmis. Branches 2 to 12 and 15 also limit to gYear and gcaptureCD, and
            ' add LSEN_YN, GenderCD or LanguageTypeCD tests. A value with no branch deletes
            ' nothing.
            If vDeletecontrol = 1 Then
                cn.Execute("DELETE * FROM " & vtablename & " WHERE NatEmis = " & gEmisnumber)
            ElseIf vDeletecontrol = 2 Then
                cn.Execute("DELETE * FROM " & vtablename & " WHERE NatEmis = " & gEmisnumber & " and DataYear =" & gYear & " and captureCD = " & gcaptureCD)

            ElseIf vDeletecontrol = 3 Then

                cn.Execute("DELETE * FROM " & vtablename & " WHERE NatEmis = " & gEmisnumber & " and LSEN_YN=NO and DataYear =" & gYear & " and captureCD = " & gcaptureCD)

            ElseIf vDeletecontrol = 4 Then

                cn.Execute("DELETE * FROM " & vtablename & " WHERE NatEmis = " & gEmisnumber & " and LSEN_YN=Yes and DataYear =" & gYear & " and captureCD = " & gcaptureCD)

            ElseIf vDeletecontrol = 5 Then

                cn.Execute("DELETE * FROM " & vtablename & " WHERE NatEmis = " & gEmisnumber & " and LSEN_YN=No and GenderCD=1 and DataYear =" & gYear & " and captureCD = " & gcaptureCD)

            ElseIf vDeletecontrol = 6 Then

                cn.Execute("DELETE * FROM " & vtablename & " WHERE NatEmis = " & gEmisnumber & " and LSEN_YN=No and GenderCD=2 and DataYear =" & gYear & " and captureCD = " & gcaptureCD)


            ElseIf vDeletecontrol = 7 Then

                cn.Execute("DELETE * FROM " & vtablename & " WHERE NatEmis = " & gEmisnumber & " and LSEN_YN=Yes and GenderCD=1 and DataYear =" & gYear & " and captureCD = " & gcaptureCD)


            ElseIf vDeletecontrol = 8 Then

                cn.Execute("DELETE * FROM " & vtablename & " WHERE NatEmis = " & gEmisnumber & " and LSEN_YN=Yes and GenderCD=2 and DataYear =" & gYear & " and captureCD = " & gcaptureCD)


            ElseIf vDeletecontrol = 9 Then

                cn.Execute("DELETE * FROM " & vtablename & " WHERE NatEmis = " & gEmisnumber & " and LSEN_YN=NO  and LanguageTypeCD =1 and DataYear =" & gYear & " and captureCD = " & gcaptureCD)

            ElseIf vDeletecontrol = 10 Then

                cn.Execute("DELETE * FROM " & vtablename & " WHERE NatEmis = " & gEmisnumber & " and LanguageTypeCD =1 and DataYear =" & gYear & " and captureCD = " & gcaptureCD)

            ElseIf vDeletecontrol = 11 Then

                cn.Execute("DELETE * FROM " & vtablename & " WHERE NatEmis = " & gEmisnumber & "   and LanguageTypeCD =2 and DataYear =" & gYear & " and captureCD = " & gcaptureCD)

            ElseIf vDeletecontrol = 12 Then

                cn.Execute("DELETE * FROM " & vtablename & " WHERE NatEmis = " & gEmisnumber & " and LSEN_YN=Yes and LanguageTypeCD =2 and DataYear =" & gYear & " and captureCD = " & gcaptureCD)


            ElseIf vDeletecontrol = 13 Then

                ' ID-number deletes quote the value through safesql. Branch 13 keeps the year
                ' filter, while branch 14 removes that ID across all years.
                cn.Execute("DELETE * FROM " & vtablename & " WHERE NatEmis = " & gEmisnumber & " and IDNumber = '" & safesql(vIDNumber) & "' and DataYear =" & gYear)

            ElseIf vDeletecontrol = 14 Then

                cn.Execute("DELETE * FROM " & vtablename & " WHERE NatEmis = " & gEmisnumber & " and IDNumber = '" & safesql(vIDNumber) & "'")

            ElseIf vDeletecontrol = 15 Then

                ' vIDNumber is read as a satellite number here. A non-numeric value makes CLng
                ' throw, which lands in the Catch.
                cn.Execute("DELETE * FROM " & vtablename & " WHERE SatelliteNumber = " & CLng(vIDNumber) & " and DataYear =" & gYear & " and captureCD = " & gcaptureCD)

            End If
        Catch ex As Exception
            ErrorMessage("ModCentral Routines", Err.Description, "DeleteRec Routine", Err.Number)
        End Try 'For vDeletecontrol, never takes zero but going from 1 to 15

    End Sub

    Public Sub TestkeyRange(ByRef KeyAscii As Short, ByRef KeyBegin As Short, ByRef KeyEnd As Short)

        ' Codes of 32 and below (space and control keys such as backspace) always pass. Any other
        ' key outside KeyBegin..KeyEnd is cancelled by zeroing KeyAscii, e.g. with a range of 48
        ' to 57 (digits), 'a' (97) becomes 0.
        If KeyAscii > 32 Then
            If KeyAscii < KeyBegin Or KeyAscii > KeyEnd Then
                KeyAscii = 0
            End If
        End If
    End Sub

    Public Sub InsertSubject(ByRef gridSource As AxFPSpread.AxvaSpread, ByRef gridTarget As AxFPSpread.AxvaSpread, ByRef SmaxRow As Short, ByRef SmaxCol As Short, ByRef TmaxRow As Short, ByRef TSkipConstant As Short)
        Dim r As Short
        Dim srow As Short
        Dim c As Short

        Dim vtext As Object = ""
        ' Walks the target in blocks of TSkipConstant rows starting at row 4, looking for the
        ' first block whose column 1 is empty. If none is empty, nothing is copied.
        For r = 4 To TmaxRow Step TSkipConstant
            vtext = Nothing
            gridTarget.GetText(1, r, vtext)
            If Len(vtext) = 0 Then
                ''this is empty, so copy the source rows into the target starting at this row
                For srow = 4 To SmaxRow
                    For c = 1 To SmaxCol
                        With gridSource
                            .Col = c
                            .Row = srow
                            ' Only white cells or cells of the other tested OLE colour are copied,
                            ' so shaded label cells in the target are left alone.
                            If .BackColor.Equals(Color.White) Or System.Drawing.ColorTranslator.ToOle(.BackColor) = 15390207 Then
                                vtext = Nothing
                                gridSource.GetText(c, srow, vtext)
                                ' Source row srow lands at r + srow - 4, e.g. with an empty block
                                ' at r = 10, source rows 4, 5 and 6 go to target rows 10, 11 and
                                ' 12.
                                gridTarget.SetText(c, (r + srow - 4), vtext)
                            End If
                        End With
                    Next c
                    gridTarget.Row = (r + srow - 4)
                    gridTarget.RowHidden = False
                Next srow
                ' Stops after the first free block so the subject is inserted only once.
                Exit Sub
            End If
        Next r
    End Sub

    Public Sub DeleteSubject(ByRef gridTarget As AxFPSpread.AxvaSpread, ByRef TmaxCol As Short, ByRef Tstartrow As Short, ByRef TLastrow As Short)
        Dim r As Short
        Dim c As Short
        ''this deletes the current subject from the subject area and the display area

        If Tstartrow = 0 Then
            Dim msg As String = ("Please click on the subject name in the preview window to delete data for that subject")
            UserMessage(msg)
            Exit Sub
        End If

        ' The range is inclusive, so TLastrow + 1 rows are cleared and hidden, e.g. start 10 with
        ' TLastrow 3 covers rows 10 to 13.
        For r = Tstartrow To (Tstartrow + TLastrow)
            ''for work data on entire grid
            For c = 1 To TmaxCol
                With gridTarget
                    .Row = r
                    .Col = c
                    If .BackColor.Equals(Color.White) Then
                        gridTarget.SetText(c, r, "")
                    End If
                End With
            Next c
            gridTarget.Row = r
            gridTarget.RowHidden = True

        Next r
    End Sub

    Public Sub DisplayToSubject(ByRef gridSource As AxFPSpread.AxvaSpread, ByRef gridTarget As AxFPSpread.AxvaSpread, ByRef TActiveRow As Integer, ByRef TActiveCol As Integer, ByRef SLastRow As Short, ByRef SLastCol As Short)

        Dim r As Short
        Dim c As Short

        Dim vttext As Object = ""
        gridTarget.GetText(1, TActiveRow, vttext)

        ' Acts only on a click in column 1 below the three header rows that lands on a row with a
        ' subject name.
        If TActiveCol = 1 And Len(vttext) <> 0 And TActiveRow > 3 Then

            gridTarget.GetText(TActiveCol, TActiveRow, vttext)
            gridSource.SetText(1, 4, vttext)

            For r = 4 To SLastRow
                ''for work data on entire grid
                For c = 2 To SLastCol
                    With gridTarget
                        .Col = c
                        .Row = r
                        If .BackColor.Equals(Color.White) Then
                            vttext = Nothing
                            ' Target row TActiveRow + r - 4 is copied into source row r, e.g. with
                            ' TActiveRow 10, target rows 10 and 11 fill source rows 4 and 5.
                            gridTarget.GetText(c, (TActiveRow + r - 4), vttext)
                            gridSource.SetText(c, r, vttext)
                        End If
                    End With
                Next c
            Next r
            selrow = CShort(TActiveRow)

        End If

    End Sub

    Public Function CheckSaveButton(ByRef cmd As Button, ByRef frm As Form) As Boolean
        Dim msg As Integer
        ' A yellow save button marks unsaved changes.
        If System.Drawing.ColorTranslator.ToOle(cmd.BackColor) = ColorTranslator.ToOle(Color.Yellow) Then
            msg = MessageBox.Show("You have NOT saved your data. Are you sure you want to exit without saving?", "Data has NOT been Saved", MessageBoxButtons.YesNo, MessageBoxIcon.Error)
            ' Only a No answer keeps the form open and returns False. Any other path disposes the
            ' form and returns True.
            If msg = vbNo Then

                CheckSaveButton = False
            Else
                CheckSaveButton = True
                frm.Dispose()

            End If
        Else
            CheckSaveButton = True
            frm.Dispose()
        End If
    End Function

    Public Function TestForRecord() As Boolean
        Dim ts As ADODB.Recordset

        On Error GoTo ts_Err


        ts = New ADODB.Recordset()


        ''make sure that first record is entered
        OpenCon()
        ' The centre's general information row must exist before other forms can be filled in. On
        ' an error the function reports it and returns its default of False.
        ts.Open("Select Centres_name From tbl_general_Information where natemis = " & gEmisnumber, cn)

        If ts.EOF Then
            Dim msg As String = "You must first complete the general information for this centre."
            UserMessage(msg)
            ''closing down as there is no point continuing with this form
            TestForRecord = False

        Else
            TestForRecord = True
        End If
        ts.Close()
        Exit Function
ts_Err:
        ''Merror 18 is the error number
        ErrorMessage("ModCentral Routines", Err.Description, "TestForRecord Routine", Err.Number)

    End Function
    Function safesql(ByRef text As String) As String
        ' Doubles each single quote so the text can sit inside a quoted SQL literal, e.g. it's
        ' becomes it''s.
        safesql = text.Replace("'", "''")
    End Function
    Function ListItemKeyToId(ByRef Key As String) As String
        ' Drops the first character of the key, e.g. "K12" gives "12".
        ListItemKeyToId = Mid(Key, 2)
    End Function

    Public Sub SaveLogData(ByRef vuser As String, ByRef vuserId As Integer, ByRef vtable As String, ByRef vemis As Double, ByRef vdate As DateTime)

        ' Any failure skips the insert silently. The normal path also falls through the label to
        ' Exit Sub.
        On Error GoTo SaveLogData_Err

        ' The #...# delimiters make vdate an Access date literal, which Access reads month first
        ' whatever the machine's regional settings.
        cn.Execute("Insert into DataLogTable(SYear,UserName,USercode,DataTable,Natemis,EntryDate)VALUES('" & gYear & "','" & safesql(vuser) & "'," & vuserId & ",'" & safesql(vtable) & "'," & vemis & ",#" & vdate.ToString("MM/dd/yyyy HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & "#)")


SaveLogData_Err:
        Exit Sub


    End Sub

    Public Function MaintainSecurity()
        On Error GoTo ms_Err


        OpenCon()

        rs = New ADODB.Recordset
        ' Expects a globalsec row for g_usercode. It returns True only when systemadmin is True,
        ' and it also sets gcaptureCD as a side effect.
        rs.Open("Select * from globalsec where usercode = " & g_usercode, cn)

        With rs
            gcaptureCD = (.Fields("captureID").Value)
            If .Fields("systemadmin").Value = True Then
                MaintainSecurity = True
            Else
                MaintainSecurity = False
            End If
        End With
        rs.Close()

        ''there must be a record which indicates the level of security for the specific screen

        Exit Function
ms_Err:
        ''Merror 18 is the error number
        ErrorMessage("ModCentral Routines", Err.Description, "TestForRecord Routine", Err.Number)
    End Function

    Public Sub GetLevelTotals(ByRef frm As Form)

        Dim ts As ADODB.Recordset

        ts = New ADODB.Recordset()
        ''Query sets vtotal officially in control routines
        ts.Open("SELECT tbl_Learner_Enrolled.NatEmis, " & " Sum(tbl_Learner_Enrolled.Quantity) AS Total, tbl_Learner_Enrolled.LevelCD" & " FROM tbl_Learner_Enrolled where natemis = " & gEmisnumber & " and CaptureCD = " & gcaptureCD & " and DataYear =" & gYear & " GROUP BY tbl_Learner_Enrolled.NatEmis, " & " tbl_Learner_Enrolled.LevelCD", cn)

        If ts.EOF = True Then

            Dim msg As String = "You cannot continue as you have not entered your control totals in Question 2.3"
            UserMessage(msg)
            ' Only the form's direct child controls are searched for the save button.
            For Each selObject As Control In frm.Controls
                If selObject.Name = "cmdSave" Then
                    selObject.Enabled = False
                    Exit For
                End If
            Next
        Else
            Do While ts.EOF = False

                ' LevelCD is used directly as the array index, so each level's total lands in
                ' vtotal at its own code.
                vtotal(ts.Fields("levelCD").Value) = (ts.Fields("total").Value)
                ts.MoveNext()
            Loop
        End If
        ts.Close()
    End Sub

    ''' <summary>
    ''' Indices 0 to 9, one slot per level code, filled by GetLevelTotals.
    ''' </summary>
    Public vtotal(9) As Short

    Public Abet1M As Short
    Public Abet1F As Short
    Public Abet2M As Short
    Public Abet2F As Short
    Public Abet3M As Short
    Public Abet3F As Short
    Public Abet4M As Short
    Public Abet4F As Short
    Public Fet10M As Short
    Public Fet10F As Short
    Public Fet11M As Short
    Public Fet11F As Short
    Public Fet12M As Short
    Public Fet12F As Short
    Public OM As Short
    Public [OF] As Short


    Private Sub YearAgeEnumeration()
        Dim j As Short
        gridYears.Clear()
        For j = 15 To 55
            gridYears.Add(gYear - j)
        Next
    End Sub

    Public Sub EnumerateYearAge(ByVal grid As AxFPSpread.AxvaSpread, ByVal rowStart As Short, ByVal yearCol As Short, ByVal ageCol As Short)
        Dim yr As Short
        Dim age As Short
        ' Capacity stays above zero after the first fill, so the list is built once per run.
        If gridYears.Capacity = 0 Then YearAgeEnumeration()
        ' Writes 41 consecutive rows for ages 15 to 55. The first row is open-ended (">=" year
        ' gYear-15 and "<=15") and so is the last ("<=" year gYear-55 and ">=55"). Rows in between
        ' hold the plain year and age.
        For age = 15 To 55
            yr = gYear - age
            Select Case age
                Case 15
                    grid.SetText(yearCol, rowStart, ">=" + yr.ToString)
                    grid.SetText(ageCol, rowStart, "<=" & age.ToString)

                Case 55
                    grid.SetText(yearCol, rowStart, "<=" + yr.ToString)
                    grid.SetText(ageCol, rowStart, ">=" & age.ToString)
                Case Else
                    grid.SetText(yearCol, rowStart, yr)
                    grid.SetText(ageCol, rowStart, age)
            End Select
            rowStart += 1
        Next
    End Sub

    ''' <summary>
    ''' Taken from the assembly's product version when the module is first used.
    ''' </summary>
    Public versionNumber As String = Application.ProductVersion
    ''' <summary>
    ''' The file write time of the running assembly, as local-time text.
    ''' </summary>
    Public releaseDate As String = New System.IO.FileInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).LastWriteTime.ToString

    Public Sub ActiveFormCount()
        Dim subExit As Boolean = False
        While True
            Try
                '==I added both conditions with OR becoz I'm dealing with WinForms and not WindowsApplication by default always has one Windows.Forms.Application.OpenForms.Count ==1 
                If Application.OpenForms.Count <= 1 And subExit = True Or Application.OpenForms.Count = 0 Then
                    Console.WriteLine("Application should stop now")
                    Application.Exit()
                    Threading.Thread.CurrentThread.Abort()

                End If
                If Application.OpenForms.Count >= 2 Then
                    subExit = True
                End If

                Console.WriteLine(Application.OpenForms.Count)
                Threading.Thread.Sleep(5000)
            Catch
                ''Merror 60 is the error number
                Application.Exit()
                Threading.Thread.CurrentThread.Abort()
            End Try
        End While
    End Sub

    Public Function GetDefaultBackColor() As Color
        ' Light grey (RGB 223, 223, 223).
        GetDefaultBackColor = Color.FromArgb(223, 223, 223)
    End Function


    Public Sub ClearLockedColumns(ByVal grid As AxFPSpread.AxvaSpread, ByVal start_row As Integer, ByVal start_col As Integer, ByVal end_row As Integer, ByVal end_col As Integer)
        ' ClearRange takes column before row, so the row/column arguments are passed in swapped
        ' order.
        grid.ClearRange(start_col, start_row, end_col, end_row, True)
    End Sub

End Module
