''' <summary>
''' Ranks a network's inputs by their influence on its outputs, cuts the lowest-ranked
''' input-to-output links, then retrains and records how the pruned network performs. SwitchOff asks
''' Net1 for fresh influences and folds them through CalcInfluence into one value per input and
''' output. It then scores each input and zeroes entries of Net1.NNIOZuordnung, either per output
''' or, when TotalSwitchOff is set, across all outputs. Learn retrains Net1, and
''' GetPerformanceValues copies its errors, correlations, counts and link matrix into the public
''' arrays. Arrays are sized from Net1 at construction and indexed from 1.
''' </summary>
Friend Class InputOptimizer
    Public Sub New()
        With Net1
            ReDim NormInfluence(.InputNodeCount, .OutputNodeCount)
            ReDim NormInfluenceAbs(.InputNodeCount, .OutputNodeCount)
            ReDim NormInfluenceAbsParameter(.InputNodeCount, .OutputNodeCount)
            ReDim IOZuordnung(.OutputCount, .InputCount)
        End With
    End Sub
    Public NormInfluence(,) As Double
    Public NormInfluenceAbs(,) As Double
    ''' <summary>
    ''' Built by CalcInfluence as [input, output]. Although it is sized by node counts, only rows 1
    ''' to InputCount and columns 1 to OutputCount end up holding per-parameter values.
    ''' </summary>
    Public NormInfluenceAbsParameter(,) As Double
    Private SortPointer() As Integer
    Private SortField() As Single
    Private SwitchOffByAbs As Boolean = True
    Public TestErr As Double()
    Public TestCorr As Double()
    Public TestSetCounts As Integer()
    Public LernErr As Double()
    Public LernCorr As Double()
    Public LernSetCounts As Integer()
    Public Lernverlauf As Boolean = False
    ''' <summary>
    ''' Snapshot of Net1.NNIOZuordnung as [output, input], taken after each successful Learn; a zero
    ''' marks a switched-off link.
    ''' </summary>
    Public IOZuordnung As Integer(,)
    ''' <summary>
    ''' False ranks and cuts inputs separately for each output; True ranks each input by its largest
    ''' influence over all outputs and cuts it for every output.
    ''' </summary>
    Public TotalSwitchOff As Boolean = False
    ''' <summary>
    ''' Weight of an input's largest absolute cross-correlation with other active inputs in the
    ''' score. With this and DataCountGew at their default 0, the ranking rests on influence alone.
    ''' </summary>
    Public InputCorrGew As Double = 0
    Public DataCountGew As Double = 0
    Private MaxInfluence As Double()
    Public ASwitchedOff As Integer()
    Public MinSwitchOff As Integer = 0
    ''' <summary>
    ''' Zeroes links so that SwitchOffCount more inputs go off; an entry with IOFix = 1 is never
    ''' zeroed. The score is 10 × influence + InputCorrGew × maxcorr + DataCountGew × KBez, so with
    ''' both weights at 0, influences 0.8 and 0.3 score 8 and 3.
    ''' </summary>
    Public Sub SwitchOff(ByVal SwitchOffCount As Integer)
        Net1.EinflussAnalyseSetpoint = False
        Dim k As Boolean = Net1.CalcInfluencesF()
        ' Without fresh influences there is no ranking, so nothing is switched off.
        If k = False Then Exit Sub
        CalcInfluence()
        Dim Ai As Integer
        Dim Ao As Integer
        Dim SwitchOffLimit As Integer
        Dim Index As Integer
        Dim i, j, kk As Integer
        Dim maxcorr As Double
        Dim dcorr As Double
        Dim KBez As Double
        With Net1
            ReDim SortPointer(.InputCount)
            ReDim SortField(.InputCount)
            If TotalSwitchOff = False Then
                For i = 1 To .OutputCount
                    'maximale Korre jeder Eingangsgröße den Eingangsgrößen berechnen
                    For j = 1 To .InputCount
                        maxcorr = 0
                        ' Only inputs still active for this output take part, so an input is not
                        ' scored against one that is already removed.
                        For kk = 1 To .InputCount
                            If kk <> j And .NNIOZuordnung(i, kk) > 0 Then
                                dcorr = Math.Abs(InpOptForm.CrossCorrMatrix(.InputParentIndex(j), .InputParentIndex(kk)))
                                If dcorr > maxcorr Then
                                    maxcorr = dcorr
                                End If
                            End If
                        Next
                        ' With NNAnzahl 800 and NNDatages 1000, KBez is 0.8.
                        KBez = CDbl(.NNAnzahl(.InputParentIndex(j))) / .NNDatages
                        SortField(j) = 10 * NormInfluenceAbsParameter(j, i) + InputCorrGew * maxcorr + DataCountGew * KBez
                    Next
                    NNToolNet.Sorter(SortField, .InputCount, 0, 0, SortPointer)


                    Ai = 0
                    Ao = 0
                    For j = 1 To .InputCount
                        If InpOptForm.IOFix(i, j) = 1 Then
                            Ao += 1 'Anzahl der abgeschalteten Eingänge ermitteln
                        End If
                        If .NNIOZuordnung(i, j) = 0 Then
                            Ai += 1
                        End If
                    Next
                    ' Adding Ai lets the walk pass inputs that are already off, which are zeroed
                    ' again and counted, and still reach others. For example, 10 inputs with Ai 2
                    ' and SwitchOffCount 3 give a limit of 5, while SwitchOffCount 9 gives 11,
                    ' capped to 9.
                    SwitchOffLimit = SwitchOffCount + Ai
                    If SwitchOffLimit >= .InputCount Then
                        SwitchOffLimit = .InputCount - 1
                    End If
                    Index = 0
                    ' Walks from the last sorted slot backwards. Fixed inputs are skipped without
                    ' counting toward the limit.
                    For j = 1 To .InputCount
                        kk = SortPointer(.InputCount + 1 - j)
                        If InpOptForm.IOFix(i, kk) = 0 Then
                            .NNIOZuordnung(i, kk) = 0
                            Index += 1
                        End If
                        If Index = SwitchOffLimit Then Exit For
                    Next
                Next i
            End If
            If TotalSwitchOff = True Then
                ReDim MaxInfluence(.InputCount)
                For j = 1 To .InputCount
                    MaxInfluence(j) = 0
                    For i = 1 To .OutputCount
                        If NormInfluenceAbsParameter(j, i) > MaxInfluence(j) Then MaxInfluence(j) = NormInfluenceAbsParameter(j, i)
                    Next
                Next
                For j = 1 To .InputCount
                    'maximale Korre jeder Eingangsgröße den Eingangsgrößen berechnen
                    maxcorr = 0
                    For kk = 1 To .InputCount
                        ' In this mode only output 1's active links decide which inputs count
                        ' toward maxcorr.
                        If kk <> j And .NNIOZuordnung(1, kk) > 0 Then
                            dcorr = Math.Abs(InpOptForm.CrossCorrMatrix(.InputParentIndex(j), .InputParentIndex(kk)))
                            If dcorr > maxcorr Then
                                maxcorr = dcorr
                            End If
                        End If
                    Next
                    KBez = CDbl(.NNAnzahl(.InputParentIndex(j))) / .NNDatages
                    SortField(j) = 10 * MaxInfluence(j) + InputCorrGew * maxcorr + DataCountGew * KBez
                Next
                NNToolNet.Sorter(SortField, .InputCount, 0, 0, SortPointer)

                ' Inputs already off for every output have no influence left and rank lowest, so
                ' Ai of them are added to the limit, as per output above. The cap keeps the index
                ' at 1 or above.
                Ai = 0
                For j = 1 To .InputCount
                    Ao = 0
                    For i = 1 To .OutputCount
                        If .NNIOZuordnung(i, j) > 0 Then Ao += 1
                    Next
                    If Ao = 0 Then Ai += 1
                Next
                SwitchOffLimit = SwitchOffCount + Ai
                If SwitchOffLimit > .InputCount Then SwitchOffLimit = .InputCount
                ' Each selected input is cut for every output where it is not fixed. Here j counts
                ' every slot, fixed or not, unlike the per-output walk.
                For j = 1 To SwitchOffLimit
                    kk = SortPointer(.InputCount + 1 - j)
                    For i = 1 To .OutputCount
                        If InpOptForm.IOFix(i, kk) = 0 Then
                            .NNIOZuordnung(i, kk) = 0
                        End If
                    Next
                Next

            End If
        End With
    End Sub
    ''' <summary>
    ''' Works in two passes. In the first, a plain input (InputClNum 0) takes the absolute influence
    ''' of its single node, while a class input takes the spread of its nodes' signed influences;
    ''' for example, 0.2, -0.1 and 0.5 give 0.6. In the second, each row is collapsed in place per
    ''' output, and a class output takes the largest value over its nodes.
    ''' </summary>
    Private Sub CalcInfluence()
        With Net1
            Dim i, j, cpos As Integer
            Dim cmax As Double
            Dim a As Double
            For i = 1 To .InputNodeCount
                For j = 1 To .OutputNodeCount
                    NormInfluence(i, j) = .NormInfluence(i, j)
                    NormInfluenceAbs(i, j) = .NormInfluenceAbs(i, j)
                Next
            Next
            'Eingangsparameter
            For j = 1 To .OutputNodeCount
                ' cpos tracks the node row: it advances by one for each plain input and by
                ' InputClNum(i) for each class input.
                cpos = 0
                For i = 1 To .InputCount
                    If .InputClNum(i) = 0 Then
                        cpos = cpos + 1
                        a = NormInfluenceAbs(cpos, j)
                    Else
                        Dim dmin As Double
                        Dim dmax As Double
                        dmin = Double.MaxValue
                        dmax = Double.MinValue
                        For k As Integer = 1 To .InputClNum(i)
                            cpos = cpos + 1
                            If NormInfluence(cpos, j) < dmin Then dmin = NormInfluence(cpos, j)
                            If NormInfluence(cpos, j) > dmax Then dmax = NormInfluence(cpos, j)
                        Next
                        a = Math.Abs(dmax - dmin)
                    End If
                    NormInfluenceAbsParameter(i, j) = a
                Next
            Next
            'Ausgangsparameter
            For i = 1 To .InputCount
                ' This pass works in place. Because cpos is never below j, column j is overwritten
                ' only after it has been read, and all later reads lie beyond it.
                cpos = 0
                For j = 1 To .OutputCount
                    If .OutputClNum(j) = 0 Then
                        cpos = cpos + 1
                        a = NormInfluenceAbsParameter(i, cpos)
                    Else
                        cmax = Double.MinValue
                        For k As Integer = 1 To .OutputClNum(j)
                            cpos = cpos + 1
                            If NormInfluenceAbsParameter(i, cpos) > cmax Then cmax = NormInfluenceAbsParameter(i, cpos)
                        Next
                        a = cmax
                    End If
                    NormInfluenceAbsParameter(i, j) = a
                Next
            Next
        End With
    End Sub
    ''' <summary>
    ''' Trains with LernenUnVisible set to the opposite of Lernverlauf. If the learning and test set
    ''' evaluation fails, it shows Net1.NNErrorMessage and leaves the performance arrays as they
    ''' were.
    ''' </summary>
    Public Sub Learn()
        Net1.LernenUnVisible = False
        If Lernverlauf = False Then Net1.LernenUnVisible = True
        Net1.LernenF()
        Dim ok As Boolean = Net1.CalcLernTestSetF()
        If ok = False Then
            MsgBox(Net1.NNErrorMessage)
            Exit Sub
        End If
        Call GetPerformanceValues()
    End Sub
    ''' <summary>
    ''' The result arrays get a fresh ReDim, so earlier values are dropped, and index 0 stays
    ''' unused. IOZuordnung is not resized here and keeps the constructor's dimensions.
    ''' </summary>
    Private Sub GetPerformanceValues()
        Dim i, j As Integer
        With Net1
            ReDim TestErr(.OutputCount)
            ReDim TestCorr(.OutputCount)
            ReDim TestSetCounts(.OutputCount)
            ReDim LernErr(.OutputCount)
            ReDim LernCorr(.OutputCount)
            ReDim LernSetCounts(.OutputCount)
            ReDim ASwitchedOff(.OutputCount)
            For i = 1 To .OutputCount
                TestErr(i) = .TestSetRelativeError(i)
                TestCorr(i) = .TestSetCorrelation(i)
                TestSetCounts(i) = .TestSetCounts(i)
                LernErr(i) = .LernSetRelativeError(i)
                LernCorr(i) = .LernSetCorrelation(i)
                LernSetCounts(i) = .LernSetCounts(i)
            Next
            For i = 1 To .OutputCount
                For j = 1 To .InputCount
                    IOZuordnung(i, j) = .NNIOZuordnung(i, j)
                Next
            Next
            For i = 1 To .OutputCount
                ASwitchedOff(i) = 0
                For j = 1 To .InputCount
                    If .NNIOZuordnung(i, j) = 0 Then ASwitchedOff(i) += 1
                Next
            Next
        End With
    End Sub
End Class
