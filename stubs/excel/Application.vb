' Stand-in for Microsoft Excel's automation objects used by NNToolNetLib: the Excel application
' and its open workbooks. CreateObject("excel.application") creates an Application.
' Nothing is shown on screen; the workbooks live in memory until a workbook's SaveAs writes them
' out as plain text.

''' <summary>The Excel application (ProgId "excel.application").</summary>
<ProgId("excel.application")>
Public Class Application
    Private ReadOnly _workbooks As Workbooks
    Private _visible As Boolean

    Public Sub New()
        _workbooks = New Workbooks(Me)
    End Sub

    ''' <summary>The Excel version string; the library saves .xlsx from "12.0" on.</summary>
    Public ReadOnly Property Version As String
        Get
            Return "16.0"
        End Get
    End Property

    ''' <summary>Whether the application window would be visible; only kept.</summary>
    Public Property Visible As Boolean
        Get
            Return _visible
        End Get
        Set(value As Boolean)
            _visible = value
        End Set
    End Property

    Public ReadOnly Property Workbooks As Workbooks
        Get
            Return _workbooks
        End Get
    End Property

    ''' <summary>The workbook added or activated last.</summary>
    Public ReadOnly Property ActiveWorkbook As Workbook
        Get
            Return _workbooks.Active
        End Get
    End Property

    Public ReadOnly Property ActiveSheet As Worksheet
        Get
            Return RequireActiveWorkbook().ActiveSheet
        End Get
    End Property

    Public ReadOnly Property Sheets As Sheets
        Get
            Return RequireActiveWorkbook().Sheets
        End Get
    End Property

    ''' <summary>The selected range of the active sheet.</summary>
    Public ReadOnly Property Selection As Range
        Get
            Return ActiveSheet.Selection
        End Get
    End Property

    ''' <summary>Ends the application; its open workbooks are dropped unsaved.</summary>
    Public Sub Quit()
        _workbooks.Active = Nothing
    End Sub

    Private Function RequireActiveWorkbook() As Workbook
        If _workbooks.Active Is Nothing Then
            Throw New COMException("No workbook is open.")
        End If
        Return _workbooks.Active
    End Function
End Class

''' <summary>The open workbooks of an application (Application.Workbooks); it knows the active one.</summary>
Public Class Workbooks
    Private ReadOnly _app As Application
    Friend Active As Workbook

    Friend Sub New(app As Application)
        _app = app
    End Sub

    ''' <summary>Opens a new workbook with one sheet, makes it the active one and returns it.</summary>
    Public Function Add() As Workbook
        Return New Workbook(_app)
    End Function

    Friend Sub Register(wb As Workbook)
        Active = wb
    End Sub
End Class
