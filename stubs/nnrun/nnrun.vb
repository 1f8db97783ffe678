' A stand-in for the external training engine nnrun.exe of NNToolNetLib. Lernen calls it with
' the .tsk that rausschreibenS wrote. It trains by back-propagation the net that the library
' evaluates (Propagate), one block of hidden nodes per output node, searches the hidden-node and
' epoch ranges of the .dsc, keeps the best by test error and writes back the .wgt, the .dsc result
' block, a protocol (.pro) and in cross-validation (schrittzus 3) the .cvt.

Module NNRun

    ''' <summary>One usable record of one output node: scaled inputs, scaled target, weight.</summary>
    Private Class Satz
        Public rec, lt, falte As Integer
        Public xs() As Double
        Public ziel, roh, gew As Double
    End Class

    ''' <summary>Linear congruential generator, so that the same input gives the same net.</summary>
    Private Class Zufall
        Private s As Long
        Sub New(ByVal seed As Long)
            s = seed Mod 2147483648L
        End Sub
        Function Naechste() As Double
            s = (s * 1103515245L + 12345L) Mod 2147483648L
            Return s / 2147483648.0
        End Function
    End Class

    ''' <summary>
    ''' The hidden block of one output node: h sigmoid nodes fed by the free input columns and
    ''' the bias, one sigmoid output without bias. Trained online with momentum.
    ''' </summary>
    Private Class Teilnetz
        Public h As Integer
        Public v(,), w(), dv(,), dw() As Double
        Private frei() As Boolean
        Private Const Rate As Double = 0.5, Moment As Double = 0.9

        Sub New(ByVal hk As Integer, ByVal f() As Boolean, ByVal zf As Zufall)
            h = hk : frei = f
            ReDim v(mpb, h), w(h), dv(mpb, h), dw(h)
            For k As Integer = 1 To h
                For i As Integer = 1 To mpb
                    If frei(i) Then v(i, k) = zf.Naechste() - 0.5
                Next
                w(k) = zf.Naechste() - 0.5
            Next
        End Sub

        Function Wert(ByVal xs() As Double, ByRef hid() As Double) As Double
            Dim s, o As Double
            ReDim hid(h)
            For k As Integer = 1 To h
                s = 0
                For i As Integer = 1 To mpb
                    s += xs(i) * v(i, k)
                Next
                hid(k) = Sigma(s)
                o += hid(k) * w(k)
            Next
            Return Sigma(o)
        End Function

        ''' <summary>One pass over the learn records in a shuffled order.</summary>
        Sub Epoche(ByVal lern As List(Of Satz), ByVal mittelgew As Double, ByVal zf As Zufall)
            Dim folge(lern.Count - 1) As Integer
            Dim i, k, t As Integer
            For i = 0 To folge.Length - 1 : folge(i) = i : Next
            For i = folge.Length - 1 To 1 Step -1
                k = CInt(Math.Floor(zf.Naechste() * (i + 1)))
                t = folge(i) : folge(i) = folge(k) : folge(k) = t
            Next
            Dim hid() As Double = Nothing
            For Each i In folge
                Dim sz As Satz = lern(i)
                Dim y As Double = Wert(sz.xs, hid)
                ' A record weight counts like repeating the record.
                Dim dout As Double = (sz.ziel - y) * y * (1 - y) * sz.gew / mittelgew
                For k = 1 To h
                    Dim dh As Double = dout * w(k) * hid(k) * (1 - hid(k))
                    dw(k) = Rate * dout * hid(k) + Moment * dw(k)
                    w(k) += dw(k)
                    For j As Integer = 1 To mpb
                        If frei(j) Then
                            dv(j, k) = Rate * dh * sz.xs(j) + Moment * dv(j, k)
                            v(j, k) += dv(j, k)
                        End If
                    Next
                Next
            Next
        End Sub
    End Class

    Private lts(,) As Integer
    Private gewichte() As Double
    Private cvmodus, cvnfach, cvtestset As Integer
    Private cvanteil As Double
    Private epochen As New List(Of Integer)
    Private pro As New Text.StringBuilder

    Function Main(ByVal args() As String) As Integer
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
        Try
            Lernen(args(0))
            Return 0
        Catch ex As Exception
            Console.Error.WriteLine("nnrun: " & ex.Message)
            Return 1
        End Try
    End Function

    Private Sub Lernen(ByVal tskdatei As String)
        ' .tsk: path, application, .wgt, .ptp, .dsc, .pro, .lts
        Dim tsk() As String = IO.File.ReadAllLines(Pfad(tskdatei))
        Dim basis As String = Pfad(tsk(0)) & IO.Path.DirectorySeparatorChar & tsk(1).Trim()
        LeseDsc(tsk(4))
        Dim ptp As List(Of Double()) = LesePtp(tsk(3))
        Dim satznr() As Integer = LeseCpl(basis & ".cpl", ptp.Count)
        LeseLts(tsk(6))
        For e As Integer = minlern To maxlern Step Math.Max(steplern, 1)
            epochen.Add(e)
        Next

        Dim nbest(l), iterbest(l), lsanz(l), tsanz(l) As Integer
        Dim korrbest(l), errbest(l) As Double
        Dim netze(l) As Teilnetz
        Dim cvwert(l, datages) As Double

        For j As Integer = 1 To l
            ' Records of this output node: learn (1) and test (2) as the .lts says
            Dim frei(mpb) As Boolean
            For c As Integer = 1 To mpb
                frei(c) = c > m OrElse iozuordnung(outspalte(j), inpspalte(c)) > 0
            Next
            Dim alle As New List(Of Satz)
            For r As Integer = 0 To ptp.Count - 1
                Dim rec As Integer = satznr(r)
                If rec < 1 OrElse rec > datages Then Continue For
                Dim lt As Integer = lts(rec, outspalte(j))
                If (lt = 1 Or lt = 2) AndAlso Brauchbar(ptp(r), j, True) Then
                    alle.Add(New Satz With {.rec = rec, .lt = lt, .xs = Eingabe(ptp(r)),
                             .roh = ptp(r)(m + j), .ziel = Ziel(ptp(r)(m + j), j), .gew = gewichte(rec)})
                End If
            Next

            ' Folds: 1..F are held out in turn; fold 0 is never held out
            Dim falten As Integer = 1
            If schrittzus = 3 Then
                If cvmodus = 1 Then
                    ' Mode 1: one held-out share of crossval_anteil percent
                    Dim jede As Integer = Math.Max(2, CInt(Math.Round(100 / Math.Max(cvanteil, 1))))
                    For i As Integer = 0 To alle.Count - 1
                        alle(i).falte = If((i + 1) Mod jede = 0, 1, 0)
                    Next
                Else
                    falten = Math.Max(2, Math.Min(cvnfach, alle.Count))
                    For i As Integer = 0 To alle.Count - 1
                        alle(i).falte = (i Mod falten) + 1
                    Next
                End If
            Else
                For Each sz As Satz In alle
                    sz.falte = If(sz.lt = 2, 1, 0)
                Next
                ' Without test records the learn error chooses
                If Not alle.Exists(Function(s) s.lt = 2) Then falten = 0
            End If

            ' Search: for every hidden count and fold one run, its test error at every epoch step
            Dim fehler(maxinnere, epochen.Count - 1) As Double
            For h As Integer = mininnere To maxinnere
                If falten = 0 Then
                    Trainiere(j, h, 0, frei, alle, alle, epochen.Last, fehler)
                Else
                    For f As Integer = 1 To falten
                        Dim f1 As Integer = f
                        ' Outside cross-validation the seed is the final net's, so the chosen run is rebuilt
                        Trainiere(j, h, If(schrittzus = 3, f, 0), frei, alle.FindAll(Function(s) s.falte <> f1),
                                  alle.FindAll(Function(s) s.falte = f1), epochen.Last, fehler)
                    Next
                End If
            Next
            Dim hb As Integer = mininnere, kb As Integer = 0
            For h As Integer = mininnere To maxinnere
                For k As Integer = 0 To epochen.Count - 1
                    If fehler(h, k) < fehler(hb, kb) Then hb = h : kb = k
                Next
            Next
            nbest(j) = hb : iterbest(j) = epochen(kb)

            ' The final net: trained on the learn records (all of them in cross-validation)
            Dim lern As List(Of Satz) = If(schrittzus = 3, alle, alle.FindAll(Function(s) s.lt = 1))
            Dim leer(maxinnere, epochen.Count - 1) As Double
            netze(j) = Trainiere(j, hb, 0, frei, lern, lern, iterbest(j), leer)

            ' Figures of the chosen net on the test records, or in cross-validation on the
            ' held-out predictions (records never held out take the final net's value)
            Dim pruef As List(Of Satz) = alle.FindAll(Function(s) s.lt = 2)
            If pruef.Count = 0 Then pruef = lern
            Dim vorhersage As New Dictionary(Of Satz, Double)
            Dim hid() As Double = Nothing
            If schrittzus = 3 Then
                pruef = alle
                For Each sz As Satz In alle
                    vorhersage(sz) = netze(j).Wert(sz.xs, hid)
                Next
                For f As Integer = 1 To falten
                    Dim f1 As Integer = f
                    Dim tn As Teilnetz = Trainiere(j, hb, f, frei, alle.FindAll(Function(s) s.falte <> f1), Nothing, iterbest(j), leer)
                    For Each sz As Satz In alle.FindAll(Function(s) s.falte = f1)
                        vorhersage(sz) = tn.Wert(sz.xs, hid)
                    Next
                Next
                For r As Integer = 1 To datages : cvwert(j, r) = Double.NaN : Next
                For Each sz As Satz In alle
                    cvwert(j, sz.rec) = Rueckskaliere(vorhersage(sz), j)
                Next
            Else
                For Each sz As Satz In pruef
                    vorhersage(sz) = netze(j).Wert(sz.xs, hid)
                Next
            End If
            Kennzahlen(j, pruef, vorhersage, korrbest(j), errbest(j))
            lsanz(j) = lern.Count
            tsanz(j) = If(schrittzus = 3, alle.Count, alle.FindAll(Function(s) s.lt = 2).Count)
            pro.AppendLine(String.Format("output node {0}: hidden {1}, iterations {2}, correlation {3:0.0000}, rel. error {4:0.000} %, learn {5}, test {6}",
                                         j, nbest(j), iterbest(j), korrbest(j), errbest(j), lsanz(j), tsanz(j)))
        Next

        ' The blocks side by side: hidden nodes of node j feed only output j
        n = 0
        For j As Integer = 1 To l : n += nbest(j) : Next
        ReDim v(mpb, n), w(n, l)
        Dim ab As Integer = 0
        For j As Integer = 1 To l
            For k As Integer = 1 To nbest(j)
                For i As Integer = 1 To mpb
                    v(i, ab + k) = netze(j).v(i, k)
                Next
                w(ab + k, j) = netze(j).w(k)
            Next
            ab += nbest(j)
        Next
        SchreibeWgt(tsk(2))

        ' .dsc: net size and the result block that Load_dsc reads when automatik = 1 and n > 0
        dsczeilen(nZeile) = CStr(n)
        dsczeilen.RemoveRange(ergebniszeile, dsczeilen.Count - ergebniszeile)
        For j As Integer = 1 To l : dsczeilen.Add(CStr(iterbest(j))) : Next
        For j As Integer = 1 To l : dsczeilen.Add(CStr(nbest(j))) : Next
        For j As Integer = 1 To l : dsczeilen.Add(Str(korrbest(j))) : Next
        For j As Integer = 1 To l : dsczeilen.Add(Str(errbest(j))) : Next
        For j As Integer = 1 To l : dsczeilen.Add(CStr(lsanz(j))) : Next
        For j As Integer = 1 To l : dsczeilen.Add(CStr(tsanz(j))) : Next
        IO.File.WriteAllLines(Pfad(tsk(4)), dsczeilen)

        ' .cvt in the order CalcLernTestSetF reads it: per output node, per record with lt > 0
        If schrittzus = 3 And cvtestset = 1 Then
            Using sw As New IO.StreamWriter(basis & ".cvt")
                For j As Integer = 1 To l
                    For rec As Integer = 1 To datages
                        If lts(rec, outspalte(j)) > 0 Then
                            Dim x As Double = cvwert(j, rec)
                            If Double.IsNaN(x) Then x = Rueckskaliere(0.5, j)
                            sw.WriteLine(x.ToString("R"))
                        End If
                    Next
                Next
            End Using
        End If
        IO.File.WriteAllText(Pfad(tsk(5)), pro.ToString())
    End Sub

    ''' <summary>
    ''' Trains h hidden nodes on lern up to bis epochs. After every epoch step the weighted
    ''' squared error on pruef is added to fehler(h, step).
    ''' </summary>
    Private Function Trainiere(ByVal j As Integer, ByVal h As Integer, ByVal f As Integer, ByVal frei() As Boolean,
                               ByVal lern As List(Of Satz), ByVal pruef As List(Of Satz), ByVal bis As Integer,
                               ByVal fehler(,) As Double) As Teilnetz
        Dim zf As New Zufall(12345L + 7919L * j + 104729L * h + 1299709L * f)
        Dim tn As New Teilnetz(h, frei, zf)
        Dim summe As Double = 0
        For Each sz As Satz In lern : summe += sz.gew : Next
        If lern.Count = 0 OrElse summe <= 0 Then Return tn
        Dim hid() As Double = Nothing
        For e As Integer = 1 To bis
            tn.Epoche(lern, summe / lern.Count, zf)
            Dim k As Integer = epochen.IndexOf(e)
            If k >= 0 AndAlso pruef IsNot Nothing Then
                Dim q As Double = 0, g As Double = 0
                For Each sz As Satz In pruef
                    Dim d As Double = sz.ziel - tn.Wert(sz.xs, hid)
                    q += sz.gew * d * d : g += sz.gew
                Next
                If g > 0 Then fehler(h, k) += q / g
            End If
        Next
        Return tn
    End Function

    ''' <summary>
    ''' Weighted correlation and mean absolute error in percent of the output range, as
    ''' CalcLernTestSetF computes them (a weight counts like repeated records).
    ''' </summary>
    Private Sub Kennzahlen(ByVal j As Integer, ByVal saetze As List(Of Satz), ByVal vorhersage As Dictionary(Of Satz, Double),
                           ByRef korr As Double, ByRef relerr As Double)
        Dim g, sx, sy, sxx, syy, sxy, sa As Double
        For Each sz As Satz In saetze
            Dim x As Double = sz.roh, y As Double = Rueckskaliere(vorhersage(sz), j)
            g += sz.gew : sx += sz.gew * x : sy += sz.gew * y
            sxx += sz.gew * x * x : syy += sz.gew * y * y : sxy += sz.gew * x * y
            sa += sz.gew * Math.Abs(x - y)
        Next
        korr = 0 : relerr = -100
        If g <= 0 Then Exit Sub
        Dim kx As Double = sxx - sx * sx / g, ky As Double = syy - sy * sy / g
        If kx > 0 And ky > 0 Then korr = (sxy - sx * sy / g) / Math.Sqrt(kx * ky)
        relerr = 100 * (sa / g) / (outmax(j) - Outmin(j))
    End Sub

    ''' <summary>
    ''' The .cpl (SammelnautoS): the count, then V or U per record. The r-th .ptp row is the r-th
    ''' "V" record. Without the file the rows are taken as records 1, 2, ...
    ''' </summary>
    Private Function LeseCpl(ByVal datei As String, ByVal zeilen As Integer) As Integer()
        Dim nr(zeilen - 1) As Integer
        Dim r As Integer = 0
        If IO.File.Exists(datei) Then
            Dim cpl() As String = IO.File.ReadAllLines(datei)
            For rec As Integer = 1 To Math.Min(datages, cpl.Length - 1)
                If cpl(rec).Trim().Trim(""""c) = "V" And r < zeilen Then nr(r) = rec : r += 1
            Next
        Else
            For r = 0 To zeilen - 1 : nr(r) = r + 1 : Next
        End If
        Return nr
    End Function

    ''' <summary>
    ''' The .lts (write_lt_matrix): lerntestmatrix by record then output, in schrittzus 3 the
    ''' cross-validation mode, folds, share and test-set flag, then one weight per record.
    ''' </summary>
    Private Sub LeseLts(ByVal datei As String)
        Dim z() As String = IO.File.ReadAllLines(Pfad(datei))
        Dim k As Integer = 0
        ReDim lts(datages, outanz), gewichte(datages)
        For rec As Integer = 1 To datages
            For o As Integer = 1 To outanz
                lts(rec, o) = CInt(Val(z(k))) : k += 1
            Next
        Next
        cvnfach = 5 : cvanteil = 20 : cvtestset = 1
        If schrittzus = 3 Then
            cvmodus = CInt(Val(z(k))) : cvnfach = CInt(Val(z(k + 1)))
            cvanteil = Val(z(k + 2)) : cvtestset = CInt(Val(z(k + 3)))
            k += 4
        End If
        For rec As Integer = 1 To datages
            gewichte(rec) = If(k < z.Length AndAlso z(k).Trim() <> "", Val(z(k)), 1)
            k += 1
        Next
    End Sub

End Module
