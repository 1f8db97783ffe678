' Estimates how reliable a network prediction is, scores the network on a validation data set,
' centres input influences for display, and runs command files in batch mode. Each prediction goes
' through the chain setinput, xscale, Propagate, yrescale and SetOutput, so raw strings become
' scaled vectors, network outputs and formatted strings in that order. The error estimate runs
' this chain on the ten stored patterns whose scaled inputs lie nearest to the query, and also on
' the query itself. All routines share the class state: the pattern table a, the maps inpzuord and
' outzuord, and the class counts in clnum.
Imports System.Math
Imports System.IO
Imports System.IO.StreamReader

Partial Public Class NNToolNet

#Region "Functions"

#Region "NN Error Prediction"
    ''' <summary>
    ''' Fills yout with the prediction for xin and PredError with an error estimate per output. On
    ''' return PredErrorBase holds the number of close neighbours per output; because it is an
    ''' array, the caller sees these element writes even though it is passed ByVal.
    ''' </summary>
    Private Sub NNFunctionError(ByVal xin() As String, _
                                ByRef yout() As String, _
                                ByRef PredError() As Single, _
                                ByVal PredErrorBase() As Integer)


        Dim abstand(10) As Double
        Dim i, j, ml As Integer
        Dim bestpat(10) As Integer
        Dim h As Single
        Dim inpvekt(m) As Single
        Dim NewSet As Boolean

        Dim ReldifferenzMax As Single

        Dim InputSetRaw(inpanz) As String
        Dim OutputSet As String() = New String(outanz) {}

        Dim OptBestPatPred As Single
        Dim ex(mpb), ex1(mpb) As Single
        Dim xsrv(l), ysrv(l) As Single
        Dim absdif As Single
        Dim x4 As Double
        Dim relerr As Single
        Dim k, pat, pat1 As Integer
        Dim LnTestZust As Integer
        ' Ähnliche Pattern suchen und Fehler abschätzen

        ' Zunächst Input analysieren

        setinput(xin, inpvekt)
        xscale(inpvekt, ex1)   ' Input normieren

        ' The distances start at 1e20, 2e20 … 1e21, so the list is already sorted before any
        ' pattern is inserted. Best slots that are never filled keep pattern number 0.
        For j = 1 To 10
            abstand(j) = CDbl(j) * 1.0E+20
            bestpat(j) = 0
        Next

        ' Patterns with any empty input field are skipped. The distance is the squared Euclidean
        ' distance between scaled input vectors, with no square root taken.
        For pat = 1 To datages
            'Daten aus Eingabefeld einlesen
            NewSet = True

            For i = 1 To inpanz
                ml = inpzuord(i)
                InputSetRaw(i) = a(pat, ml)
                If InputSetRaw(i) = "" Then NewSet = False
            Next
            If NewSet = True Then

                setinput(InputSetRaw, inpvekt)
                xscale(inpvekt, ex)   ' Input normieren
                absdif = 0
                For ml = 1 To m
                    h = ex1(ml) - ex(ml)
                    absdif = absdif + h * h
                Next
                ' Abstand in die Tabelle:
                pat1 = 11
                ' Scanning from slot 10 down to slot 1 leaves pat1 at the lowest slot whose
                ' distance is larger than absdif. It stays 11 when the pattern is not among the
                ' ten nearest.
                For j = 1 To 10
                    If absdif < abstand(11 - j) Then
                        pat1 = 11 - j
                    End If
                Next
                If pat1 <= 10 Then
                    ' Moves the entries from pat1 to 9 up by one slot, starting at the top so
                    ' nothing is overwritten, and drops the old slot 10. Example: with pat1 = 8,
                    ' slot 10 takes slot 9 and slot 9 takes slot 8, then slot 8 receives the new
                    ' pattern.
                    For j = pat1 To 9
                        abstand(10 + pat1 - j) = abstand(10 + pat1 - j - 1)
                        bestpat(10 + pat1 - j) = bestpat(10 + pat1 - j - 1)
                    Next
                    abstand(pat1) = absdif
                    bestpat(pat1) = pat
                End If
            End If
        Next

        ' Soweit zum Input
        ' Nun noch die PredictionBase Definieren
        For j = 1 To outanz
            PredError(j) = 0
            PredErrorBase(j) = 0
        Next
        Dim patcln As Integer
        ' Each neighbour is run through the network. Only outputs where lerntestmatrix marks the
        ' neighbour as used add to the sum. For a numeric output that value is the absolute
        ' difference between the stored target and the prediction.
        For patcln = 1 To 10
            pat = bestpat(patcln)
            For j = 1 To inpanz
                ml = inpzuord(j)
                InputSetRaw(j) = a(pat, ml)
            Next
            setinput(InputSetRaw, inpvekt)
            xscale(inpvekt, ex)   ' Input normieren
            Propagate(ex, xsrv)
            yrescale(xsrv, ysrv)
            SetOutput(ysrv, OutputSet)

            k = 0
            For i = 1 To outanz
                ml = outzuord(i)
                LnTestZust = lerntestmatrix(pat, i)
                If LnTestZust > 0 Then
                    If clnum(ml) = 0 Then
                        ' Für reale Grössen das ist in etwa die Vorhersagepessimistik
                        relerr = Math.Abs(CSng(a(pat, ml)) - CSng(OutputSet(i)))
                    End If
                    PredError(i) += relerr
                    PredErrorBase(i) = PredErrorBase(i) + 1
                End If
            Next
        Next

        ' Berechnung seit ein paar Monaten auf Basis der Netzausgabe

        setinput(xin, inpvekt)
        xscale(inpvekt, ex)   ' Input normieren
        Propagate(ex, xsrv)
        yrescale(xsrv, ysrv)
        SetOutput(ysrv, yout)

        k = 0
        ' The position k in ysrv counts network output nodes. A numeric output uses one node and a
        ' class output uses clnum nodes, so k moves forward by the matching amount after each
        ' output.
        For i = 1 To outanz
            ml = outzuord(i)
            If clnum(ml) > 0 Then
                ReldifferenzMax = -10
                For j = 1 To clnum(ml)
                    If ysrv(k + j) > ReldifferenzMax Then
                        ReldifferenzMax = ysrv(k + j)
                        pat = j
                    End If
                Next
                OptBestPatPred = -10
                For j = 1 To clnum(ml)
                    If (ysrv(k + j) > OptBestPatPred) And (j <> pat) Then
                        OptBestPatPred = ysrv(k + j)
                        pat1 = j
                    End If
                Next
                ' For a class output, the gap between the highest and second-highest node value is
                ' turned into a percentage from 0 to 100. Example: node values 0.9 and 0.3 give
                ' 60. This replaces any neighbour sum, and the base is set to 1 so the division
                ' that follows leaves it unchanged.
                relerr = 100.0 * (ReldifferenzMax - OptBestPatPred)
                If relerr > 100 Then relerr = 100
                If relerr < 0 Then relerr = 0
                PredError(i) = relerr
                PredErrorBase(i) = 1
            End If

            If clnum(ml) = 0 Then
                k = k + 1
            Else
                For j = 1 To clnum(ml)
                    k = k + 1
                Next
            End If
        Next

        ' nun noch sicherstellen, dass Vorhersage einigermassen im Bereich liegt

        For i = 1 To outanz
            ' An output that got no contribution is marked NaN; every other output is averaged
            ' over its contributions.
            If PredErrorBase(i) = 0 Then
                PredError(i) = Single.NaN
            Else
                PredError(i) = PredError(i) / PredErrorBase(i)
                ' Mindest Pessimistik Abstandsschätzung
                If ErrorPredictionPessimistic = True Then
                    ml = outzuord(i)
                    ' In pessimistic mode, a numeric output gets the test-set absolute error added
                    ' to it. A class output is lowered by 100·(1 − test correlation) and floored
                    ' at 0. Example: 60 with a correlation of 0.85 gives 60 − 15 = 45.
                    If (clnum(ml) = 0) Then
                        PredError(i) = PredError(i) + CSng(TestSetAbsoluteError(i))
                    Else
                        relerr = 100 * (1 - CSng(TestSetCorrelation(i)))
                        PredError(i) = PredError(i) - relerr
                        If PredError(i) < 0 Then PredError(i) = 0
                    End If
                End If
            End If
        Next
        ' Ausrechnen wieviele Pattern tatsächlich in der Nachbarschaft!
        x4 = 0.8 * Sqrt(CDbl(m)) / 4.0  'Abstand im Pattern, der "gleich" ist
        ' PredErrorBase is rebuilt as a count of the ten neighbours that are used for this output
        ' and whose squared distance is below x4 = 0.2·√m. Example: m = 16 gives a threshold of
        ' 0.8.
        For i = 1 To outanz
            PredErrorBase(i) = 0
        Next
        For i = 1 To outanz
            For j = 1 To 10
                pat = bestpat(j)
                LnTestZust = lerntestmatrix(pat, i)
                If (LnTestZust > 0) And (abstand(j) < x4) Then
                    PredErrorBase(i) = PredErrorBase(i) + 1
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Writes the prediction for xin to yout, then writes errorin.dat for an external tool. Unlike
    ''' NNFunctionError, this routine does not fill PredError or PredErrorBase.
    ''' </summary>
    Private Sub NNFunctionErrorOld(ByVal xin() As String, _
                                   ByRef yout() As String, _
                                   ByRef PredError() As Single, _
                                   ByVal PredErrorBase() As Integer)

        ' Putting Netzoutput in yout :
        setinput(xin, inpvekt)
        xscale(inpvekt, xs)   ' Input normieren
        Propagate(xs, ys)
        yrescale(ys, yresc)
        SetOutput(yresc, yout)

        ' The .dis file is created on first use by running create_disfile, which waits for the
        ' external program to finish.
        Dim fn As String = path & "\" & applicationname & ".dis"
        ' Prüfen, ob Distriout vorhanden ist
        If Dir(fn) = "" Then
            create_disfile()
        End If
        Dim ii As Integer
        ' Dann in das Input- bzw. Outputfile in der Reihenfolge der Trainings- und Testdatei:
        ' Inputfile:
        fn = installverz & "\errorin.dat"
        FileOpen(10, fn, OpenMode.Output)
        PrintLine(10, path + "\" + applicationname + ".wgt")
        PrintLine(10, path + "\" + applicationname + ".dsc")
        PrintLine(10, path + "\" + applicationname + ".ptp")
        PrintLine(10, path + "\" + applicationname + ".dis")

        ' Numeric inputs are written as plain lines. Class inputs go through WriteLine, which puts
        ' the value in quotes.
        For ii = 1 To inpanz
            If (clnum(inpzuord(ii)) = 0) Then
                PrintLine(10, xin(ii))
            Else
                WriteLine(10, xin(ii))
            End If
        Next
        FileClose(10)

    End Sub

    ''' <summary>
    ''' Writes distrin.dat with the four model paths and a count, then runs nndistri.exe from the
    ''' install folder and blocks until it exits, because Wait is True and the timeout is −1. This
    ''' routine changes the current directory of the process.
    ''' </summary>
    Private Sub create_disfile()
        Dim Anzahl As Integer
        Dim dk, fvn As String
        ' The count is 2% of the patterns, clamped to the range 5 to 10. Example: 300 patterns
        ' give 6, 100 give 5, and 1000 give 10.
        Anzahl = Int(0.02 * datages)
        If Anzahl > 10 Then Anzahl = 10
        If Anzahl < 5 Then Anzahl = 5
        fvn = installverz & "\distrin.dat"
        FileOpen(10, fvn, OpenMode.Output)
        PrintLine(10, path + "\" + applicationname + ".wgt")
        PrintLine(10, path + "\" + applicationname + ".dsc")
        PrintLine(10, path + "\" + applicationname + ".ptp")
        PrintLine(10, path + "\" + applicationname + ".dis")
        PrintLine(10, Anzahl)
        FileClose(10)
        ChDir(installverz)
        dk = installverz & "\nndistri.exe"
        Shell(dk, AppWinStyle.NormalFocus, True, -1)
    End Sub

    'copy of the patternfile data into the supplied array

    Private Sub CopyPatFileData(ByRef DataField(,) As String)
        ' Array.Copy treats both 2-D arrays as flat, row-major runs of elements. The copy
        ' therefore keeps rows aligned only when a has NNParamsges + 1 columns.
        Dim datanum As Integer = (NNDatages + 1) * (NNParamsges + 1)
        ReDim DataField(NNDatages, NNParamsges)
        Array.Copy(a, DataField, datanum)

    End Sub

#End Region

#Region "Prediction and ValiSet"
    ''' <summary>
    ''' Runs every record of Data through the network and collects target/prediction pairs per
    ''' output. From these pairs it derives the error, correlation or hit-rate figures. Returns True
    ''' only if all steps finish; on an exception errmes is set and False is returned.
    ''' </summary>
    Friend Function CalcValiSetF(ByVal Data(,) As String, _
                            ByVal DataGes As Integer, _
                            ByRef ValiSetCount() As Integer, _
                            ByRef ValiSetRelErr() As Double, _
                            ByRef ValiSetKorr() As Double, _
                            ByRef ValiSetAkoeff() As Double, _
                            ByRef ValiSetBkoeff() As Double, _
                            ByRef ValiSetResults(,) As String, _
                            ByRef ValiSetPointer(,) As Integer) _
                            As Boolean

        ' Berechnung der Comparisoncoeffizienten für das Neural Network
        ' soll im Validation Set bestimmt werden
        ' wird als Funktion benötigt, da auch noch Anzahl gefundener Patterns und 
        ' deren mittlerer Fehler geliefert werden
        ' ###############################################
        CorrectExe = False 'flag, for correct ending
        ' Without a loaded network, the routine returns at once and leaves every ByRef array
        ' untouched.
        If NetzGeladen = False Then
            errmes = All_Labels(200, language)
            Return False
        End If
        CorrectExe = False

        Dim i, j, k, n, ok As Integer
        Dim xin() As String
        Dim inpvekt(m) As Single

        Dim yout() As String
        Dim xsrv(l), ysrv(l) As Single
        Dim expred1(mpb) As Single
        Dim xvali(), yvali() As Double
        Dim x3, x4 As Single
        Dim klasse As String

        Try
            ReDim xin(inpanz)
            ReDim yout(outanz)
            ReDim ValiSetResults(DataGes, 2 * outanz)
            ReDim ValiSetPointer(DataGes, outanz)
            ReDim ValiSetCount(outanz)
            ReDim ValiSetKorr(outanz)
            ReDim ValiSetRelErr(outanz)
            ReDim ValiSetPointer(DataGes, outanz)
            ReDim ValiSetAkoeff(outanz)
            ReDim ValiSetBkoeff(outanz)
            ReDim akoef(outanz)
            ReDim bkoef(outanz)
            ReDim relerrtest(outanz)

            For j = 1 To outanz
                ValiSetCount(j) = 0
                ValiSetKorr(j) = 0.0
                ValiSetRelErr(j) = 0.0
            Next


            ' Hier Beginn der eigentlichen Berechnung:
            For i = 1 To DataGes

                'Daten aus Eingabefeld einlesen
                For j = 1 To inpanz
                    k = inpzuord(j)
                    xin(j) = Data(i, k)
                Next


                ' Und nun dieser Datensatz normieren und an das Netz geben
                setinput(xin, inpvekt)
                ' setinput clears CorrectExe and sets errmes on a text in a numeric input.
                If Not CorrectExe Then Return False
                xscale(inpvekt, expred1)   ' Input normieren
                Propagate(expred1, xsrv)
                yrescale(xsrv, ysrv)
                SetOutput(ysrv, yout)


                ' Nun Netzantwort mit den Zielgrössen vergleichen.
                ' Dazu Anzahl der richtigen (absolute, und relative)
                ' sammeln

                For j = 1 To outanz
                    k = outzuord(j)
                    klasse = Data(i, k)
                    ok = 0
                    ' A record counts for output j only if its target is filled and every input
                    ' linked to j through iozuordnung is filled as well.
                    If klasse <> "" Then
                        ok = 1
                        ' 061018
                        '  das Setzen von ok auf 0 wird verzögert bis die Abfrage
                        '  der Inputnodes beendet wurde
                        For n = 1 To inpanz
                            If Data(i, inpzuord(n)) = "" And iozuordnung(j, n) > 0 Then
                                ok = 0
                            End If
                        Next
                    End If

                    ' 061018
                    '  Abfrage ok = 1 hinzugefügt. Die Erweiterung des ValiSetPointer 
                    'unterbleibt dann auch wenn der Wert über 0 ist. Somit wird das 
                    ' Entstehen leerer Datensätze vermieden.


                    If ok = 1 Then
                        ' Each output keeps its own row counter, so row r of ValiSetResults can
                        ' hold different records for different outputs. ValiSetPointer maps that
                        ' row back to its record index in Data. Columns 2j−1 and 2j hold the
                        ' target and the prediction.
                        ValiSetCount(j) = ValiSetCount(j) + 1

                        k = outzuord(j)

                        ValiSetResults(ValiSetCount(j), 2 * j - 1) = Data(i, k)
                        ValiSetResults(ValiSetCount(j), 2 * j) = yout(j)

                        ' For class outputs a hit needs an exact string match. ValiSetKorr holds
                        ' the hit count here and becomes a rate further down.
                        If (clnum(k) > 0) And (yout(j) = Data(i, k)) Then
                            ValiSetKorr(j) = ValiSetKorr(j) + 1.0
                        End If
                        ValiSetPointer(ValiSetCount(j), j) = i

                    End If
                Next


            Next

            ReDim xvali(DataGes)
            ReDim yvali(DataGes)

            For j = 1 To outanz
                k = outzuord(j)
                ValiSetRelErr(j) = 0.0
                ' für numerische Grössen
                If clnum(k) = 0 Then
                    ' The stored strings are converted back to Single for the numeric statistics.
                    ' korrel and ausgleichsgerade receive the pairs in xvali and yvali, indexed
                    ' from 1 to the count.
                    For i = 1 To ValiSetCount(j)
                        x3 = ValiSetResults(i, 2 * j - 1)
                        x4 = ValiSetResults(i, 2 * j)
                        ValiSetRelErr(j) = ValiSetRelErr(j) + Math.Abs(x3 - x4)
                        xvali(i) = x3
                        yvali(i) = x4
                    Next
                    korrel(ValiSetCount(j), xvali, yvali, ValiSetKorr(j))
                    ausgleichsgerade(ValiSetCount(j), xvali, yvali, ValiSetAkoeff(j), ValiSetBkoeff(j))
                    If ValiSetCount(j) > 0 Then
                        ValiSetRelErr(j) = ValiSetRelErr(j) / ValiSetCount(j)
                    Else
                        ValiSetRelErr(j) = -100.0
                    End If
                    ' The mean absolute error is expressed as a percentage of the output range.
                    ' Example: a mean of 2 over a range of 0..50 gives 4. The -100 of an output
                    ' without records stays as it is.
                    If ValiSetCount(j) > 0 Then ValiSetRelErr(j) = 100.0 * (ValiSetRelErr(j)) / (max(outzuord(j)) - min(outzuord(j)))
                Else
                    ' The class hit rate is the fraction of records that were predicted correctly.
                    ' An output with no records is marked −200.
                    If ValiSetCount(j) > 0 Then
                        ValiSetKorr(j) = ValiSetKorr(j) / ValiSetCount(j)
                    Else
                        ValiSetKorr(j) = -200.0
                    End If
                End If ' numerisch
            Next ' j
            CorrectExe = True
        Catch
            errmes = All_Labels(3810, language) ' Error while calculating comparison coefficients
        End Try

        Return CorrectExe
    End Function

#End Region

#Region "GUI specific Funtions"
    ''' <summary>
    ''' For an input that expands into several class nodes, returns the influence of node i minus
    ''' the mean influence of all nodes from the same input. Example: node influences 0.2, 0.5 and
    ''' 0.8 have a mean of 0.5, so the node with 0.8 gives 0.3. For a numeric input, mittel keeps
    ''' its default of 0 and the raw influence is returned.
    ''' </summary>
    Public ReadOnly Property NormInfluence(ByVal i As Integer, ByVal j As Integer) As Single
        Get
            Dim n As Integer
            Dim ip As Integer
            Dim mittel As Single
            ' Determine inputnode of i, and config of i
            ip = InputNodeInput(i)
            If InputClNum(ip) > 0 Then
                mittel = 0.0
                For n = 1 To InputNodeCount
                    If InputNodeInput(n) = ip Then mittel += Influence(n, j)
                Next
                mittel = mittel / InputClNum(ip)
            End If
            Return Influence(i, j) - mittel
        End Get
    End Property
    ''' <summary>
    ''' Class-input nodes return the absolute value of the centred influence; numeric inputs fall
    ''' back to InfluenceAbs.
    ''' </summary>
    Public ReadOnly Property NormInfluenceAbs(ByVal i As Integer, ByVal j As Integer) As Single
        Get
            ' Like Norm Influence, but with absolute values
            Dim ip As Integer
            ip = InputNodeInput(i)
            If InputClNum(ip) > 0 Then
                Return Math.Abs(NormInfluence(i, j))
            End If
            Return InfluenceAbs(i, j)
        End Get
    End Property
#End Region

#Region "Batchmode"

    ''' <summary>
    ''' Loads every line of CobFile into BefehlsPuffer from index 1, passing each line through
    ''' trimm. Because the loop tests at its end, an empty file still yields one entry.
    ''' </summary>
    Private Sub BatchModeExecution(ByVal CobFile As String)
        'executes commands from a file

        Dim Cmd As StreamReader = New StreamReader(CobFile)
        BefehlsAnzahl = 0
        Do
            BefehlsAnzahl = BefehlsAnzahl + 1
            ReDim Preserve BefehlsPuffer(BefehlsAnzahl)
            Dim input As String
            input = Cmd.ReadLine
            trimm(input)
            BefehlsPuffer(BefehlsAnzahl) = input
        Loop While Not Cmd.EndOfStream
        Cmd.Close()
        Befehlspos = 1
        ' Execution starts at the first command, and NextCommand runs at least once. The loop
        ' stops only when Befehlspos equals BefehlsAnzahl after a call, so it depends on
        ' NextCommand moving Befehlspos forward.
        Do
            NextCommand()

        Loop While Not Befehlspos = BefehlsAnzahl

    End Sub
#End Region

#End Region

End Class
