''' <summary>
''' Variables shared by the net, the forms and the Excel module: language and label texts, the net
''' the windows show (Net1), colours and graphics mode from defaults.def, and the plot bitmaps of
''' the documentation.
''' </summary>
Friend Module ModuleCommonVariables

    ''' <summary>
    ''' Column of All_Labels: 3 German, 4 English.
    ''' </summary>
    Friend language As Integer = 4
    Friend All_Labels(,) As String
    ''' <summary>
    ''' The net that the windows and the Excel export work on; set by loading and training.
    ''' </summary>
    Friend Net1 As NNToolNet
    Friend CulInfo As Globalization.CultureInfo = Globalization.CultureInfo.CurrentCulture
    ''' <summary>
    ''' Edition of the library: 0 offers every function.
    ''' </summary>
    Friend VersionType As Integer = 0
    Friend InpOptForm As InputOptimizationForm

    'Farben (ARGB) aus defaults.def
    Friend eingangsparameterfarbe As Integer
    Friend ausgangsparameterfarbe As Integer
    Friend klassifikatorenfarbe As Integer
    Friend nonlinfarbe As Integer
    Friend ChartBackFarbe As Integer = Color.White.ToArgb()
    Friend AxisFarbe As Integer = Color.Black.ToArgb()
    Friend Linienfarbe(10) As Integer
    Friend GrafikModus As Integer

    ''' <summary>
    ''' Formats a number with the given count of decimals.
    ''' </summary>
    Friend Function Sformat(ByVal wert As Double, ByVal stellen As Integer) As String
        Return wert.ToString("F" & CStr(stellen), CulInfo)
    End Function

#Region "Plots der Lern- und Testsatzergebnisse"

    ''' <summary>
    ''' Numeric value of a result cell of output q. A class output gives the number of its class.
    ''' </summary>
    Private Function ErgebnisWert(ByVal q As Integer, ByVal s As String) As Single
        Dim j As Integer
        If Net1.OutputClassCount(q) > 0 Then
            For j = 1 To Net1.OutputClassCount(q)
                If Net1.OutputClNames(q, j) = s Then Return j
            Next
            Return 0
        End If
        Return CSng(s)
    End Function

    ''' <summary>
    ''' Scatter plot of measured (X) against predicted (Y) values of output q, for the learn set
    ''' or the test set of Net1.
    ''' </summary>
    Friend Function ScatterPlotFuellen(ByVal q As Integer, ByVal Lernset As Boolean) As ScatterPlotForm
        Dim i As Integer
        Dim spf As New ScatterPlotForm
        Dim werte(,) As String
        Dim zeiger(,) As Integer
        With Net1
            If Lernset Then
                spf.PointsCount = .LernSetCounts(q)
                werte = .LernSetResults : zeiger = .LernSetPointer
                spf.RCoeff = .LernSetCorrelation(q)
                spf.A0Coeff = .LernSetACoefficient(q)
                spf.A1Coeff = .LernSetBCoefficient(q)
                spf.Text = All_Labels(2203, language) & ": " & .OutputNames(q)
            Else
                spf.PointsCount = .TestSetCounts(q)
                werte = .TestSetResults : zeiger = .TestSetPointer
                spf.RCoeff = .TestSetCorrelation(q)
                spf.A0Coeff = .TestSetACoefficient(q)
                spf.A1Coeff = .TestSetBCoefficient(q)
                spf.Text = All_Labels(2206, language) & ": " & .OutputNames(q)
            End If
            For i = 1 To spf.PointsCount
                spf.XValues(i) = ErgebnisWert(q, werte(i, 2 * q - 1))
                spf.YValues(i) = ErgebnisWert(q, werte(i, 2 * q))
                spf.DataSetIndex(i) = zeiger(i, q)
            Next
            spf.Parametername = .OutputNames(q)
            ' Class outputs have no regression line.
            spf.SquarePlot = (.OutputClassCount(q) = 0)
        End With
        Return spf
    End Function

    ''' <summary>
    ''' Time-series plot of output q over the records of the learn set or the test set: line 1
    ''' measured, line 2 predicted.
    ''' </summary>
    Friend Function VerlaufsPlotFuellen(ByVal q As Integer, ByVal Lernset As Boolean) As VerlaufsPlotForm
        Dim i As Integer
        Dim vpf As New VerlaufsPlotForm
        Dim werte(,) As String
        Dim zeiger(,) As Integer
        With Net1
            If Lernset Then
                vpf.PointsCount = .LernSetCounts(q)
                werte = .LernSetResults : zeiger = .LernSetPointer
                vpf.RCoeff = .LernSetCorrelation(q)
                vpf.Text = All_Labels(2204, language) & ": " & .OutputNames(q)
            Else
                vpf.PointsCount = .TestSetCounts(q)
                werte = .TestSetResults : zeiger = .TestSetPointer
                vpf.RCoeff = .TestSetCorrelation(q)
                vpf.Text = All_Labels(2207, language) & ": " & .OutputNames(q)
            End If
            vpf.LinesCount = 2
            vpf.LineNames(1) = All_Labels(977, language)
            vpf.LineNames(2) = All_Labels(979, language)
            For i = 1 To vpf.PointsCount
                vpf.YValues(1, i) = ErgebnisWert(q, werte(i, 2 * q - 1))
                vpf.YValues(2, i) = ErgebnisWert(q, werte(i, 2 * q))
                vpf.DataSetIndex(i) = zeiger(i, q)
            Next
            vpf.Parametername = .OutputNames(q)
        End With
        Return vpf
    End Function

    Friend Function ScatterPlotLernsetBitMap(ByVal q As Integer) As Bitmap
        Using spf As ScatterPlotForm = ScatterPlotFuellen(q, True)
            Return spf.GenerateBitmap()
        End Using
    End Function

    Friend Function ScatterPlotTestsetBitMap(ByVal q As Integer) As Bitmap
        Using spf As ScatterPlotForm = ScatterPlotFuellen(q, False)
            Return spf.GenerateBitmap()
        End Using
    End Function

    Friend Function VerlaufsPlotLernsetBitMap(ByVal q As Integer) As Bitmap
        Using vpf As VerlaufsPlotForm = VerlaufsPlotFuellen(q, True)
            Return vpf.GenerateBitmap()
        End Using
    End Function

    Friend Function VerlaufsPlotTestsetBitMap(ByVal q As Integer) As Bitmap
        Using vpf As VerlaufsPlotForm = VerlaufsPlotFuellen(q, False)
            Return vpf.GenerateBitmap()
        End Using
    End Function

#End Region

#Region "Einflussdiagramm"

    ''' <summary>
    ''' Bar chart of the normalised influences of all input nodes on output node q of Net1, one
    ''' bar per input node, positive to the right. CalcInfluencesF must have run.
    ''' </summary>
    Friend Function EinflussPlotBitMap(ByVal q As Integer) As Bitmap
        Dim i As Integer
        Dim anz As Integer = Net1.InputNodeCount
        Dim zeilenhoehe As Integer = 22
        Dim bm As New Bitmap(600, 60 + anz * zeilenhoehe + 20)
        Dim fnt As New Font("arial", 9)
        Dim titlefnt As New Font("arial", 12)
        Dim mitte As Single = 400
        Dim breite As Single = 180
        Dim maxwert As Single = 0
        Dim wert As Single
        Dim name As String

        For i = 1 To anz
            If Math.Abs(Net1.NormInfluence(i, q)) > maxwert Then maxwert = Math.Abs(Net1.NormInfluence(i, q))
        Next
        If maxwert = 0 Then maxwert = 1

        Using gr As Graphics = Graphics.FromImage(bm)
            gr.Clear(Color.FromArgb(ChartBackFarbe))
            gr.DrawString(All_Labels(2209, language) & ": " & Net1.OutputNodeNames(q), titlefnt, Brushes.Black, 10, 10)
            Using balken As New SolidBrush(Color.FromArgb(Linienfarbe(1))), achse As New Pen(Color.FromArgb(AxisFarbe), 1)
                For i = 1 To anz
                    wert = Net1.NormInfluence(i, q)
                    Dim y As Single = 50 + (i - 1) * zeilenhoehe
                    name = Net1.InputNodeNames(i)
                    If Net1.InputNodeClassText(i) <> "" Then name = name & " = " & Net1.InputNodeClassText(i)
                    gr.DrawString(name, fnt, Brushes.Black, 10, y + 3)
                    Dim laenge As Single = breite * wert / maxwert
                    If laenge >= 0 Then
                        gr.FillRectangle(balken, mitte, y + 3, laenge, zeilenhoehe - 6)
                    Else
                        gr.FillRectangle(balken, mitte + laenge, y + 3, -laenge, zeilenhoehe - 6)
                    End If
                    gr.DrawString(Sformat(wert, 3), fnt, Brushes.Black, 220, y + 3)
                Next
                gr.DrawLine(achse, mitte, 45, mitte, 50 + anz * zeilenhoehe)
            End Using
        End Using
        Return bm
    End Function

#End Region

End Module
