' Stand-in for Microsoft Excel's automation objects used by NNToolNetLib: a workbook and its
' sheets. CreateObject("excel.sheet") creates a Workbook in the running Application.
' SaveAs writes every sheet's cells as plain text, so a run can be read back.

''' <summary>A workbook (ProgId "excel.sheet"). It starts with one sheet, "Sheet1".</summary>
<ProgId("excel.sheet")>
Public Class Workbook
    Private ReadOnly _app As Application
    Private ReadOnly _sheets As Sheets
    Friend SheetCounter As Integer
    Friend ActiveSheetRef As Worksheet

    ''' <summary>
    ''' Used by CreateObject("excel.sheet"): a workbook in the running Excel of this process,
    ''' started by the first call, so that all such workbooks stay reachable through it.
    ''' </summary>
    Public Sub New()
        Me.New(Laufend())
    End Sub

    Private Shared _laufend As Application

    Private Shared Function Laufend() As Application
        If _laufend Is Nothing Then _laufend = New Application()
        Return _laufend
    End Function

    Friend Sub New(app As Application)
        _app = app
        _sheets = New Sheets(Me)
        _sheets.Add()
        app.Workbooks.Register(Me)
    End Sub

    Public ReadOnly Property Application As Application
        Get
            Return _app
        End Get
    End Property

    Public ReadOnly Property Sheets As Sheets
        Get
            Return _sheets
        End Get
    End Property

    Public ReadOnly Property ActiveSheet As Worksheet
        Get
            Return ActiveSheetRef
        End Get
    End Property

    ''' <summary>
    ''' Writes the workbook as plain UTF-8 text, sheets in tab order. Each sheet starts with a
    ''' line "[Sheet]", a tab and its name; then one line per row from row 1 to its last used row,
    ''' the cells from column 1 to the row's last used column separated by tabs (empty cells
    ''' empty); then one line "[Picture]", tab, row, tab, column per pasted picture.
    ''' </summary>
    Public Sub SaveAs(Filename As Object)
        Dim file As String = CStr(Filename)
        If Path.DirectorySeparatorChar <> "\"c Then file = file.Replace("\"c, Path.DirectorySeparatorChar)
        Using w As New StreamWriter(file, False, New UTF8Encoding(False))
            For Each ws As Worksheet In _sheets.All
                ws.WriteText(w)
            Next
        End Using
    End Sub
End Class

''' <summary>The sheets of a workbook in tab order (Workbook.Sheets, Application.Sheets).</summary>
Public Class Sheets
    Private ReadOnly _wb As Workbook
    Friend ReadOnly All As New List(Of Worksheet)

    Friend Sub New(wb As Workbook)
        _wb = wb
    End Sub

    ''' <summary>
    ''' Inserts a new sheet named "SheetN" before the active sheet, makes it the active sheet and
    ''' returns it.
    ''' </summary>
    Public Function Add() As Worksheet
        _wb.SheetCounter += 1
        Dim ws As New Worksheet(_wb, "Sheet" & CStr(_wb.SheetCounter))
        Dim pos As Integer = All.IndexOf(_wb.ActiveSheetRef)
        If pos < 0 Then pos = All.Count
        All.Insert(pos, ws)
        _wb.ActiveSheetRef = ws
        Return ws
    End Function

    ''' <summary>Sheets(1) is the first sheet in tab order.</summary>
    Default Public ReadOnly Property Item(index As Object) As Worksheet
        Get
            Return All(CInt(index) - 1)
        End Get
    End Property
End Class
