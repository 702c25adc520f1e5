Option Strict Off
Imports System.Reflection
Imports AxFPSpread

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test gets a fresh database built from the schema, the centre 500100200 (province 3, capture 1,
''' year 2016), and an answerer for the message boxes and print dialogs the program shows.
''' </summary>
Public MustInherit Class ProgramTest
    Implements IDisposable
    Protected Const Emis As Double = 500100200
    Protected ReadOnly Dialogs As New DialogAnswerer

    Protected Sub New()
        CloseCon()
        gDatabaseFileName = IO.Path.Combine(IO.Path.GetTempPath(), "aet" & Guid.NewGuid().ToString("N") & ".mdb")
        OpenCon()
        For Each statement As String In IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "schema.sql")).Split(";"c)
            If statement.Trim() <> "" Then cn.Execute(statement)
        Next
        gEmisnumber = Emis : gYear = 2016 : gcaptureCD = 1 : gProvCD = 3 : g_user = "tester" : g_usercode = 0
        Array.Clear(vtotal, 0, vtotal.Length)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        closeApplicationFlag = False
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Dispose()
        Next
        Dialogs.Dispose()
        CloseCon()
        IO.File.Delete(gDatabaseFileName)
    End Sub

    Protected Shared Function Scalar(ByVal sql As String) As Object
        OpenCon()
        Dim rs As New ADODB.Recordset
        rs.Open(sql, cn)
        Return rs.Fields("Expr1000").Value
    End Function

    ''' <summary>The 2.3 headcounts of one level for this centre, capture and year.</summary>
    Protected Shared Sub SeedEnrolment(ByVal level As Integer, ByVal males As Integer, ByVal females As Integer)
        OpenCon()
        cn.Execute("INSERT INTO tbl_Learner_Enrolled VALUES (" & Emis & ",1,3," & level & ",1," & males & ",2016)")
        cn.Execute("INSERT INTO tbl_Learner_Enrolled VALUES (" & Emis & ",1,3," & level & ",2," & females & ",2016)")
    End Sub

    ''' <summary>The program's default form instances, which its pages open and return to.</summary>
    Friend Shared ReadOnly Property Pages As AETAnnualSurvey.My.MyProject.MyForms
        Get
            Return AETAnnualSurvey.My.MyProject.Forms
        End Get
    End Property

    ''' <summary>Shows a page as the menu does (its default instance) and lets it load.</summary>
    Protected Shared Function Open(Of T As Form)(ByVal page As T) As T
        page.Show()
        Application.DoEvents()
        Return page
    End Function

    ''' <summary>A grid cell's value as GetText gives it: Nothing when empty.</summary>
    Protected Shared Function At(ByVal grid As AxvaSpread, ByVal col As Integer, ByVal row As Integer) As Object
        Dim v As Object = Nothing
        grid.GetText(col, row, v)
        Return v
    End Function

    ''' <summary>
    ''' Types into a grid cell as the user does: each key goes to the cell editor as a typed character,
    ''' then the edit ends as Enter ends it.
    ''' </summary>
    Protected Shared Sub TypeInto(ByVal grid As AxvaSpread, ByVal col As Integer, ByVal row As Integer, ByVal keys As String)
        grid.SetActiveCell(col, row)
        If Not grid.BeginEdit(True) Then Return
        Dim editor As Control = grid.EditingControl
        Dim wndProc As MethodInfo = GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance)
        For Each ch As Char In keys
            Dim m As Message = Message.Create(editor.Handle, &H102, New IntPtr(AscW(ch)), IntPtr.Zero)
            wndProc.Invoke(editor, New Object() {m})
        Next
        grid.EndEdit()
        Application.DoEvents()
    End Sub
End Class

''' <summary>
''' Answers the modal message boxes (recording their texts) with the queued button texts, "OK" or the
''' first button when none is queued, and accepts every print dialog, on the printer named in Printer when set.
''' </summary>
Public Class DialogAnswerer
    Implements IDisposable
    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Answers As New Queue(Of String)
    Public PrintDialogs As Integer
    Public Printer As String
    Private WithEvents Ticker As New Timer With {.Interval = 50, .Enabled = True}

    Private Sub Ticker_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Ticker.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not f.Visible Then Continue For
            If f.GetType().Name = "MessageBoxForm" Then
                Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                Dim answer As String = If(Answers.Count > 0, Answers.Dequeue(), "OK")
                Dim buttons As List(Of Button) = f.Controls.OfType(Of Button)().ToList()
                Dim chosen As Button = If(buttons.FirstOrDefault(Function(b) b.Text.Replace("&", "") = answer), buttons(0))
                chosen.PerformClick()
            ElseIf f.Modal AndAlso f.AcceptButton IsNot Nothing Then
                PrintDialogs += 1
                If Printer IsNot Nothing Then Descendants(f).OfType(Of ComboBox)().Single().SelectedItem = Printer
                CType(f.AcceptButton, Button).PerformClick()
            End If
        Next
    End Sub

    Private Shared Function Descendants(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(Descendants(c)))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Ticker.Dispose()
    End Sub
End Class
