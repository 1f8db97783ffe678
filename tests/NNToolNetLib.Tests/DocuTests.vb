''' <summary>
''' Auto documentation and the Excel export: the documentation workbook that Autodocu saves through the Excel
''' stand-in.
''' </summary>
Public Class DocuTests

    <Fact>
    Public Sub Autodocu_SavesTheNetsOwnFigures()
        Dim net As NNToolNet = Trainiert("demo.pat", 0, 4, 3)
        Assert.True(net.Autodocu(), net.NNErrorMessage)
        ' The stand-in is Excel 16.0, which saves the workbook format that goes with .xlsx.
        Dim zeilen() As String = File.ReadAllLines(Path.Combine(net.path, net.applicationname & "_protokoll.xlsx"))
        Assert.Contains("Application" & vbTab & "demo", zeilen)
        Assert.Contains(zeilen, Function(z) z.StartsWith(" 1" & vbTab & "x1" & vbTab & net.NNMin(1).ToString("F4") & vbTab & net.NNMax(1).ToString("F4")))
        Assert.Contains("Max. hidden nodes" & vbTab & "4", zeilen)
        ' Output 2 is y: its learn-set row follows the learn-set heading, its test-set row the
        ' test-set heading.
        Dim lern As Integer = Array.IndexOf(zeilen, "Learn set statistics", Array.IndexOf(zeilen, "[Sheet]" & vbTab & "Learn set statistics"))
        Dim test As Integer = Array.IndexOf(zeilen, "Test set statistics", Array.IndexOf(zeilen, "[Sheet]" & vbTab & "Test set statistics"))
        Assert.StartsWith(String.Join(vbTab, " 2", "y", net.LernSetCorrelation(2).ToString("F4"), net.LernSetRelativeError(2).ToString("F4"),
                                      net.LernSetAbsoluteError(2).ToString("F4")), zeilen(lern + 3))
        Assert.StartsWith(" 2" & vbTab & "y" & vbTab & net.TestSetCorrelation(2).ToString("F4"), zeilen(test + 3))
        ' One scatter plot per output on each plot sheet.
        Assert.Contains("[Picture]" & vbTab & "31" & vbTab & "1", zeilen)
    End Sub

    <Fact>
    Public Sub LearnSetExport_WritesOneRowPerLearnRecord()
        Dim net As NNToolNet = Trainiert("demo.pat", 0, 4)
        ' A workbook made here belongs to the same running Excel as the export's.
        Dim excel As Object = CreateObject("excel.sheet").Application
        Dim daten() As String = File.ReadAllLines(Path.Combine(net.path, "demo.pat"))
        Try
            Assert.True(net.ShowTrainingResults(), net.NNErrorMessage)
            Dim fenster As Form = Application.OpenForms.OfType(Of Form)().Single(Function(f) f.Name = "TrainingResultsForm")
            CType(fenster.Controls.Find("ButtonLernExcel", True)(0), Button).PerformClick()
            Dim blatt As Object = excel.ActiveSheet
            Assert.StartsWith("y", CStr(blatt.Cells(1, 1).Value))
            ' Test set mode 0 tests every 5th record: sheet rows 2 to 5 are records 1 to 4, row 6 is
            ' record 6.
            Assert.Equal(daten(1).Split(";"c)(3), blatt.Cells(2, 1).Value)
            Assert.Equal(daten(4).Split(";"c)(3), blatt.Cells(5, 1).Value)
            Assert.Equal(daten(6).Split(";"c)(3), blatt.Cells(6, 1).Value)
            Assert.InRange(CDbl(blatt.Cells(2, 2).Value), 2.5, 3.2)
            Assert.NotNull(blatt.Cells(net.LernSetCounts(1) + 1, 1).Value)
            Assert.Null(blatt.Cells(net.LernSetCounts(1) + 2, 1).Value)
        Finally
            For Each f As Form In Application.OpenForms.OfType(Of Form)().ToList()
                f.Close()
            Next
        End Try
    End Sub

    <Fact>
    Public Sub Autodocu_WithoutNet_ReturnsFalse()
        Assert.False(New NNToolNet().Autodocu())
    End Sub

End Class
