' Interprets a buffered list of script tokens that loads a network, opens pattern data, marks
' parameters, sets transformations and input-output assignments, and finally starts training. It
' also adds class-value discovery for a single parameter, reading of user defaults and a
' semicolon-separated label table at construction, and public entry points that evaluate the net
' or open result, influence and optimization forms. NextCommand shares the cursor Befehlspos over
' BefehlsPuffer, so every branch must leave the cursor on the next command token. The constructor
' loads defaults and labels first, because the public functions report failure by returning False
' and putting an All_Labels text, indexed by language, into errmes.
Partial Public Class NNToolNet

#Region "lib Command Selector"


    ''' <summary>
    ''' Wählt das Steuerkommando aus und führt es aus
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub NextCommand()

        'Nächste Befehlseinheit auswählen
        Select Case BefehlsPuffer(Befehlspos)

            ' Consumes two tokens, the command and its argument. For example, tokens
            ' "!path","data" move Befehlspos from p to p+2 and set path to "data".
            Case "!path"                                        'Programmverarbeitungs-Pfad
                Befehlspos += 1
                path = BefehlsPuffer(Befehlspos)
                Befehlspos += 1

            Case "!application"
                Befehlspos += 1
                applicationname = BefehlsPuffer(Befehlspos)
                Befehlspos += 1

            ' The file name comes from path and applicationname, so "!path" and "!application"
            ' must come earlier in the script. Only the command token is consumed here.
            Case "!netz_laden"
                filename = path + "\" + applicationname + ".dsc"
                Befehlspos += 1
                'Netz-Laden
                NNLoadF(filename)


            ' Accepted but ignored; only the command token is consumed.
            Case "!auto_doku"
                Befehlspos += 1
                'Nichts ausführen


            Case "!programm_ende"
                ' Only advances the cursor; this branch does not end the command processing
                ' itself.
                Befehlspos += 1


            Case "!stop"
                ' Like "!programm_ende", this only steps past the token.
                Befehlspos += 1


            ' Consumes the command and one following token, which is skipped at the second
            ' increment. The file name is built from path and applicationname with the ".pat"
            ' extension, not from that token.
            Case "!datenfile_oeffnen"                           'Datenfile öffnen und einlesen
                Befehlspos += 1
                filename = path + "\" + applicationname + ".pat"
                NNOpenPatfileF(filename)
                Befehlspos += 1


            ' Expects "{ n1 n2 ... }". ea(1) is set to "E" first, then each listed index within
            ' 1..paramsges is set to "K", so a listed 1 overwrites the "E". With paramsges 5, "{ 3
            ' 9 }" sets ea(3) and skips 9. The braces must hold at least one number, because the
            ' first token after "{" is converted with CInt before the end check.
            Case "!kennungen"                                   'diverse kennungen setzen
                Befehlspos += 1
                If BefehlsPuffer(Befehlspos) = "{" Then
                    Befehlspos += 1
                    ea(1) = "E"
                    Do
                        ' And does not short-circuit, so both CInt calls run and any non-numeric
                        ' token raises a conversion error.
                        If CInt(BefehlsPuffer(Befehlspos)) >= 1 And CInt(BefehlsPuffer(Befehlspos)) <= paramsges Then
                            ea(CInt(BefehlsPuffer(Befehlspos))) = "K"
                            Befehlspos += 1
                        Else
                            Befehlspos += 1
                        End If
                    Loop Until BefehlsPuffer(Befehlspos) = "}"
                End If
                ' Steps past the closing "}", or past the token after the command when no "{"
                ' followed.
                Befehlspos += 1


            ' Same list format as "!kennungen"; Passiv is called once per in-range index in list
            ' order, and out-of-range numbers are skipped.
            Case "!passive"                                     'als passiv markierte Parameter
                Befehlspos += 1
                If BefehlsPuffer(Befehlspos) = "{" Then
                    Befehlspos += 1
                    Do
                        If CInt(BefehlsPuffer(Befehlspos)) >= 1 And CInt(BefehlsPuffer(Befehlspos)) <= paramsges Then
                            Passiv(CInt(BefehlsPuffer(Befehlspos)))
                            Befehlspos += 1
                        Else
                            Befehlspos += 1
                        End If
                    Loop Until BefehlsPuffer(Befehlspos) = "}"
                End If
                Befehlspos += 1


            Case "!ausgaenge"                                   '' als ausgabeklasse definierte parameter
                Befehlspos += 1
                ' Analyse runs before any Ausgang call, so whatever it prepares is in place when
                ' the listed output parameters are marked.
                Analyse()
                If BefehlsPuffer(Befehlspos) = "{" Then
                    Befehlspos += 1
                    Do
                        If CInt(BefehlsPuffer(Befehlspos)) >= 1 And CInt(BefehlsPuffer(Befehlspos)) <= paramsges Then
                            Ausgang(CInt(BefehlsPuffer(Befehlspos)))
                            Befehlspos += 1
                        Else
                            Befehlspos += 1
                        End If
                    Loop Until BefehlsPuffer(Befehlspos) = "}"
                End If
                Befehlspos += 1


            Case "!autotrans_inputs"                            '' Automatische (nonlinear) Transformationsvorschrift
                Befehlspos += 1
                ' Consumes only the command token; the procedure takes no script arguments.
                nonlintransauto_inputs()


            Case "!autotrans_outputs"                           '' Automatische (nonlinear) Transformationsvorschrift
                Befehlspos += 1
                nonlintransauto_outputs()


            ' Format is "{ i type i type ... }". On the first pass the token is "{" and is only
            ' skipped. Tracing "{","2","log","}": the cursor moves to "2", i becomes 2, moves to
            ' "log", LogTrafo(2) runs, moves to "}" and the loop ends. Type names other than
            ' "sig", "log" or "lin" are ignored, and i is not range-checked here.
            Case "!transformationstype"                         '' (nonlinear) Transformationsvorschrift
                Befehlspos += 1
                Dim i As Integer

                If BefehlsPuffer(Befehlspos) = "{" Then
                    Do
                        If BefehlsPuffer(Befehlspos) <> "{" Then
                            i = CInt(BefehlsPuffer(Befehlspos))
                            Befehlspos += 1
                            Select Case BefehlsPuffer(Befehlspos)
                                Case "sig"
                                    SigTrafo(i)
                                Case "log"
                                    LogTrafo(i)
                                Case "lin"
                                    LinTrafo(i)
                            End Select
                        End If
                        Befehlspos += 1
                    Loop Until BefehlsPuffer(Befehlspos) = "}"
                End If
                Befehlspos += 1


            ' Format is "{ out { in in ... } out { ... } }". For each output number, n is the last
            ' j whose outzuord(j) matches. Each numeric input inside the inner braces gives k, the
            ' first j whose inpzuord(j) matches. When both are found, iozuordnung(n, k) is set to
            ' 0. Non-numeric tokens inside the inner braces are skipped.
            Case "!io-zuordnung"                                '' Zuordnung der einzelnen Eingangsklassen zu den Ausgangsknoengruppen
                Befehlspos += 1
                Dim i, j As Integer
                Dim n, k As Integer

                ' Without an opening brace, the cursor is left on the token after the command, so
                ' that token is read as the next command.
                If BefehlsPuffer(Befehlspos) = "{" Then
                    Befehlspos += 1
                    Do
                        i = CInt(BefehlsPuffer(Befehlspos))
                        n = 0
                        For j = 1 To outanz
                            If outzuord(j) = CInt(BefehlsPuffer(Befehlspos)) Then
                                n = j
                            End If
                        Next
                        Befehlspos += 1
                        If BefehlsPuffer(Befehlspos) = "{" Then
                            Do
                                ' The increment comes before the test, so the inner loop starts
                                ' just after the inner "{" and stops on its "}". The next line
                                ' then steps past that "}".
                                Befehlspos += 1
                                If IsNumeric(BefehlsPuffer(Befehlspos)) Then
                                    k = 0
                                    For j = 1 To inpanz
                                        If inpzuord(j) = CInt(BefehlsPuffer(Befehlspos)) Then
                                            k = j
                                            Exit For
                                        End If
                                    Next
                                    If n <> 0 And k <> 0 Then iozuordnung(n, k) = 0
                                End If
                            Loop Until BefehlsPuffer(Befehlspos) = "}"
                            Befehlspos += 1
                        End If
                    Loop Until BefehlsPuffer(Befehlspos) = "}"
                    ' Steps past the outer "}" that ended the list of output groups.
                    Befehlspos += 1
                End If

            ' Same parsing as "!io-zuordnung", but each matched pair in iozuordnung is set to 2
            ' instead of 0.
            Case "!io-zuordnung_mono"                                '' Zuordnung der einzelnen Eingangsklassen zu den Ausgangsknoengruppen
                Befehlspos += 1
                Dim i, j As Integer
                Dim n, k As Integer

                If BefehlsPuffer(Befehlspos) = "{" Then
                    Befehlspos += 1
                    Do
                        i = CInt(BefehlsPuffer(Befehlspos))
                        n = 0
                        For j = 1 To outanz
                            If outzuord(j) = CInt(BefehlsPuffer(Befehlspos)) Then
                                n = j
                            End If
                        Next
                        Befehlspos += 1
                        If BefehlsPuffer(Befehlspos) = "{" Then
                            Do
                                Befehlspos += 1
                                If IsNumeric(BefehlsPuffer(Befehlspos)) Then
                                    k = 0
                                    For j = 1 To inpanz
                                        If inpzuord(j) = CInt(BefehlsPuffer(Befehlspos)) Then
                                            k = j
                                            Exit For
                                        End If
                                    Next
                                    If n <> 0 And k <> 0 Then iozuordnung(n, k) = 2
                                End If
                            Loop Until BefehlsPuffer(Befehlspos) = "}"
                            Befehlspos += 1
                        End If
                    Loop Until BefehlsPuffer(Befehlspos) = "}"
                    Befehlspos += 1
                End If

            Case "!analyse ende"
                Befehlspos += 1

            ' Format is "{ key value key value ... }". The first increment moves onto "{"; each
            ' pass then advances two tokens, so the key sits at Befehlspos-1 and the value at
            ' Befehlspos. The loop stops when the token after a value is "}". Unknown keys are
            ' ignored. Values are converted with CInt, which rounds, except errornodew, which uses
            ' CDbl.
            Case "!lernen automatisch"                          '' Eigentlicher Analyze-&Learn-algo
                Befehlspos += 1
                Do
                    Befehlspos += 1
                    Befehlspos += 1
                    Select Case BefehlsPuffer(Befehlspos - 1)
                        Case "mininnere"
                            mininnere = CInt(BefehlsPuffer(Befehlspos))
                        Case "maxinnere"
                            maxinnere = CInt(BefehlsPuffer(Befehlspos))
                        Case "minlern"
                            minlern = CInt(BefehlsPuffer(Befehlspos))
                        Case "maxlern"
                            maxlern = CInt(BefehlsPuffer(Befehlspos))
                        Case "steplern"
                            steplern = CInt(BefehlsPuffer(Befehlspos))
                        Case "testsetanteil"
                            Testsetanteil = CInt(BefehlsPuffer(Befehlspos))    'schrittweite beim aendern auf 1 setzte
                        Case "schrittzus"
                            schrittzus = CInt(BefehlsPuffer(Befehlspos))
                        Case "errornodew"
                            errornodew = CDbl(BefehlsPuffer(Befehlspos))
                        Case "gewichte_variante"
                            InitialWeightsMode = CInt(BefehlsPuffer(Befehlspos))
                        Case "crossval_modus"
                            crossval_modus = CInt(BefehlsPuffer(Befehlspos))                   '0 default wie bisher, 1= cross-validation verwenden
                        Case "crossval_nfach"
                            crossval_nfach = CInt(BefehlsPuffer(Befehlspos))
                        Case "crossval_anteil"
                            crossval_anteil = CInt(BefehlsPuffer(Befehlspos))
                        Case "crossval_testset"
                            crossval_testset = CInt(BefehlsPuffer(Befehlspos))
                    End Select
                Loop Until BefehlsPuffer(Befehlspos + 1) = "}"
                ' Two steps move the cursor from the last value past "}". For example,
                ' cmd,"{","maxlern","50","}" leaves the cursor just after "}".
                Befehlspos += 1
                Befehlspos += 1
                'Netze anlegen für input und output zuordnung pro ausgabeklasse
                inout()
                Call set_lt_matrix() 'sets crossvalavrays
                Call set_datensatzgewichte()
                LernenF()                                       ' starte lernfkt
            Case Else
                ' Unknown tokens are skipped one at a time, so stray tokens between commands do
                ' not stop processing.
                Befehlspos += 1
        End Select
    End Sub

#End Region

#Region "Klassifkator-Verarbeitung"

    ''' <summary>
    ''' trimmt den Parameter Dummy (zeichenkette)
    ''' </summary>
    ''' <param name="dummy"></param>
    ''' <remarks>setzt alle Tabs (\t) auf space und wandelt alle Buchstaben in Kleinbuchstaben</remarks>
    Private Sub trimm(ByRef dummy As String)
        Dim i As Integer

        ' Tabs are replaced in place through the Mid statement. The text is then lowercased and
        ' trimmed at both ends, while inner spaces are kept. For example, a tab followed by "Abc "
        ' becomes "abc".
        For i = 1 To Len(dummy)
            If Mid(dummy, i, 1) = vbTab Then
                Mid(dummy, i, 1) = " "
            End If
        Next i
        dummy = LTrim(RTrim(LCase(dummy)))

    End Sub

    ''' <summary>
    ''' legt eine Klasse im Referenzmodul an
    ''' </summary>
    ''' <param name="istart">Startindex des Klassgenerierungsprozesses</param>
    ''' <remarks>legt die Klasse im Referenzmodul an, berechnet die Indizes und setzt die Parameter entsprechend</remarks>
    Private Sub ClassManual(ByVal istart As Integer)
        Dim eingabewert As String
        Dim clanz, clindx As Integer

        Dim ds() As String
        ReDim ds(datages)
        Dim clnames1() As String
        ReDim clnames1(datages)

        Dim i, j As Integer
        Dim z As Integer

        ' Runs only for parameter istart, and only when it has no classes yet. clindx is the sum
        ' of the class counts of the earlier parameters, which is where this parameter's names
        ' start in clnames.
        For i = istart To istart    '''start at first non edit-parameter
            If clnum(i) = 0 Then
                clindx = 0
                For j = 1 To i - 1
                    clindx = clindx + clnum(j)
                Next
                clanz = 0
                ' Collects the distinct non-empty values of column i of a, in first-seen order. A
                ' duplicate is first counted and then uncounted. For example, "x","y","x","" gives
                ' clanz 2 and ds = x,y.
                For j = 1 To datages
                    eingabewert = a(j, i)
                    If eingabewert <> "" Then
                        clanz = clanz + 1
                        ds(clanz) = eingabewert
                        For z = 1 To clanz - 1
                            If eingabewert = ds(z) Then clanz = clanz - 1
                        Next z
                    End If
                Next j

                ' Rebuilds clnames with the new names inserted after position clindx. With clges
                ' 4, clindx 2 and clanz 3, the old entries 3 and 4 move to 6 and 7, the new names
                ' fill 3 to 5, and clges becomes 7.
                ReDim clnames1(clges + clanz)
                For j = 1 To clindx   'Klassen bis vor dem betrachteten Parameter
                    clnames1(j) = clnames(j)
                Next
                For j = 1 To clanz
                    clnames1(clindx + j) = ds(j)
                Next
                For j = clindx + 1 To clges
                    clnames1(j + clanz) = clnames(j)
                Next j
                clges = clges + clanz

                ReDim clnames(clges)
                For j = 1 To clges
                    clnames(j) = clnames1(j)
                Next

                clnum(i) = clanz
                clindex(i) = clindx
                ' Later parameters that already have classes have their start offsets shifted by
                ' the number of inserted names, which keeps clindex consistent with the new
                ' clnames.
                For j = i + 1 To paramsges
                    If clnum(j) > 0 Then clindex(j) = clindex(j) + clnum(i)
                Next j

            End If
        Next i

        ' The layout is recomputed after the class change. The following ReDim calls without
        ' Preserve discard the earlier contents of these arrays and size them by l.
        Call maxclass()
        Call inout()

        'Arrays für jede ausgabeklasse
        ReDim nbest(l)
        ReDim iterbest(l)
        ReDim korrbest(l)
        ReDim errbest(l)
        ReDim lsanz(l)
        ReDim tsanz(l)
    End Sub

#End Region

#Region "Lib Properties"

    Public ReadOnly Property HiddenNodesCount() As Integer
        Get
            Return n
        End Get

    End Property

    ''' <summary>
    ''' Returns v(i, j) as it is, with no index check and no check that a net is loaded.
    ''' </summary>
    Public ReadOnly Property InputToHiddenWeight(ByVal i As Integer, ByVal j As Integer) As Single
        Get
            Return v(i, j)
        End Get
    End Property

    ''' <summary>
    ''' Declared Friend, so unlike the input-side accessor it can be reached only from inside the
    ''' same assembly.
    ''' </summary>
    Friend ReadOnly Property HiddenToOutputWeight(ByVal i As Integer, ByVal j As Integer) As Single
        Get
            Return w(i, j)
        End Get
    End Property

#End Region

#Region "Reads defaults in version ab 2.2.2 Pfad unit 10"

    Private Sub ReadDefaults()
        ' Defaults benutzerdefiniert
        Dim filename As String
        Dim i As Integer

        ' Any read error jumps to the close. Values read before the error are kept, and the rest
        ' stay as SetDefaults left them in the constructor.
        On Error GoTo fehler

        filename = installverz + "\defaults.def"

        ' Items are read in a fixed order, so defaults.def must list them in exactly this
        ' sequence.
        FileOpen(10, filename, OpenMode.Input)
        Input(10, defpath)                          'Default pfadsetzung
        Input(10, DefApplicationName)
        Input(10, language)                         'Spracheinstellung
        Input(10, defmininnere)
        Input(10, defmaxinnere)
        Input(10, defminlern)
        Input(10, defmaxlern)
        Input(10, defsteplern)
        Input(10, deftestsetanteil)
        Input(10, eingangsparameterfarbe)
        Input(10, ausgangsparameterfarbe)
        Input(10, klassifikatorenfarbe)
        Input(10, nonlinfarbe)
        Input(10, ChartBackFarbe)
        Input(10, AxisFarbe)
        ' Exactly ten line colours are read, into Linienfarbe(1) to Linienfarbe(10).
        For i = 1 To 10
            Input(10, Linienfarbe(i))
        Next
        Input(10, ModusParameterUmlaute)
        Input(10, GrafikModus)                      'default für grafiken verwenden png oder jpg

fehler:
        FileClose(10)
    End Sub

#End Region

#Region "Reads all_labels in version ab 2.2.2 Pfad unit 10"

    Friend Sub ReadLabels()
        Dim dummy As String
        Dim i As Integer
        Dim index As Integer
        Dim value As String
        Dim teillaenge, finl, finr, lent As Integer
        Dim y1 As Integer

        Dim maxarray As Integer = 5000
        ' Row 0 and column 0 stay unused. The label texts sit in columns 1 to 5, which is why
        ' language, used as the column in All_Labels(151, language), must be 1 to 5.
        ReDim All_Labels(maxarray, 5)

        Dim filename2 As String
        filename2 = installverz + "\all_labels.lanx"

        FileOpen(10, filename2, OpenMode.Input, OpenAccess.Default, OpenShare.Shared)

        ' The first line is a header and is discarded.
        dummy = LineInput(10)

        ' Exactly 5000 lines are read after the header, so the file must hold at least that many.
        ' Each line needs at least four semicolons, since the splitting below relies on the
        ' positions InStr finds.
        For i = 1 To maxarray
            index = index + 1
            dummy = LineInput(10)
            lent = Len(dummy)

            ' Splits the line at its first four semicolons. For "a;b;c;d;e", finl is 2 and column
            ' 1 is "a"; the loop takes "b", "c" and "d"; finally 9 - 8 = 1 character from the
            ' right gives "e".
            finl = InStr(1, dummy, ";", CompareMethod.Binary)
            teillaenge = finl - 1
            value = Microsoft.VisualBasic.Left(dummy, teillaenge)
            All_Labels(index, 1) = value

            For y1 = 2 To 4
                finr = InStr(finl + 1, dummy, ";", CompareMethod.Binary)
                teillaenge = finr - finl - 1
                value = Microsoft.VisualBasic.Mid(dummy, finl + 1, teillaenge)
                All_Labels(index, y1) = value
                finl = finr
            Next

            teillaenge = lent - finl
            value = Microsoft.VisualBasic.Right(dummy, teillaenge)
            All_Labels(index, 5) = value
        Next

        FileClose(10)
    End Sub

#End Region

#Region "Show Training Results"

    Public Function ShowTrainingResults() As Boolean

        Try
            ' Without a loaded net, the function returns False and sets the label message.
            If NetzGeladen = False Then
                ShowTrainingResults = False
                errmes = All_Labels(151, language)
                Exit Function
            End If

            Dim ReturnParam As Boolean
            Dim TResForm As TrainingResultsForm
            ' The result is whatever ReturnParam holds after the form has been constructed; no
            ' separate Show call is made here.
            TResForm = New TrainingResultsForm(ReturnParam)

            ShowTrainingResults = ReturnParam
        Catch ex As Exception
            ShowTrainingResults = False
            errmes = ex.Message
        End Try

    End Function


#End Region

#Region "Make Autodocu"

    Public Function Autodocu() As Boolean

        Dim ReturnParam As Boolean = False

        ' Leaving here returns the Boolean default, False, because Autodocu has not been assigned
        ' yet.
        If NetzGeladen = False Then
            errmes = All_Labels(151, language)
            Exit Function
        End If

        Try
            ' errmes is cleared first, so success means that AutoDoku left no message. A stale
            ' message from an earlier call cannot count as failure.
            errmes = ""
            Call AutoDoku(errmes)
            If errmes = "" Then
                ReturnParam = True
            End If

        Catch ex As Exception
            ' Any exception is reported with the same label text as the not-loaded case, and the
            ' result stays False.
            errmes = All_Labels(151, language)
        End Try

        Autodocu = ReturnParam
    End Function

#End Region

#Region "NN-Evaluation"

    ''' <summary>
    ''' Input values are stored as strings in xinputvector and are used by the next NetEvalF call.
    ''' </summary>
    Public Property NetInput(ByVal i As Integer) As String
        Get
            Return xinputvector(i)
        End Get
        Set(ByVal Value As String)
            xinputvector(i) = Value
        End Set
    End Property

    Public ReadOnly Property NetOutput(ByVal i As Integer) As String
        Get
            Return youtputvector(i)
        End Get
    End Property

    Public Function NetEvalF() As Boolean
        ' CorrectExe is reset before the call, so the result is True only if NNFunction sets it
        ' during this evaluation.
        CorrectExe = False
        NNFunction(xinputvector, youtputvector)
        NetEvalF = CorrectExe
    End Function

#End Region

#Region "Einfluss Analyse Starten"

    Public Function EinflussAnalyseF() As Boolean

        Dim EAForm As EinflussAnalyseForm
        EinflussAnalyseF = False

        If NetzGeladen = False Then
            errmes = All_Labels(151, language)
            Exit Function
        End If

        ' EinflussAnalyseSetpoint is reset before the influences are computed. A failure in
        ' CalcInfluencesF is reported with the same label text as a missing net.
        EinflussAnalyseSetpoint = False

        If CalcInfluencesF() = False Then
            errmes = All_Labels(151, language)
            Exit Function
        End If

        ' True is set before the form is built. The form fills both outputs and is then shown
        ' non-modally, so this function returns while the form stays open.
        EinflussAnalyseF = True

        EAForm = New EinflussAnalyseForm
        With EAForm

            .MittlereEinfluesseAusgabe()
            .EinflussAnalyseAusgabe()

            .Show()
        End With
    End Function

#End Region

#Region "Input Optimierung Starten"

    Public Function InputOptimization() As Boolean

        InputOptimization = False

        ' Only VersionType 0 opens the form; any other value returns False with a fixed English
        ' message. The form is kept in the field InpOptForm and ends maximized.
        If NetzGeladen = False Then
            errmes = All_Labels(151, language)
        ElseIf VersionType = 0 Then
            Try
                InpOptForm = New InputOptimizationForm
                InpOptForm.Show()
                InpOptForm.WindowState = FormWindowState.Normal
                InpOptForm.WindowState = FormWindowState.Maximized
                InputOptimization = True
            Catch ex As Exception
                errmes = ex.Message
                InputOptimization = False
            End Try
        Else
            errmes = "Function not available in current lib version!"
        End If
    End Function

#End Region

#Region "Inputparameter Class Number"

    ''' <summary>
    ''' Maps a flat input-node number i to a class number within its parameter. A parameter without
    ''' classes takes one node and yields 0, and a class parameter takes clnum(k) nodes numbered 1
    ''' upward. With inpzuord = (4, 2), clnum(4) = 0 and clnum(2) = 3, nodes 1 to 4 give 0, 1, 2 and
    ''' 3. An i beyond the last node returns the Integer default 0.
    ''' </summary>
    Public ReadOnly Property InputNodeClassNumber(ByVal i As Integer) As Integer
        Get
            Dim nr As Integer = 0

            Dim j, k, m As Integer

            For j = 1 To inpanz
                k = inpzuord(j)
                If clnum(k) = 0 Then
                    nr += 1
                    If nr = i Then
                        InputNodeClassNumber = 0
                        Exit Property
                    End If
                Else
                    For m = 1 To clnum(k)
                        nr += 1
                        If nr = i Then
                            InputNodeClassNumber = m
                            Exit Property
                        End If
                    Next
                End If
            Next

        End Get

    End Property

#End Region

#Region "Inputparameter Class Name"

    ''' <summary>
    ''' Walks the nodes the same way as InputNodeClassNumber, but returns the class name
    ''' clnames(clindex(k) + m). With clindex(2) = 5, node 3 in the example there gives clnames(7).
    ''' Non-class nodes and out-of-range i give "".
    ''' </summary>
    Public ReadOnly Property InputNodeClassText(ByVal i As Integer) As String
        Get
            InputNodeClassText = ""

            Dim nr As Integer = 0
            Dim j, k, m As Integer

            For j = 1 To inpanz
                k = inpzuord(j)
                If clnum(k) = 0 Then
                    nr += 1
                    If nr = i Then
                        InputNodeClassText = ""
                        Exit Property
                    End If
                Else
                    For m = 1 To clnum(k)
                        nr += 1
                        If nr = i Then
                            InputNodeClassText = clnames(clindex(k) + m)
                            Exit Property
                        End If
                    Next
                End If
            Next

        End Get

    End Property

#End Region

#Region "INIT"

    Sub New()

        ' SetDefaults runs first so that ReadDefaults can override its values. installverz must be
        ' set before both file reads, and ReadLabels must finish before any error text is looked
        ' up.
        SetDefaults()


        installverz = pathfile(System.Windows.Forms.Application.ExecutablePath)
        Call ReadDefaults()
        Call ReadLabels()

    End Sub
#End Region

#Region "Feedbackcode Structure"

    ''' <summary>
    ''' Groups a record number, a parameter number and name, three Single values and an Integer
    ''' status. The fields are Friend, so only code in the same assembly can use them.
    ''' </summary>
    Friend Structure Ausreisser
        Friend SatzNr As Integer
        Friend ParameterNr As Integer
        Friend ParameterName As String
        Friend Gem As Single
        Friend Prog As Single
        Friend RelErr As Single
        Friend Status As Integer
    End Structure

#End Region

End Class
