''' <summary>
''' Influences of the inputs of Net1 on its outputs: the table of the mean influences of every
''' input node on every output node, and the influence chart of the chosen output node.
''' CalcInfluencesF of Net1 must have run.
''' </summary>
Friend Class EinflussAnalyseForm

    '**************************************************************************
    '*                                                                        *
    '*      Procedure Class_Initialize                                        *
    '*                                                                        *
    '**************************************************************************
    Public Sub New()
        InitializeComponent()
        ' SetLabels has to run after InitializeComponent, because the group boxes and label it
        ' sets are only created there.
        SetLabels()
    End Sub

    '**************************************************************************
    '*                                                                        *
    '*      Procedure MittlereEinfluesseAusgabe                               *
    '*                                                                        *
    '**************************************************************************
    Public Sub MittlereEinfluesseAusgabe()
        Dim i, q, z As Integer
        Dim ni As Integer = Net1.InputNodeCount
        With Me.DGV1
            ' One block of rows per output node, one row per input node in it.
            .RowCount = Net1.OutputNodeCount * ni
            ' The first three columns identify the row (output node, input node, class text of the
            ' input node). The four columns after them hold the influence values.
            .ColumnCount = 7
            .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
            ' Column 0 and Label1 share label 2268, and column 1 uses label 2288.
            .Columns(0).Name = All_Labels(2268, language)
            .Columns(1).Name = All_Labels(2288, language)
            .Columns(2).Name = All_Labels(4306, language)
            .Columns(3).Name = All_Labels(4302, language)
            .Columns(4).Name = All_Labels(4303, language)
            .Columns(5).Name = All_Labels(4304, language)
            .Columns(6).Name = All_Labels(4305, language)
            .Columns(0).Width = 160
            .Columns(1).Width = 160
            For i = 2 To .ColumnCount - 1
                .Columns(i).Width = 110
            Next
        End With
        With Net1
            For q = 1 To .OutputNodeCount
                For i = 1 To ni
                    ' Rows are zero-based, so the row index is the block offset plus i - 1. For
                    ' example, with ni = 4, q = 2 and i = 3 this gives z = 4 + 3 - 1 = 6, which is
                    ' the third row of the second block.
                    z = (q - 1) * ni + i - 1
                    Me.DGV1.Rows(z).Cells(0).Value = .OutputNodeNames(q)
                    Me.DGV1.Rows(z).Cells(1).Value = .InputNodeNames(i)
                    Me.DGV1.Rows(z).Cells(2).Value = .InputNodeClassText(i)
                    ' The influence arrays are indexed as (input node, output node), the reverse
                    ' order of the loops.
                    Me.DGV1.Rows(z).Cells(3).Value = Sformat(.Influence(i, q), 3)
                    Me.DGV1.Rows(z).Cells(4).Value = Sformat(.InfluenceAbs(i, q), 3)
                    Me.DGV1.Rows(z).Cells(5).Value = Sformat(.NormInfluence(i, q), 3)
                    Me.DGV1.Rows(z).Cells(6).Value = Sformat(.NormInfluenceAbs(i, q), 3)
                Next i
            Next q
        End With
        ' This leaves the table with no row highlighted when it is first shown.
        Me.DGV1.ClearSelection()
    End Sub

    '**************************************************************************
    '*                                                                        *
    '*      Procedure EinflussAnalyseAusgabe                                  *
    '*                                                                        *
    '**************************************************************************
    Public Sub EinflussAnalyseAusgabe()
        Dim q As Integer
        ' Choosing an output node draws its chart, see ComboBox1_SelectedIndexChanged.
        With Me.ComboBox1
            ' Clearing first keeps a repeated call from adding each output node twice.
            .Items.Clear()
            For q = 1 To Net1.OutputNodeCount
                .Items.Add(Net1.OutputNodeNames(q))
            Next q
            ' Setting the index raises SelectedIndexChanged, which draws the chart of output node
            ' 1. If there are no output nodes, the list stays empty and no chart is drawn.
            If .Items.Count > 0 Then .SelectedIndex = 0
        End With
    End Sub

    '**************************************************************************
    '*                                                                        *
    '*      Procedure ComboBox1_SelectedIndexChanged                          *
    '*                                                                        *
    '**************************************************************************
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' The index is -1 when nothing is selected, and in that case the current chart is kept.
        If ComboBox1.SelectedIndex < 0 Then Exit Sub
        ' The old bitmap is disposed before a new one replaces it, so switching output nodes does
        ' not pile up undisposed images. The PictureBox keeps the new bitmap until the next
        ' selection.
        If PictureBox1.Image IsNot Nothing Then PictureBox1.Image.Dispose()
        ' Item 0 is output node 1.
        PictureBox1.Image = EinflussPlotBitMap(ComboBox1.SelectedIndex + 1)
    End Sub

    '***************************************************************
    '*                                                                       *
    '*      Procedure SetLabels                                                                              *
    '*                                                                       *
    '***************************************************************
    Public Sub SetLabels()
        ' The window title and GroupBox2 both use label 2209.
        Me.Text = All_Labels(2209, language)
        GroupBox1.Text = All_Labels(4301, language)
        GroupBox2.Text = All_Labels(2209, language)
        Label1.Text = All_Labels(2268, language)
    End Sub

End Class
