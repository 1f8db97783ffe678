' Stand-in for Microsoft Excel's automation objects used by NNToolNetLib: a worksheet, which
' keeps the values written to its cells and the places where pictures were pasted, and its page
' setup.

''' <summary>A worksheet: name, cells, selection, active cell, pasted pictures, page setup.</summary>
Public Class Worksheet
    Friend Const MaxRows As Integer = 1048576
    Friend Const MaxColumns As Integer = 16384

    Private ReadOnly _wb As Workbook
    Private _name As String
    Private ReadOnly _values As New Dictionary(Of Long, Object)
    Private ReadOnly _pictures As New List(Of Integer())
    Private ReadOnly _pageSetup As New PageSetup
    Friend Selection As Range
    Friend ActiveRow As Integer = 1
    Friend ActiveColumn As Integer = 1

    Friend Sub New(wb As Workbook, name As String)
        _wb = wb
        _name = name
        Selection = New Range(Me, 1, 1, 1, 1)
    End Sub

    ''' <summary>
    ''' The tab name. Like Excel, it refuses an empty name, one longer than 31 characters, one
    ''' with : \ / ? * [ ] or starting or ending with an apostrophe, and one that another sheet
    ''' of the workbook already has.
    ''' </summary>
    Public Property Name As String
        Get
            Return _name
        End Get
        Set(value As String)
            Dim bad As Boolean = value Is Nothing OrElse value.Length = 0 OrElse value.Length > 31 _
                OrElse value.IndexOfAny(":\/?*[]".ToCharArray()) >= 0 _
                OrElse value.StartsWith("'") OrElse value.EndsWith("'")
            If Not bad Then
                For Each ws As Worksheet In _wb.Sheets.All
                    If ws IsNot Me AndAlso String.Equals(ws.Name, value, StringComparison.OrdinalIgnoreCase) Then bad = True
                Next
            End If
            If bad Then
                Throw New COMException("You typed an invalid name for a sheet or chart: '" & value & "'.")
            End If
            _name = value
        End Set
    End Property

    ''' <summary>All cells of the sheet; Cells(row, column) is one cell (Range's default Item).</summary>
    Public ReadOnly Property Cells As Range
        Get
            Return New Range(Me, 1, 1, MaxRows, MaxColumns)
        End Get
    End Property

    Public ReadOnly Property PageSetup As PageSetup
        Get
            Return _pageSetup
        End Get
    End Property

    ''' <summary>Makes this the active sheet of its workbook and the workbook the active one.</summary>
    Public Sub Activate()
        _wb.ActiveSheetRef = Me
        _wb.Application.Workbooks.Active = _wb
    End Sub

    ''' <summary>
    ''' Pastes the clipboard at the active cell. Images do not pass the clipboard under Mono, so
    ''' the clipboard is not read: the sheet records that a picture was pasted at that cell.
    ''' </summary>
    Public Sub Paste()
        _pictures.Add(New Integer() {ActiveRow, ActiveColumn})
    End Sub

    Friend Function GetValue(row As Integer, col As Integer) As Object
        Dim v As Object = Nothing
        _values.TryGetValue(Key(row, col), v)
        Return v
    End Function

    ''' <summary>
    ''' Stores a value; Nothing or "" empties the cell. As in Excel, a leading apostrophe only
    ''' marks the rest as text and is not part of the value.
    ''' </summary>
    Friend Sub SetValue(row As Integer, col As Integer, value As Object)
        Dim s As String = TryCast(value, String)
        If s IsNot Nothing AndAlso s.StartsWith("'") Then value = s.Substring(1)
        If value Is Nothing OrElse (TypeOf value Is String AndAlso CStr(value).Length = 0) Then
            _values.Remove(Key(row, col))
        Else
            _values(Key(row, col)) = value
        End If
    End Sub

    Private Shared Function Key(row As Integer, col As Integer) As Long
        Return CLng(row) * (MaxColumns + 1) + col
    End Function

    ''' <summary>Writes the sheet in the text layout described at Workbook.SaveAs.</summary>
    Friend Sub WriteText(w As TextWriter)
        w.WriteLine("[Sheet]" & vbTab & _name)
        Dim lastCol As New SortedDictionary(Of Integer, Integer)
        For Each k As Long In _values.Keys
            Dim r As Integer = CInt(k \ (MaxColumns + 1))
            Dim c As Integer = CInt(k Mod (MaxColumns + 1))
            Dim cur As Integer
            If Not lastCol.TryGetValue(r, cur) OrElse c > cur Then lastCol(r) = c
        Next
        Dim lastRow As Integer = 0
        For Each r As Integer In lastCol.Keys
            lastRow = r
        Next
        For r As Integer = 1 To lastRow
            Dim line As New StringBuilder
            Dim n As Integer = 0
            lastCol.TryGetValue(r, n)
            For c As Integer = 1 To n
                If c > 1 Then line.Append(vbTab)
                line.Append(CellText(GetValue(r, c)))
            Next
            w.WriteLine(line.ToString())
        Next
        For Each p As Integer() In _pictures
            w.WriteLine("[Picture]" & vbTab & CStr(p(0)) & vbTab & CStr(p(1)))
        Next
    End Sub

    Private Shared Function CellText(v As Object) As String
        If v Is Nothing Then Return ""
        Dim s As String = Convert.ToString(v, CultureInfo.InvariantCulture)
        Return s.Replace(vbTab, " ").Replace(vbCr, " ").Replace(vbLf, " ")
    End Function
End Class

''' <summary>A sheet's print settings (Worksheet.PageSetup); only kept.</summary>
Public Class PageSetup
    ''' <summary>A percentage, or False to let FitToPagesWide/FitToPagesTall apply.</summary>
    Public Property Zoom As Object = 100
    Public Property FitToPagesWide As Object = 1
    Public Property FitToPagesTall As Object = 1
    ''' <summary>1 portrait, 2 landscape.</summary>
    Public Property Orientation As Integer = 1
End Class
