''' <summary>
''' The training results window shows the net's figures and opens the plots of the chosen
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

    <Fact>
    Public Sub TestSetPlots_OfOneClass_AreDrawn()
        Dim net As NNToolNet = EineKlasseImTestSet()
        Try
            Assert.True(net.ShowTrainingResults(), net.NNErrorMessage)
            Dim fenster As Form = Geoeffnet("TrainingResultsForm")
            CType(fenster.Controls.Find("ButtonScatterTest", True)(0), Button).PerformClick()
            Dim plot As Object = Geoeffnet("ScatterPlotForm")
            ' A class output has no square plot; all points lie on one spot.
            Assert.False(plot.SquarePlot)
            Zeigen()
            Dim bild As PictureBox = CType(plot.Controls.Find("PictureBox1", True)(0), PictureBox)
            ' A right click without a drag marks no zoom box: the window still shows the points.
            Ausloesen(bild, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 300, 200, 0))
            Ausloesen(bild, "OnMouseUp", New MouseEventArgs(MouseButtons.Right, 1, 300, 200, 0))
            Dim schirm As New Drawing.Bitmap(bild.Width, bild.Height)
            bild.DrawToBitmap(schirm, New Drawing.Rectangle(0, 0, bild.Width, bild.Height))
            Assert.True(Gezeichnet(schirm))
            ' Copy draws the same points.
            Assert.True(Gezeichnet(plot.GenerateBitmap()))
            ' Measured and predicted series are equal everywhere.
            CType(fenster.Controls.Find("ButtonVerlaufTest", True)(0), Button).PerformClick()
            Dim verlauf As Object = Geoeffnet("VerlaufsPlotForm")
            Assert.True(Gezeichnet(verlauf.GenerateBitmap()))
        Finally
            AlleSchliessen()
        End Try
    End Sub

    <Fact>
    Public Sub TimeSeriesScrollBar_ShiftsTheZoomedRange()
        Dim net As NNToolNet = EineKlasseImTestSet()
        Try
            Assert.True(net.ShowTrainingResults(), net.NNErrorMessage)
            CType(Geoeffnet("TrainingResultsForm").Controls.Find("ButtonVerlaufLern", True)(0), Button).PerformClick()
            Dim plot As Form = Geoeffnet("VerlaufsPlotForm")
            Zeigen()
            Dim von As TextBox = CType(plot.Controls.Find("TextBox1", True)(0), TextBox)
            Dim bis As TextBox = CType(plot.Controls.Find("TextBox2", True)(0), TextBox)
            ' The chart takes a typed range at its next paint.
            von.Text = "11" : bis.Text = "20"
            plot.Invalidate(True)
            Zeigen()
            ' 45 learn records: thumb position 400 is record 19, and the range keeps its ten records.
            Dim leiste As HScrollBar = CType(plot.Controls.Find("HScrollBar1", True)(0), HScrollBar)
            leiste.Value = 400
            Ausloesen(leiste, "OnScroll", New ScrollEventArgs(ScrollEventType.EndScroll, 400))
            Assert.Equal("19", von.Text)
            Assert.Equal("28", bis.Text)
        Finally
            AlleSchliessen()
        End Try
    End Sub

    ''' <summary>
    ''' A net with the class output of klassen.pat whose test set is five records of class tief,
    ''' far from the class border, so measured and predicted are the same class everywhere.
    ''' </summary>
    Private Shared Function EineKlasseImTestSet() As NNToolNet
        Dim net As New NNToolNet
        Assert.True(net.NNOpenPatfileF(Kopie("klassen.pat")))
        net.Ausgang(3)
        net.TestSetMode = 2
        For Each i As Integer In {9, 11, 28, 37, 41}
            net.LernTestEinteilung(i, 1) = 2
        Next
        Assert.True(net.LernenF(), net.NNErrorMessage)
        Return net
    End Function

    ''' <summary>
    ''' Lets the window that was just opened appear and paint, as it does before a user can click.
    ''' </summary>
    Private Shared Sub Zeigen()
        For k As Integer = 1 To 10
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Next
    End Sub

    ''' <summary>
    ''' Raises a mouse or scroll event of a control as the user's input does.
    ''' </summary>
    Private Shared Sub Ausloesen(ByVal c As Control, ByVal name As String, ByVal e As EventArgs)
        c.GetType().GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {e})
    End Sub

    ''' <summary>
    ''' True when the chart area below the title holds anything but the background.
    ''' </summary>
    Private Shared Function Gezeichnet(ByVal bm As Drawing.Bitmap) As Boolean
        Dim grund As Drawing.Color = bm.GetPixel(bm.Width - 1, bm.Height - 1)
        For x As Integer = 0 To bm.Width - 1 Step 2
            For y As Integer = 60 To bm.Height - 1 Step 2
                If bm.GetPixel(x, y) <> grund Then Return True
            Next
        Next
        Return False
    End Function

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
