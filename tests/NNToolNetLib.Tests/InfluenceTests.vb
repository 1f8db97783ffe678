''' <summary>
''' Influences through influ.exe and the influence window.
''' </summary>
Public Class InfluenceTests

    <Fact>
    Public Sub Influences_RankAndSignsFollowTheData()
        ' demo.pat: dy/dx1 = 6 * x1 (about 3 on average), dy/dx2 = -1.5
        Dim net As NNToolNet = Trainiert("demo.pat", 0, 4)
        ' The failure message is passed to the assertion, so it shows when the influences cannot
        ' be computed.
        Assert.True(net.CalcInfluencesF(), net.NNErrorMessage)
        Assert.Equal("x1", net.InputNodeNames(1))
        Assert.Equal("x2", net.InputNodeNames(2))
        ' With slopes of about 3 for x1 and -1.5 for x2, the ratio of absolute influences is near
        ' 2; the factor 1.5 leaves a margin.
        Assert.True(net.InfluenceAbs(1, 1) > 1.5 * net.InfluenceAbs(2, 1), net.InfluenceAbs(1, 1) & " / " & net.InfluenceAbs(2, 1))
        ' The signed influences follow the slopes: positive for x1 and negative for x2.
        Assert.True(net.Influence(1, 1) > 0)
        Assert.True(net.Influence(2, 1) < 0)
    End Sub

    <Fact>
    Public Sub EinflussAnalyse_ShowsTableAndChart()
        Dim net As NNToolNet = Trainiert("demo.pat", 0, 4)
        Assert.True(net.EinflussAnalyseF(), net.NNErrorMessage)
        Dim form As Form = Application.OpenForms.OfType(Of Form)().Single(Function(f) f.Name = "EinflussAnalyseForm")
        Try
            Dim tabelle As DataGridView = CType(form.Controls.Find("DGV1", True)(0), DataGridView)
            Assert.Equal(net.InputNodeCount, tabelle.RowCount)
            For i As Integer = 1 To 2
                Assert.Equal(net.InputNodeNames(i), tabelle.Rows(i - 1).Cells(1).Value)
                ' Columns 3 and 4 hold the signed and the absolute influence with three decimals.
                Assert.Equal(net.Influence(i, 1).ToString("F3"), tabelle.Rows(i - 1).Cells(3).Value)
                Assert.Equal(net.InfluenceAbs(i, 1).ToString("F3"), tabelle.Rows(i - 1).Cells(4).Value)
            Next
            Assert.NotNull(CType(form.Controls.Find("PictureBox1", True)(0), PictureBox).Image)
        Finally
            ' Closing in Finally keeps a failed run from leaving the window open, where the Single
            ' lookup in a later test would find two.
            form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub EinflussAnalyse_WithoutNet_FailsWithMessage151()
        Dim leer As New NNToolNet
        Assert.False(leer.EinflussAnalyseF())
        Assert.Equal(Label(151), leer.NNErrorMessage)
    End Sub

End Class
