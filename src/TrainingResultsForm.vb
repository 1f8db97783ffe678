''' <summary>
''' Training results of Net1: hidden nodes and iterations per output node, the learn- and
''' test-set figures per output, the plots of the chosen output and the export of both sets.
''' </summary>
Friend Class TrainingResultsForm

    ''' <summary>
    ''' Column headings of the learn- and test-set tables, as on the statistics sheets of the
    ''' documentation.
    ''' </summary>
    Private StatistikSpalten() As Integer = {2267, 2268, 2273, 2275, 2276, 2277, 2278, 2279}

    ''' <summary>
    ''' Computes the learn- and test-set figures of Net1, fills the tables and shows the window.
    ''' ReturnParam is False if the figures cannot be computed; the window is not shown then and
    ''' Net1.NNErrorMessage tells why.
    ''' </summary>
    Public Sub New(ByRef ReturnParam As Boolean)
        InitializeComponent()
        ReturnParam = False
        ' Computed every time, so a net trained again shows its present figures.
        If Not Net1.CalcLernTestSetF() Then
            Me.Dispose()
            Exit Sub
        End If
        SetLabels()
        TabellenFuellen()
        Me.Show()
        ReturnParam = True
    End Sub

    Private Sub SetLabels()
        Me.Text = All_Labels(4201, language) & ": " & Net1.applicationname
        Label1.Text = All_Labels(2268, language)
        GroupBox1.Text = All_Labels(4202, language)
        GroupBox2.Text = All_Labels(2202, language)
        GroupBox3.Text = All_Labels(2205, language)
        ButtonScatterLern.Text = All_Labels(2203, language)
        ButtonVerlaufLern.Text = All_Labels(2204, language)
        ButtonScatterTest.Text = All_Labels(2206, language)
        ButtonVerlaufTest.Text = All_Labels(2207, language)
        ButtonLernExcel.Text = All_Labels(4203, language)
        ButtonTestExcel.Text = All_Labels(4204, language)
    End Sub

    Private Sub TabellenFuellen()
        Dim q As Integer
        Dim spalten() As Integer = {2267, 2268, 2271, 2272}
        With DGV1
            .ColumnCount = spalten.Length
            For q = 0 To spalten.Length - 1
                .Columns(q).HeaderText = All_Labels(spalten(q), language)
            Next
            .RowCount = Net1.OutputNodeCount
            For q = 1 To Net1.OutputNodeCount
                .Rows(q - 1).Cells(0).Value = CStr(q)
                .Rows(q - 1).Cells(1).Value = Net1.OutputNodeNames(q)
                .Rows(q - 1).Cells(2).Value = CStr(Net1.OutputNodeInnerNodes(q))
                .Rows(q - 1).Cells(3).Value = CStr(Net1.OutputNodeIterations(q))
            Next
        End With
        StatistikFuellen(DGV2, True)
        StatistikFuellen(DGV3, False)
        With ComboBox1
            .Items.Clear()
            For q = 1 To Net1.OutputCount
                .Items.Add(Net1.OutputNames(q))
            Next
            .SelectedIndex = 0
        End With
    End Sub

    ''' <summary>
    ''' One row per output: correlation (for a class output the hit rate), relative and absolute
    ''' error, coefficients A and B, records. A class output has no error and no regression line,
    ''' so those cells stay empty, as on the documentation's sheets.
    ''' </summary>
    Private Sub StatistikFuellen(ByVal dgv As DataGridView, ByVal Lernset As Boolean)
        Dim q, k As Integer
        Dim werte() As Double
        Dim anzahl As Integer
        With dgv
            .ColumnCount = StatistikSpalten.Length
            For k = 0 To StatistikSpalten.Length - 1
                .Columns(k).HeaderText = All_Labels(StatistikSpalten(k), language)
            Next
            .RowCount = Net1.OutputCount
            For q = 1 To Net1.OutputCount
                If Lernset Then
                    werte = New Double() {Net1.LernSetCorrelation(q), Net1.LernSetRelativeError(q), Net1.LernSetAbsoluteError(q), Net1.LernSetACoefficient(q), Net1.LernSetBCoefficient(q)}
                    anzahl = Net1.LernSetCounts(q)
                Else
                    werte = New Double() {Net1.TestSetCorrelation(q), Net1.TestSetRelativeError(q), Net1.TestSetAbsoluteError(q), Net1.TestSetACoefficient(q), Net1.TestSetBCoefficient(q)}
                    anzahl = Net1.TestSetCounts(q)
                End If
                .Rows(q - 1).Cells(0).Value = CStr(q)
                .Rows(q - 1).Cells(1).Value = Net1.OutputNames(q)
                For k = 0 To werte.Length - 1
                    If k = 0 Or Net1.OutputClassCount(q) = 0 Then .Rows(q - 1).Cells(k + 2).Value = Sformat(werte(k), 4)
                Next
                .Rows(q - 1).Cells(7).Value = CStr(anzahl)
            Next
        End With
    End Sub

    ''' <summary>
    ''' The chosen output, 1 to OutputCount.
    ''' </summary>
    Private Function Ausgang() As Integer
        Return ComboBox1.SelectedIndex + 1
    End Function

    Private Sub ButtonScatterLern_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonScatterLern.Click
        ScatterPlotFuellen(Ausgang, True).Show()
    End Sub

    Private Sub ButtonVerlaufLern_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonVerlaufLern.Click
        VerlaufsPlotFuellen(Ausgang, True).Show()
    End Sub

    Private Sub ButtonScatterTest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonScatterTest.Click
        ScatterPlotFuellen(Ausgang, False).Show()
    End Sub

    Private Sub ButtonVerlaufTest_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonVerlaufTest.Click
        VerlaufsPlotFuellen(Ausgang, False).Show()
    End Sub

    Private Sub ButtonLernExcel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonLernExcel.Click
        LernSetToExcel()
    End Sub

    Private Sub ButtonTestExcel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonTestExcel.Click
        TestSetToExcel()
    End Sub

End Class
