Option Strict Off
Imports AxFPSpread

''' <summary>The pages of home language and LOLT, learning programmes, Annexure A and educators.</summary>
Public Class SurveyPageTests
    Inherits ProgramTest

    ''' <summary>Types each "col,row,keys" entry into its cell.</summary>
    Private Shared Sub TypeCells(ByVal grid As AxvaSpread, ByVal ParamArray entries() As String)
        For Each entry As String In entries
            ' The limit of three parts keeps any commas inside the keys, so "2,28,First aid" gives
            ' column 2, row 28 and the keys "First aid". CInt throws if either of the first two
            ' parts is not a number.
            Dim p() As String = entry.Split(New Char() {","c}, 3)
            TypeInto(grid, CInt(p(0)), CInt(p(1)), p(2))
        Next
    End Sub

    ''' <summary>
    ''' Scalar reads the column named Expr1000, so the query must return one unaliased expression
    ''' such as count(*). The table and condition are pasted into the SQL as given, so the condition
    ''' must already be valid SQL, with text in quotes.
    ''' </summary>
    Private Shared Function Count(ByVal table As String, ByVal where As String) As Integer
        Return CInt(Scalar("SELECT count(*) FROM " & table & " WHERE " & where))
    End Function

    ''' <summary>
    ''' Returns the newest message-box text raised by this click, or "" when no box appeared. The
    ''' click does not return until the box is closed. By then the answerer's timer has recorded the
    ''' box's text, so comparing the count taken before the click shows whether a message came.
    ''' </summary>
    Private Function SaveAndMessage(ByVal save As Button) As String
        Dim before As Integer = Dialogs.Messages.Count
        save.PerformClick()
        Return If(Dialogs.Messages.Count > before, Dialogs.Messages.Last(), "")
    End Function

    ' --- Home language and LOLT ---------------------------------------------------------------------

    <Fact>
    Public Sub HomeLanguage_loads_both_blocks_saves_LOLT_and_refuses_home_language_until_levels_balance()
        ' Level 1 enrols 3 + 2 = 5 learners and level 2 enrols 1 + 1 = 2. The seeded language rows
        ' match these totals: home language 5 at level 1 and LOLT 2 at level 2.
        SeedEnrolment(1, 3, 2)
        SeedEnrolment(2, 1, 1)
        cn.Execute("INSERT INTO tbl_Learner_Language VALUES (" & Emis & ",1,3,2,1,1,0,5,2016)")  ' home language 2, level 1
        cn.Execute("INSERT INTO tbl_Learner_Language VALUES (" & Emis & ",1,3,3,2,2,0,2,2016)")  ' LOLT 3, level 2
        Dim menu = Open(Pages.frmSelectSchool)
        Dim page As frmLearnerInfo6 = Open(Pages.frmLearnerInfo6)
        Dim grid As AxvaSpread = page.gridHomeLang
        ' Column 2 holds level 1 and column 3 holds level 2. Home-language row 7 shows language
        ' code 2 and row 10 shows code 5, so in that block the row is the code plus 5.
        Assert.Equal(5.0, At(grid, 2, 7))
        Assert.Equal(2.0, At(grid, 3, 26))

        ' Typing 5 at level 1 of row 24 in the LOLT block balances LOLT, which is then 5 and 2.
        ' Home language still has nothing at level 2 against the 2 enrolled, so Save stores LOLT
        ' (two type-2 rows) and refuses home language, which keeps its single row.
        TypeInto(grid, 2, 24, "5")
        Assert.Equal(Color.Yellow, page.cmdSave.BackColor)
        Assert.Contains("Column AET Level 2 does not balance", SaveAndMessage(page.cmdSave))
        Assert.Equal(2, Count("tbl_Learner_Language", "LanguageTypeCD = 2"))
        Assert.Equal(1, Count("tbl_Learner_Language", "LanguageTypeCD = 1"))
        Assert.Equal(1, Count("tbl_Learner_Language", "LanguageTypeCD = 1 AND LanguageCD = 2 AND LevelCD = 1 AND Quantity = 5"))
        ' Save stays yellow because the home-language block is still unsaved.
        Assert.Equal(Color.Yellow, page.cmdSave.BackColor)

        ' Row 10, level 2, becomes language 5 with 2 learners, so both columns of home language
        ' now balance and the save succeeds without a message.
        TypeInto(grid, 3, 10, "2")
        Assert.Equal("", SaveAndMessage(page.cmdSave))
        Assert.Equal(2, Count("tbl_Learner_Language", "LanguageTypeCD = 2"))
        Assert.Equal(1, Count("tbl_Learner_Language", "LanguageTypeCD = 1 AND LanguageCD = 2 AND LevelCD = 1 AND Quantity = 5"))
        Assert.Equal(1, Count("tbl_Learner_Language", "LanguageTypeCD = 1 AND LanguageCD = 5 AND LevelCD = 2 AND Quantity = 2"))
        Assert.NotEqual(Color.Yellow, page.cmdSave.BackColor)

        ' Closing the window itself after a save still ends the program.
        page.Close()
        ' The menu is the default instance of the school selector. Its disposal shows that closing
        ' this page shuts down the whole program.
        Assert.True(menu.IsDisposed)
    End Sub

    ' --- Learning programmes ------------------------------------------------------------------------

    <Fact>
    Public Sub Programmes_save_replaces_the_rows_and_reload_shows_them()
        cn.Execute("INSERT INTO tbl_LearningProgramme VALUES (" & Emis & ",3,1,'Literacy','Reading',1,2,2016,10,1,25)")
        Dim page As frmLearnerInfo7_new_b4 = Open(Pages.frmLearnerInfo7_new_b4)
        ' The seeded programme appears on grid row 6. Row 7 is the next free row.
        Assert.Equal("Literacy", At(page.gridProgram, 2, 6))
        TypeCells(page.gridProgram, "2,7,Numeracy", "5,7,Counting", "8,7,2", "9,7,3", "10,7,12", "11,7,1", "12,7,30")
        Assert.Equal("", SaveAndMessage(page.cmdSave))
        Assert.Equal(2, Count("tbl_LearningProgramme", "NatEMIS = " & Emis))
        ' The columns map as follows: 8 is NQF level, 9 is NQF field, 10 is credit, 11 is credit
        ' bearing and 12 is quantity. DataYear comes from the test's year, not from the grid.
        Assert.Equal(1, Count("tbl_LearningProgramme", "ProgramName = 'Numeracy' AND CourseName = 'Counting' AND NQF_Level = 2 AND NQF_Field = 3 AND DataYear = 2016 AND Credit = 12 AND Cedit_bearing = 1 AND Quantity = 30"))

        ' Disposing the form makes the next read of the default instance build a new form, which
        ' reloads the grid from the table.
        page.Dispose()
        page = Open(Pages.frmLearnerInfo7_new_b4)
        Assert.Equal("Numeracy", At(page.gridProgram, 2, 7))
        Assert.Equal("Counting", At(page.gridProgram, 5, 7))
        Assert.Equal(30.0, At(page.gridProgram, 12, 7))
    End Sub

    <Fact>
    Public Sub Programmes_save_refuses_a_row_without_names_or_with_a_missing_number_naming_the_row()
        cn.Execute("INSERT INTO tbl_LearningProgramme VALUES (" & Emis & ",3,1,'Old','Reading',1,2,2016,10,1,25)")
        Dim page As frmLearnerInfo7_new_b4 = Open(Pages.frmLearnerInfo7_new_b4)
        Dim grid As AxvaSpread = page.gridProgram
        ' Row 7 has only an enrolment of 5 and no names, which triggers the name-blanks refusal.
        TypeCells(grid, "2,6,Literacy", "5,6,Reading", "8,6,1", "9,6,2", "10,6,10", "11,6,1", "12,6,25", "12,7,5")
        Assert.Contains("BLANKS IN THE NAME FIELD", SaveAndMessage(page.cmdSave))
        ' A refused save leaves the stored programmes as they were.
        Assert.Equal(1, Count("tbl_LearningProgramme", "ProgramName = 'Old'"))
        ' The condition 1 = 1 counts every row in the table, not just this centre's rows.
        Assert.Equal(1, Count("tbl_LearningProgramme", "1 = 1"))
        TypeCells(grid, "2,7,Numeracy", "5,7,Counting")
        ' Grid row 7 is reported as row 2. The missing numbers are refused one at a time in column
        ' order 8, 9, 10, 11, 12, and each refusal names that row.
        Assert.Equal("YOU NEED TO ENTER A VALUE FOR NQF LEVEL ON ROW 2", SaveAndMessage(page.cmdSave))
        TypeInto(grid, 8, 7, "2")
        Assert.Equal("YOU NEED TO ENTER A VALUE FOR NQF FIELD ON ROW 2", SaveAndMessage(page.cmdSave))
        TypeInto(grid, 9, 7, "3")
        Assert.Equal("YOU NEED TO ENTER A VALUE FOR CREDIT ON ROW 2", SaveAndMessage(page.cmdSave))
        TypeInto(grid, 10, 7, "12")
        Assert.Equal("YOU NEED TO ENTER A VALUE FOR CREDIT BEARING ON ROW 2", SaveAndMessage(page.cmdSave))
        ' An enrolment of 0 is refused in the same way as an empty enrolment cell.
        TypeCells(grid, "11,7,1", "12,7,0")
        Assert.Equal("YOU NEED TO ENTER A VALUE FOR ENROLMENT TOTAL ON ROW 2", SaveAndMessage(page.cmdSave))
        Assert.Equal(Color.Yellow, page.cmdSave.BackColor)
        TypeInto(grid, 12, 7, "5")
        Assert.Equal("", SaveAndMessage(page.cmdSave))
        Assert.Equal(2, Count("tbl_LearningProgramme", "NatEMIS = " & Emis))
        ' The accepted save replaced the centre's rows, so the old programme is gone.
        Assert.Equal(0, Count("tbl_LearningProgramme", "ProgramName = 'Old'"))
    End Sub

    ' --- Annexure A ---------------------------------------------------------------------------------

    <Fact>
    Public Sub AnnexureA_total_follows_edits_and_save_needs_it_to_equal_enrolment_then_replaces_codes_181_to_184()
        ' Annexure A totals must equal the enrolment of 3 + 2 = 5.
        SeedEnrolment(1, 3, 2)
        cn.Execute("INSERT INTO tbl_AnnexureA VALUES (" & Emis & ",3,1,50,2016,2)")
        cn.Execute("INSERT INTO tbl_AnnexureA VALUES (" & Emis & ",3,1,182,2016,9)")
        Dim page As frmAnnexure4 = Open(Pages.frmAnnexure4)
        ' Cell (2,5) shows the code-182 quantity of 9. The total cell (5,7) adds the code-50
        ' quantity: 9 + 2 = 11. Val turns the total's text into a number.
        Assert.Equal(9.0, At(page.grid, 2, 5))
        Assert.Equal(11.0, Val(At(page.grid, 5, 7)))

        ' Changing 9 to 1 lowers the total at once to 1 + 2 = 3. That is not 5, so Save refuses
        ' and the stored 9 stays.
        TypeInto(page.grid, 2, 5, "1")
        Assert.Equal(Color.Yellow, page.cmdSave.BackColor)
        Assert.Equal(3.0, Val(At(page.grid, 5, 7)))
        Assert.Contains("MUST EQUAL", SaveAndMessage(page.cmdSave))
        Assert.Equal(9, CInt(Scalar("SELECT sum(Quantity) FROM tbl_AnnexureA WHERE CountryCD = 182")))

        ' Cells (2,4) and (2,7) hold codes 181 and 184. The total becomes 1 + 1 + 1 + 2 = 5, which
        ' matches enrolment.
        TypeCells(page.grid, "2,4,1", "2,7,1")
        Assert.Equal(5.0, Val(At(page.grid, 5, 7)))
        Assert.Equal("", SaveAndMessage(page.cmdSave))
        ' The save rewrites only codes 181 to 184 (three rows of 1). The code-50 row keeps its 2,
        ' which makes four rows in all.
        Assert.Equal(4, Count("tbl_AnnexureA", "NatEmis = " & Emis))
        Assert.Equal(3, Count("tbl_AnnexureA", "CountryCD IN (181, 182, 184) AND Quantity = 1 AND DataYear = 2016 AND CaptureCD = 1"))
        Assert.Equal(2, CInt(Scalar("SELECT sum(Quantity) FROM tbl_AnnexureA WHERE CountryCD = 50")))
        Assert.NotEqual(Color.Yellow, page.cmdSave.BackColor)
    End Sub

    ' --- Educators ----------------------------------------------------------------------------------

    Private Const IdNo As String = "7501015800081"

    Private Shared Function OpenEducator(ByVal mode As String) As frmEducatorData
        ' A new form, not the default instance, is used here. Its properties are set before Show,
        ' so loading sees the ID, centre and mode.
        Return Open(New frmEducatorData With {.EducatorId = IdNo, .EmisNumber = gEmisnumber, .FormMode = mode})
    End Function

    ''' <summary>Every answer Save needs, and one training course.</summary>
    Private Shared Sub TypeEducator(ByVal grid As AxvaSpread)
        ' Each entry is column, row, keys. Row 28 is the one training course, with its name in
        ' column 2, column 5 set to 1, hours in column 7 and the provider in column 8.
        TypeCells(grid, "2,4,Ms", "4,4,T", "8,4,Mokoena", "9,8,1", "2,8,2", "9,12,1", "2,12,1975/01/01", "7,12,41",
                  "9,15,1", "9,18,2", "9,19,1", "9,20,3", "9,21,1", "9,22,2", "2,28,First aid", "5,28,1", "7,28,16", "8,28,Red Cross")
    End Sub

    <Fact>
    Public Sub New_educator_save_refuses_each_missing_answer_and_highlights_required_cells()
        Dim page As frmEducatorData = OpenEducator("New")
        Dim grid As AxvaSpread = page.gridgeneral
        ' The ID passed to the form is shown in (2,10) and comes back from GetText as a number.
        Assert.Equal(CDbl(IdNo), At(grid, 2, 10))
        Assert.Contains("surname and the initials", SaveAndMessage(page.cmdSave))
        TypeCells(grid, "8,4,Mokoena", "4,4,T")
        Assert.Contains("question on citizenship", SaveAndMessage(page.cmdSave))
        TypeInto(grid, 9, 8, "1")
        Assert.Contains("question on gender", SaveAndMessage(page.cmdSave))
        TypeInto(grid, 9, 8, "2")
        Assert.Contains("Passport number and Country", SaveAndMessage(page.cmdSave))
        Assert.Contains("valid ID or passport number", SaveAndMessage(page.cmdSave))
        ' Column 9 of row 8 holds citizenship, 1 or 2. A passport number in (5,10) is not accepted
        ' as an ID when citizenship is 1.
        TypeCells(grid, "9,8,1", "5,10,A123")
        Assert.Contains("valid ID number", SaveAndMessage(page.cmdSave))
        ' (2,8) holds gender, and 3 is not an accepted gender. The check on population group
        ' (9,12) runs first, however.
        TypeCells(grid, "2,10," & IdNo, "2,8,3")
        Assert.Contains("question on population group", SaveAndMessage(page.cmdSave))
        TypeInto(grid, 9, 12, "6")
        Assert.Contains("correct gender symbol", SaveAndMessage(page.cmdSave))
        TypeInto(grid, 2, 8, "2")
        Assert.Contains("correct race symbol", SaveAndMessage(page.cmdSave))
        ' Filling race and (9,18) leaves only the blank required cells, which Save turns yellow.
        TypeCells(grid, "9,12,5", "9,18,2")
        Assert.Contains("highlighted fields", SaveAndMessage(page.cmdSave))
        For Each c As Integer() In {({2, 4}), ({2, 12}), ({7, 12}), ({7, 15}), ({7, 19}), ({7, 20}), ({7, 21}), ({7, 22})}
            ' BackColor reports the cell picked by Col and Row.
            grid.Col = c(0) : grid.Row = c(1)
            Assert.Equal(Color.Yellow, grid.BackColor)
        Next
        ' Row 18, whose column-9 answer was just typed, must stay white.
        grid.Col = 7 : grid.Row = 18
        Assert.Equal(Color.White, grid.BackColor)
        Assert.Equal(0, Count("tbl_educator_information", "1 = 1"))
        ' Nothing was saved, so Save keeps its yellow and leaving the page asks first.
        Assert.Equal(Color.Yellow, page.cmdSave.BackColor)
    End Sub

    <Fact>
    Public Sub New_educator_save_writes_information_and_training_and_edit_loads_them_back()
        Dim page As frmEducatorData = OpenEducator("New")
        TypeEducator(page.gridgeneral)
        Assert.Equal(Color.Yellow, page.cmdSave.BackColor)
        Assert.Equal("", SaveAndMessage(page.cmdSave))
        Assert.Equal(1, Count("tbl_educator_information", "IDNumber = '" & IdNo & "' AND Natemis = " & Emis &
            " AND DataYear = 2016 AND surname = 'Mokoena' AND initials = 'T' AND citizenship = 1 AND genderCD = 2 AND raceCD = 1 AND AppointmentDurationCD = 3"))
        Assert.Equal(1, Count("tbl_Educator_Training", "IDnumber = '" & IdNo & "' AND CourseName = 'First aid' AND CourseHours = 16 AND Own = 1 AND CourseProvider = 'Red Cross'"))
        ' A second save of the same educator leaves one information row and one training row
        ' rather than adding copies.
        page.cmdSave.PerformClick()
        Assert.Equal(1, Count("tbl_educator_information", "1 = 1"))
        Assert.Equal(1, Count("tbl_Educator_Training", "1 = 1"))
        page.Dispose()

        page = OpenEducator("Edit")
        Dim grid As AxvaSpread = page.gridgeneral
        Assert.Equal("Mokoena", At(grid, 8, 4))
        Assert.Equal(CDbl(IdNo), At(grid, 2, 10))
        ' The appointment-duration answer typed as 3 in (9,20) loads back as text "3".
        Assert.Equal("3", CStr(At(grid, 9, 20)))
        Assert.Equal("First aid", At(grid, 2, 28))
        Assert.Equal(16.0, At(grid, 7, 28))
        Assert.Equal("Red Cross", At(grid, 8, 28))
    End Sub

    <Fact>
    Public Sub New_educator_with_a_passport_number_saves_and_edit_loads_passport_and_country()
        Dim list As frmSelectEducator = Open(Pages.frmSelectEducator)
        ' A typed ID in the list's box plus New opens a new sheet. DoEvents lets it load before
        ' the sheet is looked up among the open forms.
        list.txtIDNumber.Text = "P1234567"
        list.cmdNew.PerformClick()
        Application.DoEvents()
        Dim page As frmEducatorData = Application.OpenForms.OfType(Of frmEducatorData)().Single()
        TypeEducator(page.gridgeneral)
        ' Citizenship 2 calls for a country, typed into (5,9). The passport number sits in (5,10).
        TypeCells(page.gridgeneral, "9,8,2", "5,9,Zimbabwe")
        Assert.Equal("", SaveAndMessage(page.cmdSave))
        Assert.Equal(1, Count("tbl_educator_information", "IDNumber = 'P1234567' AND citizenship = 2 AND citizenshipcountry = 'Zimbabwe'"))

        ' Previous returns to the list, where the saved educator is the first item. Edit opens it
        ' again.
        page.cmdPrevious.PerformClick()
        list.lvwEducators.Items(0).Selected = True
        list.cmdEdit.PerformClick()
        Application.DoEvents()
        page = Application.OpenForms.OfType(Of frmEducatorData)().Single()
        Assert.Equal({"P1234567", "Zimbabwe"}, {At(page.gridgeneral, 5, 10), At(page.gridgeneral, 5, 9)})
    End Sub

    <Fact>
    Public Sub Educator_Previous_refreshes_the_list_and_Next_opens_subjects_and_majors()
        Dim list As frmSelectEducator = Open(Pages.frmSelectEducator)
        ' The list starts empty because the database has no educators.
        Assert.Equal(0, list.lvwEducators.Items.Count)
        Dim page As frmEducatorData = OpenEducator("New")
        TypeEducator(page.gridgeneral)
        page.cmdSave.PerformClick()
        page.cmdPrevious.PerformClick()
        ' Previous closes the sheet and refreshes the list, which now holds the one saved ID.
        Assert.True(page.IsDisposed)
        Assert.Equal(IdNo, list.lvwEducators.Items.Cast(Of ListViewItem)().Single().Text)

        page = OpenEducator("Edit")
        Dim shown As Boolean = False
        ' Next shows the subjects and majors form modally, so PerformClick blocks. This timer runs
        ' inside that modal loop, notes that the form was modal and closes it, which lets the
        ' click return.
        Using closer As New Timer With {.Interval = 50}
            AddHandler closer.Tick, Sub()
                                        For Each f As frmEducatorSubjectMajor In Application.OpenForms.OfType(Of frmEducatorSubjectMajor)().ToList()
                                            If f.Modal Then shown = True : f.Close()
                                        Next
                                    End Sub
            closer.Start()
            page.cmdNext.PerformClick()
        End Using
        Assert.True(shown)
        Assert.True(page.IsDisposed)
        Assert.Empty(Dialogs.Messages)
    End Sub

    <Fact>
    Public Sub Educator_list_opens_the_chosen_educator_a_new_sheet_for_a_typed_id_and_nothing_for_an_empty_box()
        ' Only the columns needed for the list and the sheet are filled.
        cn.Execute("INSERT INTO tbl_educator_information (Natemis, DataYear, IDNumber, surname, initials, citizenship, genderCD, disabilityCD) VALUES (" & Emis & ",2016,'" & IdNo & "','Dlamini','S',1,1,1)")
        Dim list As frmSelectEducator = Open(Pages.frmSelectEducator)
        Dim sheets = Function() Application.OpenForms.OfType(Of frmEducatorData)().ToList()

        ' With the ID box empty, New shows a message and opens no sheet.
        list.cmdNew.PerformClick()
        Assert.Contains("ID or passport number", Dialogs.Messages.Single())
        Assert.Empty(sheets())

        list.lvwEducators.Items(0).Selected = True
        list.cmdEdit.PerformClick()
        Application.DoEvents()
        Dim chosen As frmEducatorData = sheets().Single()
        Assert.Equal("Dlamini", At(chosen.gridgeneral, 8, 4))
        Assert.Equal(CDbl(IdNo), At(chosen.gridgeneral, 2, 10))
        chosen.Dispose()

        ' The ID is typed with surrounding spaces, yet the new sheet shows it as a plain number,
        ' and the surname cell is empty, so GetText gives Nothing.
        list.txtIDNumber.Text = " 8002025800082 "
        list.cmdNew.PerformClick()
        Application.DoEvents()
        Dim fresh As frmEducatorData = sheets().Single()
        Assert.Equal(8002025800082.0, At(fresh.gridgeneral, 2, 10))
        Assert.Null(At(fresh.gridgeneral, 8, 4))
    End Sub
End Class
