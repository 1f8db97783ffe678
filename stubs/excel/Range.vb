' Stand-in for Microsoft Excel's automation objects used by NNToolNetLib: a rectangular range of
' cells on a worksheet (Cells, Cells(row, column), Selection) and its values.

''' <summary>A rectangle of cells, rows Row1..Row2 and columns Col1..Col2 (1-based).</summary>
Public Class Range
    Private ReadOnly _sheet As Worksheet
    Friend ReadOnly Row1, Col1, Row2, Col2 As Integer

    Friend Sub New(sheet As Worksheet, row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer)
        If row1 < 1 OrElse col1 < 1 OrElse row2 > Worksheet.MaxRows OrElse col2 > Worksheet.MaxColumns _
            OrElse row2 < row1 OrElse col2 < col1 Then
            Throw New COMException("The range lies outside the worksheet.")
        End If
        _sheet = sheet
        Me.Row1 = row1
        Me.Col1 = col1
        Me.Row2 = row2
        Me.Col2 = col2
    End Sub

    ''' <summary>Cells(row, column) relative to the range's top-left cell, as in Excel.</summary>
    Default Public ReadOnly Property Item(RowIndex As Object, ColumnIndex As Object) As Range
        Get
            Dim r As Integer = Row1 + CInt(RowIndex) - 1
            Dim c As Integer = Col1 + CInt(ColumnIndex) - 1
            Return New Range(_sheet, r, c, r, c)
        End Get
    End Property

    ''' <summary>The value of the range's top-left cell (Nothing when empty); setting it fills every cell.</summary>
    Public Property Value As Object
        Get
            Return _sheet.GetValue(Row1, Col1)
        End Get
        Set(value As Object)
            For r As Integer = Row1 To Row2
                For c As Integer = Col1 To Col2
                    _sheet.SetValue(r, c, value)
                Next
            Next
        End Set
    End Property

    ''' <summary>The range's columns; only used for AutoFit.</summary>
    Public ReadOnly Property Columns As Range
        Get
            Return Me
        End Get
    End Property

    ''' <summary>Fits column widths to their contents; widths are not kept, so nothing to do.</summary>
    Public Sub AutoFit()
    End Sub

    ''' <summary>Selects the range; its top-left cell becomes the active cell.</summary>
    Public Sub [Select]()
        _sheet.Selection = Me
        _sheet.ActiveRow = Row1
        _sheet.ActiveColumn = Col1
    End Sub

    ''' <summary>
    ''' Makes the range's top-left cell the active cell (where Paste puts a picture). A cell
    ''' outside the current selection becomes the selection, as in Excel.
    ''' </summary>
    Public Sub Activate()
        Dim s As Range = _sheet.Selection
        If Row1 < s.Row1 OrElse Row1 > s.Row2 OrElse Col1 < s.Col1 OrElse Col1 > s.Col2 Then
            _sheet.Selection = Me
        End If
        _sheet.ActiveRow = Row1
        _sheet.ActiveColumn = Col1
    End Sub
End Class
