Option Strict Off

Public Class MenuAndNavigationTests
    Inherits ProgramTest

    ''' <summary>
    ''' Main runs on its own thread, and the menu is polled for up to 100 × 100 ms, ten seconds.
    ''' gcaptureCD starts at 0, so the 1 afterwards shows that Main set it. The menu belongs to the
    ''' start thread, so it is closed through Invoke, and Join requires Main to return within ten
    ''' seconds.
    ''' </summary>
    <Fact>
    Public Sub Start_sets_the_user_and_capture_ID_and_shows_the_main_menu()
        gcaptureCD = 0
        Dim start As New Threading.Thread(AddressOf AETAnnualSurvey.modMain.Main)
        start.Start()
        Dim menu As Form = Nothing
        For i As Integer = 1 To 100
            menu = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Name = "frmSelectSchool")
            If menu IsNot Nothing Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.NotNull(menu)
        Assert.Equal(Environment.UserName, g_user)
        Assert.Equal(1, gcaptureCD)
        menu.Invoke(New MethodInvoker(AddressOf menu.Close))
        Assert.True(start.Join(10000))
    End Sub

    ''' <summary>
    ''' Each refusal raises one message and opens nothing, so only the menu stays open.
    ''' </summary>
    <Fact>
    Public Sub Menu_refuses_an_empty_or_non_numeric_EMIS_number()
        Dim menu = Open(Pages.frmSelectSchool)
        For Each typed As String In {"", "abc"}
            menu.txtEmisNumber.Text = typed
            menu.cmdLearnerInfo2.PerformClick()
        Next
        Assert.Equal(2, Dialogs.Messages.Count)
        Assert.Equal(1, Application.OpenForms.Count)
    End Sub

    ''' <summary>
    ''' Each button must open a new form, taken as the last in OpenForms, titled with 2016, the EMIS
    ''' number and capture 1. closeApplicationFlag is cleared before each Dispose so that closing a
    ''' page does not end the program. The general-information row supplies the centre name and the
    ''' province 7 that are read back at the end.
    ''' </summary>
    <Fact>
    Public Sub Menu_chooses_the_centre_and_opens_each_page_titled_with_year_EMIS_and_capture()
        cn.Execute("INSERT INTO tbl_general_Information VALUES (500100201, 'Ikhwezi CLC', 7)")
        cn.Execute("INSERT INTO tbl_Learner_Enrolled VALUES (500100201, 1, 7, 1, 1, 5, 2016)")
        Dim menu = Open(Pages.frmSelectSchool)
        menu.txtEmisNumber.Text = "500100201"
        For Each button As Button In {menu.cmdLearnerInfo2, menu.cmdLearnerInfo2_1, menu.cmdLearnerInfo3, menu.cmdLearnerInfo4,
                                      menu.cmdLearnerInfo6, menu.cmdLearnerInfo7, menu.cmdAnnexure4, menu.cmdEducators}
            button.PerformClick()
            Application.DoEvents()
            Dim page As Form = Application.OpenForms.Cast(Of Form)().Last()
            Assert.NotSame(menu, page)
            Assert.Contains("2016", page.Text)
            Assert.Contains("Emis Number = 500100201", page.Text)
            Assert.Contains("CaptureID = 1", page.Text)
            closeApplicationFlag = False
            page.Dispose()
        Next
        Assert.Empty(Dialogs.Messages)
        Assert.Equal(500100201.0, gEmisnumber)
        Assert.Equal("Ikhwezi CLC", g_CentreName)
        Assert.Equal(7S, gProvCD)
    End Sub

    ''' <summary>
    ''' No keeps the edited page open, and Yes moves on to the race page, so two questions are asked
    ''' in all. Menu on the unedited race page closes it without asking.
    ''' </summary>
    <Fact>
    Public Sub Unsaved_changes_guard_No_keeps_the_page_Yes_leaves_it()
        SeedEnrolment(1, 5, 6)
        Dim page = Open(Pages.frmLearnerInfo2)
        TypeInto(page.gridEnrolment, 2, 10, "7")
        Assert.Equal(Color.Yellow, page.cmdSave.BackColor)

        Dialogs.Answers.Enqueue("No")
        page.cmdNext.PerformClick()
        Assert.False(page.IsDisposed)
        Assert.Equal(1, Application.OpenForms.Count)

        Dialogs.Answers.Enqueue("Yes")
        page.cmdNext.PerformClick()
        Assert.True(page.IsDisposed)
        Assert.Equal(2, Dialogs.Messages.Count)
        Assert.IsType(Of AETAnnualSurvey.frmLearnerInfo2_1)(Application.OpenForms(0))

        Dim unchanged = Application.OpenForms(0)
        CType(unchanged, AETAnnualSurvey.frmLearnerInfo2_1).cmdMenu.PerformClick()
        Assert.True(unchanged.IsDisposed)
        Assert.Equal(2, Dialogs.Messages.Count)
    End Sub

    ''' <summary>
    ''' Each entry pairs a page with the button to press and the form type expected. After the click
    ''' the old page must be disposed and exactly one form left open.
    ''' </summary>
    <Fact>
    Public Sub Previous_and_Next_open_the_pages_outside_this_code()
        SeedEnrolment(1, 5, 6)
        Dim enrolment = Pages.frmLearnerInfo2, language = Pages.frmLearnerInfo6
        Dim programmes = Pages.frmLearnerInfo7_new_b4, annexure = Pages.frmAnnexure4
        Dim moves = {Tuple.Create(Of Form, Button, Type)(enrolment, enrolment.cmdPrevious, GetType(AETAnnualSurvey.frmStaff)),
                     Tuple.Create(Of Form, Button, Type)(language, language.cmdPrevious, GetType(AETAnnualSurvey.frmLearnerInfo5_2)),
                     Tuple.Create(Of Form, Button, Type)(programmes, programmes.cmdNext, GetType(AETAnnualSurvey.frmLearnerInfo7)),
                     Tuple.Create(Of Form, Button, Type)(annexure, annexure.cmdPrevious, GetType(AETAnnualSurvey.frmAnnexure3))}
        For Each move In moves
            Dim page As Form = Open(move.Item1)
            move.Item2.PerformClick()
            Application.DoEvents()
            Assert.True(page.IsDisposed)
            Dim shown As Form = Application.OpenForms.Cast(Of Form)().Single()
            Assert.IsType(move.Item3, shown)
            shown.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' Save on the programme page opened by Next must still reach the database. The messages are
    ''' joined so that a failing run shows their text.
    ''' </summary>
    <Fact>
    Public Sub Next_from_home_language_to_learning_programmes_keeps_the_connection_for_Save()
        SeedEnrolment(1, 5, 6)
        Dim page = Open(Pages.frmLearnerInfo6)
        page.cmdNext.PerformClick()
        Application.DoEvents()
        Dim programmes = CType(Application.OpenForms.Cast(Of Form)().Single(), AETAnnualSurvey.frmLearnerInfo7_new_b4)
        TypeInto(programmes.gridProgram, 2, 6, "Literacy")
        TypeInto(programmes.gridProgram, 5, 6, "Reading")
        For col As Integer = 8 To 12
            TypeInto(programmes.gridProgram, col, 6, "4")
        Next
        programmes.cmdSave.PerformClick()
        Assert.Equal("", String.Join("|", Dialogs.Messages))
        Assert.Equal(1L, Scalar("SELECT count(*) FROM tbl_LearningProgramme WHERE ProgramName = 'Literacy' AND Quantity = 4"))
    End Sub

    ''' <summary>
    ''' The PDF folder's files are listed first so that the new print can be told apart. One print
    ''' dialog and no message are expected, with Rows(0) and Rows(1) hidden. The loop retries every
    ''' half second for up to 30 seconds; pdftotext's "-" argument sends the text to standard
    ''' output.
    ''' </summary>
    <Fact>
    Public Sub Print_Page_prints_the_sheet_with_its_whole_heading_rows_to_the_default_printer()
        Dim pdfs As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "PDF")
        Dim before As String() = If(IO.Directory.Exists(pdfs), IO.Directory.GetFiles(pdfs), New String() {})
        Dim page = Open(Pages.frmLearnerInfo7_new_b4)
        page.cmdPrintPage.PerformClick()
        Assert.Equal(1, Dialogs.PrintDialogs)
        Assert.Empty(Dialogs.Messages)
        Assert.False(page.gridProgram.Rows(0).Visible Or page.gridProgram.Rows(1).Visible)
        ' The new PDF is read once cups-pdf has finished it, that is, once its text shows the heading.
        Dim text As String = ""
        For i As Integer = 1 To 60
            Dim printed As String = If(IO.Directory.Exists(pdfs), IO.Directory.GetFiles(pdfs).Except(before).FirstOrDefault(), Nothing)
            If printed IsNot Nothing Then text = Process.Start(New ProcessStartInfo("pdftotext", """" & printed & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True}).StandardOutput.ReadToEnd()
            If text.Contains("EMIS") Then Exit For
            Threading.Thread.Sleep(500)
        Next
        Assert.Contains("EMIS NUMBER: " & Emis, text)
    End Sub

    ''' <summary>Chooses the second PDF queue, PDF2, that .ci/run adds beside the default one.</summary>
    <Fact>
    Public Sub Print_Page_prints_to_the_printer_chosen_in_the_print_dialog()
        ' lpstat -W all -o PDF2 lists the queue's jobs, finished or not, one per line, and blank
        ' lines are not counted.
        Dim jobs = Function() Process.Start(New ProcessStartInfo("lpstat", "-W all -o PDF2") With {.UseShellExecute = False, .RedirectStandardOutput = True}).StandardOutput.ReadToEnd().Split(ChrW(10)).Count(Function(l) l.Trim() <> "")
        Dim before As Integer = jobs()
        SeedEnrolment(1, 3, 2)
        ' The print dialog is answered with PDF2, so one more job on that queue shows that the
        ' chosen printer was used.
        Dialogs.Printer = "PDF2"
        Open(Pages.frmLearnerInfo2_1).cmdPrintPage.PerformClick()
        Assert.Equal(1, Dialogs.PrintDialogs)
        Assert.Empty(Dialogs.Messages)
        Assert.Equal(before + 1, jobs())
    End Sub
End Class
