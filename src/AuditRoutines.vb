''' <summary>
''' Computes enrolled-learner head counts for one school, capture and year, and publishes them in
''' public module fields. SetTotals_2p3 opens the shared connection and then runs a fixed series of
''' SUM(Quantity) queries, each filtered by gender and by gEmisnumber, gcaptureCD and gYear. Six
''' queries fill the grand totals: males and females from tbl_Learner_Enrolled, and local and
''' foreign learners of each gender from tbl_Learner_Enrolled_Citizenship. Sixteen queries fill the
''' per-level fields, one male and one female count for each LevelCD from 1 to 8. Those three
''' globals must be set before the call, and callers read the fields afterwards.
''' </summary>
Module AuditRoutines
    ''' <summary>
    ''' Shared by every query in SetTotals_2p3. Each block assigns a new Recordset before opening
    ''' it, so each result is read only from its own query.
    ''' </summary>
    Dim rs As ADODB.Recordset
    ''' <summary>
    ''' The six grand totals are Short, so each one holds at most 32767. A larger sum fails
    ''' Short.TryParse, and the total is then stored as 0.
    ''' </summary>
    Public Grand_total_males As Short = 0
    Public Grand_total_females As Short = 0
    Public Grand_total_foreign_males As Short = 0
    Public Grand_total_foreign_females As Short = 0
    Public Grand_total_local_males As Short = 0
    Public Grand_total_local_females As Short = 0
    ''' <summary>
    ''' Each per-level field holds one gender's sum for one LevelCD. GenderCD 1 goes to the M fields
    ''' and GenderCD 2 to the F fields. LevelCD 1 to 4 fill L1 to L4.
    ''' </summary>
    Public L1M As Integer = 0
    Public L1F As Integer = 0
    Public L2M As Integer = 0
    Public L2F As Integer = 0
    Public L3M As Integer = 0
    Public L3F As Integer = 0
    Public L4M As Integer = 0
    Public L4F As Integer = 0
    ''' <summary>
    ''' LevelCD 5, 6 and 7 fill G10, G11 and G12 in that order, so the grade number is not the
    ''' LevelCD value.
    ''' </summary>
    Public G10M As Integer = 0
    Public G10F As Integer = 0
    Public G11M As Integer = 0
    Public G11F As Integer = 0
    Public G12M As Integer = 0
    Public G12F As Integer = 0
    ''' <summary>
    ''' LevelCD 8 fills SDM and SDF.
    ''' </summary>
    Public SDM As Integer = 0
    Public SDF As Integer = 0

    ''' <summary>
    ''' No field is reset to zero on entry. If a query's recordset were at EOF, that field would
    ''' keep its value from an earlier call. Otherwise every field is overwritten, with 0 when the
    ''' parse fails. Each of the 22 queries repeats the same NatEmis, CaptureCD and DataYear filter,
    ''' so changing the filter means editing every block.
    ''' </summary>
    Sub SetTotals_2p3()
        ' Every rs.Open below passes ModDatabaseConnection.cn, so the connection has to be opened
        ' before the first query runs.
        ModDatabaseConnection.OpenCon()

        'This module counts the number of learners that are enrolled.

        'Grand totals
        '******************************************************************************
        '******************************************************************************
        rs = New ADODB.Recordset
        ' Like the per-level totals further down, the grand totals count only the capture and
        ' year held in gcaptureCD and gYear.
        rs.Open("SELECT SUM(Quantity) AS [SUM_MALES] FROM tbl_Learner_Enrolled " & _
                "WHERE GenderCD = 1 " & _
                "AND NatEmis = " & gEmisnumber.ToString & " " & _
                "AND CaptureCD = " & gcaptureCD & " " & _
                "AND DataYear = " & gYear.ToString, ModDatabaseConnection.cn)
        ' A SUM without GROUP BY returns a single row even when no learner rows match, so this
        ' check normally passes. The empty case instead shows up as a NULL value in that row.
        If rs.EOF = False Then
            ' When nothing matches, the NULL comes through as DBNull, whose ToString gives an
            ' empty string. TryParse then fails and sets the total to 0. A sum of, say, 40000 also
            ' fails the Short parse and stores 0.
            short.TryParse(rs("SUM_MALES").Value.ToString, Grand_total_males)
        End If

        ' This block is the same as the male query above, with GenderCD 2, and it fills the female
        ' grand total.
        rs = New ADODB.Recordset
        rs.Open("SELECT SUM(Quantity) AS [SUM_FEMALES] FROM tbl_Learner_Enrolled " & _
                "WHERE GenderCD = 2 " & _
                "AND NatEmis = " & gEmisnumber.ToString & " " & _
                "AND CaptureCD = " & gcaptureCD & " " & _
                "AND DataYear = " & gYear.ToString, ModDatabaseConnection.cn)
        If rs.EOF = False Then
            short.TryParse(rs("SUM_FEMALES").Value.ToString, Grand_total_females)
        End If

        ' The local and foreign totals come from tbl_Learner_Enrolled_Citizenship, not
        ' tbl_Learner_Enrolled. CitezenshipCD 1 selects the local rows.
        rs = New ADODB.Recordset
        rs.Open("SELECT SUM(Quantity) AS [SUM_LOCAL_MALES] FROM tbl_Learner_Enrolled_Citizenship " & _
                "WHERE GenderCD = 1 " & _
                "AND CitezenshipCD = 1 " & _
                "AND NatEmis = " & gEmisnumber.ToString & " " & _
                "AND CaptureCD = " & gcaptureCD & " " & _
                "AND DataYear = " & gYear.ToString, ModDatabaseConnection.cn)
        If rs.EOF = False Then
            short.TryParse(rs("SUM_LOCAL_MALES").Value.ToString, Grand_total_local_males)
        End If

        rs = New ADODB.Recordset
        rs.Open("SELECT SUM(Quantity) AS [SUM_LOCAL_FEMALES] FROM tbl_Learner_Enrolled_Citizenship " & _
                "WHERE GenderCD = 2 " & _
                "AND CitezenshipCD = 1 " & _
                "AND NatEmis = " & gEmisnumber.ToString & " " & _
                "AND CaptureCD = " & gcaptureCD & " " & _
                "AND DataYear = " & gYear.ToString, ModDatabaseConnection.cn)
        If rs.EOF = False Then
            short.TryParse(rs("SUM_LOCAL_FEMALES").Value.ToString, Grand_total_local_females)
        End If

        rs = New ADODB.Recordset
        ' CitezenshipCD 2 selects the foreign rows. The male and female foreign queries differ
        ' only in GenderCD.
        rs.Open("SELECT SUM(Quantity) AS [SUM_FOREIGN_MALES] FROM tbl_Learner_Enrolled_Citizenship " & _
                "WHERE GenderCD = 1 " & _
                "AND CitezenshipCD = 2 " & _
                "AND NatEmis = " & gEmisnumber.ToString & " " & _
                "AND CaptureCD = " & gcaptureCD & " " & _
                "AND DataYear = " & gYear.ToString, ModDatabaseConnection.cn)
        If rs.EOF = False Then
            short.TryParse(rs("SUM_FOREIGN_MALES").Value.ToString, Grand_total_foreign_males)
        End If

        rs = New ADODB.Recordset
        rs.Open("SELECT SUM(Quantity) AS [SUM_FOREIGN_FEMALES] FROM tbl_Learner_Enrolled_Citizenship " & _
                "WHERE GenderCD = 2 " & _
                "AND CitezenshipCD = 2 " & _
                "AND NatEmis = " & gEmisnumber.ToString & " " & _
                "AND CaptureCD = " & gcaptureCD & " " & _
                "AND DataYear = " & gYear.ToString, ModDatabaseConnection.cn)
        If rs.EOF = False Then
            short.TryParse(rs("SUM_FOREIGN_FEMALES").Value.ToString, Grand_total_foreign_females)
        End If

        'Level 1
        '******************************************************************************
        '******************************************************************************
        rs = New ADODB.Recordset
        ' The per-level queries add a LevelCD condition to the same filter used for the grand
        ' totals. gEmisnumber is concatenated directly here, without ToString, and the & operator
        ' converts it to text.
        rs.Open("SELECT SUM(Quantity) AS [SUM] FROM tbl_Learner_Enrolled " & _
                "WHERE LevelCD = 1 " & _
                "AND GenderCD = 1 " & _
                "AND NatEMIS = " & gEmisnumber & " " & _
                "AND CaptureCD = " & gcaptureCD & " " & _
                "AND DataYear = " & gYear.ToString, _
                ModDatabaseConnection.cn)
        If rs.EOF = False Then
            ' L1M is an Integer but is passed ByRef to Short.TryParse. VB copies the value in and
            ' out through a Short, so a sum such as 33000 fails the parse and stores 0, even
            ' though the field could hold it.
            short.TryParse(rs("SUM").Value.ToString, L1M)
        End If

        rs = New ADODB.Recordset
        rs.Open("SELECT SUM(Quantity) AS [SUM] FROM tbl_Learner_Enrolled " & _
                "WHERE LevelCD = 1 " & _
                "AND GenderCD = 2 " & _
                "AND NatEMIS = " & gEmisnumber & " " & _
                "AND CaptureCD = " & gcaptureCD & " " & _
                "AND DataYear = " & gYear.ToString, _
                ModDatabaseConnection.cn)
        ' The female queries at each level differ from the male ones only in GenderCD 2. Their
        ' results go to the matching F field.
        If rs.EOF = False Then
            short.TryParse(rs("SUM").Value.ToString, L1F)
        End If

        'Level 2
        '******************************************************************************
        '******************************************************************************
        rs = New ADODB.Recordset
        ' LevelCD 2, male: result goes to L2M. Each block reuses the column alias SUM, because
        ' every query reads only its own single column.
        rs.Open("SELECT SUM(Quantity) AS [SUM] FROM tbl_Learner_Enrolled " & _
                "WHERE LevelCD = 2 " & _
                "AND GenderCD = 1 " & _
                "AND NatEMIS = " & gEmisnumber & " " & _
                "AND CaptureCD = " & gcaptureCD & " " & _
                "AND DataYear = " & gYear.ToString, _
                ModDatabaseConnection.cn)
        If rs.EOF = False Then
            short.TryParse(rs("SUM").Value.ToString, L2M)
        End If

        rs = New ADODB.Recordset
        rs.Open("SELECT SUM(Quantity) AS [SUM] FROM tbl_Learner_Enrolled " & _
                "WHERE LevelCD = 2 " & _
                "AND GenderCD = 2 " & _
                "AND NatEMIS = " & gEmisnumber & " " & _
                "AND CaptureCD = " & gcaptureCD & " " & _
                "AND DataYear = " & gYear.ToString, _
                ModDatabaseConnection.cn)
        If rs.EOF = False Then
            short.TryParse(rs("SUM").Value.ToString, L2F)
        End If

        'Level 3
        '******************************************************************************
        '******************************************************************************
        rs = New ADODB.Recordset
        ' LevelCD 3 feeds L3M here and L3F in the next block.
        rs.Open("SELECT SUM(Quantity) AS [SUM] FROM tbl_Learner_Enrolled " & _
                "WHERE LevelCD = 3 " & _
                "AND GenderCD = 1 " & _
                "AND NatEMIS = " & gEmisnumber & " " & _
                "AND CaptureCD = " & gcaptureCD & " " & _
                "AND DataYear = " & gYear.ToString, _
                ModDatabaseConnection.cn)
        If rs.EOF = False Then
            short.TryParse(rs("SUM").Value.ToString, L3M)
        End If

        rs = New ADODB.Recordset
        rs.Open("SELECT SUM(Quantity) AS [SUM] FROM tbl_Learner_Enrolled " & _
                "WHERE LevelCD = 3 " & _
                "AND GenderCD = 2 " & _
                "AND NatEMIS = " & gEmisnumber & " " & _
                "AND CaptureCD = " & gcaptureCD & " " & _
                "AND DataYear = " & gYear.ToString, _
                ModDatabaseConnection.cn)
        If rs.EOF = False Then
            short.TryParse(rs("SUM").Value.ToString, L3F)
        End If

        'Level 4
        '******************************************************************************
        '******************************************************************************
        rs = New ADODB.Recordset
        ' LevelCD 4 is the last of the L fields. From the next block on, the fields are named by
        ' grade.
        rs.Open("SELECT SUM(Quantity) AS [SUM] FROM tbl_Learner_Enrolled " & _
                "WHERE LevelCD = 4 " & _
                "AND GenderCD = 1 " & _
                "AND NatEMIS = " & gEmisnumber & " " & _
                "AND CaptureCD = " & gcaptureCD & " " & _
                "AND DataYear = " & gYear.ToString, _
                ModDatabaseConnection.cn)
        If rs.EOF = False Then
            short.TryParse(rs("SUM").Value.ToString, L4M)
        End If

        rs = New ADODB.Recordset
        rs.Open("SELECT SUM(Quantity) AS [SUM] FROM tbl_Learner_Enrolled " & _
                "WHERE LevelCD = 4 " & _
                "AND GenderCD = 2 " & _
                "AND NatEMIS = " & gEmisnumber & " " & _
                "AND CaptureCD = " & gcaptureCD & " " & _
                "AND DataYear = " & gYear.ToString, _
                ModDatabaseConnection.cn)
        If rs.EOF = False Then
            short.TryParse(rs("SUM").Value.ToString, L4F)
        End If

        'Grade 10
        '******************************************************************************
        '******************************************************************************
        rs = New ADODB.Recordset
        ' LevelCD 5 feeds G10M and G10F. Reordering these blocks is safe, because each reads its
        ' own recordset into a fixed field, but the LevelCD-to-field pairing must be kept.
        rs.Open("SELECT SUM(Quantity) AS [SUM] FROM tbl_Learner_Enrolled " & _
                "WHERE LevelCD = 5 " & _
                "AND GenderCD = 1 " & _
                "AND NatEMIS = " & gEmisnumber & " " & _
                "AND CaptureCD = " & gcaptureCD & " " & _
                "AND DataYear = " & gYear.ToString, _
                ModDatabaseConnection.cn)
        If rs.EOF = False Then
            short.TryParse(rs("SUM").Value.ToString, G10M)
        End If

        rs = New ADODB.Recordset
        rs.Open("SELECT SUM(Quantity) AS [SUM] FROM tbl_Learner_Enrolled " & _
                "WHERE LevelCD = 5 " & _
                "AND GenderCD = 2 " & _
                "AND NatEMIS = " & gEmisnumber & " " & _
                "AND CaptureCD = " & gcaptureCD & " " & _
                "AND DataYear = " & gYear.ToString, _
                ModDatabaseConnection.cn)
        If rs.EOF = False Then
            short.TryParse(rs("SUM").Value.ToString, G10F)
        End If

        'Grade 11
        '******************************************************************************
        '******************************************************************************
        rs = New ADODB.Recordset
        ' LevelCD 6 feeds G11M and G11F.
        rs.Open("SELECT SUM(Quantity) AS [SUM] FROM tbl_Learner_Enrolled " & _
                "WHERE LevelCD = 6 " & _
                "AND GenderCD = 1 " & _
                "AND NatEMIS = " & gEmisnumber & " " & _
                "AND CaptureCD = " & gcaptureCD & " " & _
                "AND DataYear = " & gYear.ToString, _
                ModDatabaseConnection.cn)
        If rs.EOF = False Then
            short.TryParse(rs("SUM").Value.ToString, G11M)
        End If

        rs = New ADODB.Recordset
        rs.Open("SELECT SUM(Quantity) AS [SUM] FROM tbl_Learner_Enrolled " & _
                "WHERE LevelCD = 6 " & _
                "AND GenderCD = 2 " & _
                "AND NatEMIS = " & gEmisnumber & " " & _
                "AND CaptureCD = " & gcaptureCD & " " & _
                "AND DataYear = " & gYear.ToString, _
                ModDatabaseConnection.cn)
        If rs.EOF = False Then
            short.TryParse(rs("SUM").Value.ToString, G11F)
        End If

        'Grade 12
        '******************************************************************************
        '******************************************************************************
        rs = New ADODB.Recordset
        ' LevelCD 7 feeds G12M and G12F.
        rs.Open("SELECT SUM(Quantity) AS [SUM] FROM tbl_Learner_Enrolled " & _
                "WHERE LevelCD = 7 " & _
                "AND GenderCD = 1 " & _
                "AND NatEMIS = " & gEmisnumber & " " & _
                "AND CaptureCD = " & gcaptureCD & " " & _
                "AND DataYear = " & gYear.ToString, _
                ModDatabaseConnection.cn)
        If rs.EOF = False Then
            short.TryParse(rs("SUM").Value.ToString, G12M)
        End If

        rs = New ADODB.Recordset
        rs.Open("SELECT SUM(Quantity) AS [SUM] FROM tbl_Learner_Enrolled " & _
                "WHERE LevelCD = 7 " & _
                "AND GenderCD = 2 " & _
                "AND NatEMIS = " & gEmisnumber & " " & _
                "AND CaptureCD = " & gcaptureCD & " " & _
                "AND DataYear = " & gYear.ToString, _
                ModDatabaseConnection.cn)
        If rs.EOF = False Then
            short.TryParse(rs("SUM").Value.ToString, G12F)
        End If

        'Special Development
        '******************************************************************************
        '******************************************************************************
        rs = New ADODB.Recordset
        ' LevelCD 8 feeds SDM and SDF. No query here covers any LevelCD outside 1 to 8, so rows
        ' with other codes count toward the grand totals but toward none of these fields.
        rs.Open("SELECT SUM(Quantity) AS [SUM] FROM tbl_Learner_Enrolled " & _
                "WHERE LevelCD = 8 " & _
                "AND GenderCD = 1 " & _
                "AND NatEMIS = " & gEmisnumber & " " & _
                "AND CaptureCD = " & gcaptureCD & " " & _
                "AND DataYear = " & gYear.ToString, _
                ModDatabaseConnection.cn)
        If rs.EOF = False Then
            short.TryParse(rs("SUM").Value.ToString, SDM)
        End If

        rs = New ADODB.Recordset
        rs.Open("SELECT SUM(Quantity) AS [SUM] FROM tbl_Learner_Enrolled " & _
                "WHERE LevelCD = 8 " & _
                "AND GenderCD = 2 " & _
                "AND NatEMIS = " & gEmisnumber & " " & _
                "AND CaptureCD = " & gcaptureCD & " " & _
                "AND DataYear = " & gYear.ToString, _
                ModDatabaseConnection.cn)
        If rs.EOF = False Then
            ' This is the last query. Once it finishes, all 22 public fields reflect the current
            ' school, capture and year, apart from any query whose recordset was at EOF.
            short.TryParse(rs("SUM").Value.ToString, SDF)
        End If

    End Sub

End Module
