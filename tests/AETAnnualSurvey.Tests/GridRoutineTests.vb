Option Strict Off
Imports System.Threading
Imports AxFPSpread

''' <summary>The grid and form routines offered to callers.</summary>
Public Class GridRoutineTests
    Inherits ProgramTest

    ''' <summary>
    ''' The grid's Design text takes one command per line; the tests write it on one line with "|"
    ''' between commands.
    ''' </summary>
    Private Shared Function Sheet(ByVal design As String) As AxvaSpread
        Dim grid As New AxvaSpread
        grid.Design = design.Replace("|", vbLf)
        Return grid
    End Function

    ''' <summary>
    ''' GetText fills v by reference, and an unset cell comes back as "", so expected arrays can
    ''' hold plain strings.
    ''' </summary>
    Private Shared Function Cell(ByVal grid As AxvaSpread, ByVal col As Integer, ByVal row As Integer) As String
        Dim v As Object = Nothing
        grid.GetText(col, row, v)
        Return If(v Is Nothing, "", CStr(v))
    End Function

    ''' <summary>
    ''' Writes the texts down one column, one per row, starting at the given row.
    ''' </summary>
    Private Shared Sub Fill(ByVal grid As AxvaSpread, ByVal col As Integer, ByVal row As Integer, ParamArray texts() As String)
        For i As Integer = 0 To texts.Length - 1
            grid.SetText(col, row + i, texts(i))
        Next
    End Sub

    ' A subject entry sheet (rows 4-6) and a preview with blocks of 3 rows from row 4; column 3 holds shaded labels.
    Private Shared Function Source() As AxvaSpread
        Return Sheet("size 3 6|text 1 4 2 6|label 3 4 S4")
    End Function

    Private Shared Function Preview() As AxvaSpread
        Return Sheet("size 3 12|text 1 4 2 12|label 3 7 T7")
    End Function

    ''' <summary>
    ''' The target's first block, rows 4 to 6, already holds Maths, so Science goes into rows 7 to 9
    ''' and the block at rows 10 to 12 stays empty. The source's shaded P at (3,5) lands at (3,8),
    ''' while the target's own label T7 at (3,7) is kept. Rows is indexed from 0, so Rows(6) to
    ''' Rows(8) are grid rows 7 to 9. The filled block is shown again and grid row 10 stays hidden.
    ''' </summary>
    <Fact>
    Public Sub InsertSubject_copies_the_subject_into_the_first_empty_block_only()
        Dim src As AxvaSpread = Source(), tgt As AxvaSpread = Preview()
        Fill(tgt, 1, 4, "Maths") : Fill(tgt, 2, 4, "1", "2", "3")
        Fill(src, 1, 4, "Science") : Fill(src, 2, 4, "5", "", "6")
        src.Row = 5 : src.Col = 3 : src.BackColor = ColorTranslator.FromOle(15390207) : src.Text = "P"
        For r As Integer = 7 To 12
            tgt.Row = r : tgt.RowHidden = True
        Next

        InsertSubject(src, tgt, 6, 3, 12, 3)

        Assert.Equal({"Science", "5", "", "6", "T7", "P"}, {Cell(tgt, 1, 7), Cell(tgt, 2, 7), Cell(tgt, 2, 8), Cell(tgt, 2, 9), Cell(tgt, 3, 7), Cell(tgt, 3, 8)})
        Assert.True(tgt.Rows(6).Visible AndAlso tgt.Rows(8).Visible)
        Assert.False(tgt.Rows(9).Visible)
        Assert.Equal({"Maths", ""}, {Cell(tgt, 1, 4), Cell(tgt, 1, 10)})
    End Sub

    ''' <summary>
    ''' With row 0 nothing is selected, so only the prompt appears and the data stay. With row 7,
    ''' the block's columns 1 and 2 are blanked, the label T7 and the next block's Art survive, and
    ''' grid rows 7 to 9 are hidden.
    ''' </summary>
    <Fact>
    Public Sub DeleteSubject_clears_and_hides_the_block_but_asks_for_a_selection_first()
        Dim tgt As AxvaSpread = Preview()
        Fill(tgt, 1, 7, "Science", "", "x") : Fill(tgt, 2, 7, "5", "6", "7") : Fill(tgt, 1, 10, "Art")

        DeleteSubject(tgt, 3, 0, 2)
        Assert.Equal("Please click on the subject name in the preview window to delete data for that subject", Dialogs.Messages.Single())
        Assert.Equal("Science", Cell(tgt, 1, 7))

        DeleteSubject(tgt, 3, 7, 2)
        Assert.Equal({"", "", "", "", "T7", "Art"}, {Cell(tgt, 1, 7), Cell(tgt, 2, 8), Cell(tgt, 1, 9), Cell(tgt, 2, 9), Cell(tgt, 3, 7), Cell(tgt, 1, 10)})
        Assert.False(tgt.Rows(6).Visible Or tgt.Rows(7).Visible Or tgt.Rows(8).Visible)
        Assert.True(tgt.Rows(9).Visible)
    End Sub

    ''' <summary>
    ''' With 2 as the fourth argument the entry sheet keeps Maths. With 1, the block at row 7 is
    ''' copied to source rows 4 to 6 and the shared selrow records 7, so it is reset to 0 first.
    ''' </summary>
    <Fact>
    Public Sub DisplayToSubject_copies_a_clicked_block_back_to_the_entry_sheet()
        Dim src As AxvaSpread = Source(), tgt As AxvaSpread = Preview()
        Fill(src, 1, 4, "Maths") : Fill(src, 2, 4, "1", "2", "3")
        Fill(tgt, 1, 7, "Science") : Fill(tgt, 2, 7, "5", "", "6")
        selrow = 0

        DisplayToSubject(src, tgt, 7, 2, 6, 2)
        Assert.Equal("Maths", Cell(src, 1, 4))

        DisplayToSubject(src, tgt, 7, 1, 6, 2)
        Assert.Equal({"Science", "5", "", "6"}, {Cell(src, 1, 4), Cell(src, 2, 4), Cell(src, 2, 5), Cell(src, 2, 6)})
        Assert.Equal(7S, selrow)
    End Sub

    ''' <summary>
    ''' Only text exactly "0" is blanked, so "0.0" survives; the zeros at (1,3) and (3,1) lie
    ''' outside the range these arguments give.
    ''' </summary>
    <Fact>
    Public Sub SuppressZero_blanks_only_exact_zeros_inside_the_range()
        Dim grid As AxvaSpread = Sheet("size 3 3|text 1 1 3 3")
        Fill(grid, 1, 1, "0", "0", "0") : Fill(grid, 2, 1, "0.0", "7") : Fill(grid, 3, 1, "0")
        SuppressZero(grid, 2, 2, 1, 1)
        Assert.Equal({"", "", "0", "0.0", "7", "0"}, {Cell(grid, 1, 1), Cell(grid, 1, 2), Cell(grid, 1, 3), Cell(grid, 2, 1), Cell(grid, 2, 2), Cell(grid, 3, 1)})
    End Sub

    ''' <summary>
    ''' Row 3 falls outside the range, so (1,3) keeps c, and the label Total keeps its text.
    ''' </summary>
    <Fact>
    Public Sub CleanGrid_clears_white_cells_and_keeps_shaded_labels()
        Dim grid As AxvaSpread = Sheet("size 3 3|text 1 1 2 3|label 3 1 Total")
        Fill(grid, 1, 1, "a", "b", "c") : Fill(grid, 2, 2, "d")
        CleanGrid(grid, 2, 3, 1, 1)
        Assert.Equal({"", "", "", "c", "Total"}, {Cell(grid, 1, 1), Cell(grid, 1, 2), Cell(grid, 2, 2), Cell(grid, 1, 3), Cell(grid, 3, 1)})
    End Sub

    ''' <summary>
    ''' Column 3 is locked, and only its rows 2 to 4 are cleared. Rows 1 and 5 keep x, and the
    ''' unlocked columns 2 and 4 are untouched at row 3.
    ''' </summary>
    <Fact>
    Public Sub ClearLockedColumns_clears_a_locked_column_between_its_rows()
        Dim grid As AxvaSpread = Sheet("size 4 5|text 1 1 4 5")
        For c As Integer = 1 To 4
            Fill(grid, c, 1, "x", "x", "x", "x", "x")
        Next
        grid.Col = 3 : grid.Lock = True
        ClearLockedColumns(grid, 2, 3, 4, 3)
        Assert.Equal({"x", "", "", "", "x", "x", "x"}, {Cell(grid, 3, 1), Cell(grid, 3, 2), Cell(grid, 3, 3), Cell(grid, 3, 4), Cell(grid, 3, 5), Cell(grid, 2, 3), Cell(grid, 4, 3)})
    End Sub

    ''' <summary>
    ''' Rows 7 to 47 are filled, 41 in all, while rows 6 and 48 stay blank. Between the open-ended
    ''' first and last rows, year and age add to 2016: row 8 gives 2000 and 16, and row 46 gives
    ''' 1962 and 54. So row r holds 2008 − r and r + 8.
    ''' </summary>
    <Fact>
    Public Sub EnumerateYearAge_labels_41_rows_with_birth_year_and_age()
        Dim grid As AxvaSpread = Sheet("size 11 48")
        EnumerateYearAge(grid, 7, 1, 11)
        Assert.Equal({"", ">=2001", "<=15", "2000", "16", "1962", "54", "<=1961", ">=55", ""},
                     {Cell(grid, 1, 6), Cell(grid, 1, 7), Cell(grid, 11, 7), Cell(grid, 1, 8), Cell(grid, 11, 8), Cell(grid, 1, 46), Cell(grid, 11, 46), Cell(grid, 1, 47), Cell(grid, 11, 47), Cell(grid, 1, 48)})
    End Sub

    ''' <summary>
    ''' A yellow built with FromArgb counts as yellow, although Color's own equality tells it apart
    ''' from the named Color.Yellow. No keeps the form and returns False, while Yes disposes it and
    ''' returns True. A non-yellow button returns True and disposes the form without asking, so the
    ''' message count stays at 2.
    ''' </summary>
    <Fact>
    Public Sub CheckSaveButton_asks_only_when_save_is_yellow_and_disposes_on_leaving()
        Dim page As New Form, cmdSave As New Button With {.BackColor = Color.Yellow}
        Dialogs.Answers.Enqueue("No")
        Assert.False(CheckSaveButton(cmdSave, page))
        Assert.False(page.IsDisposed)
        Assert.Equal("You have NOT saved your data. Are you sure you want to exit without saving?", Dialogs.Messages.Single())

        cmdSave.BackColor = Color.FromArgb(255, 255, 0)
        Dialogs.Answers.Enqueue("Yes")
        Assert.True(CheckSaveButton(cmdSave, page))
        Assert.True(page.IsDisposed)

        Dim saved As New Form
        cmdSave.BackColor = SystemColors.Control
        Assert.True(CheckSaveButton(cmdSave, saved))
        Assert.True(saved.IsDisposed)
        Assert.Equal(2, Dialogs.Messages.Count)
    End Sub

    ''' <summary>
    ''' The key is passed by reference and set to 0 when rejected. The range is inclusive, so 48 and
    ''' 57 pass while 47 and 58 do not; 8 and 32 pass although they lie outside it.
    ''' </summary>
    <Fact>
    Public Sub TestkeyRange_cancels_keys_outside_the_range_but_passes_control_keys()
        Dim results As New List(Of Short)
        For Each typed As Short In {8S, 32S, 47S, 48S, 57S, 58S, 97S}
            Dim key As Short = typed
            TestkeyRange(key, 48, 57)
            results.Add(key)
        Next
        Assert.Equal({8S, 32S, 0S, 48S, 57S, 0S, 0S}, results.ToArray())
    End Sub

    ''' <summary>
    ''' ActiveFormCount runs on a background thread while this thread pumps messages for the two
    ''' forms. With both forms open for six seconds, the thread must keep running and nothing may
    ''' close. After one form closes, the thread must end within eight seconds and the menu must
    ''' close with ApplicationExitCall.
    ''' </summary>
    <Fact>
    Public Sub ActiveFormCount_ends_the_application_when_one_of_two_forms_is_left()
        Dim menu As New Form, page As New Form
        Dim closedBy As CloseReason = CloseReason.None
        AddHandler menu.FormClosing, Sub(s, e) closedBy = e.CloseReason
        menu.Show() : page.Show()
        Dim watcher As New Thread(AddressOf ActiveFormCount) With {.IsBackground = True}
        watcher.Start()

        Pump(6)
        Assert.True(watcher.IsAlive)
        Assert.Equal(CloseReason.None, closedBy)

        page.Close()
        Pump(8, watcher)
        ' A further second of pumping lets pending messages run before closedBy is read.
        Pump(1)
        Assert.False(watcher.IsAlive)
        Assert.Equal(CloseReason.ApplicationExitCall, closedBy)
    End Sub

    ''' <summary>
    ''' Runs the message loop in 50 ms steps until the time is up or, when a thread is given, until
    ''' that thread ends, so forms owned by this thread keep responding.
    ''' </summary>
    Private Shared Sub Pump(ByVal seconds As Integer, Optional ByVal untilEnded As Thread = Nothing)
        Dim stopAt As DateTime = DateTime.Now.AddSeconds(seconds)
        While DateTime.Now < stopAt AndAlso (untilEnded Is Nothing OrElse untilEnded.IsAlive)
            Application.DoEvents()
            Thread.Sleep(50)
        End While
    End Sub
End Class
