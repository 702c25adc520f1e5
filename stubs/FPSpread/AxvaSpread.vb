' Stand-in for the FarPoint Spread ActiveX grid (AxFPSpread.AxvaSpread and FPSpread), a COM control that
' cannot be had here. It is a WinForms DataGridView with only the members the program calls. Cells are
' 1-based; Row and Col -1 (their start value) mean every row or every column.
'
' The sheet design comes from the form's resources as plain text through the Design property, one
' instruction a line, numbers separated by spaces (a line starting with ' is a comment):
'   size <cols> <rows>                      the sheet's size
'   width <col> <pixels>                    a column's width (others are 50; 0 hides it)
'   label <col> <row> <text>                a label (the rest of the line)
'   text <c1> <r1> <c2> <r2>                white entry cells for text
'   number <c1> <r1> <c2> <r2>              white entry cells for numbers: digits only, GetText gives a Double
'   sum <col> <row> <c1> <r1> <c2> <r2>     a total: the SUM of the numbers in the range, empty while they are
'   ref <col> <row> <c> <r>                 a cell showing the value of cell (c, r)
' Every cell that is not an entry cell is shaded and locked.
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms

Namespace FPSpread
    Public Enum PrintOrientationConstants
        PrintOrientationLandscape = 2
    End Enum
End Namespace

Namespace AxFPSpread
    Public Class _DSpreadEvents_KeyPressEvent
        Public keyAscii As Short
        Public Sub New(ByVal keyAscii As Short)
            Me.keyAscii = keyAscii
        End Sub
    End Class

    Public Class _DSpreadEvents_EditChangeEvent
        Public col As Integer
        Public row As Integer
        Public Sub New(ByVal col As Integer, ByVal row As Integer)
            Me.col = col
            Me.row = row
        End Sub
    End Class

    Public Class AxvaSpread
        Inherits DataGridView

        Private Shared ReadOnly Shade As Color = Color.FromArgb(221, 231, 242)
        Private ReadOnly formulas As New Dictionary(Of DataGridViewCell, Integer())
        Private busy As Boolean

        Public Property Row As Integer = -1
        Public Property Col As Integer = -1
        Public Property PrintHeader As String = ""
        Public Property PrintMarginTop As Integer
        Public Property PrintMarginLeft As Integer
        Public Property PrintOrientation As FPSpread.PrintOrientationConstants
        ''' <summary>The printer PrintSheet prints on; Nothing is the default printer.</summary>
        Public Property PrinterSettings As PrinterSettings
        Public Property OcxState As AxHost.State

        Public Event KeyPressEvent(ByVal sender As Object, ByVal e As _DSpreadEvents_KeyPressEvent)
        Public Event EditChange(ByVal sender As Object, ByVal e As _DSpreadEvents_EditChangeEvent)

        Public Sub New()
            AllowUserToAddRows = False
            AllowUserToDeleteRows = False
            AllowUserToResizeRows = False
            RowHeadersVisible = False
            ColumnHeadersVisible = False
            MultiSelect = False
            SelectionMode = DataGridViewSelectionMode.CellSelect
            StandardTab = True
            RowTemplate.Height = 20
        End Sub

        ''' <summary>The sheet design text (see the top of this file).</summary>
        Public WriteOnly Property Design As String
            Set(ByVal value As String)
                busy = True
                For Each line As String In value.Split(ControlChars.Lf)
                    Dim w() As String = line.Trim().Split(New Char() {" "c}, 4, StringSplitOptions.RemoveEmptyEntries)
                    If w.Length < 2 Then Continue For
                    Dim n As New List(Of Integer)
                    For Each s As String In line.Trim().Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                        Dim i As Integer
                        If Integer.TryParse(s, i) Then n.Add(i)
                    Next
                    Select Case w(0)
                        Case "size"
                            ColumnCount = n(0)
                            RowCount = n(1)
                            For Each c As DataGridViewColumn In Columns
                                c.Width = 50
                                c.SortMode = DataGridViewColumnSortMode.NotSortable
                            Next
                            For Each r As DataGridViewRow In Rows
                                For Each cell As DataGridViewCell In r.Cells
                                    cell.ReadOnly = True
                                    cell.Style.BackColor = Shade
                                Next
                            Next
                        Case "width"
                            Columns(n(0) - 1).Visible = n(1) > 0
                            If n(1) > 0 Then Columns(n(0) - 1).Width = n(1)
                        Case "label"
                            Cell(n(0), n(1)).Value = If(w.Length > 3, w(3), "")
                        Case "text", "number"
                            For r As Integer = n(1) To n(3)
                                For c As Integer = n(0) To n(2)
                                    Cell(c, r).ReadOnly = False
                                    Cell(c, r).Style.BackColor = Color.White
                                    Cell(c, r).Tag = w(0)
                                Next
                            Next
                        Case "sum", "ref"
                            formulas(Cell(n(0), n(1))) = n.GetRange(2, n.Count - 2).ToArray()
                    End Select
                Next
                busy = False
            End Set
        End Property

        Private Function Cell(ByVal c As Integer, ByVal r As Integer) As DataGridViewCell
            Return Rows(r - 1).Cells(c - 1)
        End Function

        ''' <summary>The cells that Row and Col name: -1 stands for every row or every column.</summary>
        Private Iterator Function Targets() As IEnumerable(Of DataGridViewCell)
            For r As Integer = 1 To RowCount
                For c As Integer = 1 To ColumnCount
                    If (Row = -1 OrElse Row = r) AndAlso (Col = -1 OrElse Col = c) Then Yield Cell(c, r)
                Next
            Next
        End Function

        Public Shadows Property Text As String
            Get
                Dim v As Object = Nothing
                GetText(Col, Row, v)
                Return If(v Is Nothing, "", CStr(v))
            End Get
            Set(ByVal value As String)
                SetText(Col, Row, value)
            End Set
        End Property

        Public ReadOnly Property Value As String
            Get
                Return Text
            End Get
        End Property

        Public Shadows Property BackColor As Color
            Get
                Return Cell(Col, Row).Style.BackColor
            End Get
            Set(ByVal value As Color)
                For Each c As DataGridViewCell In Targets()
                    c.Style.BackColor = value
                Next
            End Set
        End Property

        Public WriteOnly Property Lock As Boolean
            Set(ByVal value As Boolean)
                For Each c As DataGridViewCell In Targets()
                    c.ReadOnly = value
                Next
            End Set
        End Property

        Public WriteOnly Property RowHidden As Boolean
            Set(ByVal value As Boolean)
                If CurrentCell IsNot Nothing AndAlso CurrentCell.RowIndex = Row - 1 Then CurrentCell = Nothing
                Rows(Row - 1).Visible = Not value
            End Set
        End Property

        Public ReadOnly Property ActiveRow As Integer
            Get
                Return If(CurrentCell Is Nothing, 0, CurrentCell.RowIndex + 1)
            End Get
        End Property

        Public ReadOnly Property ActiveCol As Integer
            Get
                Return If(CurrentCell Is Nothing, 0, CurrentCell.ColumnIndex + 1)
            End Get
        End Property

        Public Sub SetActiveCell(ByVal col As Integer, ByVal row As Integer)
            If Rows(row - 1).Visible Then CurrentCell = Cell(col, row)
        End Sub

        ''' <summary>Leaves value untouched for an empty cell; a Double from a number cell, else a String.</summary>
        Public Function GetText(ByVal col As Integer, ByVal row As Integer, ByRef value As Object) As Boolean
            If col < 1 OrElse row < 1 OrElse col > ColumnCount OrElse row > RowCount Then Return False
            Dim v As Object = Cell(col, row).Value
            If v Is Nothing Then Return False
            value = v
            Return True
        End Function

        ''' <summary>Nothing, DBNull or "" clear the cell; a number cell keeps only numbers.</summary>
        Public Function SetText(ByVal col As Integer, ByVal row As Integer, ByVal value As Object) As Boolean
            If col < 1 OrElse row < 1 OrElse col > ColumnCount OrElse row > RowCount Then Return False
            Store(Cell(col, row), value)
            Recalculate()
            Return True
        End Function

        ''' <summary>Clears the entry cells in the range; labels stay and the totals follow.</summary>
        Public Sub ClearRange(ByVal col As Integer, ByVal row As Integer, ByVal col2 As Integer, ByVal row2 As Integer, ByVal dataOnly As Boolean)
            For r As Integer = Math.Max(row, 1) To Math.Min(row2, RowCount)
                For c As Integer = Math.Max(col, 1) To Math.Min(col2, ColumnCount)
                    If Cell(c, r).Tag IsNot Nothing Then Store(Cell(c, r), Nothing)
                Next
            Next
            Recalculate()
        End Sub

        Private Sub Store(ByVal c As DataGridViewCell, ByVal value As Object)
            Dim v As Object = Nothing
            If value IsNot Nothing AndAlso Not IsDBNull(value) AndAlso CStr(value) <> "" Then
                If Equals(c.Tag, "number") Then
                    If IsNumeric(value) Then v = CDbl(value)
                Else
                    v = CStr(value)
                End If
            End If
            busy = True
            c.Value = v
            busy = False
        End Sub

        ''' <summary>Each total is the SUM of the numbers in its range (empty while all are empty); a ref shows its cell.</summary>
        Private Sub Recalculate()
            For Each f As KeyValuePair(Of DataGridViewCell, Integer()) In formulas
                Dim n() As Integer = f.Value
                Dim result As Object = Nothing
                If n.Length = 2 Then
                    result = Cell(n(0), n(1)).Value
                Else
                    For r As Integer = n(1) To n(3)
                        For c As Integer = n(0) To n(2)
                            Dim v As Object = Cell(c, r).Value
                            If v IsNot Nothing AndAlso IsNumeric(v) Then result = CDbl(If(result, 0.0)) + CDbl(v)
                        Next
                    Next
                End If
                busy = True
                f.Key.Value = result
                busy = False
            Next
        End Sub

        Protected Overrides Sub OnEditingControlShowing(ByVal e As DataGridViewEditingControlShowingEventArgs)
            MyBase.OnEditingControlShowing(e)
            RemoveHandler e.Control.KeyPress, AddressOf CellKeyPress
            AddHandler e.Control.KeyPress, AddressOf CellKeyPress
        End Sub

        ''' <summary>Every key typed into a cell is reported; a number cell refuses all but digits.</summary>
        Private Sub CellKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
            RaiseEvent KeyPressEvent(Me, New _DSpreadEvents_KeyPressEvent(CShort(AscW(e.KeyChar))))
            If CurrentCell IsNot Nothing AndAlso Equals(CurrentCell.Tag, "number") AndAlso Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsDigit(e.KeyChar) Then e.Handled = True
        End Sub

        ''' <summary>A change the user made is stored as its cell's kind, the totals follow, then EditChange.</summary>
        Protected Overrides Sub OnCellValueChanged(ByVal e As DataGridViewCellEventArgs)
            MyBase.OnCellValueChanged(e)
            If busy OrElse e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            Store(Cell(e.ColumnIndex + 1, e.RowIndex + 1), Cell(e.ColumnIndex + 1, e.RowIndex + 1).Value)
            Recalculate()
            RaiseEvent EditChange(Me, New _DSpreadEvents_EditChangeEvent(e.ColumnIndex + 1, e.RowIndex + 1))
        End Sub

        ''' <summary>Prints the visible rows and columns with their texts on one page, on the printer PrinterSettings names.</summary>
        Public Sub PrintSheet()
            Dim doc As New PrintDocument
            If PrinterSettings IsNot Nothing Then doc.PrinterSettings = PrinterSettings
            doc.DefaultPageSettings.Landscape = (PrintOrientation = FPSpread.PrintOrientationConstants.PrintOrientationLandscape)
            If PrintMarginLeft > 0 Then doc.DefaultPageSettings.Margins.Left = CInt(PrintMarginLeft / 14.4)
            If PrintMarginTop > 0 Then doc.DefaultPageSettings.Margins.Top = CInt(PrintMarginTop / 14.4)
            AddHandler doc.PrintPage, AddressOf PrintPage
            doc.Print()
        End Sub

        Private Sub PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
            Dim width As Integer = 0, height As Integer = 0
            For Each c As DataGridViewColumn In Columns
                If c.Visible Then width += c.Width
            Next
            For Each r As DataGridViewRow In Rows
                If r.Visible Then height += r.Height
            Next
            ' Drawn in points: the sheet's pixels are 3/4 point on screen, the margins are in 1/100 inch.
            e.Graphics.PageUnit = GraphicsUnit.Point
            Dim left As Single = e.MarginBounds.Left * 0.72F, y As Single = e.MarginBounds.Top * 0.72F
            If PrintHeader <> "" Then
                e.Graphics.DrawString(PrintHeader, Font, Brushes.Black, left, y)
                y += Font.GetHeight(e.Graphics) * 2
            End If
            Dim scale As Single = Math.Min(0.75F, Math.Min(e.MarginBounds.Width * 0.72F / Math.Max(width, 1), (e.MarginBounds.Bottom * 0.72F - y) / Math.Max(height, 1)))
            Dim cellFont As New Font(Font.FontFamily, Font.Size * scale)
            For Each r As DataGridViewRow In Rows
                If r.Visible Then
                    Dim x As Single = left, runEnd As Single = 0
                    For Each c As DataGridViewColumn In Columns
                        If c.Visible Then
                            Dim box As New RectangleF(x, y, c.Width * scale, r.Height * scale)
                            Dim t As String = CStr(If(r.Cells(c.Index).Value, ""))
                            ' The text runs on into the empty cells to its right, up to a filled cell or the edge.
                            Dim room As Single = box.Width
                            For k As Integer = c.Index + 1 To ColumnCount - 1
                                If Not Columns(k).Visible Then Continue For
                                If CStr(If(r.Cells(k).Value, "")) <> "" Then Exit For
                                room += Columns(k).Width * scale
                            Next
                            Do While t <> "" AndAlso e.Graphics.MeasureString(t, cellFont).Width > room
                                t = t.Substring(0, t.Length - 1)
                            Loop
                            ' No grid line is drawn through a text that runs on.
                            If box.X >= runEnd Then e.Graphics.DrawLine(Pens.Gray, box.X, box.Y, box.X, box.Bottom)
                            runEnd = Math.Max(runEnd, box.X + e.Graphics.MeasureString(t, cellFont).Width)
                            If box.Right >= runEnd Then e.Graphics.DrawLine(Pens.Gray, box.Right, box.Y, box.Right, box.Bottom)
                            e.Graphics.DrawLine(Pens.Gray, box.X, box.Y, box.Right, box.Y)
                            e.Graphics.DrawLine(Pens.Gray, box.X, box.Bottom, box.Right, box.Bottom)
                            e.Graphics.DrawString(t, cellFont, Brushes.Black, box.X + 1, box.Y + 1)
                            x += box.Width
                        End If
                    Next
                    y += r.Height * scale
                End If
            Next
        End Sub
    End Class
End Namespace
