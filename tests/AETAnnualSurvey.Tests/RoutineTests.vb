Option Strict Off

''' <summary>The database routines offered to callers.</summary>
Public Class RoutineTests
    Inherits ProgramTest

    ' Rows a-h: this centre, 2016, capture 1, every mix of LSEN_YN (No/Yes), GenderCD (1/2), LanguageTypeCD (1/2).
    ' i: year 2015, j: capture 2, k: another centre. IDNumber 'A' on a, e, i, j, k; SatelliteNumber 7 on a and i.
    Private Shared Sub SeedDeleteTable()
        ' Emptying the table first lets every mode start from the same eleven rows.
        cn.Execute("DELETE FROM tDel")
        Dim n As Integer = 0
        For Each lsen As Integer In {0, -1}
            For Each gender As Integer In {1, 2}
                For Each langType As Integer In {1, 2}
                    ' Tags follow the loops: a to d are non-LSEN (0) and e to h are LSEN (−1).
                    ' Within each four, the first two have GenderCD 1, and a, c, e and g have
                    ' LanguageTypeCD 1.
                    Dim tag As Char = ChrW(AscW("a"c) + n)
                    Dim id As String = If(tag = "a"c OrElse tag = "e"c, "A", "B")
                    cn.Execute(String.Format("INSERT INTO tDel VALUES ('{0}',{1},2016,1,{2},{3},{4},'{5}',{6})",
                                             tag, Emis, lsen, gender, langType, id, If(tag = "a"c, 7, 0)))
                    n += 1
                Next
            Next
        Next
        cn.Execute("INSERT INTO tDel VALUES ('i'," & Emis & ",2015,1,0,1,1,'A',7)")
        cn.Execute("INSERT INTO tDel VALUES ('j'," & Emis & ",2016,2,0,1,1,'A',0)")
        cn.Execute("INSERT INTO tDel VALUES ('k',500100999,2016,1,0,1,1,'A',0)")
    End Sub

    ''' <summary>
    ''' Joins the remaining tags in tag order with no separator, giving "ijk" when only i, j and k
    ''' are left.
    ''' </summary>
    Private Shared Function Kept() As String
        Return CStr(Scalar("SELECT group_concat(Tag, '') FROM (SELECT Tag FROM tDel ORDER BY Tag)"))
    End Function

    ''' <summary>
    ''' Reseeding on each call keeps one mode's deletions from affecting the next.
    ''' </summary>
    Private Shared Function DeleteWith(ByVal mode As Short, Optional ByVal id As String = "") As String
        SeedDeleteTable()
        DeleteRec("tDel", mode, id)
        Return Kept()
    End Function

    ''' <summary>
    ''' Mode 5 removes a and b, the non-LSEN males, and mode 9 removes a and c, the non-LSEN rows of
    ''' language type 1. Mode 11 removes the type-2 rows b, d, f and h. Mode 13 removes a, e and j
    ''' but keeps i from 2015, and mode 14 also removes i; neither touches k from another centre.
    ''' Modes 0 and 16 remove nothing and raise no message.
    ''' </summary>
    <Fact>
    Public Sub DeleteRec_each_mode_deletes_exactly_the_rows_it_names()
        cn.Execute("CREATE TABLE tDel (Tag TEXT, NatEmis INTEGER, DataYear INTEGER, CaptureCD INTEGER, LSEN_YN INTEGER, GenderCD INTEGER, LanguageTypeCD INTEGER, IDNumber TEXT, SatelliteNumber INTEGER)")
        Dim expectedKept() As String = {
            "k",           ' 1: the centre, all years and captures
            "ijk",         ' 2: the centre's gYear / gcaptureCD rows
            "efghijk",     ' 3: non-LSEN
            "abcdijk",     ' 4: LSEN
            "cdefghijk",   ' 5: non-LSEN males
            "abefghijk",   ' 6: non-LSEN females
            "abcdghijk",   ' 7: LSEN males
            "abcdefijk",   ' 8: LSEN females
            "bdefghijk",   ' 9: non-LSEN home language
            "bdfhijk",     ' 10: home language, LSEN or not
            "acegijk",     ' 11: LOLT, LSEN or not
            "abcdegijk",   ' 12: LSEN LOLT
            "bcdfghik",    ' 13: ID 'A' in gYear, any capture
            "bcdfghk"}     ' 14: ID 'A' in every year
        For mode As Short = 1 To 14
            Assert.Equal(expectedKept(mode - 1), DeleteWith(mode, "A"))
        Next
        Assert.Equal("abcdefghijk", DeleteWith(0, "A"))
        Assert.Equal("abcdefghijk", DeleteWith(16, "A"))
        Assert.Empty(Dialogs.Messages)
    End Sub

    ''' <summary>
    ''' Satellite number 7 removes a only, since i also has 7 but is from 2015. A non-numeric id
    ''' removes nothing and raises a single message naming DeleteRec.
    ''' </summary>
    <Fact>
    Public Sub DeleteRec_mode_15_deletes_the_satellite_and_reports_a_non_numeric_id()
        cn.Execute("CREATE TABLE tDel (Tag TEXT, NatEmis INTEGER, DataYear INTEGER, CaptureCD INTEGER, LSEN_YN INTEGER, GenderCD INTEGER, LanguageTypeCD INTEGER, IDNumber TEXT, SatelliteNumber INTEGER)")
        Assert.Equal("bcdefghijk", DeleteWith(15, "7"))
        Assert.Empty(Dialogs.Messages)

        Assert.Equal("abcdefghijk", DeleteWith(15, "seven"))
        Assert.Single(Dialogs.Messages)
        Assert.Contains("DeleteRec", Dialogs.Messages(0))
    End Sub

    ''' <summary>
    ''' Males come to 10 + 3 + 2 = 15 and females to 20 + 4 + 1 = 25, from levels 1, 5 and 8. None
    ''' of 100, 50, 1000, 40 or 30 shows up, so each of the differing rows is left out. Citizenship
    ''' 1 gives the local totals 6 and 5, and citizenship 2 the foreign totals 3 and 2.
    ''' </summary>
    <Fact>
    Public Sub SetTotals_2p3_adds_grand_and_level_totals_for_the_current_capture_and_year()
        SeedEnrolment(1, 10, 20)
        SeedEnrolment(5, 3, 4)
        SeedEnrolment(8, 2, 1)
        cn.Execute("INSERT INTO tbl_Learner_Enrolled VALUES (" & Emis & ",1,3,1,1,100,2015)")
        cn.Execute("INSERT INTO tbl_Learner_Enrolled VALUES (" & Emis & ",2,3,1,2,50,2016)")
        cn.Execute("INSERT INTO tbl_Learner_Enrolled VALUES (500100999,1,3,1,1,1000,2016)")
        For Each row As String In {"1,1,6", "2,1,5", "1,2,3", "2,2,2"}   ' gender, citizenship, quantity
            Dim v() As String = row.Split(","c)
            cn.Execute("INSERT INTO tbl_Learner_Enrolled_Citizenship VALUES (" & Emis & ",3,1," & v(0) & ",1," & v(2) & ",2016," & v(1) & ")")
        Next
        cn.Execute("INSERT INTO tbl_Learner_Enrolled_Citizenship VALUES (" & Emis & ",3,1,1,1,40,2015,1)")
        cn.Execute("INSERT INTO tbl_Learner_Enrolled_Citizenship VALUES (" & Emis & ",3,2,2,1,30,2016,2)")
        ' L2M starts at 99, so the 0 afterwards shows that a level with no rows is reset.
        L2M = 99

        SetTotals_2p3()

        Assert.Equal(Of Short)(15, Grand_total_males)
        Assert.Equal(Of Short)(25, Grand_total_females)
        Assert.Equal({6S, 5S, 3S, 2S}, {Grand_total_local_males, Grand_total_local_females, Grand_total_foreign_males, Grand_total_foreign_females})
        ' Level 1 lands in L1M and L1F, level 5 in G10M and G10F, and level 8 in SDM and SDF.
        Assert.Equal({10, 20, 0, 3, 4, 2, 1}, {L1M, L1F, L2M, G10M, G10F, SDM, SDF})
    End Sub

    ''' <summary>
    ''' vtotal is indexed by level code: level 2's 5 + 6 = 11 sits at index 2 and level 5's 1 + 1 =
    ''' 2 at index 5. The 2015 row's 40 at level 3 is excluded. With no rows, the message appears
    ''' and the control named cmdSave on the given form is disabled.
    ''' </summary>
    <Fact>
    Public Sub GetLevelTotals_fills_vtotal_per_level_or_warns_and_disables_save()
        SeedEnrolment(2, 5, 6)
        SeedEnrolment(5, 1, 1)
        cn.Execute("INSERT INTO tbl_Learner_Enrolled VALUES (" & Emis & ",1,3,3,1,40,2015)")
        GetLevelTotals(New Form)
        Assert.Equal({0S, 0S, 11S, 0S, 0S, 2S}, vtotal.Take(6).ToArray())
        Assert.Empty(Dialogs.Messages)

        cn.Execute("DELETE FROM tbl_Learner_Enrolled")
        Dim page As New Form
        Dim cmdSave As New Button With {.Name = "cmdSave"}
        page.Controls.Add(cmdSave)
        GetLevelTotals(page)
        Assert.Equal("You cannot continue as you have not entered your control totals in Question 2.3", Dialogs.Messages.Single())
        Assert.False(cmdSave.Enabled)
    End Sub

    ''' <summary>
    ''' Without the centre's general-information row the result is False with one message. After the
    ''' row is inserted it is True, with no further message.
    ''' </summary>
    <Fact>
    Public Sub TestForRecord_needs_the_centres_general_information()
        Assert.False(TestForRecord())
        Assert.Equal("You must first complete the general information for this centre.", Dialogs.Messages.Single())

        cn.Execute("INSERT INTO tbl_general_Information VALUES (" & Emis & ",'Centre',3)")
        Assert.True(TestForRecord())
        Assert.Single(Dialogs.Messages)
    End Sub

    ''' <summary>
    ''' With no globalsec row for the user code, the result is True and the capture ID is 1. A row
    ''' for code 5 whose second value is 2 sets the capture ID to 2 and makes the result False.
    ''' Neither case raises a dialog.
    ''' </summary>
    <Fact>
    Public Sub MaintainSecurity_sets_the_capture_id_and_tells_an_admin()
        gcaptureCD = 9
        Assert.True(CBool(MaintainSecurity()))
        Assert.Equal(1S, gcaptureCD)

        cn.Execute("INSERT INTO globalsec VALUES (5, 2, 0)")
        g_usercode = 5
        Assert.False(CBool(MaintainSecurity()))
        Assert.Equal(2S, gcaptureCD)
        Assert.Empty(Dialogs.Messages)
    End Sub

    <Fact>
    Public Sub SaveLogData_writes_one_log_row_per_call()
        ' The apostrophe in the name must reach the table intact.
        SaveLogData("o'brien", 4, "tbl_Learner_Race", Emis, New DateTime(2016, 3, 21, 14, 30, 0))
        SaveLogData("tester", 0, "tbl_AnnexureA", Emis, DateTime.Now)
        ' A machine that writes the day first still logs the right date.
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
        Try
            SaveLogData("tester", 0, "tbl_Learner_Language", Emis, New DateTime(2016, 3, 4, 9, 5, 0))
        Finally
            ' Restoring the culture in Finally keeps later code on the thread's original culture
            ' even if the call throws.
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try

        Assert.Equal(3L, CLng(Scalar("SELECT count(*) FROM DataLogTable")))
        Assert.Equal("2016|o'brien|4|500100200|2016-03-21 14:30:00",
                     CStr(Scalar("SELECT SYear || '|' || UserName || '|' || USercode || '|' || Natemis || '|' || EntryDate FROM DataLogTable WHERE DataTable = 'tbl_Learner_Race'")))
        ' Concatenating with '' reads EntryDate as text. Under en-GB the 4 March date is still
        ' stored year first, as 2016-03-04.
        Assert.Equal("2016-03-04 09:05:00", CStr(Scalar("SELECT '' || EntryDate FROM DataLogTable WHERE DataTable = 'tbl_Learner_Language'")))
    End Sub
End Class
