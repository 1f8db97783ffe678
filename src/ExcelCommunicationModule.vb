' Exports the per-output result pairs of Net1's test set and learn set to Excel. Each public sub
' sizes a grid to the longest per-output set and writes a header row of output name plus label. It
' then fills two columns per output and passes the grid to ObjectArrayToExcel, which builds the
' sheet cell by cell.
Partial Module ExcelCommunicationModule

    Public Sub TestSetToExcel()
        ' Any error jumps to the handler, which shows its message.
        On Error GoTo errhandling
        Dim data_array(,) As Object
        Dim lp1, lp2, anz_zeilen, anz_spalten As Integer
        With Net1
            ' The row count is the largest TestSetCounts value over all outputs. Counts 5, 8 and 3
            ' give rows 1..8 under header row 0.
            anz_zeilen = .TestSetCounts(1)
            For lp1 = 2 To .OutputCount
                If .TestSetCounts(lp1) > anz_zeilen Then
                    anz_zeilen = .TestSetCounts(lp1)
                End If
            Next
            ' Each output takes two columns and ReDim bounds are inclusive. Three outputs give
            ' last index 5, so six columns.
            anz_spalten = 2 * .OutputCount - 1
            ReDim data_array(anz_zeilen, anz_spalten)
            For lp1 = 1 To .OutputCount
                ' Output lp1 fills columns 2*lp1-2 and 2*lp1-1 from result columns 2*lp1-1 and
                ' 2*lp1. Output 2 uses grid columns 2 and 3 from result columns 3 and 4. Rows past
                ' a shorter set stay Nothing.
                data_array(0, 2 * lp1 - 2) = .OutputNames(lp1) + All_Labels(501, language)
                data_array(0, 2 * lp1 - 1) = .OutputNames(lp1) + All_Labels(502, language)
                For lp2 = 1 To .TestSetCounts(lp1)
                    data_array(lp2, 2 * lp1 - 2) = .TestSetResults(lp2, 2 * lp1 - 1)
                    data_array(lp2, 2 * lp1 - 1) = .TestSetResults(lp2, 2 * lp1)
                Next
            Next
        End With

        Call ObjectArrayToExcel(data_array, anz_zeilen, anz_spalten, All_Labels(503, language))
        Exit Sub
errhandling:
        MsgBox(Err.Description)
    End Sub
    ''' <summary>
    ''' Mirrors TestSetToExcel over the LernSet counts and results, titling the sheet with label
    ''' 504.
    ''' </summary>
    Public Sub LernSetToExcel()
        On Error GoTo errhandling
        Dim data_array(,) As Object
        Dim lp1, lp2, anz_zeilen, anz_spalten As Integer
        With Net1
            anz_zeilen = .LernSetCounts(1)
            For lp1 = 2 To .OutputCount
                If .LernSetCounts(lp1) > anz_zeilen Then
                    anz_zeilen = .LernSetCounts(lp1)
                End If
            Next
            anz_spalten = 2 * .OutputCount - 1
            ReDim data_array(anz_zeilen, anz_spalten)
            For lp1 = 1 To .OutputCount
                data_array(0, 2 * lp1 - 2) = .OutputNames(lp1) + All_Labels(501, language)
                data_array(0, 2 * lp1 - 1) = .OutputNames(lp1) + All_Labels(502, language)
                For lp2 = 1 To .LernSetCounts(lp1)
                    data_array(lp2, 2 * lp1 - 2) = .LernSetResults(lp2, 2 * lp1 - 1)
                    data_array(lp2, 2 * lp1 - 1) = .LernSetResults(lp2, 2 * lp1)
                Next
            Next
        End With

        Call ObjectArrayToExcel(data_array, anz_zeilen, anz_spalten, All_Labels(504, language))
        Exit Sub
errhandling:
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' Writes data(0..anz_zeilen, 0..anz_spalten) into a new sheet named Titel of a new workbook in
    ''' a visible Excel instance, row 0 into sheet row 1.
    ''' </summary>
    Private Sub ObjectArrayToExcel(ByVal data(,) As Object, ByVal anz_zeilen As Integer, ByVal anz_spalten As Integer, ByVal Titel As String)
        Dim lp1, lp2 As Integer
        Dim oWB As Object = CreateObject("excel.sheet")
        oWB.application.Visible = True
        oWB.application.Workbooks.Add()
        ' The added sheet becomes the active sheet, which is why the With block below can address
        ' it as activesheet.
        oWB.application.Sheets.Add()
        With oWB.application.activesheet
            .name = Titel
            For lp1 = 0 To anz_zeilen
                For lp2 = 0 To anz_spalten
                    .cells(lp1 + 1, lp2 + 1).value = data(lp1, lp2)
                Next
            Next
            .cells(1, 1).select()
        End With
    End Sub

End Module
