Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports System
Imports System.IO
Imports System.Math

Partial Public Class NNToolNet
    
    '************************************************************************
    '* Function CalcLernTestSetF (public)
    '* Input:
    '* Output:True if correct execution, False if error-Occurence
    '* Global Variables:ErrMes
    '* Description: Berechnung des Lern- und Testsatzes bei vorhandener
    '*              Trainings- und Crossvalidations-Datei
    '*
    '* Creation        : 01-7-2002
    '* Last modification:  21.11.2002
    '* Requirements     : PrognoseLernSet
    '*                    LoadParameterOut (Modul NNToolMisc)
    '*                    xscale           (Modul NNToolMisc)
    '* known BUGS/LIMITATIONS: pat-file muss vorher eingelesen sein
    '*                         a-Matrix muss aufgebaut sein
    '*                          Nur noch fuer BACKPROP-Netze
    '************************************************************************
    
    Public Function CalcLernTestSetF() As Boolean
        Dim CurrentRecord As Integer
        Dim ii As Integer
        Dim CurrentPattern As Integer
        Dim line As String
        Dim outnr As Integer
        Dim setMode As Integer
        Dim tempIndex As Integer
        Dim i As Integer
        Dim classnr As Integer
        Dim CrossvalTestSetCount As Integer
        Dim Temp_Class As String
        Dim maxGes As Single, maxVal As Single
        
        Dim xin(), yout() As String
        Dim inpvekt(), xs(), ys(), yresc() As Single
        Dim LoopCounter As Long
        Dim datasetLern As Integer
        Dim CurrentDatarecord As Integer
        Dim wert1, wert2 As Single
        Dim outputLern(), outputTest(), korrLern2(), korrTest2() As Double
        
        CorrectExe = False
        ' Requires a successful full load. Without one, errmes is set and nothing is recomputed.
        If Not NetzGeladen Then
            errmes = All_Labels(200, language)
            Return False
        End If
        CorrectExe = False
        
        ' Local buffers sized from the loaded network. Every loop starts at 1, so element 0 stays
        ' unused.
        ReDim xin(inpanz), inpvekt(m), xs(mpb), ys(l), yresc(l), yout(outanz)
        ReDim TestSetCount(outanz), LernSetCount(outanz)
        ReDim LernSetCount_gew(outanz), TestSetCount_gew(outanz)
        ' Rows go up to datages because each output can place at most every record once per pass.
        ' The test set takes two passes in cross-validation, so it gets twice the rows. Index 0 is
        ' never used.
        ReDim LernSetResults(datages, 2 * outanz), TestSetResults(2 * datages, 2 * outanz)
        ReDim LernSetKorr(outanz), TestSetKorr(outanz), TestSetRelErr(outanz), LernSetRelErr(outanz)
        ReDim relerrtest(outanz)
        ReDim LernSetPointer(datages, outanz), TestSetPointer(2 * datages, outanz), datasetpointer(datages, outanz)
        ReDim LernSetAKoeff(outanz), LernSetBKoeff(outanz), TestSetAKoeff(outanz), TestSetBKoeff(outanz)
        ReDim akoef(outanz), bkoef(outanz)
        'Anfangsbedingungen setzen
        For ii = 1 To outanz
            LernSetCount(ii) = 0
            TestSetCount(ii) = 0
            LernSetKorr(ii) = 0
            TestSetKorr(ii) = 0
            LernSetRelErr(ii) = 0
            TestSetRelErr(ii) = 0
        Next
        
        'Loop ueber alle Datensaetze
        '**********************************************
        CurrentDatarecord = 0
        For CurrentPattern = 1 To datages
            CurrentDatarecord = CurrentDatarecord + 1
        
            'xin() mit Input fuellen:
            For ii = 1 To inpanz
                ' inpzuord maps input position ii to its column in a.
                outnr = inpzuord(ii)
                xin(ii) = a(CurrentPattern, outnr)
            Next
            'Input an Netz anlegen:
            setinput(xin, inpvekt)
            ' A text in a numeric input leaves inpvekt partly filled: setinput clears CorrectExe
            ' and sets errmes.
            If Not CorrectExe Then Return False
            
            'inpvekt skalieren
            xscale(inpvekt, xs)
        
            'Propagierung des Netzes:
            Propagate(xs, ys)
            
            'yres rescalieren
            yrescale(ys, yresc)
            
            SetOutput(yresc, yout)
            
            line = ""
            
            For ii = 1 To outanz
                outnr = outzuord(ii)
                
                ' A value of 1 puts the record into the training set for this output and 2 into
                ' the test set. Any other value leaves the record out of both.
                setMode = lerntestmatrix(CurrentPattern, ii)
                
                'Lernsatz
                If setMode = 1 Then
                    LernSetCount(ii) = LernSetCount(ii) + 1
                    ' Row layout: column 2*ii-1 holds the measured value and column 2*ii the
                    ' prediction, as text.
                    LernSetResults(LernSetCount(ii), 2 * ii - 1) = a(CurrentPattern, outnr)
                    LernSetResults(LernSetCount(ii), 2 * ii) = yout(ii)
                    ' Hits are only counted for class outputs, by exact text match of the
                    ' predicted and measured label.
                    If clnum(outnr) > 0 And yout(ii) = a(CurrentPattern, outnr) Then
                        'prog = gemessen
                        LernSetKorr(ii) = LernSetKorr(ii) + 1
                    End If
                    ' Maps a result row back to its record number, so the weighting step can look
                    ' up Datensatzgewichte.
                    LernSetPointer(LernSetCount(ii), ii) = CurrentPattern
                End If
                
                'Testsatz
                If setMode = 2 Then
                    TestSetCount(ii) = TestSetCount(ii) + 1
                    TestSetResults(TestSetCount(ii), 2 * ii - 1) = a(CurrentPattern, outnr)
                    TestSetResults(TestSetCount(ii), 2 * ii) = yout(ii)
                    If clnum(outnr) > 0 And yout(ii) = a(CurrentPattern, outnr) Then
                        'prog = gemessen
                        TestSetKorr(ii) = TestSetKorr(ii) + 1
                    End If
                    TestSetPointer(TestSetCount(ii), ii) = CurrentPattern
                End If
            Next
        Next CurrentPattern
        
        ' Cross-validation predictions are read from the .cvt file strictly in sequence: for each
        ' output, one line per record whose lerntestmatrix entry is above 0, and for a class
        ' output one such pass per class. The file must be written in exactly this order, or
        ' values land on the wrong records.
        If schrittzus = 3 And crossval_testset = 1 Then
            filename = path & "\" & applicationname & ".cvt"
            FileOpen(10, filename, OpenMode.Input)
            ' A short or unreadable file raises; channel 10 is closed before the error goes on.
            Try
                ' Columns are numbered across all outputs by CrossvalTestSetCount. The regression
                ' outputs plus the class counts of the class outputs must not exceed l.
                ReDim crossval_test_output(datages, l)
                CrossvalTestSetCount = 0
                For outnr = 1 To outanz
                    i = outzuord(outnr)
                    If clnum(i) = 0 Then
                        CrossvalTestSetCount = CrossvalTestSetCount + 1
                        For CurrentPattern = 1 To datages
                            setMode = lerntestmatrix(CurrentPattern, outnr)
                            If setMode > 0 Then
                                ' Cross-validation results are appended after the test records from
                                ' the first pass. Records marked 1 as well as 2 are taken here, since
                                ' the test is setMode > 0.
                                TestSetCount(outnr) = TestSetCount(outnr) + 1
                                ' Val turns unreadable text into 0 instead of raising an error. CDbl
                                ' further down raises on the same input.
                                line = CStr(Val(LineInput(10)))
                                TestSetResults(TestSetCount(outnr), 2 * outnr - 1) = a(CurrentPattern, i)
                                TestSetResults(TestSetCount(outnr), 2 * outnr) = line
                                TestSetPointer(TestSetCount(outnr), outnr) = CurrentPattern
                            End If
                        Next
                    Else
                        For classnr = 1 To clnum(i)
                            CrossvalTestSetCount = CrossvalTestSetCount + 1
                            For CurrentPattern = 1 To datages
                                setMode = lerntestmatrix(CurrentPattern, outnr)
                                If setMode > 0 Then
                                    line = LineInput(10)
                                    crossval_test_output(CurrentPattern, CrossvalTestSetCount) = CDbl(line)
                                End If
                            Next
                        Next classnr
                        For CurrentPattern = 1 To datages
                            setMode = lerntestmatrix(CurrentPattern, outnr)
                            If setMode > 0 Then
                                ' This is the first column of this output's class block. For example,
                                ' if the counter stands at 5 and clnum is 3, the block is columns 3, 4
                                ' and 5.
                                tempIndex = CrossvalTestSetCount - clnum(i) + 1
                                maxGes = crossval_test_output(CurrentPattern, tempIndex)
                                Temp_Class = clnames(clindex(i) + 1)
                                TestSetCount(outnr) = TestSetCount(outnr) + 1
                                For classnr = 2 To clnum(i)
                                    tempIndex = tempIndex + 1
                                    maxVal = crossval_test_output(CurrentPattern, tempIndex)
                                    ' Strict comparison, so on a tie the lower-numbered class is kept.
                                    If maxVal > maxGes Then
                                        Temp_Class = clnames(clindex(i) + classnr)
                                        maxGes = maxVal
                                    End If
                                Next classnr
                            
                                TestSetResults(TestSetCount(outnr), 2 * outnr - 1) = a(CurrentPattern, i)
                                TestSetResults(TestSetCount(outnr), 2 * outnr) = Temp_Class
                            
                                If Temp_Class = a(CurrentPattern, i) Then
                                    TestSetKorr(outnr) = TestSetKorr(outnr) + 1
                                End If
                                TestSetPointer(TestSetCount(outnr), outnr) = CurrentPattern
                            End If
                        Next
                    End If
                Next outnr
                FileClose(10)
            Catch
                FileClose(10)
                Throw
            End Try
        End If
        
        
        ' Each record counts as often as its weight. For example, weights 1 and 3 give datages_gew
        ' 4, and the buffers below are sized to that, the test buffers twice for the two passes.
        datages_gew = 0
        For CurrentPattern = 1 To datages
            datages_gew = datages_gew + Datensatzgewichte(CurrentPattern)
        Next
        ReDim outputLern(datages_gew), outputTest(2 * datages_gew), korrLern2(datages_gew), korrTest2(2 * datages_gew)
        For outnr = 1 To outanz
            i = outzuord(outnr)
            LernSetRelErr(outnr) = 0
            
            datasetLern = 0
            If clnum(i) = 0 Then
                For CurrentRecord = 1 To LernSetCount(outnr)
                    CurrentDatarecord = LernSetPointer(CurrentRecord, outnr)
                    ' A record is repeated once per unit of weight, so correlation, regression
                    ' line and mean error are weighted. A weight of 0 drops the record.
                    For LoopCounter = 1 To Datensatzgewichte(CurrentDatarecord)
                        datasetLern = datasetLern + 1
                        wert1 = CSng(LernSetResults(CurrentRecord, 2 * outnr - 1))
                        wert2 = CSng(LernSetResults(CurrentRecord, 2 * outnr))
                        LernSetRelErr(outnr) = LernSetRelErr(outnr) + System.Math.Abs(wert1 - wert2)
                        outputLern(datasetLern) = wert1
                        korrLern2(datasetLern) = wert2
                    Next
                Next
                LernSetCount_gew(outnr) = datasetLern
                ' For regression outputs this overwrites LernSetKorr with the correlation. For
                ' class outputs LernSetKorr keeps the hit count and becomes a rate below.
                korrel(LernSetCount_gew(outnr), outputLern, korrLern2, LernSetKorr(outnr))
                ausgleichsgerade(LernSetCount_gew(outnr), outputLern, korrLern2, LernSetAKoeff(outnr), LernSetBKoeff(outnr))
                If LernSetCount_gew(outnr) > 0 Then
                    LernSetRelErr(outnr) = LernSetRelErr(outnr) / LernSetCount_gew(outnr)
                Else
                    LernSetRelErr(outnr) = -100
                End If
                ' Mean absolute error as a percentage of the output range. For example, a mean
                ' error of 2.5 over a range of 50 gives 5. A zero range gives infinity or NaN in
                ' Double division, not an error. The -100 for an empty set is scaled too, so any
                ' negative result marks an empty set.
                LernSetRelErr(outnr) = 100 * LernSetRelErr(outnr) / (max(outzuord(outnr)) - min(outzuord(outnr)))
            Else
                If LernSetCount(outnr) > 0 Then
                    ' Hit rate from unweighted counts, for example 45 of 50 gives 0.9. -200 marks
                    ' an empty set.
                    LernSetKorr(outnr) = LernSetKorr(outnr) / LernSetCount(outnr)
                Else
                    LernSetKorr(outnr) = -200
                End If
            End If
        Next outnr
        
        For outnr = 1 To outanz
            i = outzuord(outnr)
            TestSetRelErr(outnr) = 0
            
            datasetLern = 0
            If clnum(i) = 0 Then
                For CurrentRecord = 1 To TestSetCount(outnr)
                    CurrentDatarecord = TestSetPointer(CurrentRecord, outnr)
                    For LoopCounter = 1 To Datensatzgewichte(CurrentDatarecord)
                        datasetLern = datasetLern + 1
                        wert1 = CSng(TestSetResults(CurrentRecord, 2 * outnr - 1))
                        wert2 = CSng(TestSetResults(CurrentRecord, 2 * outnr))
                        TestSetRelErr(outnr) = TestSetRelErr(outnr) + System.Math.Abs(wert1 - wert2)
                        outputTest(datasetLern) = wert1
                        korrTest2(datasetLern) = wert2
                    Next
                Next
                TestSetCount_gew(outnr) = datasetLern
                korrel(TestSetCount_gew(outnr), outputTest, korrTest2, TestSetKorr(outnr))
                ausgleichsgerade(TestSetCount_gew(outnr), outputTest, korrTest2, TestSetAKoeff(outnr), TestSetBKoeff(outnr))
                If TestSetCount_gew(outnr) > 0 Then
                    TestSetRelErr(outnr) = TestSetRelErr(outnr) / TestSetCount_gew(outnr)
                Else
                    TestSetRelErr(outnr) = -100
                End If
                TestSetRelErr(outnr) = 100 * TestSetRelErr(outnr) / (max(outzuord(outnr)) - min(outzuord(outnr)))
            Else
                If TestSetCount(outnr) > 0 Then
                    TestSetKorr(outnr) = TestSetKorr(outnr) / TestSetCount(outnr)
                Else
                    TestSetKorr(outnr) = -200
                End If
            End If
        Next outnr
        CorrectExe = True
        Return CorrectExe
    End Function
    
    '********************************************************************
    '* Function calcAusreisserListe (private)
    '* Input:Faktor
    '* Output:True if correct execution, False if error-Occurence
    '* Global Variables:ErrMes(new error message per ref)
    '* Description: Calculation of outlaying patterns
    '*
    '*
    '* Creation        : 18-5-2002
    '* Last modification: 18-5-2002
    '* Requirements     : NNLoadF, PrognoseLernSet
    '* known BUGS/LIMITATIONS: inpzuord,outzuord must be initialized
    '  maxclass !!!
    '  data from trianing and from cross-validation !!
    '*******************************************************************
    Private Function CalcAusreisserListeF(ByVal Faktor As Single) As Boolean
        Dim ii As Integer, outnr As Integer, relerr As Single, lIdx As Integer
        Dim CurrentRecord As Integer, CurrentPattern As Integer
        Dim xin(), yout() As String
        Dim inpvekt(), xs(), ys(), yresc(), maxerror() As Single
        CorrectExe = False
        If Not NetzGeladen Then
            errmes = All_Labels(200, language)
            Return False
        End If
        CorrectExe = False
        ReDim xin(inpanz), inpvekt(m), xs(mpb), ys(l), yresc(l), yout(outanz)
        ReDim maxerror(outanz)
        For ii = 1 To outanz
            ' The outlier threshold scales the test-set mean relative error, so CalcLernTestSetF
            ' must run first. For example, 4 with Faktor 2.5 lists records above 10.
            maxerror(ii) = TestSetRelErr(ii) * Faktor
        Next
        'wenn gemeinsame Trainings- und Testdaten:
        If TestSetMode = 3 And NNCrossvalMode = 1 Then
            For ii = 1 To outanz
                maxerror(ii) = LernSetRelErr(ii) * Faktor
            Next
        End If
        
        ' The list is rebuilt on each call. It grows by one element per outlier, and element 0 is
        ' unused.
        AusreisserListenLaenge = 0
        
        CurrentRecord = 0
        
        'Loop ueber alle Lerndaten
        '**********************************************
        For CurrentPattern = 1 To datages
            CurrentRecord = CurrentRecord + 1
        
            'xin() mit Input fuellen
            For ii = 1 To inpanz
                lIdx = inpzuord(ii)
                xin(ii) = a(CurrentPattern, lIdx)
            Next
        
            'Input setzen
            setinput(xin, inpvekt)
            If Not CorrectExe Then Return False
        
            'Input skalieren
            xscale(inpvekt, xs)
        
            'Propagation:
            Propagate(xs, ys)
        
            'Output rescalieren:
            yrescale(ys, yresc)
        
            'Output setzen
            SetOutput(yresc, yout)
        
            For ii = 1 To outanz
                outnr = outzuord(ii)
                'TestSetMode
                '1 = Trainingsdatensatz
                '2 = Testdatensatz
                lIdx = lerntestmatrix(CurrentPattern, ii)
                ' Only regression outputs are checked, and both training and test records count.
                If lIdx > 0 And clnum(outnr) = 0 Then
                    ' Same percent-of-range scale as the set errors, so the two are comparable
                    ' with maxerror.
                    relerr = 100.0F * Abs(CSng(a(CurrentPattern, outnr)) - CSng(yout(ii))) / (max(outnr) - min(outnr))
                    If relerr > maxerror(ii) Then
                        AusreisserListenLaenge = AusreisserListenLaenge + 1
                        ReDim Preserve AusreissList(AusreisserListenLaenge)
                        lIdx = AusreisserListenLaenge
                        AusreissList(lIdx).SatzNr = CurrentPattern
                        AusreissList(lIdx).ParameterNr = ii
                        AusreissList(lIdx).ParameterName = namen(outnr)
                        AusreissList(lIdx).Gem = a(CurrentPattern, outnr)
                        AusreissList(lIdx).Prog = CSng(yout(ii))
                        AusreissList(lIdx).RelErr = relerr
                        AusreissList(lIdx).Status = 0
                    End If
                End If 'l>0
            Next 'Outputschleife
        Next CurrentPattern 'Zeilen
        CorrectExe = True
        Return CorrectExe
    End Function
    
    '********************************************************************
    '* PrognoseLernSet (private)
    '* Input:
    '* Output:
    '* Global Variables:M,MPB,N,L,Lt,Weights
    '* Description: Calculate training set
    '*              was bei Window-Klassifikation in Prognose()
    '* Creation        : 16-09-2002
    '* Last modification: 19.11.2002
    '*
    '* Requirements     : Prognose_auto_S()
    '* known BUGS/LIMITATIONS: - no error-message if no file is loaded
    '                         - no message, minimum and maximum is set to one if
    '                           only one pattern exist
    '********************************************************************
    Friend Sub PrognoseLernSet()
    
        ' A zero in m, l or weights is taken to mean that no network is loaded.
        If m = 0 Or l = 0 Or weights = 0 Then
            errmes = All_Labels(200, language)
            Exit Sub
        End If
        weights = 1
        lt = "L"
        
        ' Prognose_auto_S sets CorrectExe True only when it runs through, so a failure there stays
        ' False.
        Prognose_auto_S()
    End Sub
    '************************************************************************
    '* NNLoadF (public)
    '* Input:
    '* Output:True if correct execution, False if error-Occurence
    '* Global Variables:M, MPB, N, L, Lt, Weights, Applicationname
    '* Description: Neues Netz laden
    '*
    '* Creation        : 15-11-2001
    '* Last modification:21-03-2002
    '* Requirements     : Load_net
    '*                  : appfile (modul1)
    '*                  : pathfile (modul1)
    '* known BUGS/LIMITATIONS:weights is not used in this function
    '************************************************************************
    Public Function NNLoadF(ByVal dscfile As String) As Boolean
        NNLoadF = False
        Try
            applicationname = appfile(dscfile)
            path = pathfile(dscfile)
            Load_net()
            If NetzGeladen Then
                NNLoadF = True
                ' Net1 points to this instance only after a successful load.
                Net1 = Me
            Else
                NNLoadF = False
            End If
            
        Catch
            errmes = All_Labels(3807, language)
            
        End Try
        
    End Function
    
    Public Function NNLoadCompactF(ByVal dscfile As String) As Boolean
        NNLoadCompactF = False
        Try
            applicationname = appfile(dscfile)
            path = pathfile(dscfile)
            Load_net_Compact()
            If NetzGeladen Then
                NNLoadCompactF = True
                Net1 = Me
                ' The compact load reads no pattern data. NetzGeladen is cleared again, so the
                ' calculation functions reject this instance even though True is returned.
                NetzGeladen = False
            Else
                NNLoadCompactF = False
            End If
        Catch ex As Exception
            errmes = All_Labels(3807, language)
        End Try
    End Function
    
    '************************************************************************
    '* Load_net (private)
    '* Input:
    '* Output:
    '* Global Variables:applicationname, Lt
    '* Description: Daten des Netzes laden:
    '*              nimmt die Namen *.dsc, *.wgt, *.pat
    '*              Funktionen load_dsc; setdata; load_wgt; read_lt_matrix =inout
    '*              speicher-reservierung for output0...
    '* Creation        : 14-11-2001
    '* Last modification: 18-11-2001
    '* Requirements     : Load_dsc()
    '*                  : Setdata()
    '*                  : load_wgt()
    '*                  : load_pat()
    '*                  : inout()
    '* known BUGS/LIMITATIONS:
    '************************************************************************
    Private Sub Load_net()
        
        Try
            NetzGeladen = False
            ladefehlerdsc = 0
            ladefehlerwgt = 0
            
            filename = path & "\" & applicationname & ".dsc"
            Load_dsc()
            ' Without a valid description nothing else is loaded, and NetzGeladen stays False.
            If ladefehlerdsc = 1 Then Exit Sub
            Setdata()
            
            filename = path & "\" & applicationname & ".wgt"
            ' load_wgt sizes its arrays from n, mpb, l and m, so it has to run after the
            ' description is loaded.
            load_wgt()
            NetzGeladen = False
            ' The network counts as loaded from description and weights alone. A missing .pat file
            ' does not change this.
            If ladefehlerdsc = 0 And ladefehlerwgt = 0 Then NetzGeladen = True
            
            'Patternfile einlesen
            
            PatFile = path & "\" & applicationname & ".pat"
            load_pat()
            'Klassifikationstabelle einlesen
            read_lt_matrix()
            
            ' inout has to run before the buffers below, which are sized from inpanz and outanz.
            inout()
            'Nachdem die Netz-Parameter gesetzt sind,
            'lassen sich die Puffervariablen anlegen:
            ReDim xin(inpanz), xinputvector(inpanz), inpvekt(m), xs(mpb), ys(l), yresc(l), yout(outanz), outvekt(l), youtputvector(outanz)
            ' With n = 0 there is no hidden layer, and net is not allocated.
            If n > 0 Then ReDim net(n)
            
        Catch
            ' A failure after the weights leaves tables or buffers unset, so the net is not loaded.
            NetzGeladen = False
            errmes = All_Labels(3802, language)
        End Try
        
    End Sub
    
    Private Sub Load_net_Compact()
        
        Try
            NetzGeladen = False
            ladefehlerdsc = 0
            ladefehlerwgt = 0
            
            filename = path & "\" & applicationname & ".dsc"
            Load_dsc()
            If ladefehlerdsc = 1 Then Exit Sub
            Setdata()
            
            filename = path & "\" & applicationname & ".wgt"
            load_wgt()
            NetzGeladen = False
            If ladefehlerdsc = 0 And ladefehlerwgt = 0 Then NetzGeladen = True
            
            inout() 'Netzparameter Lesen
            ReDim xin(inpanz), xinputvector(inpanz), inpvekt(m), xs(mpb), ys(l), yresc(l), yout(outanz), outvekt(l), youtputvector(outanz)
            If n > 0 Then ReDim net(n)
            
        Catch
        End Try
        
    End Sub
    
    '************************************************************************
    '* Function LoadWeights (private)
    '* Input:
    '* Output:
    '* Global Variables:ErrMes(new error message per ref)
    '* Description: Gewichte laden
    '*
    '*
    '* Creation        : 14-01-2002
    '* Last modification: 20-03-2002
    '* Requirements     :
    '* known BUGS/LIMITATIONS:
    '               no return-value, ErrMes is used
    '               no return-value for correct execution
    '  no function to select weigths !!!!
    '************************************************************************
    Private Sub load_wgt()
        Dim j, ii As Integer
        On Error GoTo Label
        filename = path & "\" & applicationname & ".wgt"
        FileOpen(7, filename, OpenMode.Input)
        ' The file layout depends on n. With n > 0 it holds mpb*n values for v, then n*l values
        ' for w, row by row.
        If n > 0 Then
            ReDim v(mpb, n), w(n, l)
            
            For j = 1 To mpb
                For ii = 1 To n
                    ' Val reads unreadable lines as 0 without raising an error.
                    v(j, ii) = CSng(Val(LineInput(7)))
                Next
            Next
        
            For j = 1 To n
                For ii = 1 To l
                    w(j, ii) = CSng(Val(LineInput(7)))
                Next
            Next
         Else
            ' Prototype layout: the count, then count*m coordinates, count labels, count numbers,
            ' then m weights. CInt raises on non-numeric text, which jumps to Label.
            anz_prototypes = CInt(LineInput(7))
            ReDim v(anz_prototypes, m), prototype_label(anz_prototypes), prototype_nr(anz_prototypes), w(m, 1)
            
            For j = 1 To anz_prototypes
                For ii = 1 To m
                    v(j, ii) = CSng(Val(LineInput(7)))
                Next
            Next
        
            'Prototype class labels
            For ii = 1 To anz_prototypes
                prototype_label(ii) = CInt(LineInput(7))
            Next
            For ii = 1 To anz_prototypes
                prototype_nr(ii) = CInt(LineInput(7))
            Next
            'Gewichte auslesen:
            ReDim w(m, 2)
            For ii = 1 To m
                w(ii, 1) = CSng(Val(LineInput(7)))
            Next
        End If
        FileClose(7)
        Exit Sub
' Any read error sets ladefehlerwgt, which keeps NetzGeladen False.
Label:
        errmes = All_Labels(3808, language)
        ladefehlerwgt = 1
        FileClose(7)
    End Sub
    
    '************************************************************************
    '* Sub LoadPat (private)
    '* Input:
    '* Output:
    '* Global Variables:path, Applicationname, xin(), xs(),ys(),yout()
    '*                  M.L.N.MPB.weights
    '* Description: Daten der .pat-Datei einlesen
    '*
    '*
    '* Creation     : 14-01-2002
    '* Last modification: 20-03-2002
    '* Requirements     :Readpattern();load_pat()
    '* known BUGS/LIMITATIONS:
    ' hide first name(first line),
    ' no position of error
    ' readpattern LADE MIN / MAX Werte FUER KlASSIFIKATION ?????
    '    no error-messages, but :readpattern and maxclass
    '************************************************************************
    Private Sub load_pat()
        On Error GoTo Label
        filename = path & "\" & applicationname & ".pat"
        PatFile = filename
        ' A missing pattern file is not an error. The pattern data is simply left unloaded.
        If Dir(filename) <> "" Then
            readpattern()
            maxclass()
            set_delay_data()
        End If
        Exit Sub
' A pattern file that cannot be read leaves the pattern data incomplete, so the net does not count
' as loaded.
Label:
        errmes = All_Labels(3802, language)
        NetzGeladen = False
        FileClose(10)
    End Sub 'load_pat
    
    
End Class
