''' <summary>
''' Input optimisation of Net1 through InputOptimizer.
''' </summary>
Friend Class InputOptimizationForm

    ''' <summary>
    ''' Correlation of parameters (p, q) over the data.
    ''' </summary>
    Friend CrossCorrMatrix(,) As Double
    ''' <summary>
    ''' 1 keeps the link of (output, input) when inputs are switched off.
    ''' </summary>
    Friend IOFix(,) As Integer
    ''' <summary>
    ''' The optimizer of Net1 that ButtonAbschalten drives; it reads IOFix and CrossCorrMatrix of
    ''' this form through InpOptForm.
    ''' </summary>
    Private Optimizer As InputOptimizer

    Public Sub New()
        InitializeComponent()
        SetLabels()
        Optimizer = New InputOptimizer
        ReDim IOFix(Net1.OutputCount, Net1.InputCount)
        KorrelationenBerechnen()
        ' The per-output switch-off leaves at least one input; the total one has no such cap.
        NumericAnzahl.Maximum = Math.Max(1, Net1.InputCount - 1)
        GridsAnlegen()
        ZuordnungAnzeigen()
    End Sub

    ''' <summary>
    ''' CrossCorrMatrix(p, q) over the records in which both p and q hold a number. Class texts and
    ''' empty cells are left out, so a class parameter gets 0 (korrel gives 0 below 3 pairs).
    ''' </summary>
    Private Sub KorrelationenBerechnen()
        Dim i, p, q, n As Integer
        Dim s As String
        With Net1
            Dim werte(.NNDatages, .NNParamsges) As Double
            Dim zahl(.NNDatages, .NNParamsges) As Boolean
            Dim x(.NNDatages), y(.NNDatages) As Double
            For i = 1 To .NNDatages
                For p = 1 To .NNParamsges
                    s = .DataValue(i, p)
                    zahl(i, p) = IsNumeric(s)
                    If zahl(i, p) Then werte(i, p) = CDbl(s)
                Next
            Next
            ReDim CrossCorrMatrix(.NNParamsges, .NNParamsges)
            For p = 1 To .NNParamsges
                For q = p To .NNParamsges
                    n = 0
                    For i = 1 To .NNDatages
                        If zahl(i, p) And zahl(i, q) Then
                            n += 1
                            x(n) = werte(i, p)
                            y(n) = werte(i, q)
                        End If
                    Next
                    NNToolNet.korrel(n, x, y, CrossCorrMatrix(p, q))
                    CrossCorrMatrix(q, p) = CrossCorrMatrix(p, q)
                Next
            Next
        End With
    End Sub

    ''' <summary>
    ''' GridZuordnung: one row per output with its name, per input a column "E" & j with the
    ''' assignment and a check column "F" & j with the fix mark. GridErgebnis: one row per output
    ''' with its figures.
    ''' </summary>
    Private Sub GridsAnlegen()
        Dim i, j As Integer
        With GridZuordnung
            .Columns.Add("Ausgang", All_Labels(2268, language))
            .Columns("Ausgang").ReadOnly = True
            For j = 1 To Net1.InputCount
                .Columns.Add("E" & CStr(j), Net1.InputNames(j))
                .Columns("E" & CStr(j)).ReadOnly = True
                Dim fix As New DataGridViewCheckBoxColumn
                fix.Name = "F" & CStr(j)
                fix.HeaderText = All_Labels(4408, language)
                .Columns.Add(fix)
            Next
            For i = 1 To Net1.OutputCount
                .Rows.Add()
                .Rows(i - 1).Cells("Ausgang").Value = Net1.OutputNames(i)
                For j = 1 To Net1.InputCount
                    .Rows(i - 1).Cells("F" & CStr(j)).Value = False
                Next
            Next
        End With
        With GridErgebnis
            .Columns.Add("Ausgang", All_Labels(2268, language))
            .Columns.Add("LernSetCounts", All_Labels(2269, language))
            .Columns.Add("LernCorr", All_Labels(4409, language))
            .Columns.Add("LernErr", All_Labels(4410, language))
            .Columns.Add("TestSetCounts", All_Labels(2270, language))
            .Columns.Add("TestCorr", All_Labels(4411, language))
            .Columns.Add("TestErr", All_Labels(4412, language))
            .Columns.Add("ASwitchedOff", All_Labels(4413, language))
            For i = 1 To Net1.OutputCount
                .Rows.Add()
                .Rows(i - 1).Cells("Ausgang").Value = Net1.OutputNames(i)
            Next
        End With
    End Sub

    ''' <summary>
    ''' The assignment of Net1 as the documentation writes it: "X" linked, "-" switched off, "M".
    ''' </summary>
    Private Sub ZuordnungAnzeigen()
        Dim i, j As Integer
        Dim s As String
        For i = 1 To Net1.OutputCount
            For j = 1 To Net1.InputCount
                s = "X"
                If Net1.NNIOZuordnung(i, j) = 0 Then s = "-"
                If Net1.NNIOZuordnung(i, j) = 2 Then s = "M"
                GridZuordnung.Rows(i - 1).Cells("E" & CStr(j)).Value = s
            Next
        Next
    End Sub

    Private Sub ErgebnisAnzeigen()
        Dim i As Integer
        ' Learn leaves the arrays empty when the first statistics failed.
        If Optimizer.LernErr Is Nothing Then Exit Sub
        For i = 1 To Net1.OutputCount
            With GridErgebnis.Rows(i - 1)
                .Cells("LernSetCounts").Value = CStr(Optimizer.LernSetCounts(i))
                .Cells("LernCorr").Value = Sformat(Optimizer.LernCorr(i), 4)
                .Cells("LernErr").Value = Sformat(Optimizer.LernErr(i), 2)
                .Cells("TestSetCounts").Value = CStr(Optimizer.TestSetCounts(i))
                .Cells("TestCorr").Value = Sformat(Optimizer.TestCorr(i), 4)
                .Cells("TestErr").Value = Sformat(Optimizer.TestErr(i), 2)
                .Cells("ASwitchedOff").Value = CStr(Optimizer.ASwitchedOff(i))
            End With
        Next
    End Sub

    ''' <summary>
    ''' Takes the fix marks and settings, switches inputs off, retrains Net1 and shows the figures
    ''' and the new assignment.
    ''' </summary>
    Private Sub ButtonAbschalten_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonAbschalten.Click
        Dim i, j As Integer
        GridZuordnung.EndEdit()
        For i = 1 To Net1.OutputCount
            For j = 1 To Net1.InputCount
                IOFix(i, j) = 0
                If CBool(GridZuordnung.Rows(i - 1).Cells("F" & CStr(j)).Value) Then IOFix(i, j) = 1
            Next
        Next
        Me.Cursor = Cursors.WaitCursor
        With Optimizer
            .TotalSwitchOff = CheckBoxTotal.Checked
            .InputCorrGew = CDbl(NumericKorrGew.Value)
            .DataCountGew = CDbl(NumericAnzGew.Value)
            .Lernverlauf = CheckBoxLernverlauf.Checked
            .SwitchOff(CInt(NumericAnzahl.Value))
            .Learn()
        End With
        Me.Cursor = Cursors.Default
        ZuordnungAnzeigen()
        ErgebnisAnzeigen()
    End Sub

    Public Sub SetLabels()
        Me.Text = All_Labels(4401, language)
        LabelAnzahl.Text = All_Labels(4402, language)
        CheckBoxTotal.Text = All_Labels(4403, language)
        LabelKorrGew.Text = All_Labels(4404, language)
        LabelAnzGew.Text = All_Labels(4405, language)
        CheckBoxLernverlauf.Text = All_Labels(4406, language)
        ButtonAbschalten.Text = All_Labels(4407, language)
        GroupBoxZuordnung.Text = All_Labels(2200, language)
        GroupBoxErgebnis.Text = All_Labels(4414, language)
    End Sub

End Class
