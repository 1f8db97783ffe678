Option Strict Off
Option Explicit On

Imports System.Math


Partial Public Class NNToolNet

    ''' <summary>
    ''' Computes predictions and per-output error statistics for the learn set (lt = "L") or the
    ''' test set (lt = "T"). schrittzus picks how rows are split: 0 interleaves them, 1 takes the
    ''' tail, 2 and 3 follow lerntestmatrix, and 3 with "T" reads stored cross-validation outputs.
    ''' </summary>
    Private Sub Prognose_auto_S()

        ' Für alle Datensätze der Testsets PROGNOSEN ausführen
        ' 10-04-2014 aus TEST_auto_S entwickelt
        ' 0. ID_correct vor Aufruf testen, lokalisieren, resultvariablen dimensionieren

        ' 1. Datensatz in xs() prüfen, ob alle Werte vorhanden
        ' 2. Propagate
        ' 3. Output pro Output-Variable aufsammeln, auch Klassen
        ' 4. Sonst wie in TEST_auto_S

        CorrectExe = False

        ' Zusatz_Index für verschiedene Testsets

        Dim zeile, anzrichtig(), anzrichtig2, anzrichtig1_2, rest As Integer
        Dim jspalte, z, t, k, ptr, ublatt As Integer
        Dim i As Long
        Dim outtext1 As String
        Dim input_vek(m), value(l), value2(mpb) As Single
        Dim value3() As Single ' rückskalierter Output
        Dim outvec() As String ' Vektor f. VB.Strings
        Dim inpvec() As String ' Vektor f. VB.String-Inputs
        Dim ssatz As Integer
        Dim test1 As String

        'Neue static Variable für TEST_auto_S 20.4.2007
        Dim inputrichtig, zeilenrichtig As Integer 'für TEST_auto_S
        Dim outwert, outwert2 As Single ' speichert höchsten Outputwert
        Dim xs(), ys() As Single ' gewichtete Soll- und Prognosewerte

        '8-10-2014: Auf test_auto_S angepasst, auch unten geändert.

        '1. Resultarray dimensionieren
        ReDim value3(l)
        ReDim inpvec(inpanz)
        ReDim outvec(outanz)
        ReDim Results(lscount, 2 * outanz)
        ReDim outcount(outanz)
        ReDim anzrichtig(outanz)
        ReDim korr(outanz)
        ReDim relerr(outanz)
        ReDim datasetpointer(lscount, outanz)
        ReDim akoef(outanz), bkoef(outanz), relerrtest(outanz)
        For zeile = 1 To outanz
            outcount(zeile) = 0
            anzrichtig(zeile) = 0
            korr(zeile) = 0
            relerr(zeile) = 0
        Next zeile
        '2. Datenprueung

        ''''''Outputrechnung ohne Abspeicherung der Ausgabevektoren ''''''''''

        If schrittzus = 0 Then
            'LERN- UND TESTSET 
            ssatz = 0
            For zeile = 1 To datages
                ' Satz in VB array schreiben
                test1 = datasettyp(zeile)
                If datasettyp(zeile) = "L" Then 'nur Lernsätze envtl testen
                    ssatz = ssatz + 1
                    For jspalte = 1 To inpanz
                        z = inpzuord(jspalte)
                        inpvec(jspalte) = a(zeile, z)
                    Next
                    ' xs() wird von setinput und xscale gefüllt 
                    setinput(inpvec, input_vek)
                    ' setinput clears CorrectExe and sets errmes on a text in a numeric input.
                    If Not CorrectExe Then Exit Sub
                    ' Order matters here: each step consumes the previous step's output, from raw
                    ' strings to network inputs, scaled inputs, raw outputs, rescaled outputs, and
                    ' finally strings per output.
                    xscale(input_vek, value2)
                    Propagate(value2, value)
                    yrescale(value, value3)
                    SetOutput(value3, outvec)
                    outtext1 = ""

                    For jspalte = 1 To outanz
                        z = outzuord(jspalte)
                        test1 = a(zeile, z)
                        ' Rows without an actual value for this output cannot be compared and are
                        ' skipped for it.
                        If test1 <> "" Then 'kein Testdatensatz für diesen Output
                            inputrichtig = 1 'Inputvektor ohne Fehlstelle
                            For zeilenrichtig = 1 To inpanz
                                ' An output's row counts only if none of the inputs tied to it in
                                ' iozuordnung is empty.
                                If inpvec(zeilenrichtig) = "" And iozuordnung(jspalte, zeilenrichtig) > 0 Then
                                    inputrichtig = 0
                                End If
                            Next zeilenrichtig
                            If inputrichtig = 1 Then
                                'Test- und Lernsettests für Output_numeric beendet 18.12.05
                                anzrichtig(jspalte) = anzrichtig(jspalte) + 1
                                rest = anzrichtig(jspalte) Mod Testsetanteil
                                ' VB And binds tighter than Or, so this reads (lt = "T" And rest =
                                ' 0) Or (lt = "L" And rest > 0). Every Testsetanteil-th usable row
                                ' of an output goes to the test set and the rest to the learn set;
                                ' with Testsetanteil = 4, rows 4, 8, 12 are test rows.
                                If lt = "T" And rest = 0 Or lt = "L" And rest > 0 Then
                                    ' get_outzuord muss bei Ntypen auf Klasse zurückgreifen
                                    outcount(jspalte) = outcount(jspalte) + 1

                                    ' Output-Zeile mit DB prüfen

                                    If clnum(z) = 0 Then
                                        Results(outcount(jspalte), 2 * jspalte - 1) = a(zeile, z)
                                        test1 = Results(outcount(jspalte), 2 * jspalte - 1)
                                        Results(outcount(jspalte), 2 * jspalte) = outvec(jspalte)
                                    Else
                                        Results(outcount(jspalte), 2 * jspalte - 1) = a(zeile, z)
                                        Results(outcount(jspalte), 2 * jspalte) = outvec(jspalte)
                                        If (outvec(jspalte) = a(zeile, z)) Then
                                            korr(jspalte) = korr(jspalte) + 1 'Korrelationen verbessern
                                        End If
                                    End If

                                    datasetpointer(outcount(jspalte), jspalte) = zeile
                                End If
                            End If ' inputrichtig=1
                        End If '<>""
                    Next jspalte
                End If 'ssatz
            Next zeile
        End If ' outpass=0

        ''''''''''''Outputrechnung mit Abspeicherung der Ausgabevektoren'''''''''''''''''

        If schrittzus = 1 Then
            'LERN- UND TESTSET 
            ssatz = 0
            For zeile = 1 To datages
                ' Satz in VB array schreiben
                test1 = datasettyp(zeile)
                If datasettyp(zeile) = "L" Then 'nur Lernsätze envtl testen
                    ssatz = ssatz + 1
                    For jspalte = 1 To inpanz
                        z = inpzuord(jspalte)
                        inpvec(jspalte) = a(zeile, z)
                    Next
                    ' xs() wird von setinput und xscale gefüllt 
                    setinput(inpvec, input_vek)
                    If Not CorrectExe Then Exit Sub
                    xscale(input_vek, value2)
                    Propagate(value2, value)
                    yrescale(value, value3)
                    SetOutput(value3, outvec)
                    outtext1 = ""

                    For jspalte = 1 To outanz
                        z = outzuord(jspalte)
                        test1 = a(zeile, z)
                        If test1 <> "" Then 'kein Testdatensatz für diesen Output
                            inputrichtig = 1 'Inputvektor ohne Fehlstelle
                            For zeilenrichtig = 1 To inpanz
                                If inpvec(zeilenrichtig) = "" And iozuordnung(jspalte, zeilenrichtig) > 0 Then
                                    inputrichtig = 0
                                End If
                            Next zeilenrichtig
                            If inputrichtig = 1 Then
                                outcount(jspalte) = outcount(jspalte) + 1

                                ' Output-Zeile mit DB prüfen

                                If clnum(z) = 0 Then
                                    Results(outcount(jspalte), 2 * jspalte - 1) = a(zeile, z)
                                    test1 = Results(outcount(jspalte), 2 * jspalte - 1)
                                    Results(outcount(jspalte), 2 * jspalte) = outvec(jspalte)
                                Else
                                    Results(outcount(jspalte), 2 * jspalte - 1) = a(zeile, z)
                                    Results(outcount(jspalte), 2 * jspalte) = outvec(jspalte)
                                    If (outvec(jspalte) = a(zeile, z)) Then
                                        korr(jspalte) = korr(jspalte) + 1 'Korrelationen verbessern
                                    End If
                                End If

                                datasetpointer(outcount(jspalte), jspalte) = zeile

                            End If ' inputrichtig=1
                        End If '<>""
                    Next jspalte
                End If 'lt="L"
            Next zeile
            'Zuordnung der Datensätze und Outputvektoren auf neuer Basis bis zu EndSchleife
            For jspalte = 1 To outanz
                ' Here the split comes after collection: the last outcount \ Testsetanteil rows
                ' form the test set. With 10 rows and Testsetanteil = 4, anzrichtig2 = 2, the
                ' learn set keeps rows 1 to 8 and rows 9 and 10 become test rows.
                anzrichtig2 = outcount(jspalte) \ Testsetanteil 'Integerdivision, Rest abschneiden
                anzrichtig1_2 = outcount(jspalte) - anzrichtig2
                If lt = "L" Then outcount(jspalte) = anzrichtig1_2
                If lt = "T" Then
                    outcount(jspalte) = anzrichtig2
                    For zeile = 1 To anzrichtig2
                        ' Moves the tail rows to the top so that, for "T", Results and
                        ' datasetpointer run from 1 to outcount. The learn rows are already at the
                        ' top and need no move.
                        Results(zeile, 2 * jspalte - 1) = Results(anzrichtig1_2 + zeile, 2 * jspalte - 1)
                        Results(zeile, 2 * jspalte) = Results(anzrichtig1_2 + zeile, 2 * jspalte)
                        datasetpointer(zeile, jspalte) = datasetpointer(anzrichtig1_2 + zeile, jspalte)
                    Next
                End If
                z = outzuord(jspalte)
                ' korr counted over all collected rows in the loop above, so class hits are
                ' counted again over the rows kept after the split.
                If clnum(z) > 0 Then 'Klassen-Output
                    korr(jspalte) = 0
                    For zeile = 1 To outcount(jspalte)
                        If (Results(zeile, 2 * jspalte - 1) = Results(zeile, 2 * jspalte)) Then
                            korr(jspalte) = korr(jspalte) + 1
                        End If
                    Next zeile
                End If
            Next jspalte

        End If ' schrittzus=1

        '''''''NUR LERNSET bei schrittzus=2 oder Lernset Anfang schrittzus=3'''''''''''''

        If schrittzus = 2 Or (schrittzus = 3 And lt = "L") Then
            'NUR LERNSET 
            ssatz = 0
            For zeile = 1 To datages
                ' Satz in VB array schreiben
                test1 = datasettyp(zeile)
                If datasettyp(zeile) = "L" Then 'nur Lernsätze envtl testen
                    ssatz = ssatz + 1
                    For jspalte = 1 To inpanz
                        z = inpzuord(jspalte)
                        inpvec(jspalte) = a(zeile, z)
                    Next
                    ' xs() wird von setinput und xscale gefüllt 
                    setinput(inpvec, input_vek)
                    If Not CorrectExe Then Exit Sub
                    xscale(input_vek, value2)
                    Propagate(value2, value)
                    yrescale(value, value3)
                    SetOutput(value3, outvec)
                    outtext1 = ""

                    For jspalte = 1 To outanz
                        z = outzuord(jspalte)
                        ' lerntestmatrix marks each row per output: 1 is a learn row, 2 is a test
                        ' row, and any other value skips the row here.
                        inputrichtig = lerntestmatrix(zeile, jspalte)
                        If lt = "T" And inputrichtig = 2 Or lt = "L" And inputrichtig = 1 Then
                            'Test- und Lernsettests für Output_numeric beendet 18.12.05
                            ' get_outzuord muss bei Ntypen auf Klasse zurückgreifen
                            outcount(jspalte) = outcount(jspalte) + 1

                            ' Output-Zeile mit DB prüfen

                            If clnum(z) = 0 Then
                                Results(outcount(jspalte), 2 * jspalte - 1) = a(zeile, z)
                                test1 = Results(outcount(jspalte), 2 * jspalte - 1)
                                Results(outcount(jspalte), 2 * jspalte) = outvec(jspalte)
                            Else
                                Results(outcount(jspalte), 2 * jspalte - 1) = a(zeile, z)
                                Results(outcount(jspalte), 2 * jspalte) = outvec(jspalte)
                                If (outvec(jspalte) = a(zeile, z)) Then
                                    korr(jspalte) = korr(jspalte) + 1 'Korrelationen verbessern
                                End If
                            End If

                            datasetpointer(outcount(jspalte), jspalte) = zeile

                        End If ' inputrichtig=2
                    Next jspalte
                End If 'ssatz
            Next zeile

        End If ' outpass = 2

        '''''' NUR TESTSET bei schrittzus=3''''''

        If schrittzus = 3 And lt = "T" Then
            ' With crossval_testset = 0 there is no cross-validation test output to read.
            ' CorrectExe stays False and errmes carries the message.
            If crossval_testset = 0 Then
                errmes = All_Labels(3120, language)
                Exit Sub 'vor Aufruf wurde mit id_correct=1 abgesichert
            End If
            'Datensätze zählen, wenn Crossval = 1
            For zeile = 1 To datages
                ' Satz in VB array schreiben
                test1 = datasettyp(zeile)
                If datasettyp(zeile) = "L" Then 'ssatz auch für Datensatzzeiger in prognosestatistik
                    ssatz = ssatz + 1
                End If
            Next zeile
            ' The .cvt file is read strictly in write order. For each numeric output there is one
            ' line per row with lerntestmatrix > 0. For each class output there are clnum blocks,
            ' each with one line per such row, so any change in the loop order here shifts every
            ' value after it.
            filename = path & "\" & applicationname & ".cvt"
            FileOpen(10, filename, OpenMode.Input)
            ReDim crossval_test_output(datages, l)
            t = 0
            For jspalte = 1 To outanz
                z = outzuord(jspalte)
                If clnum(z) = 0 Then 'für nur Zahlenvariable
                    t = t + 1
                    For zeile = 1 To datages
                        inputrichtig = lerntestmatrix(zeile, jspalte)
                        If inputrichtig > 0 Then
                            outcount(jspalte) = outcount(jspalte) + 1
                            'Der Input t enthält hier den Testoutputvektor
                            outtext1 = LineInput(10)
                            Results(outcount(jspalte), 2 * jspalte - 1) = a(zeile, z)
                            Results(outcount(jspalte), 2 * jspalte) = outtext1
                            datasetpointer(outcount(jspalte), jspalte) = zeile
                        End If
                    Next
                Else
                    For k = 1 To clnum(z)
                        t = t + 1
                        For zeile = 1 To datages
                            inputrichtig = lerntestmatrix(zeile, jspalte)
                            If inputrichtig > 0 Then
                                outtext1 = LineInput(10)
                                crossval_test_output(zeile, t) = CDbl(outtext1)
                            End If
                        Next zeile
                    Next k

                    'jetzt der Vergleich für alle Testzeilen
                    For zeile = 1 To datages
                        inputrichtig = lerntestmatrix(zeile, jspalte)
                        If inputrichtig > 0 Then
                            ' t is the last column written for this output, so t - clnum + 1 is
                            ' its first class column. With t = 5 and 3 classes, columns 3 to 5 are
                            ' compared.
                            zeilenrichtig = t - clnum(z) + 1
                            outwert = crossval_test_output(zeile, zeilenrichtig)
                            outtext1 = clnames(clindex(z) + 1)
                            outcount(jspalte) = outcount(jspalte) + 1
                            For k = 2 To clnum(z)
                                zeilenrichtig = zeilenrichtig + 1
                                outwert2 = crossval_test_output(zeile, zeilenrichtig)
                                ' Strict > keeps the first class when two scores tie, the same
                                ' rule SetOutput uses.
                                If outwert2 > outwert Then
                                    outtext1 = clnames(clindex(z) + k)
                                    outwert = outwert2
                                End If
                            Next
                            Results(outcount(jspalte), 2 * jspalte - 1) = a(zeile, z)
                            Results(outcount(jspalte), 2 * jspalte) = outtext1
                            If outtext1 = a(zeile, z) Then
                                korr(jspalte) = korr(jspalte) + 1
                            End If
                            datasetpointer(outcount(jspalte), jspalte) = zeile
                        End If
                    Next zeile
                End If
            Next jspalte
            FileClose(10)
        End If 'schrittzu=3

        ' Gewichtete Datensatzzahl hochzählen

        datages_gew = 0
        For zeile = 1 To datages
            datages_gew = datages_gew + Datensatzgewichte(zeile)
        Next zeile
        ' These are the local xs and ys, which hide the class fields, so the fields stay untouched
        ' by this method.
        ReDim xs(datages_gew)
        ReDim ys(datages_gew)
        Dim grund() As Long
        ReDim grund(outanz)

        'Fehlerauswertung Numerische und auch Klassenoutputs

        t = 0
        For jspalte = 1 To outanz
            z = outzuord(jspalte)
            relerr(jspalte) = 0
            ptr = 0
            If clnum(z) = 0 Then 'nummerischer Output mit Gewichtung
                For zeile = 1 To outcount(jspalte)
                    ublatt = datasetpointer(zeile, jspalte)
                    ' Each result row is repeated Datensatzgewichte times, so a row with weight 3
                    ' counts three times in the error. xs and ys are filled up to ptr, which never
                    ' exceeds datages_gew.
                    For i = 1 To Datensatzgewichte(ublatt)
                        ptr = ptr + 1
                        xs(ptr) = Results(zeile, 2 * jspalte - 1)
                        ys(ptr) = Results(zeile, 2 * jspalte)
                        relerr(jspalte) = relerr(jspalte) + Abs(xs(ptr) - ys(ptr))
                    Next
                Next
                grund(jspalte) = ptr
                'Umrechnung des Gesamtfehlers in Einzelsatzfehler
                If grund(jspalte) > 0 Then relerr(jspalte) = relerr(jspalte) / grund(jspalte) Else relerr(jspalte) = -100
                ' The mean absolute error becomes a percentage of the output's range. Errors
                ' summing to 6 over 3 weighted rows, with max - min = 20, give 2 / 20 * 100 = 10.
                ' The -100 of an output without rows stays as it is.
                If grund(jspalte) > 0 Then relerr(jspalte) = 100 * relerr(jspalte) / (max(outzuord(jspalte)) - min(outzuord(jspalte)))
                outtext1 = CStr(relerr(jspalte))
                If lt = "T" Then relerrtest(jspalte) = relerr(jspalte)
            ElseIf outcount(jspalte) > 0 Then 'Output als Klassen vorhanden
                ' For class outputs, the hit count becomes a hit rate between 0 and 1. The value
                ' -200 below marks an output with no rows.
                korr(jspalte) = korr(jspalte) / outcount(jspalte)
            Else
                korr(jspalte) = -200
            End If
        Next jspalte
        ' Me.jspalte is the class field; the bare name jspalte in this method is the local loop
        ' variable.
        Me.jspalte = 1
        pointsanzahl = ssatz

        CorrectExe = True

    End Sub

    ''' <summary>
    ''' Builds the network input vector. A numeric field takes one node and a class field takes
    ''' clnum nodes, one-hot. For classes "a", "b", "c" and the value "b", the result is 0, 1, 0.
    ''' The node total must match m.
    ''' </summary>
    Private Sub setinput(ByVal x() As String, ByRef Y() As Single)
        ' Setzt den String x direkt in den Float-Vektor y um. Der String enthält die Input Datenfelder; xcount=l gibt die Länge des Arrays.

        ' Nur zur Weiterleitung an den Lernalgorithmus
        Dim xcount, i, zsp, j As Integer
        Dim sw, ew, s1 As String
        On Error GoTo falscheingabe

        ' CorrectExe hier wahrscheinlich noch nicht lesbar

        xcount = 0
        For i = 1 To inpanz
            zsp = inpzuord(i)
            If clnum(zsp) = 0 Then
                xcount = xcount + 1
                ' An empty numeric field takes the training minimum, which type-1 scaling maps to
                ' 0.1.
                If x(i) = "" Then
                    Y(xcount) = inpmin(xcount)
                Else
                    Y(xcount) = CSng(x(i))
                End If
            Else
                sw = x(i)
                For j = 1 To clnum(zsp)
                    xcount = xcount + 1
                    ew = CStr(0)
                    s1 = clnames(clindex(zsp) + j)
                    ' A class value that matches no name, including an empty one, gives all zeros
                    ' for that field.
                    If sw = s1 Then
                        ew = CStr(1)
                    End If
                    Y(xcount) = CSng(ew)
                Next j
            End If
        Next i
        CorrectExe = True
        Exit Sub
' Reached when CSng fails on a non-numeric field. Y is then only partly filled.
falscheingabe:
        CorrectExe = False
        errmes = All_Labels(3809, language)
    End Sub

    Private Sub xscale(ByVal inpvekt() As Single, ByRef xs() As Single)

        ' Der Inputvektor wird umgesetzt 
        Dim konst As Single
        Dim i As Integer
        Dim z As Single 'for the exp-Function

        For i = 1 To m
            Select Case inptranstype(i)
                ' Maps inpmin to 0.1 and inpmax to 0.9. With min 0 and max 10, the value 5 gives
                ' 0.5. A type outside 1 to 3 leaves xs(i) unchanged.
                Case 1 'Multiplication and shift to [0.1,0.9]
                    xs(i) = 0.8 * (inpvekt(i) - inpmin(i)) / (inpmax(i) - inpmin(i)) + 0.1
                Case 2 ' Skalierung auf [0.1,0.9] Logarithmisch
                    ' Log is undefined for values of 0 or less, so these map to the lower end.
                    If inpvekt(i) <= 0 Then
                        xs(i) = 0.1
                    Else
                        xs(i) = 0.8 * (Log(inpvekt(i)) - Log(inpmin(i))) / (Log(inpmax(i)) - Log(inpmin(i))) + 0.1
                    End If
                ' Logistic scaling around the mean. The mean gives 0.5, and mean + one standard
                ' deviation gives z = -1.6 and about 0.766.
                Case 3 ' Neue zentrierte und normierte Eingabe 1.3.2005
                    konst = 1.6 / inpstdabw(i)
                    z = -konst * (inpvekt(i) - inpmittel(i))
                    ' Past ±100 the logistic value is already at its limit, so the ends are set
                    ' directly without calling Exp.
                    If z > 100 Then
                        xs(i) = 0.1
                    ElseIf z < -100 Then
                        xs(i) = 0.9
                    Else
                        xs(i) = 0.8 / (1 + Exp(z)) + 0.1
                    End If
            End Select
        Next

        ' The bias entry sits at index mpb and stays 1 for every row.
        If Bias = 1 Then
            xs(mpb) = 1 ' bias-Eingabe für ersten Layer
        End If
    End Sub

    Private Sub Propagate(ByVal xs() As Single, ByRef ys() As Single)
        Dim j, i As Integer
        Dim sum, dist, x As Double
        ' This local w is the Single accumulator. It hides the weight matrix field, which is why
        ' the loops below say Me.w.
        Dim w As Single

        ' 25-10-2015 im Vektrorprototypenfall muss kein Bias rausgerechnet werden

        If n > 0 Then ' Backpropagation und Regression mit Hiddenlayer
            For j = 1 To n  ' hidden layer,  m-input,  n-hidden, l-output
                w = 0
                ' The hidden sum runs up to mpb so that the bias entry set in xscale is included.
                ' The output layer below has no bias term.
                For i = 1 To mpb
                    w = w + xs(i) * Me.v(i, j)
                Next
                net(j) = sigma(w)
            Next

            For j = 1 To l
                w = 0
                For i = 1 To n
                    w = w + net(i) * Me.w(i, j)
                Next
                ys(j) = sigma(w)
            Next

        Else 'Vektorprototypen, ohne hidden-layer (n=0)
            dist = 1.0E+30
            Dim nearest As Integer = -1
            For i = 1 To anz_prototypes
                sum = 0.0
                For j = 1 To m
                    x = xs(j) - v(i, j)
                    ' Weighted Euclidean distance. The per-input weight comes from the first
                    ' column of Me.w, not from a hidden layer.
                    sum = sum + Me.w(j, 1) * x * x
                Next j
                sum = Sqrt(sum)
                ' Strict < keeps the earlier prototype when two distances are equal.
                If (sum < dist) Then
                    dist = sum
                    nearest = i
                End If
            Next i
            For j = 1 To l
                ys(j) = 0.0
            Next j
            ' With no prototype, nearest stays -1 and this index is out of range, so at least one
            ' prototype is required. The winning prototype's output node is label + 1, and all
            ' other nodes are 0.
            i = prototype_label(nearest) + 1
            ys(i) = 1.0
        End If
    End Sub

    ''' <summary>
    ''' Inverse of the input transforms per output type. Arrays are references even when passed
    ''' ByVal, so the type-3 clamping also changes the caller's ys.
    ''' </summary>
    Private Sub yrescale(ByVal ys() As Single, ByRef outvekt() As Single)
        ' Der Outputvektor wird rückskaliert 
        Dim i As Integer
        Dim konst, z As Double

        For i = 1 To l
            Select Case outtranstype(i)
                Case 1 'Multiplication and shift to inp/outmin, inp/outmax
                    outvekt(i) = (ys(i) - 0.1) * (outmax(i) - Outmin(i)) / 0.8 + Outmin(i)
                Case 2
                    outvekt(i) = Exp((ys(i) - 0.1) * (Log(outmax(i)) - Log(Outmin(i))) / 0.8 + Log(Outmin(i)))

                Case 3 ' Neue zentrierte und normierte Eingabe 1.3.2005
                    ' ys muss part. auf 0.1,0.9 beschnitten werden, len(ln(0))=-34

                    If ys(i) > 0.89347 Then ys(i) = 0.89347
                    If ys(i) < 0.10653 Then ys(i) = 0.10653
                    konst = 1.6 / outstdabw(i)
                    ' The clamps above keep z finite and positive. At 0.89347, z is about 0.0082;
                    ' at 0.10653, z is about 121.5. Both give |ln z| of about 4.8, so the output
                    ' stays within about mean ± 3 standard deviations (4.8 / 1.6).
                    z = 0.8 / (ys(i) - 0.1) - 1
                    outvekt(i) = -Log(z) / konst + outmittel(i)

            End Select

        Next
    End Sub

    ''' <summary>
    ''' Y is passed ByVal, but array elements written here reach the caller's array. xcount walks
    ''' the network outputs in the same layout as the inputs: one node per numeric field and clnum
    ''' nodes per class field.
    ''' </summary>
    Private Sub SetOutput(ByVal x() As Single, ByVal Y() As String)
        ' Schreibt das Netz_Ergebnis in den String Y, retransformiert.
        ' x enthält die Outputvariablen von 1 bis l, als Outparameter dargestellt

        Dim xcount, i, zsp, j As Integer
        Dim maxw, aktw As Double
        Dim sw As String


        xcount = 0
        For i = 1 To outanz
            zsp = outzuord(i)
            If clnum(zsp) = 0 Then
                xcount = xcount + 1
                Y(i) = CStr(x(xcount))
            Else
                'Klasse ermitteln
                xcount = xcount + 1
                sw = clnames(clindex(zsp) + 1) 'Init
                maxw = x(xcount)
                For j = 2 To clnum(zsp)
                    xcount = xcount + 1
                    aktw = x(xcount)
                    ' Strict > means the first class wins a tie, and that includes the case where
                    ' all scores are equal.
                    If aktw > maxw Then
                        sw = clnames(clindex(zsp) + j)
                        maxw = aktw
                    End If
                Next j
                Y(i) = sw
            End If
        Next i


    End Sub

    Private Function sigma(ByVal x As Single) As Single
        ' Sigmoidfunktion 
        If x > 100 Then
            ' The clamps return the limits directly and skip Exp for large arguments.
            sigma = 1
        ElseIf x < -100 Then
            sigma = 0
        Else
            sigma = 1 / (1 + Exp(-x))
        End If
    End Function

    Friend Shared Sub korrel(ByVal n As Integer, ByVal x() As Double, ByVal Y() As Double, ByRef korr As Double)
        ' Berechnung des Korrelationskoeffizienten(0/1 Kriterium!) zw. den arrays x() und y()
        Dim i As Integer
        Dim sumx, sumy, xom, yom, kox, koy, koxy, temp As Double

        ' 29-9-2017 Einzelfall n=2 abfangen

        If n < 3 Then
            ' Fewer than 3 pairs give 0 rather than a coefficient.
            korr = 0
            Exit Sub
        End If

        sumx = 0
        sumy = 0
        For i = 1 To n
            sumx = sumx + x(i)
            sumy = sumy + Y(i)
        Next
        xom = sumx / n
        yom = sumy / n
        kox = 0
        koy = 0
        koxy = 0
        For i = 1 To n
            kox = kox + (x(i) - xom) * (x(i) - xom)
            koy = koy + (Y(i) - yom) * (Y(i) - yom)
            koxy = koxy + (x(i) - xom) * (Y(i) - yom)
        Next
        korr = 0
        temp = Sqrt(kox * koy)
        If temp > 0 Then
            ' Zero variance in x or y leaves 0. The result passes through CSng, so it carries
            ' Single precision only.
            korr = CSng(koxy / Sqrt(kox * koy))
        End If
    End Sub

    ReadOnly Property NNClIndex(ByVal i As Integer) As Integer ' Index des Klassenstrings im Klassennamen-Array 1-x
        Get
            NNClIndex = clindex(i)
        End Get
    End Property
    ReadOnly Property NNClNames(ByVal i As Integer) As String ' Klassennamen Übergabe 0-x
        Get
            NNClNames = clnames(i)
        End Get
    End Property

    ReadOnly Property InputCount() As Integer
        Get
            InputCount = inpanz
        End Get

    End Property

    ReadOnly Property InputNames(ByVal i As Integer) As String
        ' Labelname des Eingabefeldes (Eingabe Iz-Wert von 1-x)
        Get
            InputNames = namen(inpzuord(i))
        End Get

    End Property

    ReadOnly Property InputParentIndex(ByVal i As Integer) As Integer
        '  Parentzeile von Iz (Eingabe 1-x, Ausgabe 1-x)
        Get
            InputParentIndex = inpzuord(i)
        End Get

    End Property

    ReadOnly Property InputMin(ByVal i As Integer) As Single
        ' Minimum des Parentarrays von Iz (Übergabe 1-x).
        Get
            InputMin = min(inpzuord(i))
        End Get

    End Property
    ReadOnly Property InputMax(ByVal i As Integer) As Single
        ' Maximum  des Parentarrays von Iz (Übergabe 1-x).
        Get
            InputMax = max(inpzuord(i))
        End Get

    End Property

    ReadOnly Property InputMittel(ByVal i As Integer) As Single
        ' Mittelwert des Parentarrays  von Iz (Übergabe 1-x).
        Get
            InputMittel = mittel(inpzuord(i))
        End Get

    End Property

    ReadOnly Property InputClNum(ByVal i As Integer) As Integer
        ' Anzahl der Klasselasser, die mit Parentzeile von Iz 1-x verknüpft sind
        Get
            InputClNum = clnum(inpzuord(i))
        End Get

    End Property


    ReadOnly Property InputClNames(ByVal i As Integer, ByVal j As Integer) As String
        ' Name der j-ten Klasse der Parentstrings von Iz (Übergabe von j,i beides 1-x)
        Get
            InputClNames = clnames(clindex(inpzuord(i)) + j)
        End Get
    End Property

    ''' <summary>
    ''' Maps a network input node to its input field. For fields numeric, 3-class, numeric, nodes 1,
    ''' 2 to 4 and 5 give 1, 2 and 3. An index past the last node returns 0.
    ''' </summary>
    ReadOnly Property InputNodeInput(ByVal i As Integer) As Integer
        ' Ermittelt aus Input-Node i entscheidende Inputnummer 
        'in der Originaleingabe als Wert 1-x
        'bei Zahlenvariablen den Input, bei Klassenvar. die richtige Klasse

        'Im einzelnen: die j-te Klasse der Eingabespalte Iz im Datenfile

        Get
            Dim spx, j, s, k As Integer
            s = 0
            For j = 1 To inpanz
                spx = inpzuord(j)
                If clnum(spx) = 0 Then
                    s = s + 1
                    If s = i Then
                        InputNodeInput = j
                        Exit For
                    End If
                Else
                    For k = 1 To clnum(spx)
                        s = s + 1
                        If s = i Then
                            InputNodeInput = j
                            GoTo ExitPoint
                        End If
                    Next
                End If
            Next j
ExitPoint:
        End Get
    End Property

    ''' <summary>
    ''' Least-squares line y = a0 + a1 * x. For x = 1, 2, 3 and y = 2, 4, 6: nenner = 3*14 - 36 = 6,
    ''' a0 = 0 and a1 = 2.
    ''' </summary>
    Friend Shared Sub ausgleichsgerade(ByVal n As Integer, ByVal x() As Double, ByVal Y() As Double, ByRef a0 As Double, ByRef a1 As Double)
        ' Lineare Regression zwischen 2 Kenngröße ermitteln
        Dim i As Integer
        Dim sumx, sumy, sumxquad, sumxy, nenner As Double

        ' Abfangen zs-klass.0,1 oder datenfehler

        If n < 3 Then
            a0 = 0 : a1 = 0 : Exit Sub
        End If

        sumx = 0
        sumy = 0
        sumxquad = 0
        sumxy = 0
        For i = 1 To n
            sumx = sumx + x(i)
            sumy = sumy + Y(i)
            sumxquad = sumxquad + x(i) ^ 2
            sumxy = sumxy + x(i) * Y(i)
        Next
        nenner = n * sumxquad - sumx ^ 2
        a0 = 0
        a1 = 0
        ' nenner is 0 when all x values are equal, and then both coefficients stay 0.
        If nenner <> 0 Then
            a0 = (sumxquad * sumy - sumx * sumxy) / nenner
            a1 = (n * sumxy - sumx * sumy) / nenner
        End If
    End Sub
    Public Function CalcInfluencesF() As Boolean
        ' 18-11-2009 generiert Input-Infl.matrix im Analyseprogr. anstelle der Readkonstruktoren

        CorrectExe = False

        ' Eingabe des Dateinamens

        Dim filename As String
        Dim spalte, w, v, spx, spy, anz As Integer

        If NetzGeladen = False Then
            errmes = All_Labels(200, language)
            Return False
        End If
        ' The return value is whatever EinflussAnalyse leaves in CorrectExe. This function never
        ' sets it True itself.
        CorrectExe = False

        ' aktuellste Version des Netzes wird berechnet
        EinflussAnalyse()

        filename = path & "\" & applicationname & ".ifc"


        ReDim dydx(l, m)
        ReDim dydxabs(l, m)
        ReDim inpptr(l, m)
        ReDim inpclptr(l, m)

        ' File number 10 is also used by Prognose_auto_S, so the two reads must not overlap.
        FileOpen(10, filename, OpenMode.Input)
        ' The first value is read only to advance the file. Values must then follow in the order
        ' of the loops below: per output node (one node for a numeric output, clnum nodes for a
        ' class output), and for each of the m inputs the four values inpptr, inpclptr, dydx,
        ' dydxabs.
        Input(10, anz)
        spalte = 0
        For v = 1 To outanz
            w = outzuord(v)
            If clnum(w) = 0 Then
                spalte = spalte + 1
                For spx = 1 To m
                    Input(10, inpptr(spalte, spx))
                    Input(10, inpclptr(spalte, spx))
                    Input(10, dydx(spalte, spx))
                    Input(10, dydxabs(spalte, spx))
                Next spx
            Else
                For spy = 1 To clnum(w)
                    spalte = spalte + 1
                    For spx = 1 To m
                        Input(10, inpptr(spalte, spx))
                        Input(10, inpclptr(spalte, spx))
                        Input(10, dydx(spalte, spx))
                        Input(10, dydxabs(spalte, spx))
                    Next spx
                Next spy
            End If
        Next v
        ' Consumes one value after the matrix. spx is reused and the value is not kept.
        Input(10, spx)
        FileClose(10)
        Return CorrectExe

    End Function

End Class
