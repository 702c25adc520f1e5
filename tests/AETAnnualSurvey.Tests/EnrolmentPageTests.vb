Option Strict Off
Imports AxFPSpread

''' <summary>The enrolment pages: 2.3/2.4, 3.1 race, 3.2.1 and 3.2.2 age.</summary>
Public Class EnrolmentPageTests
    Inherits ProgramTest

    ''' <summary>
    ''' Each query appends this after a trailing "AND", hence the leading space; it limits counts to
    ''' centre 500100200's 2016 rows for capture 1.
    ''' </summary>
    Private Const Centre As String = " NatEMIS = 500100200 AND CaptureCD = 1 AND DataYear = 2016"

    ''' <summary>A locked cell takes no typing: it stays as it was.</summary>
    Private Shared Function Locked(ByVal grid As AxvaSpread, ByVal col As Integer, ByVal row As Integer) As Boolean
        ' Lockedness is judged by effect: "7" is typed and the cell is compared with its old value
        ' through the shared Object.Equals, so two Nothing values match. A cell that already held
        ' 7 would also read as locked, and an unlocked cell is left holding 7, so callers check
        ' values before probing.
        Dim before As Object = At(grid, col, row)
        TypeInto(grid, col, row, "7")
        Return Equals(At(grid, col, row), before)
    End Function

    ''' <summary>
    ''' SeedEnrolment(1, 5, 4) shows as 5 and 4 in column 2, rows 10 and 11. The tbl_Levels_Offered
    ''' row puts X in column 3, row 9, and locks that column's headcounts. The two citizenship rows,
    ''' with quantities 3 and 2, reappear at column 4, row 18 and at column 11, row 25.
    ''' </summary>
    <Fact>
    Public Sub Enrolment_page_loads_saved_counts_and_locks_a_level_saved_not_applicable()
        SeedEnrolment(1, 5, 4)
        cn.Execute("INSERT INTO tbl_Levels_Offered VALUES (" & Emis & ",1,3,2,2,2016)")
        cn.Execute("INSERT INTO tbl_Learner_Enrolled_Citizenship VALUES (" & Emis & ",3,1,1,1,3,2016,1)")
        cn.Execute("INSERT INTO tbl_Learner_Enrolled_Citizenship VALUES (" & Emis & ",3,1,2,8,2,2016,2)")

        Dim page = Open(Pages.frmLearnerInfo2)
        Dim g = page.gridEnrolment
        Assert.Equal(5.0, At(g, 2, 10))
        Assert.Equal(4.0, At(g, 2, 11))
        ' Only the sum of column 10 over both rows is pinned: 5 + 4 = 9.
        Assert.Equal(9.0, At(g, 10, 10) + At(g, 10, 11))
        Assert.Equal("X", At(g, 3, 9))
        Assert.True(Locked(g, 3, 10) And Locked(g, 3, 11))
        Assert.Equal(3.0, At(g, 4, 18))
        Assert.Equal(2.0, At(g, 11, 25))
        Assert.Empty(Dialogs.Messages)
    End Sub

    <Fact>
    Public Sub Typing_x_in_Not_Applicable_turns_it_to_X_and_blanks_and_locks_the_headcounts()
        Dim page = Open(Pages.frmLearnerInfo2)
        Dim g = page.gridEnrolment
        TypeInto(g, 4, 10, "6")
        TypeInto(g, 4, 11, "2")
        ' A yellow Save button marks unsaved changes, and the exit guard in the navigation tests
        ' relies on it.
        Assert.Equal(Color.Yellow, page.cmdSave.BackColor)

        ' Lower-case x is accepted and shown upper-case. The 6 and 2 typed above are wiped, and
        ' column 5 shows that only column 4 is locked.
        TypeInto(g, 4, 9, "x")
        Assert.Equal("X", At(g, 4, 9))
        Assert.Null(At(g, 4, 10))
        Assert.Null(At(g, 4, 11))
        Assert.True(Locked(g, 4, 10) And Locked(g, 4, 11))
        Assert.False(Locked(g, 5, 10))
    End Sub

    ''' <summary>
    ''' Level 1 has 3 and 2, so 2.3 totals 5, but citizenship holds 3 + 1 = 4 and the first save is
    ''' refused. Adding 1 at row 25 makes 5, but column 9 is still unmarked, so the second save
    ''' names it and writes nothing. Once column 9 gets x, the save succeeds with no third message.
    ''' Columns 2 to 9 give eight levels: level 1 with counts and seven marked X, hence 8 rows, 7 of
    ''' them with Answer 2.
    ''' </summary>
    <Fact>
    Public Sub Enrolment_save_refuses_unbalanced_citizenship_and_unmarked_level_then_writes_all_tables()
        Dim page = Open(Pages.frmLearnerInfo2)
        Dim g = page.gridEnrolment
        TypeInto(g, 2, 10, "3")
        TypeInto(g, 2, 11, "2")
        For col As Integer = 3 To 8
            TypeInto(g, col, 9, "x")
        Next
        TypeInto(g, 4, 18, "3")
        TypeInto(g, 4, 19, "1")

        page.cmdSave.PerformClick()
        Assert.Equal("THE SUM OF THE TOTALS OF 2.4.1 AND 2.4.2 MUST EQUAL THE TOTALS FROM 2.3", Dialogs.Messages.Last())

        TypeInto(g, 4, 25, "1")
        page.cmdSave.PerformClick()
        Assert.Contains("Not Applicable for Other before you can save", Dialogs.Messages.Last())
        ' Nothing reaches tbl_Learner_Enrolled while a check fails, and the button stays yellow.
        Assert.Equal(0L, Scalar("SELECT count(*) FROM tbl_Learner_Enrolled"))
        Assert.Equal(Color.Yellow, page.cmdSave.BackColor)

        TypeInto(g, 9, 9, "x")
        page.cmdSave.PerformClick()
        Assert.Equal(2, Dialogs.Messages.Count)
        Assert.Equal(3L, Scalar("SELECT sum(Quantity) FROM tbl_Learner_Enrolled WHERE LevelCD = 1 AND GenderCD = 1 AND ProvinceCD = 3 AND" & Centre))
        Assert.Equal(2L, Scalar("SELECT sum(Quantity) FROM tbl_Learner_Enrolled WHERE LevelCD = 1 AND GenderCD = 2 AND" & Centre))
        Assert.Equal(8L, Scalar("SELECT count(*) FROM tbl_Levels_Offered WHERE" & Centre))
        Assert.Equal(7L, Scalar("SELECT count(*) FROM tbl_Levels_Offered WHERE Answer = 2 AND LevelCD > 1 AND" & Centre))
        Assert.Equal(1L, Scalar("SELECT sum(Quantity) FROM tbl_Learner_Enrolled_Citizenship WHERE GenderCD = 2 AND LevelCD = 1 AND CitezenshipCD = 2 AND" & Centre))
        Assert.Equal(3L, Scalar("SELECT sum(Quantity) FROM tbl_Learner_Enrolled_Citizenship WHERE GenderCD = 1 AND LevelCD = 1 AND CitezenshipCD = 1 AND" & Centre))
        Assert.Equal(3L, Scalar("SELECT count(*) FROM tbl_Learner_Enrolled_Citizenship"))
        ' A successful save also writes log rows under the current user name.
        Assert.True(CLng(Scalar("SELECT count(*) FROM DataLogTable WHERE Natemis = 500100200 AND UserName = 'tester'")) > 0)
        Assert.NotEqual(Color.Yellow, page.cmdSave.BackColor)
    End Sub

    ''' <summary>
    ''' Only level 1 has totals, so column 4 is shaded grey, empty and locked. Column 3, rows 6 and
    ''' 7 give 2 + 2 = 4 against 3 + 2 = 5 and are refused before anything is written; row 8's 1
    ''' makes the total balance.
    ''' </summary>
    <Fact>
    Public Sub Race_page_locks_levels_without_totals_refuses_unbalanced_sums_and_replaces_non_LSEN_rows()
        SeedEnrolment(1, 3, 2)
        cn.Execute("INSERT INTO tbl_Learner_Race VALUES (" & Emis & ",1,3,1,1,2,0,9,2016)")  ' stale, level 2
        cn.Execute("INSERT INTO tbl_Learner_Race VALUES (" & Emis & ",1,3,1,1,1,1,4,2016)")  ' LSEN, kept

        Dim page = Open(Pages.frmLearnerInfo2_1)
        Dim g = page.gridRace
        g.Col = 4 : g.Row = 6
        Assert.Equal(Color.FromArgb(223, 223, 223).ToArgb(), g.BackColor.ToArgb())
        Assert.Null(At(g, 4, 6))
        Assert.True(Locked(g, 4, 6))

        TypeInto(g, 3, 6, "2")
        TypeInto(g, 3, 7, "2")
        page.cmdSave.PerformClick()
        Assert.StartsWith("Your total does not balance", Dialogs.Messages.Single())
        Assert.Equal(0L, Scalar("SELECT count(*) FROM tbl_Learner_Race WHERE LevelCD = 1 AND LSEN_YN = 0"))

        TypeInto(g, 3, 8, "1")
        page.cmdSave.PerformClick()
        Assert.Single(Dialogs.Messages)
        Assert.NotEqual(Color.Yellow, page.cmdSave.BackColor)
        ' Three non-LSEN rows means the stale level-2 row gave way to the three typed ones, while
        ' the LSEN row keeps its 4. Row 8's 1 is stored as RaceCD 2, GenderCD 1.
        Assert.Equal(3L, Scalar("SELECT count(*) FROM tbl_Learner_Race WHERE LSEN_YN = 0 AND" & Centre))
        Assert.Equal(1L, Scalar("SELECT sum(Quantity) FROM tbl_Learner_Race WHERE RaceCD = 2 AND GenderCD = 1 AND LevelCD = 1 AND LSEN_YN = 0"))
        Assert.Equal(4L, Scalar("SELECT sum(Quantity) FROM tbl_Learner_Race WHERE LSEN_YN = 1"))

        ' Reopening the page shows that the counts are reloaded from the table.
        page.Close()
        g = Open(Pages.frmLearnerInfo2_1).gridRace
        Assert.Equal(2.0, At(g, 3, 7))
        Assert.Equal(1.0, At(g, 3, 8))
    End Sub

    ''' <summary>
    ''' Row 7 opens the range with &gt;=2001 and &lt;=15, and row 47 closes it with &lt;=1961 and
    ''' &gt;=55. Males in 2.3 number 3, so 2 alone is refused and 2 + 1 saves. The row-8 entry is
    ''' stored as Age 16, the stale level-2 male row disappears and the female row's 5 remains.
    ''' </summary>
    <Fact>
    Public Sub Male_age_page_labels_years_and_ages_and_saves_only_totals_matching_2p3_males()
        SeedEnrolment(1, 3, 2)
        cn.Execute("INSERT INTO tbl_Learner_AgeEnrolment VALUES (" & Emis & ",1,3,20,2,1,0,9,2016)")  ' stale, level 2
        cn.Execute("INSERT INTO tbl_Learner_AgeEnrolment VALUES (" & Emis & ",1,3,20,1,2,0,5,2016)")  ' female, kept

        Dim page = Open(Pages.frmLearnerInfo3)
        Dim g = page.gridAge
        Assert.Equal({">=2001", "<=15", "2000", "16", "<=1961", ">=55"},
                     {At(g, 1, 7), At(g, 11, 7), At(g, 1, 8), At(g, 11, 8), At(g, 1, 47), At(g, 11, 47)})
        ' Column 3 has no 2.3 total, so its cells are empty and locked.
        Assert.Null(At(g, 3, 12))
        Assert.True(Locked(g, 3, 10))

        TypeInto(g, 2, 7, "2")
        page.cmdSave.PerformClick()
        Assert.Equal("THE TOTALS FOR TABLE 3.2.1 MUST EQUAL THE TOTAL OF MALES IN ROW 2.3.1 IN TABLE 2.3", Dialogs.Messages.Single())

        TypeInto(g, 2, 8, "1")
        page.cmdSave.PerformClick()
        Assert.Single(Dialogs.Messages)
        Assert.NotEqual(Color.Yellow, page.cmdSave.BackColor)
        Assert.Equal(2L, Scalar("SELECT count(*) FROM tbl_Learner_AgeEnrolment WHERE GenderCD = 1 AND LevelCD = 1 AND" & Centre))
        Assert.Equal(1L, Scalar("SELECT sum(Quantity) FROM tbl_Learner_AgeEnrolment WHERE GenderCD = 1 AND Age = 16"))
        Assert.Equal(0L, Scalar("SELECT count(*) FROM tbl_Learner_AgeEnrolment WHERE GenderCD = 1 AND LevelCD = 2"))
        Assert.Equal(5L, Scalar("SELECT sum(Quantity) FROM tbl_Learner_AgeEnrolment WHERE GenderCD = 2"))
    End Sub

    ''' <summary>
    ''' Opening the age page sets closeApplicationFlag, so closing that page disposes the menu as
    ''' well. The 3 matches the seeded males, so the save raises no dialog.
    ''' </summary>
    <Fact>
    Public Sub Closing_the_male_age_window_itself_even_after_a_save_ends_the_program()
        SeedEnrolment(1, 3, 2)
        Dim menu = Open(Pages.frmSelectSchool)
        Dim page = Open(Pages.frmLearnerInfo3)
        Assert.True(closeApplicationFlag)
        TypeInto(page.gridAge, 2, 7, "3")
        page.cmdSave.PerformClick()
        Assert.Empty(Dialogs.Messages)

        page.Close()
        Assert.True(menu.IsDisposed)
        Assert.True(page.IsDisposed)
    End Sub

    ''' <summary>
    ''' Females in 2.3 number 2, so 3 is refused and 2 saves, stored under Age 15 for the &lt;=15
    ''' row; no male rows are written.
    ''' </summary>
    <Fact>
    Public Sub Female_age_page_saves_against_2p3_females_and_Next_opens_page_5()
        SeedEnrolment(1, 3, 2)
        Dim page = Open(Pages.frmLearnerInfo4)
        Dim g = page.gridAge
        Assert.Equal("<=15", At(g, 11, 7))
        Assert.True(Locked(g, 9, 20))

        TypeInto(g, 2, 7, "3")
        page.cmdSave.PerformClick()
        Assert.Equal("THE TOTALS FOR TABLE 3.2.2 MUST EQUAL THE TOTAL OF FEMALES IN ROW 2.3.2 IN TABLE 2.3", Dialogs.Messages.Single())

        TypeInto(g, 2, 7, "2")
        page.cmdSave.PerformClick()
        Assert.Single(Dialogs.Messages)
        Assert.Equal(2L, Scalar("SELECT sum(Quantity) FROM tbl_Learner_AgeEnrolment WHERE GenderCD = 2 AND Age = 15 AND LevelCD = 1 AND" & Centre))
        Assert.Equal(0L, Scalar("SELECT count(*) FROM tbl_Learner_AgeEnrolment WHERE GenderCD = 1"))

        page.cmdNext.PerformClick()
        ' DoEvents lets queued window messages run before disposal and visibility are checked.
        Application.DoEvents()
        Assert.True(page.IsDisposed)
        Assert.True(Pages.frmLearnerInfo5.Visible)
        ' Skip(1) passes over the earlier refusal and requires that Next raised nothing.
        Assert.Empty(Dialogs.Messages.Skip(1))
    End Sub
End Class
