' Runs an external influence program through a task file and reads the resulting sensitivities
' back per flattened input node and output. It also counts usable rows per output, picks a
' transformation type for each column, and expands columns into time-shifted copies. The
' time-shifted copies are made by rebuilding every per-column array and then the string data
' matrix `a`. Other members export the data with flagged outlier cells blanked, and run one
' forward pass of the net. These members share class-level arrays indexed from 1: `a` (an empty
' string means missing), `clnum` (class counts), the per-column statistics, and the input and
' output maps `inpzuord`/`outzuord`. `SetTotzeiten` must run after `TotZeitArray` is filled,
' because it resizes everything and then calls `set_delay_data`.
Imports System.io
Imports System.Math

Partial Public Class NNToolNet

    ''' <summary>
    ''' Writes a task file of five paths and two integer flags, then runs influ.exe from the
    ''' executable's folder with that file as its only argument, hidden and waiting. The outcome is
    ''' reported through `CorrectExe` and `errmes`, and `EinflussAnalyseSetpoint` is cleared on both
    ''' exits after the launch.
    ''' </summary>
    Private Sub EinflussAnalyse()
        Dim cmd, cmd2 As String
        Dim RetVal As Integer
        Dim shift As Integer
        Dim EinflusstyValue As Integer = 0
        shift = 0
        ' With the setpoint flag set, the task file names the .spt file instead of .ptp, and its
        ' last line is 1 instead of 0.
        If EinflussAnalyseSetpoint Then shift = 1
        installverz = pathfile(Application.ExecutablePath)
        ' Without a loaded net no file is written; only the error text and `CorrectExe` = False
        ' are set.
        If Not NetzGeladen Then
            errmes = All_Labels(151, language)
            CorrectExe = False
            Exit Sub
        End If
        ' changing to Working-Directory
        ChDir(installverz)
        'write Filename
        cmd = path & "\" & applicationname & ".tsk"
        filename = cmd
        ' File number 10 receives, in this fixed order: the .wgt, .dsc, .ptp/.spt, .inf and .ifc
        ' paths, then the type value (always 0 here), then the shift flag.
        FileOpen(10, filename, OpenMode.Output)
        filename = path & "\" & applicationname & ".wgt"
        PrintLine(10, filename)
        filename = path & "\" & applicationname & ".dsc"
        PrintLine(10, filename)
        If shift = 0 Then
            filename = path & "\" & applicationname & ".ptp"
        Else
            filename = path & "\" & applicationname & ".spt"
        End If
        PrintLine(10, filename)
        filename = path & "\" & applicationname & ".inf"
        PrintLine(10, filename)
        filename = path & "\" & applicationname & ".ifc"
        PrintLine(10, filename)
        PrintLine(10, EinflusstyValue)
        PrintLine(10, shift)
        FileClose(10)
        ChDir(installverz)
        ' `Replace` turns backslashes into the platform's directory separator; on Windows the path
        ' is unchanged.
        cmd2 = Replace(installverz & "\influ.exe", "\", IO.Path.DirectorySeparatorChar)
        ' `cmd` still holds the .tsk path from above. Both paths are wrapped in `Chr(34)` quotes
        ' so that folders with spaces stay single arguments.
        cmd = Chr(34) & cmd2 & Chr(34) & " " & Chr(34) & cmd & Chr(34)
        RetVal = Shell(cmd, AppWinStyle.Hide, True)
        ' A nonzero return clears the setpoint flag but leaves `CorrectExe` and `errmes` as they
        ' were.
        If RetVal <> 0 Then
            EinflussAnalyseSetpoint = False
            Exit Sub
        End If
        CorrectExe = True
        EinflussAnalyseSetpoint = False
    End Sub

    ''' <summary>
    ''' `i` is a flat 1-based node number over all inputs: an input with `clnum` 0 counts as one
    ''' node, and a class-coded input counts as `clnum` nodes. Example: inputs with `clnum` 0, 3, 0
    ''' give node 1; nodes 2, 3, 4; node 5. For i = 4, the first loop yields `INum` = 2 and `INode`
    ''' = 3. The second loop then finds that column (and class node) among output j's `m` input
    ''' pointers and returns the matching `dydx` entry.
    ''' </summary>
    Public ReadOnly Property Influence(ByVal i As Integer, ByVal j As Integer) As Single
        Get
            Dim INum, INode As Integer
            Dim cptr, l, k As Integer
            Dim I1 As Integer
            Dim Ret As Single
            I1 = 0
            For k = 1 To inpanz
                cptr = inpzuord(k)
                If clnum(cptr) = 0 Then
                    'namensgleichheit
                    I1 = I1 + 1
                    ' The loop does not stop at a match; `I1` only grows, so later passes can't
                    ' reassign `INum`.
                    If I1 = i Then
                        INum = k
                    End If
                Else
                    For l = 1 To clnum(cptr)
                        I1 = I1 + 1
                        If I1 = i Then
                            INum = k
                            INode = l
                        End If
                    Next l
                End If
            Next k
            For l = 1 To m
                If inpzuord(INum) = inpptr(j, l) Then
                    'Namensgleichheit
                    If clnum(inpptr(j, l)) = 0 Then
                        Ret = dydx(j, l)
                    Else
                        ' For class-coded inputs only the entry carrying the same class node is
                        ' taken.
                        If inpclptr(j, l) = INode Then
                            Ret = dydx(j, l)
                        End If
                    End If
                End If
            Next l
            ' If nothing matched, the result is the Single default 0.
            Influence = Ret
        End Get
    End Property

    ''' <summary>
    ''' Maps `i` to an input column and class node exactly as `Influence` does, but returns the
    ''' `dydxabs` entry. It is also 0 when nothing matches.
    ''' </summary>
    Public ReadOnly Property InfluenceAbs(ByVal i As Integer, ByVal j As Integer) As Single
        Get
            Dim INum, INode As Integer
            Dim cptr, l, k As Integer
            Dim I1 As Integer
            Dim Ret As Single
            I1 = 0
            For k = 1 To inpanz
                cptr = inpzuord(k)
                If clnum(cptr) = 0 Then
                    'namensgleichheit
                    I1 = I1 + 1
                    If I1 = i Then
                        INum = k
                    End If
                Else
                    For l = 1 To clnum(cptr)
                        I1 = I1 + 1
                        If I1 = i Then
                            INum = k
                            INode = l
                        End If
                    Next l
                End If
            Next k
            For l = 1 To m
                If inpzuord(INum) = inpptr(j, l) Then
                    'Namensgleichheit
                    If clnum(inpptr(j, l)) = 0 Then
                        Ret = dydxabs(j, l)
                    Else
                        If inpclptr(j, l) = INode Then
                            Ret = dydxabs(j, l)
                        End If
                    End If
                End If
            Next l
            InfluenceAbs = Ret
        End Get
    End Property

    ''' <summary>
    ''' Fills `outcountdata(1..outanz)` with, per output, the number of rows where the output value
    ''' is present and every input connected to that output is present. Inputs with `iozuordnung` 0
    ''' don't block a row. `ReDim` clears earlier counts.
    ''' </summary>
    Private Sub CountAvailData()
        Dim i, j, k, z, output As Integer
        Dim val As String
        ReDim outcountdata(outanz)
        For j = 1 To outanz
            outcountdata(j) = 0
        Next j
        For i = 1 To datages
            For j = 1 To outanz
                'only if Actual Output exits
                output = outzuord(j)
                val = a(i, output)
                If val <> "" Then
                    'only if all inputs  could be evaluated
                    z = 1
                    For k = 1 To inpanz
                        ' `z` drops to 0 as soon as one connected input is empty in this row.
                        If a(i, inpzuord(k)) = "" And iozuordnung(j, k) > 0 Then z = 0
                    Next k
                    If z = 1 Then outcountdata(j) = outcountdata(j) + 1
                End If
            Next j
        Next i
    End Sub

    ''' <summary>
    ''' Counts are recomputed on every read, at a cost of `datages` × `outanz` × `inpanz` checks.
    ''' Without a loaded net the result is 0.
    ''' </summary>
    Public ReadOnly Property AvailableData(ByVal i As Integer) As Integer
        Get
            If Not NetzGeladen Then
                AvailableData = 0
            Else
                CountAvailData()
                AvailableData = outcountdata(i)
            End If
        End Get
    End Property

    ''' <summary>
    ''' After `inout()`, resizes the output-by-input connection matrix to the current `outanz` ×
    ''' `inpanz` and marks every pair as connected. Any earlier deselection of pairs is lost.
    ''' </summary>
    Private Sub NetReset()
        inout()
        ReDim iozuordnung(outanz, inpanz)
        Dim j, k As Integer
        For j = 1 To outanz
            For k = 1 To inpanz
                iozuordnung(j, k) = 1
            Next k
        Next j
    End Sub


    ''' <summary>
    ''' Type 2 is set only for a column whose minimum is above zero, that has no classes, and whose
    ''' `ap` is "A". Otherwise the type is left unchanged and label 732 becomes the error text.
    ''' </summary>
    Public Sub LogTrafo(ByVal i As Integer)
        If (min(i) > 0) And (clnum(i) = 0) And (ap(i) = "A") Then
            transformtype(i) = 2
        Else
            errmes = All_Labels(732, language)
        End If
    End Sub

    ''' <summary>
    ''' Type 3 needs an unclassed column with a positive standard deviation; otherwise label 727 is
    ''' reported and the type is unchanged.
    ''' </summary>
    Public Sub SigTrafo(ByVal i As Integer)
        If (clnum(i) = 0) And (stdabw(i) > 0) Then
            transformtype(i) = 3
        Else
            errmes = All_Labels(727, language)
        End If
    End Sub

    ''' <summary>
    ''' Type 1 is set without any check.
    ''' </summary>
    Public Sub LinTrafo(ByVal i As Integer)
        transformtype(i) = 1
    End Sub

    Public Sub AutoTrafoInputs()
        nonlintransauto_inputs()
    End Sub

    Public Sub AutoTrafoOutputs()
        nonlintransauto_outputs()
    End Sub

    ''' <summary>
    ''' For each unclassed column with `ea` = "E", the type is reset to 1, raised to 3 when `krit1`
    ''' exceeds `nonlintransk1`, and set to 2 when `krit2` exceeds `nonlintransk2` and the minimum
    ''' is positive. The type-2 test runs last, so a column meeting both tests ends as 2.
    ''' </summary>
    Private Sub nonlintransauto_inputs()
        Dim i As Integer
        Dim krit1, krit2 As Single
        For i = 1 To paramsges
            If (ea(i) = "E") And (clnum(i) = 0) Then
                nonlinkrit(i, krit1, krit2)
                transformtype(i) = 1
                If krit1 > nonlintransk1 Then transformtype(i) = 3
                If krit2 > nonlintransk2 And min(i) > 0 Then transformtype(i) = 2
            End If
        Next
    End Sub

    ''' <summary>
    ''' Applies the same rule as for inputs to unclassed columns with `ea` = "A".
    ''' </summary>
    Private Sub nonlintransauto_outputs()
        Dim i As Integer
        Dim krit1, krit2 As Single
        For i = 1 To paramsges
            If (ea(i) = "A") And (clnum(i) = 0) Then
                nonlinkrit(i, krit1, krit2)
                transformtype(i) = 1
                If krit1 > nonlintransk1 Then transformtype(i) = 3
                If krit2 > nonlintransk2 And min(i) > 0 Then transformtype(i) = 2
            End If
        Next i
    End Sub

    ''' <summary>
    ''' `k1` = range / standard deviation, and `k2` = (mean − min) / (median − min). Example: min 0,
    ''' max 10, std 2 gives `k1` = 5; mean 4, median 2 gives `k2` = 2. `k2` exceeds 1 when the mean
    ''' lies above the median. Each value stays 0 when its divisor is not positive.
    ''' </summary>
    Private Sub nonlinkrit(ByVal i As Integer, ByRef k1 As Single, ByRef k2 As Single)
        Dim medminusmin As Single
        k1 = 0
        If stdabw(i) > 0 Then
            k1 = (max(i) - min(i)) / stdabw(i)
        End If
        k2 = 0
        medminusmin = median(i) - min(i)
        If medminusmin > 0 Then
            k2 = (mittel(i) - min(i)) / medminusmin
        End If
    End Sub

    ''' <summary>
    ''' Sets `ap` to "P" for every column whose `NNAnzahl` is below `MinCount`; columns at or above
    ''' it keep their current `ap`. `NetReset` then reconnects every output to every input.
    ''' </summary>
    Private Sub SwitchOffByNumber(ByVal MinCount As Integer)
        Dim i As Integer
        For i = 1 To paramsges
            If NNAnzahl(i) < MinCount Then
                ap(i) = "P"
            End If
        Next
        NetReset()
    End Sub

    Public Property LernTestEinteilung(ByVal i As Integer, ByVal j As Integer) As Integer
        Get
            Return lerntestmatrix(i, j)
        End Get
        Set(ByVal value As Integer)
            lerntestmatrix(i, j) = value
        End Set
    End Property

    Public Property DataSetWeight(ByVal i As Integer) As Integer
        Get
            Return Datensatzgewichte(i)
        End Get
        Set(ByVal value As Integer)
            Datensatzgewichte(i) = value
        End Set
    End Property

    ''' <summary>
    ''' Values are strings, and an empty string marks a missing value throughout this class.
    ''' </summary>
    Friend ReadOnly Property DataValue(ByVal i As Integer, ByVal j As Integer) As String
        Get
            Return a(i, j)
        End Get
    End Property

    ''' <summary>
    ''' Row 0 of the dimension passed in as `rows` is left at 0. In rows 1..rows, column 0 is set to
    ''' 1 and columns 1..`maxtotzeit` to 0, so by default each row keeps only its undelayed copy.
    ''' </summary>
    Private Sub TotZeitArrayInitialize(ByVal rows As Integer)
        Dim hi, hj As Integer
        ReDim TotZeitArray(rows, maxtotzeit)
        For hi = 1 To rows
            For hj = 1 To maxtotzeit
                TotZeitArray(hi, hj) = 0.0
            Next hj
        Next hi
        For hi = 1 To rows
            TotZeitArray(hi, 0) = 1.0
        Next hi
    End Sub

    ''' <summary>
    ''' Any nonzero value counts as selected when `SetTotzeiten` converts it to Boolean.
    ''' </summary>
    Friend Property Totzeit(ByVal i As Integer, ByVal j As Integer) As Double
        Get
            Return TotZeitArray(i, j)
        End Get
        Set(ByVal value As Double)
            TotZeitArray(i, j) = value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the column list. Each "P" column is copied once. The n-th "A" column, which uses
    ''' row n of `TotZeitArray`, is copied once per nonzero delay h in 0..`maxtotzeit`; each copy
    ''' gets `delayptr` reduced by h and, for h &gt; 0, the name suffix "  (-h)". Columns with any
    ''' other `ap` are dropped.
    ''' </summary>
    Friend Sub SetTotzeiten()
        Dim h1, j, src, dest, anztot, val As Integer
        Dim nam() As String
        Dim eapara() As String
        Dim appara() As String
        Dim v1(), v2(), v3(), v4(), v5() As Single
        Dim t1(), t2(), t3(), t4(), t5(), t6() As Integer
        Dim delayval0() As Single
        Dim valt() As Integer
        anztot = 0
        val = 0
        For src = 1 To paramsges
            ' This first pass must count exactly as the copy loop below does, since `anztot` sizes
            ' all the arrays.
            If ap(src) = "P" Then anztot = anztot + 1
            If ap(src) = "A" Then
                val = val + 1
                For j = 0 To maxtotzeit
                    If TotZeitArray(val, j) Then anztot = anztot + 1
                Next j
            End If
        Next src
        ReDim nam(anztot)
        ReDim eapara(anztot)
        ReDim appara(anztot)
        ReDim v1(anztot)
        ReDim v2(anztot)
        ReDim v3(anztot)
        ReDim v4(anztot)
        ReDim v5(anztot)
        ReDim t1(anztot)
        ReDim t2(anztot)
        ReDim t3(anztot)
        ReDim t4(anztot)
        ReDim delayval0(anztot)
        ReDim t5(anztot)
        ReDim t6(anztot)
        ReDim valt(anztot)
        val = 0
        dest = 0
        ' Example: three columns with `ap` P, A, A. Row 1 has delays 0 and 2 set, row 2 only delay
        ' 0. That gives `anztot` = 4 and the columns P, A, A "(-2)" with `delayptr` − 2, and A.
        For src = 1 To paramsges
            If ap(src) = "P" Then
                dest = dest + 1
                nam(dest) = namen(src)
                eapara(dest) = ea(src)
                appara(dest) = ap(src)
                v1(dest) = min(src)
                v2(dest) = max(src)
                v3(dest) = mittel(src)
                v4(dest) = stdabw(src)
                t1(dest) = anzahl(src)
                t2(dest) = clnum(src)
                t3(dest) = clindex(src)
                t4(dest) = clmaxindex(src)
                valt(dest) = spaltenptr(src)
                t6(dest) = delayptr(src)
                v5(dest) = median(src)
                t5(dest) = transformtype(src)
            End If
            If ap(src) = "A" Then
                val = val + 1
                For h1 = 0 To maxtotzeit
                    If TotZeitArray(val, h1) Then
                        dest = dest + 1
                        eapara(dest) = ea(src)
                        appara(dest) = ap(src)
                        v1(dest) = min(src)
                        v2(dest) = max(src)
                        v3(dest) = mittel(src)
                        v4(dest) = stdabw(src)
                        t1(dest) = anzahl(src)
                        t2(dest) = clnum(src)
                        t3(dest) = clindex(src)
                        t4(dest) = clmaxindex(src)
                        valt(dest) = spaltenptr(src)
                        v5(dest) = median(src)
                        t5(dest) = transformtype(src)
                        ' `set_delay_data` reads source row r + `delayptr`, so subtracting h takes
                        ' the value from h rows earlier.
                        t6(dest) = delayptr(src) - h1
                        Select Case h1
                            Case 0
                                nam(dest) = namen(src)
                            Case Else
                                nam(dest) = namen(src) & "  (-" & CStr(h1) & ")"
                        End Select
                    End If
                Next h1
            End If
        Next src
        ' `ReDim` without `Preserve` empties these arrays, which is why every field was first
        ' copied into the local buffers.
        ReDim namen(anztot)
        ReDim ea(anztot)
        ReDim ap(anztot)
        ReDim min(anztot)
        ReDim max(anztot)
        ReDim mittel(anztot)
        ReDim stdabw(anztot)
        ReDim anzahl(anztot)
        ReDim clnum(anztot)
        ReDim clindex(anztot)
        ReDim clmaxindex(anztot)
        ReDim spaltenptr(anztot)
        ReDim delayptr(anztot)
        ReDim delayval(anztot)
        ReDim median(anztot)
        ReDim transformtype(anztot)
        paramsges = anztot
        For j = 1 To anztot
            namen(j) = nam(j)
            ea(j) = eapara(j)
            ap(j) = appara(j)
            min(j) = v1(j)
            max(j) = v2(j)
            mittel(j) = v3(j)
            stdabw(j) = v4(j)
            anzahl(j) = t1(j)
            clnum(j) = t2(j)
            clindex(j) = t3(j)
            clmaxindex(j) = t4(j)
            spaltenptr(j) = valt(j)
            delayptr(j) = t6(j)
            ' `delayval0` keeps its `ReDim` zeros, so each rebuilt column gets `delayval` 0.
            delayval(j) = delayval0(j)
            median(j) = v5(j)
            transformtype(j) = t5(j)
        Next j
        ' The data matrix is rebuilt from the new `spaltenptr` and `delayptr` values.
        set_delay_data()
        schrittzus = 1
    End Sub

    Private Sub set_delay_data()
        ' Subroutine wird verwendet, um aus den gelesenen Daten die absolut verzögerten Größen zu berechnen
        Dim valt(,) As String ' Datenfeld
        ' Hilfsgroessen

        Dim anzDifference As Integer
        Dim summeDelayval As Single

        Dim aktDataline, aktRowsBack, aktDelay As Integer
        Dim aktSum, sumjetzt As Double
        Dim resStr As String
        Dim dval1, dval2, transportmean As Single
        Dim sumDelay As Double

        Dim i, j, k As Integer
        Dim q, p As Single
        Dim maxdelay As Single
        Dim breaklength As Integer
        ' Initialisierung

        anzDifference = 0
        summeDelayval = 0

        ' Sums the signed row delays and the throughput delays; when both sums are 0 the data is
        ' left as read.
        For j = 1 To paramsges
            anzDifference = anzDifference + delayptr(j)
            summeDelayval = summeDelayval + delayval(j)

        Next j
        If anzDifference = 0 And summeDelayval = 0 Then Exit Sub
        ' Keeps the source matrix, indexed by source column, before `a` is recreated with one
        ' column per parameter.
        ReDim valt(datages, spaltenzahl)

        For aktDataline = 1 To datages
            For j = 1 To spaltenzahl
                valt(aktDataline, j) = a(aktDataline, j)
            Next j
        Next aktDataline

        ReDim a(datages, paramsges)
        For j = 1 To paramsges
            ' `anzahl` is recounted below as the number of non-empty cells per parameter.
            anzahl(j) = 0
        Next j
        If dyntotzeit = 0 Then
            For aktDataline = 1 To datages
                For j = 1 To paramsges
                    ' Fixed-delay mode: row r of parameter j takes source row r + `delayptr(j)`
                    ' from column `spaltenptr(j)`. Example: `delayptr` −2 gives row 5 the value of
                    ' row 3, and rows 1 and 2 stay empty.
                    aktDelay = aktDataline + delayptr(j)
                    If aktDelay < 1 Then
                        resStr = ""
                    Else
                        resStr = valt(aktDelay, spaltenptr(j))
                    End If
                    If resStr <> "" Then anzahl(j) = anzahl(j) + 1
                    a(aktDataline, j) = resStr
                Next j
            Next aktDataline
            ' Finds the largest absolute row delay; it bounds how many rows after a break need
            ' blanking.
            anzDifference = 0
            For aktDataline = 1 To paramsges
                If Abs(delayptr(aktDataline)) > anzDifference Then anzDifference = Abs(delayptr(aktDataline))
            Next aktDataline
            ' After each break, row break + k is blanked for every parameter whose absolute delay
            ' exceeds k. Example: delay −2 and a break at row 10 blank rows 10 and 11, whose
            ' values would come from rows 8 and 9 before the break.
            For i = 1 To anzbreaks
                For k = 0 To anzDifference - 1
                    aktDataline = breakpoints(i) + k
                    If aktDataline <= datages Then
                        For j = 1 To paramsges
                            If Abs(delayptr(j)) > k Then
                                If a(aktDataline, j) <> "" Then anzahl(j) = anzahl(j) - 1
                                a(aktDataline, j) = ""
                            End If
                        Next j
                    End If
                Next k
            Next i
        End If
        ' Throughput mode: `delayval(j)` is an amount to be summed over the `durchsatzindex`
        ' column. Walking back from row r, each step adds the mean throughput of two neighbouring
        ' rows until the sum reaches `delayval(j)` or row 1 is reached.
        If dyntotzeit = 1 Then
            For aktDataline = 1 To datages
                For j = 1 To paramsges
                    aktSum = delayval(j)
                    If aktSum = 0 Then
                        a(aktDataline, j) = valt(aktDataline, spaltenptr(j))
                    Else
                        sumjetzt = 0
                        sumDelay = 0
                        aktRowsBack = 0
                        ' The row test keeps `aktDataline − aktRowsBack` at 1 or above after the
                        ' increment.
                        Do While sumDelay < aktSum And aktDataline > aktRowsBack + 1
                            sumjetzt = sumDelay
                            dval1 = valt(aktDataline - aktRowsBack, durchsatzindex)
                            aktRowsBack = aktRowsBack + 1
                            dval2 = valt(aktDataline - aktRowsBack, durchsatzindex)
                            transportmean = 0.5 * dval1 + 0.5 * dval2
                            sumDelay = sumjetzt + transportmean
                        Loop

                        a(aktDataline, j) = ""
                        ' Of the two last rows, the one whose running sum lies closer to the
                        ' target is chosen. Example: target 5, throughput 2, 2, 4 at rows r, r−1,
                        ' r−2: the sums are 2, then 5. Since |2−5| > |5−5|, row r−2 is used. If
                        ' row 1 is reached first, the cell stays empty.
                        If sumDelay >= aktSum Then
                            ' The chosen value passes through `Single` and back to `String`, so
                            ' the stored text is the Single's string form.
                            p = valt(aktDataline - aktRowsBack + 1, spaltenptr(j))
                            q = valt(aktDataline - aktRowsBack, spaltenptr(j))
                            If Abs(sumjetzt - aktSum) < Abs(sumDelay - aktSum) Then
                                a(aktDataline, j) = p
                            Else
                                a(aktDataline, j) = q
                            End If
                        End If
                    End If
                    If a(aktDataline, j) <> "" Then anzahl(j) = anzahl(j) + 1
                Next j

            Next aktDataline
            ' Only positive `delayval` entries can raise `maxdelay` above its start value of 0.
            maxdelay = 0
            For i = 1 To paramsges
                If delayval(i) > maxdelay Then maxdelay = delayval(i)
            Next i

            For i = 1 To anzbreaks
                sumjetzt = 0
                k = 0

                aktDataline = breakpoints(i)

                ' Walks forward from the break until the summed throughput reaches `maxdelay` or
                ' the last row. `breaklength` is the number of steps plus 1.
                Do While sumjetzt < maxdelay And (aktDataline + k < datages)
                    dval1 = valt(aktDataline + k, durchsatzindex)
                    dval2 = valt(aktDataline + k + 1, durchsatzindex)

                    sumjetzt = sumjetzt + 0.5 * dval1 + 0.5 * dval2
                    k = k + 1

                Loop
                breaklength = k + 1
                ' The running throughput starts at half the break row's value and grows by the
                ' next row's full value per row. A parameter is blanked at each row where its
                ' absolute `delayval` still exceeds that running total.
                sumjetzt = 0.5 * CSng(valt(aktDataline, durchsatzindex))
                For k = 0 To breaklength
                    aktDataline = breakpoints(i) + k
                    If aktDataline <= datages Then
                        For j = 1 To paramsges
                            If Abs(delayval(j)) > sumjetzt Then
                                If a(aktDataline, j) <> "" Then anzahl(j) = anzahl(j) - 1
                                a(aktDataline, j) = ""
                            End If

                        Next j

                    End If
                    If aktDataline < datages Then sumjetzt = sumjetzt + CSng(valt(aktDataline + 1, durchsatzindex))

                Next k
            Next i

        End If
        ReDim valt(1, 1)
        For j = 1 To paramsges
            ' Blanking in the break loops only decrements counts for non-empty cells; this floors
            ' every count at 0.
            If anzahl(j) < 0 Then anzahl(j) = 0
        Next j
    End Sub

    ''' <summary>
    ''' `clnames` holds the class names of all columns in one array. `clindex` of output i's column
    ''' gives the offset, and j is the 1-based class number.
    ''' </summary>
    Public ReadOnly Property OutputClNames(ByVal i As Integer, ByVal j As Integer) As String
        Get
            OutputClNames = clnames(clindex(outzuord(i)) + j)
        End Get
    End Property

    ''' <summary>
    ''' Maps a flat output node number to its output position, counting one node per unclassed
    ''' output and `clnum` nodes per classed one. It returns 0 when `i` exceeds the total. `GoTo`
    ''' leaves both loops at once, where `Exit For` would only leave the inner one.
    ''' </summary>
    Public ReadOnly Property OutputNodeOutput(ByVal i As Integer) As Integer
        Get
            Dim iz, j, k, v, n As Integer

            n = 0
            For j = 1 To outanz
                iz = outzuord(j)
                If clnum(iz) = 0 Then
                    n = n + 1
                    If n = i Then
                        v = j
                        Exit For
                    End If
                Else
                    For k = 1 To clnum(iz)
                        n = n + 1
                        If n = i Then
                            v = j
                            GoTo ExitPoint
                        End If
                    Next k
                End If

            Next j
ExitPoint:
            OutputNodeOutput = v
        End Get

    End Property


    Friend ReadOnly Property AusreisserListe(ByVal i As Integer) As Ausreisser
        Get
            Return AusreissList(i)
        End Get
    End Property

    ''' <summary>
    ''' `Status` values above 0 make `GenerateReducedPatFileF` blank that outlier's cell.
    ''' </summary>
    Friend WriteOnly Property AusreisserListeSetStatus(ByVal i As Integer) As Integer
        Set(ByVal value As Integer)
            AusreissList(i).Status = value
        End Set
    End Property

    ''' <summary>
    ''' Writes a semicolon-separated file with a header of parameter names and rows 1..`datages` of
    ''' the data. Cells of outliers with `Status` &gt; 0 are blanked in a copy, so `a` itself is
    ''' unchanged. Any exception makes the result False; True is returned only after the last row is
    ''' written.
    ''' </summary>
    Friend Function GenerateReducedPatFileF(ByVal Filename As String) As Boolean
        Dim Success As Boolean
        Dim WeitereDaten(,) As String
        Dim WeitereDatenLaenge As Integer
        Dim iLoop As Integer
        Dim jLoop As Integer
        Dim satz, param As Integer
        Dim vstring As String
        Dim sw As StreamWriter
        Success = False
        Try
            ' The length covers the whole 0-based array. With equal shapes, `Array.Copy` copies a
            ' two-dimensional array element by element in row-major order.
            WeitereDatenLaenge = (datages + 1) * (paramsges + 1)
            ReDim WeitereDaten(datages, paramsges)
            Array.Copy(a, WeitereDaten, WeitereDatenLaenge)
            For iLoop = 1 To AusreisserListenLaenge
                If AusreissList(iLoop).Status > 0 Then
                    satz = AusreissList(iLoop).SatzNr
                    param = AusreissList(iLoop).ParameterNr
                    ' `ParameterNr` is an output number, so `outzuord` turns it into the data
                    ' column.
                    WeitereDaten(satz, outzuord(param)) = ""
                End If
            Next
            sw = New StreamWriter(Filename)
            vstring = ""
            ' Row 0 and column 0 are not written, and the last field of each line has no trailing
            ' semicolon.
            For jLoop = 1 To paramsges - 1
                vstring = vstring & namen(jLoop) & ";"
            Next jLoop
            vstring = vstring & namen(paramsges)
            sw.WriteLine(vstring)
            For iLoop = 1 To datages
                vstring = ""
                For jLoop = 1 To paramsges - 1
                    vstring = vstring & WeitereDaten(iLoop, jLoop) & ";"
                Next jLoop
                vstring = vstring & WeitereDaten(iLoop, paramsges)
                sw.WriteLine(vstring)
            Next iLoop
            sw.Close()
            Success = True
        Catch

        End Try
        Return Success
    End Function

    ''' <summary>
    ''' One forward evaluation. Each step writes the buffer the next one reads: input strings, then
    ''' `inpvekt`, `xs`, `ys`, `yresc`, and finally `yout`. These buffers are not local to this
    ''' method, so each call overwrites them.
    ''' </summary>
    Public Sub NNFunction(ByVal xin() As String, ByRef yout() As String)
        setinput(xin, inpvekt)
        xscale(inpvekt, xs)
        Propagate(xs, ys)
        ' NachBearbeitung Filtern und Skalieren
        yrescale(ys, yresc)
        SetOutput(yresc, yout)
    End Sub

End Class
