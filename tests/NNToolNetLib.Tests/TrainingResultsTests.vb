''' <summary>
''' J10: the training results window shows the net's figures and opens the plots of the chosen
''' output.
''' </summary>
Public Class TrainingResultsTests

    <Fact>
    Public Sub ShowTrainingResults_ShowsFiguresOfEveryOutput()
        ' y is numeric, typ a class output with three nodes.
        Dim net As NNToolNet = Trainiert("demo.pat", 0, 4, 3)
        Try
            Assert.True(net.ShowTrainingResults(), net.NNErrorMessage)
            Dim fenster As Form = Geoeffnet("TrainingResultsForm")
            Dim knoten As DataGridView = Tabelle(fenster, "DGV1")
            Assert.Equal(4, knoten.RowCount)
            For k As Integer = 1 To 4
                Assert.Equal(CStr(net.OutputNodeInnerNodes(k)), knoten.Rows(k - 1).Cells(2).Value)
                Assert.Equal(CStr(net.OutputNodeIterations(k)), knoten.Rows(k - 1).Cells(3).Value)
            Next
            Dim lern As DataGridView = Tabelle(fenster, "DGV2")
            Dim test As DataGridView = Tabelle(fenster, "DGV3")
            For q As Integer = 1 To 2
                Dim klasse As Boolean = net.OutputClassCount(q) > 0
                Zeile(net, lern.Rows(q - 1), klasse, net.LernSetCounts(q), net.LernSetCorrelation(q), net.LernSetRelativeError(q),
                      net.LernSetAbsoluteError(q), net.LernSetACoefficient(q), net.LernSetBCoefficient(q))
                Zeile(net, test.Rows(q - 1), klasse, net.TestSetCounts(q), net.TestSetCorrelation(q), net.TestSetRelativeError(q),
                      net.TestSetAbsoluteError(q), net.TestSetACoefficient(q), net.TestSetBCoefficient(q))
                Assert.Equal(net.OutputNames(q), lern.Rows(q - 1).Cells(1).Value)
            Next
        Finally
            AlleSchliessen()
        End Try
    End Sub

    <Fact>
    Public Sub LearnSetScatterButton_OpensPlotOfChosenOutput()
        Dim net As NNToolNet = Trainiert("demo.pat", 0, 4, 3)
        Try
            Assert.True(net.ShowTrainingResults(), net.NNErrorMessage)
            Dim fenster As Form = Geoeffnet("TrainingResultsForm")
            CType(fenster.Controls.Find("ComboBox1", True)(0), ComboBox).SelectedIndex = 1
            Dim knopf As Button = CType(fenster.Controls.Find("ButtonScatterLern", True)(0), Button)
            knopf.PerformClick()
            Dim plot As Object = Geoeffnet("ScatterPlotForm")
            Assert.Equal(knopf.Text & ": " & net.OutputNames(2), plot.Text)
            Assert.Equal(net.LernSetCounts(2), plot.PointsCount)
        Finally
            AlleSchliessen()
        End Try
    End Sub

    <Fact>
    Public Sub ShowTrainingResults_WithoutNet_FailsWithMessage()
        Dim net As New NNToolNet
        Assert.False(net.ShowTrainingResults())
        Assert.Equal(Label(151), net.NNErrorMessage)
        Assert.DoesNotContain(Application.OpenForms.Cast(Of Form), Function(f) f.Name = "TrainingResultsForm")
    End Sub

    ''' <summary>
    ''' A class output shows only its hit rate and count; the other cells stay empty.
    ''' </summary>
    Private Shared Sub Zeile(ByVal net As NNToolNet, ByVal zeile As DataGridViewRow, ByVal klasse As Boolean, ByVal anzahl As Integer, ParamArray werte() As Double)
        For k As Integer = 0 To 4
            If k = 0 Or Not klasse Then
                Assert.Equal(werte(k).ToString("F4", net.CultureInfo), zeile.Cells(k + 2).Value)
            Else
                Assert.Null(zeile.Cells(k + 2).Value)
            End If
        Next
        Assert.Equal(CStr(anzahl), zeile.Cells(7).Value)
    End Sub

    Private Shared Function Geoeffnet(ByVal name As String) As Form
        Return Application.OpenForms.Cast(Of Form).Single(Function(f) f.Name = name)
    End Function

    Private Shared Function Tabelle(ByVal fenster As Form, ByVal name As String) As DataGridView
        Return CType(fenster.Controls.Find(name, True)(0), DataGridView)
    End Function

    Private Shared Sub AlleSchliessen()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            f.Close()
        Next
    End Sub

End Class
