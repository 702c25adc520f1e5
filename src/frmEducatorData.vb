' Captures one educator's personal and employment details and up to ten training courses on a
' single spread grid, storing them through ADODB in tbl_educator_information and
' tbl_Educator_Training. Callers set EducatorId, EmisNumber and FormMode before showing the form,
' because Load reads them. In Edit mode Load fills the grid from the database; otherwise it seeds
' the ID cells with the given id. Save validates the cells, writes the educator row, and only then
' replaces the training rows. A keystroke in the grid turns Save yellow, and a full save turns it
' back. The shared connection cn is opened on Load and closed on FormClosed.
Imports System.Drawing.Printing

Public Class frmEducatorData
    ''' <summary>
    ''' Recordset used by SaveEducatorInformation; GetEducatorInformation and GetTraining declare
    ''' their own local rs, which hides this field inside those methods.
    ''' </summary>
    Dim rs As ADODB.Recordset
    ''' <summary>
    ''' Set only through EmisNumber and written to Natemis on save, while the caption, the log and
    ''' the training queries use the global gEmisnumber instead.
    ''' </summary>
    Private m_EMISNumber As Double
    ''' <summary>
    ''' Educator ID or passport number set through EducatorId. It is the lookup key for both tables,
    ''' is stored in the idnumber column and is handed to the next form.
    ''' </summary>
    Dim Vedid As String
    Dim gridcol As Short
    Dim gridrow As Short
    Dim GridTxt
    ''' <summary>
    ''' "Edit" means a row for Vedid is expected to exist, so save updates it; any other value makes
    ''' save insert a new row.
    ''' </summary>
    Dim m_mode As String
    Dim newid

    Private Sub frmEducatorData_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        'Center the form
        Me.Left = (Screen.PrimaryScreen.WorkingArea.Width - Me.Width) / 2
        Me.Top = (Screen.PrimaryScreen.WorkingArea.Height - Me.Height) / 2

        Me.Text = "" & gYear.ToString & " CLCs Annual Survey [STAFF DETAILS - Community Learning Centre] - (Emis Number = " & gEmisnumber & ",  CaptureID = " & gcaptureCD & ")"

        'Open connection
        Call OpenCon()

        'Auto populate grid
        gridgeneral.SetText(1, 1, "EMIS NUMBER: " & gEmisnumber & "")
        gridgeneral.SetText(1, 2, "EDUCATOR DETAILS")

        If m_mode = "Edit" Then
            'Get the data and populate grid
            getEducatorData(Vedid)

            'Get training
            GetTraining(Vedid)

            'Lock grid to enable keypress move between cells.
            gridgeneral.Row = 10
            gridgeneral.Lock = True
        Else 'auto populate an ID number
            ' For a new educator the id goes into both the SA ID cell (col 2) and the passport
            ' cell (col 5) of row 10; cmdSave later clears whichever one doesn't match the
            ' citizenship answer.
            gridgeneral.SetText(2, 10, Vedid)
            gridgeneral.SetText(5, 10, Vedid)
        End If

        'Hide EMIS and table name
        gridgeneral.Row = 1
        gridgeneral.RowHidden = True
        gridgeneral.Row = 2
        gridgeneral.RowHidden = True
    End Sub

    ''' <summary>
    ''' Pairs with OpenCon in Load, so every close of this form, including the one inside cmdNext
    ''' and cmdPrevious, closes the shared connection.
    ''' </summary>
    Private Sub frmEducatorData_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        'Close connection
        Call CloseCon()
    End Sub
    ''' <summary>
    ''' Must be set before the form is shown, since Load uses Vedid to query or seed the grid.
    ''' </summary>
    Public WriteOnly Property EducatorId() As String
        Set(ByVal value As String)
            Vedid = value
        End Set
    End Property
    ''' <summary>
    ''' Value stored in the Natemis column of the educator row.
    ''' </summary>
    Public WriteOnly Property EmisNumber() As Double
        Set(ByVal value As Double)
            m_EMISNumber = value
        End Set
    End Property
    ''' <summary>
    ''' Pass "Edit" to load an existing educator; anything else starts a blank entry.
    ''' </summary>
    Public WriteOnly Property FormMode() As String
        Set(ByVal value As String)
            m_mode = value
        End Set
    End Property

    Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        ' CheckSaveButton gets the Save button and this form, so navigation depends on the
        ' save-pending state that the button colour tracks.
        If CheckSaveButton(cmdSave, Me) = True Then
            With frmEducatorSubjectMajor
                ' The id is handed over before Close, and Close runs FormClosed, which closes the
                ' shared connection before the next form is shown.
                .EducatorId = Vedid
                Me.Close()
                .ShowDialog()
            End With
        End If
    End Sub

    Private Sub cmdPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrevious.Click
        If CheckSaveButton(cmdSave, Me) = True Then
            With frmSelectEducator
                ' Closing this form closes the shared connection, so it is reopened before
                ' frmSelectEducator.GetEducators runs.
                Me.Close()

                'open connection
                OpenCon()

                .GetEducators()
            End With
        End If

    End Sub

    Private Sub cmdPrintPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrintPage.Click
        Try
            Dim pd As New PrintDocument
            Dim dlg As DialogResult
            Dim dlgPrint As New PrintDialog()

            dlgPrint.Document = pd

            ' Rows 1 and 2 are shown only for the print job and hidden again afterwards. If
            ' PrintSheet throws, the catch runs and they stay visible.
            If dlgPrint.ShowDialog = Windows.Forms.DialogResult.OK Then
                'Show EMIS and table name
                gridgeneral.Row = 1
                gridgeneral.RowHidden = False
                gridgeneral.Row = 2
                gridgeneral.RowHidden = False

                ' The grid prints with the printer and options chosen in the dialog, forced to
                ' landscape.
                gridgeneral.PrinterSettings = pd.PrinterSettings
                'Set Printing Orientation to Landscape
                gridgeneral.PrintOrientation = FPSpread.PrintOrientationConstants.PrintOrientationLandscape
                gridgeneral.PrintSheet()

                'Hide EMIS and table name
                gridgeneral.Row = 1
                gridgeneral.RowHidden = True
                gridgeneral.Row = 2
                gridgeneral.RowHidden = True

            ElseIf dlg = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If

        Catch myerror As Exception
            ErrorMessage("frmEducatorData", Err.Description, "Print Routine", Err.Number)
        End Try
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Try
            'Validate - ID or passport number
            Dim VID, VcountryofCitizen, VCitizen
            VID = Nothing
            VCitizen = Nothing
            VcountryofCitizen = Nothing
            ' Row 10 holds the passport number in col 5 and the SA ID number in col 2. Both empty
            ' is rejected because an empty passport trims to "" and an empty ID compares equal to
            ' 0 under late binding.
            gridgeneral.GetText(5, 10, VID) 'Passport num
            gridgeneral.GetText(2, 10, VCitizen)
            If (Trim(VID) = "" And VCitizen = 0) Then
                UserMessage("You must enter a valid ID or passport number before you can save.")
                Exit Sub
            End If
            If VID Is Nothing Then
                VID = VCitizen
            End If
            VCitizen = Nothing
            ' Citizenship answer at (9,8): 1 (SA) keeps only the ID cell and requires it to be
            ' non-zero; 2 keeps only the passport cell and also requires the country at (5,9). The
            ' other cell is cleared even if the check then fails.
            gridgeneral.GetText(9, 8, VCitizen)
            VID = Nothing
            If Not VCitizen Is Nothing Then
                If VCitizen <> 0 Then
                    If VCitizen = 1 Then 'SA
                        gridgeneral.SetText(5, 10, "")
                        gridgeneral.GetText(2, 10, VID)
                        If VID Is Nothing Or VID = 0 Then
                            UserMessage("You must enter a valid ID number before you can save.")
                            Exit Sub
                        End If
                    ElseIf VCitizen = 2 Then 'Non sa
                        gridgeneral.SetText(2, 10, "")
                        gridgeneral.GetText(5, 10, VID)
                        gridgeneral.GetText(5, 9, VcountryofCitizen)
                        If VID Is Nothing Or VID = "" Or VcountryofCitizen Is Nothing Or VcountryofCitizen = "" Then
                            UserMessage("You must enter a valid Passport number and Country of Citizenship before you can save.")
                            Exit Sub
                        End If
                    End If
                End If
            End If

            Dim Vsurname, Vinits
            Vsurname = Nothing
            Vinits = Nothing

            ' Surname at (8,4) and initials at (4,4) are both required; an empty cell comes back
            ' as Nothing.
            gridgeneral.GetText(8, 4, Vsurname)
            gridgeneral.GetText(4, 4, Vinits)
            If Vsurname Is Nothing Or Vinits Is Nothing Then
                UserMessage("You must enter the surname and the initials of the educator before you can save.")
                Exit Sub
            End If
            Dim Vgend, Vrac

            Vgend = Nothing
            Vrac = Nothing
            VCitizen = Nothing

            'Validate - Gender, race, citizenship
            gridgeneral.GetText(2, 8, Vgend)
            gridgeneral.GetText(9, 12, Vrac)
            gridgeneral.GetText(9, 8, VCitizen)
            If VCitizen Is Nothing Then
                MsgBox("You must answer the question on citizenship.")
                gridgeneral.SetActiveCell(9, 8)
                Exit Sub
            End If

            If Vgend Is Nothing Then
                MsgBox("You must answer the question on gender.")
                gridgeneral.SetActiveCell(2, 8)
                Exit Sub
            End If

            If Vrac Is Nothing Then
                MsgBox("You must answer the question on population group.")
                gridgeneral.SetActiveCell(9, 12)
                Exit Sub
            End If

            If Not Vgend Is Nothing Then
                ' Gender must be the text "1" or "2"; any other entry is cleared so the user
                ' retypes it.
                If Vgend <> "1" And Vgend <> "2" Then
                    MsgBox("You have not entered the correct gender symbol.")
                    gridgeneral.SetText(2, 8, "")
                    Exit Sub
                End If
            End If

            If Not Vrac Is Nothing Then
                ' Race must be "1" to "5", so "6" or "A" is rejected and cleared.
                If Vrac <> "1" And Vrac <> "2" And Vrac <> "3" And Vrac <> "4" And Vrac <> "5" Then
                    MsgBox("You have not entered the correct race symbol.")
                    gridgeneral.SetText(9, 12, "")
                    Exit Sub
                End If
            End If

            '***** Validate required fields colour*****
            If EducatorRequiredFields() = False Then
                MsgBox("Please complete the highlighted fields to continue. ")
                Exit Sub
            End If

            'Save Educator Data; training follows only once the educator row is saved
            If Not SaveEducatorInformation(Vedid) Then Exit Sub
            Savetraining(Vedid)

            ' Keeps later saves on the update path now that the row exists.
            m_mode = "Edit"

        Catch myerror As Exception
            ErrorMessage("frmEducatorData", Err.Description, "Save Data Routine", Err.Number)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Marks unsaved changes by turning Save yellow, like gridgeneral_KeyPressEvent.
    ''' </summary>
    Private Sub grided1_KeyPress(ByRef KeyAscii As Short)
        cmdSave.BackColor = System.Drawing.Color.Yellow
    End Sub

    ''' <summary>
    ''' Public print routine. Unlike cmdPrintPage, it swaps in print headings for rows 1 and 2 and
    ''' restores Load's text afterwards, and it leaves the orientation as it is.
    ''' </summary>
    Public Sub Printgrid()

        'Print grid
        Try
            Dim pd As New PrintDocument
            Dim dlg As DialogResult
            Dim dlgPrint As New PrintDialog()

            dlgPrint.Document = pd

            If dlgPrint.ShowDialog = Windows.Forms.DialogResult.OK Then

                'Save EMIS and Table name to print on grid, and show their rows while printing.
                gridgeneral.SetText(1, 1, " EMIS NUMBER: " & gEmisnumber & " : EDUCATOR DETAILS")
                gridgeneral.SetText(1, 2, " Educator Details")
                gridgeneral.Row = 1
                gridgeneral.RowHidden = False
                gridgeneral.Row = 2
                gridgeneral.RowHidden = False

                gridgeneral.PrinterSettings = pd.PrinterSettings
                gridgeneral.PrintSheet()

                'Put back the EMIS and Table name that Load set, and hide them again
                gridgeneral.SetText(1, 1, "EMIS NUMBER: " & gEmisnumber & "")
                gridgeneral.SetText(1, 2, "EDUCATOR DETAILS")
                gridgeneral.Row = 1
                gridgeneral.RowHidden = True
                gridgeneral.Row = 2
                gridgeneral.RowHidden = True

            ElseIf dlg = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If

        Catch myerror As Exception
            ErrorMessage("frmEducatorData", Err.Description, "Print Routine", Err.Number)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only after the row is updated and the log is written. On an exception the catch
    ''' reports the error and the function returns the default False, so cmdSave skips the training
    ''' save.
    ''' </summary>
    Private Function SaveEducatorInformation(ByRef Vedid As String) As Boolean
        rs = New ADODB.Recordset

        Try
            If m_mode = "Edit" Then
                ' In Edit mode the existing row is opened by IDnumber and overwritten in place.
                ' Apostrophes in the id are doubled so that, for example, O'Neil stays inside the
                ' quoted literal.
                rs.Open("Select * from tbl_educator_information where IDnumber = '" & Replace(Vedid, "'", "''") & "'", cn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
            Else
                ' A static optimistic cursor over the table allows AddNew followed by Update to
                ' insert the new row.
                rs.Open("Select * from tbl_educator_information", cn, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
                rs.AddNew()
            End If

            rs.Fields("Natemis").Value = m_EMISNumber
            rs.Fields("datayear").Value = gYear
            rs.Fields("idnumber").Value = Vedid
            rs.Fields("ProvinceCD").Value = gProvCD

            Dim cellValue

            ' Each cell variable is reset to Nothing before GetText, so the value written comes
            ' only from the cell just read.
            cellValue = Nothing
            gridgeneral.GetText(9, 3, cellValue)
            ' Numeric codes go through Val, so "12" stores 12 and an empty string stores 0.
            rs.Fields("category").Value = Val(cellValue)

            cellValue = Nothing
            gridgeneral.GetText(2, 4, cellValue)
            rs.Fields("title").Value = safesql(cellValue)

            cellValue = Nothing
            gridgeneral.GetText(8, 4, cellValue)
            rs.Fields("surname").Value = safesql(cellValue)

            cellValue = Nothing
            gridgeneral.GetText(4, 4, cellValue)
            rs.Fields("initials").Value = safesql(cellValue)

            cellValue = Nothing
            gridgeneral.GetText(9, 8, cellValue)
            rs.Fields("citizenship").Value = Val(cellValue)

            cellValue = Nothing
            gridgeneral.GetText(5, 9, cellValue)
            If cellValue Is Nothing Then cellValue = ""
            rs.Fields("citizenshipcountry").Value = safesql(cellValue.ToString)

            cellValue = Nothing
            gridgeneral.GetText(2, 5, cellValue)
            rs.Fields("persalno").Value = Val(cellValue)

            cellValue = Nothing
            gridgeneral.GetText(8, 5, cellValue)
            rs.Fields("employeenumber").Value = Val(cellValue)

            cellValue = Nothing
            gridgeneral.GetText(2, 12, cellValue)
            ' Date of birth is stored exactly as the cell returns it, with no conversion.
            rs.Fields("dateofbirth").Value = (cellValue)

            cellValue = Nothing
            gridgeneral.GetText(2, 7, cellValue)
            If cellValue Is Nothing Then cellValue = ""
            rs.Fields("sace").Value = safesql(cellValue)

            cellValue = Nothing
            gridgeneral.GetText(9, 12, cellValue)
            If cellValue Is Nothing Then cellValue = ""
            ' The race code is stored as the cell's text, unlike the other codes, which go through
            ' Val.
            rs.Fields("raceCD").Value = (cellValue)
            cellValue = Nothing
            gridgeneral.GetText(2, 13, cellValue)

            If cellValue Is Nothing Then cellValue = ""
            rs.Fields("cellphone").Value = safesql(cellValue)
            cellValue = Nothing
            gridgeneral.GetText(8, 13, cellValue)
            If cellValue Is Nothing Then cellValue = ""
            rs.Fields("telephone_home").Value = safesql(cellValue)

            cellValue = Nothing
            gridgeneral.GetText(9, 14, cellValue)
            If cellValue Is Nothing Then cellValue = ""
            rs.Fields("homelanguageCD").Value = Val(cellValue)
            cellValue = Nothing
            gridgeneral.GetText(2, 8, cellValue)
            If cellValue Is Nothing Then cellValue = ""
            rs.Fields("genderCD").Value = Val(cellValue)

            cellValue = Nothing
            gridgeneral.GetText(9, 15, cellValue)
            If cellValue Is Nothing Then cellValue = ""
            rs.Fields("disabilityCD").Value = Val(cellValue)
            cellValue = Nothing
            gridgeneral.GetText(2, 16, cellValue)
            If cellValue Is Nothing Then cellValue = ""
            rs.Fields("DisabilityOther").Value = safesql(cellValue)

            cellValue = Nothing
            gridgeneral.GetText(9, 18, cellValue)
            If cellValue Is Nothing Then cellValue = ""
            rs.Fields("actualcategoryCD").Value = Val(cellValue)

            cellValue = Nothing
            gridgeneral.GetText(9, 19, cellValue)
            If cellValue Is Nothing Then cellValue = ""
            rs.Fields("NatureofappointmentCD").Value = Val(cellValue)

            cellValue = Nothing
            gridgeneral.GetText(9, 20, cellValue)
            If cellValue Is Nothing Then cellValue = ""
            rs.Fields("AppointmentDurationCD").Value = Val(cellValue)

            cellValue = Nothing
            gridgeneral.GetText(9, 21, cellValue)
            If cellValue Is Nothing Then cellValue = ""
            rs.Fields("RemunerationCD").Value = Val(cellValue)

            cellValue = Nothing
            gridgeneral.GetText(9, 22, cellValue)
            If cellValue Is Nothing Then cellValue = ""
            rs.Fields("ictusage").Value = Val(cellValue)

            ' Each save marks the educator active.
            rs.Fields("activestatus").Value = True

            ' After Update the row exists, so m_mode is switched to "Edit" to make a repeat save
            ' update rather than insert a second row.
            rs.Update()
            rs.Close()

            'Populate edit mode
            m_mode = "Edit"

            'Save Log
            SaveLogData(g_user, g_usercode, "Educator Data :" & Vedid, gEmisnumber, Now)
            SaveEducatorInformation = True

        Catch myerror As Exception
            ErrorMessage("frmEducatorData", Err.Description, "Save Data Routine", Err.Number)
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Leaves Save's colour unchanged when no stored row is found.
    ''' </summary>
    Private Sub getEducatorData(ByRef Vedid As String)
        'check if educator info has been saved
        If GetEducatorInformation() = False Then
            Exit Sub
        Else
            'reset save
            cmdSave.BackColor = GetDefaultBackColor()
        End If
    End Sub

    Private Function GetEducatorInformation() As Boolean
        Dim rs As New ADODB.Recordset

        ' Opens with the default cursor and only reads. The grid cells filled here mirror the ones
        ' SaveEducatorInformation reads.
        rs.Open("Select * from tbl_educator_information where IDNumber ='" & Replace(Vedid, "'", "''") & "'", cn)
        If Not rs.EOF Then
            GetEducatorInformation = True

            gridgeneral.SetText(2, 4, rs.Fields("title").Value)
            gridgeneral.SetText(8, 4, rs.Fields("surname").Value)
            gridgeneral.SetText(4, 4, rs.Fields("initials").Value)
            gridgeneral.SetText(2, 5, rs.Fields("persalno").Value)

            gridgeneral.SetText(8, 5, rs.Fields("employeenumber").Value)

            gridgeneral.SetText(9, 3, rs.Fields("category").Value)

            gridgeneral.SetText(2, 7, rs.Fields("sace").Value)
            gridgeneral.SetText(2, 8, rs.Fields("genderCD").Value)

            gridgeneral.SetText(9, 8, rs.Fields("citizenship").Value)
            ' The stored id returns to the cell its citizenship implies: "1" puts it in the SA ID
            ' cell; anything else puts it in the passport cell along with the country.
            If rs.Fields("citizenship").Value = "1" Then
                gridgeneral.SetText(2, 10, rs.Fields("idnumber").Value)
            Else
                gridgeneral.SetText(5, 10, rs.Fields("idnumber").Value)
                gridgeneral.SetText(5, 9, rs.Fields("citizenshipcountry").Value)
            End If

            gridgeneral.SetText(9, 22, rs.Fields("ictusage").Value)

            gridgeneral.SetText(2, 12, rs.Fields("dateofbirth").Value)

            gridgeneral.SetText(9, 12, rs.Fields("raceCD").Value)

            gridgeneral.SetText(2, 13, rs.Fields("cellphone").Value)
            gridgeneral.SetText(8, 13, rs.Fields("telephone_home").Value)

            gridgeneral.SetText(9, 14, rs.Fields("homelanguageCD").Value)
            gridgeneral.SetText(9, 15, rs.Fields("disabilityCD").Value)
            ' Disability code 6 is the only one whose free-text description is reloaded, matching
            ' the rule in EducatorRequiredFields.
            If rs.Fields("disabilityCD").Value = 6 Then
                gridgeneral.SetText(2, 16, rs.Fields("disabilityother").Value)
            End If

            gridgeneral.SetText(9, 18, rs.Fields("actualcategoryCD").Value)
            gridgeneral.SetText(9, 19, rs.Fields("NatureofappointmentCD").Value)
            gridgeneral.SetText(9, 20, rs.Fields("AppointmentdurationCD").Value)

            gridgeneral.SetText(9, 21, rs.Fields("remunerationCD").Value)

            gridgeneral.SetText(9, 38, rs.Fields("qualificationCategory").Value)
        Else
            ' When no row is found, both ID cells are seeded with the id, just as Load does for a
            ' new educator.
            GetEducatorInformation = False
            gridgeneral.SetText(2, 10, Vedid)
            gridgeneral.SetText(5, 10, Vedid)
        End If
        rs.Close()

    End Function

    ''' <summary>
    ''' Returns True only if every checked cell has a value. Every check runs, so each empty cell
    ''' turns yellow and each filled one turns back to white.
    ''' </summary>
    Private Function EducatorRequiredFields()

        'validate blank fields
        EducatorRequiredFields = True

        With gridgeneral

            '1. EDUCATOR DETAILS
            Dim strTitle
            strTitle = Nothing
            .GetText(2, 4, strTitle)
            .Col = 2
            .Row = 4
            If strTitle Is Nothing Then
                .BackColor = Color.Yellow
                EducatorRequiredFields = False
            Else
                .BackColor = Color.White
            End If

            Dim strRemuneration
            strRemuneration = Nothing
            gridgeneral.GetText(7, 21, strRemuneration)
            .Col = 7
            .Row = 21
            If strRemuneration Is Nothing Then
                .BackColor = Color.Yellow
                EducatorRequiredFields = False
            Else
                .BackColor = Color.White
            End If

            Dim strdob
            strdob = Nothing
            gridgeneral.GetText(2, 12, strdob)
            .Col = 2
            .Row = 12
            If strdob Is Nothing Then
                .BackColor = Color.Yellow
                EducatorRequiredFields = False
            Else
                .BackColor = Color.White
            End If

            Dim strAge
            strAge = Nothing
            gridgeneral.GetText(7, 12, strAge)
            .Col = 7
            .Row = 12
            If strAge Is Nothing Then
                .BackColor = Color.Yellow
                EducatorRequiredFields = False
            Else
                .BackColor = Color.White
            End If

            Dim strDisabilityCD
            strDisabilityCD = Nothing
            gridgeneral.GetText(7, 15, strDisabilityCD)
            .Col = 7
            .Row = 15
            If strDisabilityCD Is Nothing Then
                .BackColor = Color.Yellow
                EducatorRequiredFields = False
            Else
                .BackColor = Color.White
            End If

            Dim strDisabilityOther
            strDisabilityOther = Nothing
            gridgeneral.GetText(2, 16, strDisabilityOther)
            .Col = 2
            .Row = 16
            ' The description at (2,16) is required only when the disability code is 6. Code "6"
            ' with a blank description turns it yellow; code "3" with a blank description leaves
            ' it white.
            If Val(strDisabilityCD) = 6 And strDisabilityOther Is Nothing Then
                .BackColor = Color.Yellow
                EducatorRequiredFields = False
            Else
                .BackColor = Color.White
            End If

            '3. Information on Educator
            Dim strAppointmentCategory
            strAppointmentCategory = Nothing
            gridgeneral.GetText(7, 18, strAppointmentCategory)
            .Col = 7
            .Row = 18
            If strAppointmentCategory Is Nothing Then
                .BackColor = Color.Yellow
                EducatorRequiredFields = False
            Else
                .BackColor = Color.White
            End If

            Dim strNature
            strNature = Nothing
            gridgeneral.GetText(7, 19, strNature)
            .Col = 7
            .Row = 19
            If strNature Is Nothing Then
                .BackColor = Color.Yellow
                EducatorRequiredFields = False
            Else
                .BackColor = Color.White
            End If

            Dim strDuration
            strDuration = Nothing
            gridgeneral.GetText(7, 20, strDuration)
            .Col = 7
            .Row = 20
            If strDuration Is Nothing Then
                .BackColor = Color.Yellow
                EducatorRequiredFields = False
            Else
                .BackColor = Color.White
            End If

            Dim strRemuneration1
            strRemuneration1 = Nothing
            gridgeneral.GetText(7, 21, strRemuneration1)
            .Col = 7
            .Row = 21
            If strRemuneration1 Is Nothing Then
                .BackColor = Color.Yellow
                EducatorRequiredFields = False
            Else
                .BackColor = Color.White
            End If

            Dim strIctUsage
            strIctUsage = Nothing
            gridgeneral.GetText(7, 22, strIctUsage)
            .Col = 7
            .Row = 22
            If strIctUsage Is Nothing Then
                .BackColor = Color.Yellow
                EducatorRequiredFields = False
            Else
                .BackColor = Color.White
            End If
        End With

    End Function

    ''' <summary>
    ''' Replaces rather than merges: every training row for this educator, EMIS number, capture and
    ''' year is deleted, then grid rows 28 to 37 are inserted again, so at most ten courses are
    ''' kept.
    ''' </summary>
    Private Sub Savetraining(ByRef Vedid As String)
        Try
            'Delete previously selected data
            Dim strDelete As String
            strDelete = "Delete from tbl_Educator_Training Where NatEMIS = " & gEmisnumber & " and CaptureCD = " & gcaptureCD & " and IDnumber = '" & Replace(Vedid, "'", "''") & "' and DataYear =" & gYear & ""

            cn.Execute(strDelete)

            Dim intcnt As Short
            'Training courses are on rows 28 to 37
            For intcnt = 28 To 37 'start from row 28

                'Save course details per row
                Dim strCourseName As Object
                ' Own, department and hours default to 0, and provider defaults to "", so the
                ' INSERT never carries a blank value.
                Dim intOwn
                Dim intHours, intDepartment
                Dim strProvider
                strCourseName = Nothing
                intHours = Nothing
                strProvider = Nothing
                intOwn = Nothing
                intDepartment = Nothing
                gridgeneral.GetText(2, intcnt, strCourseName)
                gridgeneral.GetText(5, intcnt, intOwn)
                gridgeneral.GetText(6, intcnt, intDepartment)
                gridgeneral.GetText(7, intcnt, intHours)
                gridgeneral.GetText(8, intcnt, strProvider)

                If intHours Is Nothing Then
                    intHours = 0
                ElseIf intHours = (TypeOf intHours Is Double) Then
                    intHours = 0
                End If

                If Not intOwn Is Nothing Then
                    If TypeOf intOwn Is String Then
                        If intOwn = "" Then intOwn = 0
                    End If
                Else
                    intOwn = 0
                End If

                If Not intDepartment Is Nothing Then
                    If TypeOf intDepartment Is String Then
                        If intDepartment = "" Then intDepartment = 0
                    End If
                Else
                    intDepartment = 0
                End If

                If Not strProvider Is Nothing Then
                    If TypeOf strProvider Is String Then
                        If strProvider = "" Then strProvider = ""
                    End If
                Else
                    strProvider = ""
                End If

                ' Rows with no course name are skipped. An empty cell gives Nothing, which
                ' compares equal to "" under late binding.
                If strCourseName <> "" Then

                    Dim strSql As String
                    ' Numbers are joined into the SQL unquoted, and text is quoted with
                    ' apostrophes doubled, as in the other queries.
                    strSql = ("Insert into tbl_Educator_Training(NatEmis, IDnumber,CaptureCD, Datayear,CourseName,CourseHours,CourseProvider,Own,Department)" & "VALUES " & "(" & gEmisnumber & "," & "'" & Replace(Vedid, "'", "''") & "'," & gcaptureCD & "," & gYear & ",'" & Replace(CStr(strCourseName), "'", "''") & "'," & intHours & ",'" & Replace(CStr(strProvider), "'", "''") & "'," & intOwn & "," & intDepartment & ")")

                    cn.Execute(strSql)

                End If

            Next intcnt

            'Save log data
            SaveLogData(g_user, g_usercode, "tbl_Educator_Training", gEmisnumber, Now)

            ' Save's colour is reset only here, after every insert succeeded, so a failure
            ' part-way leaves the save marked pending.
            cmdSave.BackColor = System.Drawing.SystemColors.Control

        Catch myerror As Exception
            ErrorMessage("frmEducatorData", Err.Description, "Save Training Data Routine", Err.Number)
            Exit Sub
        End Try
    End Sub

    Private Sub GetTraining(ByRef Vedid As String)
        Dim rs As New ADODB.Recordset
        Try

            'ensure that only records of the selected educator are displayed
            rs.Open("Select * from tbl_educator_training where IDNumber ='" & Replace(Vedid, "'", "''") & "' and datayear = " & gYear & "", cn)
            'row 28 is the first training row in the grid
            Dim introw As Short
            ' Records are written one per row from row 28 in recordset order, so the third record
            ' lands on row 30.
            introw = 28
            Do While Not rs.EOF
                gridgeneral.SetText(2, introw, rs.Fields("coursename").Value)
                gridgeneral.SetText(5, introw, rs.Fields("Own").Value)
                gridgeneral.SetText(6, introw, rs.Fields("Department").Value)
                gridgeneral.SetText(7, introw, rs.Fields("CourseHours").Value)
                gridgeneral.SetText(8, introw, rs.Fields("courseprovider").Value)
                rs.MoveNext()
                introw = introw + 1
            Loop
            rs.Close()

        Catch myerror As Exception
            ErrorMessage("frmEducatorData", Err.Description, "Get Training Data Routine", Err.Number)
            Exit Sub
        End Try
    End Sub


    ''' <summary>
    ''' Any keystroke in the grid marks the form as having unsaved changes; Savetraining and a
    ''' successful reload in getEducatorData clear the mark.
    ''' </summary>
    Private Sub gridgeneral_KeyPressEvent(ByVal sender As System.Object, ByVal e As AxFPSpread._DSpreadEvents_KeyPressEvent) Handles gridgeneral.KeyPressEvent
        cmdSave.BackColor = System.Drawing.Color.Yellow
    End Sub


End Class
