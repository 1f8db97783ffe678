' Builds the network's input and output layout from the parameter table and writes the task files
' that describe one training run. Setdata maps each active parameter to network slots, giving a
' class parameter one slot per class. SammelnautoS marks which records are complete, lists them
' and flags them "L". rausschreibenS then writes the file list, the description (through
' rausschreiben_dsc), one numeric row per "L" record and initial weights. All methods share state
' only through module fields, so Setdata and SammelnautoS must run before rausschreibenS, whose
' .dsc and .ptp output read the mappings, statistics, p and lscount they set.
Imports System
Imports System.IO

Imports NNToolNetLib.ModuleCommonVariables

Partial Public Class NNToolNet
    ''' <summary>
    ''' Fills inpzuord and outzuord with parameter indices, then expands them into the per-slot
    ''' statistics and transform types that the network works with.
    ''' </summary>
    Private Sub Setdata()

        ' Runs first because its ReDim clears the mapping and statistics arrays filled below; m,
        ' l, inpanz and outanz must already match the counts this method will produce.
        Dimension_Global_FieldsS()

        ReDim inpvekt(m), xs(mpb), ys(l), outvekt(l), yresc(l)
        ' Inside this method a is a local counter and hides the data table a that the other
        ' methods index as a(record, parameter).
        Dim e, ec, a, i, j, l1 As Integer
        ec = 0
        a = 0
        ' ea "E" with ap "A" makes a parameter an input and ea "A" with ap "A" makes it an output;
        ' a parameter whose ap is not "A" is skipped, so ec and a must end at inpanz and outanz.
        For l1 = 1 To paramsges
            If ea(l1) = "E" And ap(l1) = "A" Then
                ec = ec + 1
                inpzuord(ec) = l1
            ElseIf ea(l1) = "A" And ap(l1) = "A" Then
                a = a + 1
                outzuord(a) = l1
            End If
        Next l1
        e = 0
        ' Example: a numeric input followed by a class input with 3 classes moves e through 1,
        ' then 2, 3, 4, so m must be at least 4 while inpzuord holds only 2 entries.
        For i = 1 To paramsges
            If ea(i) = "E" And ap(i) = "A" Then
                If clnum(i) = 0 Then
                    e = e + 1
                    inptranstype(e) = transformtype(i)
                    inpmin(e) = min(i)
                    inpmax(e) = max(i)
                    inpmittel(e) = mittel(i)
                    inpstdabw(e) = stdabw(i)
                End If
                ' Each class slot is a 0/1 indicator with range 0 to 1 and transform type 1; its
                ' mean and deviation keep the default value the ReDim gave them.
                If clnum(i) > 0 Then
                    For j = 1 To clnum(i)
                        e = e + 1
                        inpmin(e) = 0
                        inpmax(e) = 1
                        inptranstype(e) = 1
                    Next j
                End If
            End If
        Next i

        ' Same expansion for outputs, filling l slots in outzuord order.
        e = 0
        Dim i1, k1 As Integer
        For k1 = 1 To paramsges
            If ea(k1) = "A" And ap(k1) = "A" Then
                If clnum(k1) = 0 Then
                    e = e + 1
                    outtranstype(e) = transformtype(k1)
                    Outmin(e) = min(k1)
                    outmax(e) = max(k1)
                    outmittel(e) = mittel(k1)
                    outstdabw(e) = stdabw(k1)
                Else
                    For i1 = 1 To clnum(k1)
                        e = e + 1
                        Outmin(e) = 0
                        outmax(e) = 1
                        outtranstype(e) = 1
                    Next i1
                End If
            End If
        Next k1

    End Sub

    ''' <summary>
    ''' Marks records with a gap in a required input as "U" and the rest as "V", and sets the
    ''' learning count that later goes into the .dsc file.
    ''' </summary>
    Private Sub SammelnautoS()

        Dim zaehlerinp, zaehleroutp, i, zaehler, zuordnungsindex As Integer

        ReDim completepointer(datages), datasettyp(datages), _
            complete(datages)


        ' zuord(x) stays 1 only when every output has a nonzero iozuordnung entry for input x;
        ' with outanz 0 it stays 1 for every input.
        Dim zuord(inpanz) As Integer

        For zaehlerinp = 1 To inpanz

            zuord(zaehlerinp) = 1
            For zaehleroutp = 1 To outanz
                If iozuordnung(zaehleroutp, zaehlerinp) = 0 Then
                    zuord(zaehlerinp) = 0
                End If
            Next zaehleroutp
        Next zaehlerinp

        For i = 1 To datages
            datasettyp(i) = ""
            complete(i) = "V"
        Next i

        ' Gaps are checked only when schrittzus is 0 or 1; for any other value every record stays
        ' "V".
        If schrittzus = 0 Or schrittzus = 1 Then    'nur fall 1
            For zaehlerinp = 1 To inpanz

                zuordnungsindex = inpzuord(zaehlerinp)

                If ap(zuordnungsindex) = "A" And zuord(zaehlerinp) = 1 Then
                    For i = 1 To datages
                        ' Example: with 4 records and an empty cell in record 2 the flags become V
                        ' U V V, completecount is 3 and completepointer holds 1, 3, 4.
                        If a(i, zuordnungsindex) = "" Then complete(i) = "U"
                    Next i
                End If
            Next zaehlerinp
        End If


        zaehler = 0
        completecount = 0
        For i = 1 To datages
            If complete(i) = "V" Then
                completecount = completecount + 1
                zaehler = zaehler + 1
                completepointer(zaehler) = i
                datasettyp(i) = "L"
            End If
        Next i
        ' p and lscount both take the count of complete records; rausschreiben_dsc writes them
        ' later.
        p = completecount
        lscount = completecount
        filename = path & "\" + applicationname & ".cpl"
        ' The .cpl file holds the count on its first line, then one V or U flag per record in
        ' record order.
        Dim cw As StreamWriter = New StreamWriter(filename)

        cw.WriteLine(completecount)
        For i = 1 To datages
            cw.WriteLine(complete(i))
        Next i
        cw.Close()
    End Sub

    Private Sub rausschreibenS()
        Dim i, l1, inp, oa, j As Integer

        ' The .tsk file lists the folder, the application name and the full paths of the five
        ' companion files in a fixed order.
        TaskFileName = path & "\" + applicationname & ".tsk"
        FileOpen(10, TaskFileName, OpenMode.Output)
        PrintLine(10, path)
        PrintLine(10, applicationname)
        PrintLine(10, path & "\" & applicationname & ".wgt")
        PrintLine(10, path & "\" & applicationname & ".ptp")
        PrintLine(10, path & "\" & applicationname & ".dsc")
        PrintLine(10, path & "\" & applicationname & ".pro")
        PrintLine(10, path & "\" & applicationname & ".lts")
        FileClose(10)


        ' Written before the data rows; it needs p and lscount from SammelnautoS and the expanded
        ' statistics from Setdata.
        rausschreiben_dsc()

        'Datensätze ausgeben
        filename = path & "\" & applicationname & ".ptp"

        ' Using closes the file also when a value cannot be written, such as a text in a numeric
        ' column.
        Using cw As StreamWriter = New StreamWriter(filename)

            Dim dz1, k, kum1, kum2 As String

            Dim m1 As Integer
            For l1 = 1 To datages
                ' Only records flagged "L" become rows; each row holds all inputs in inpzuord
                ' order, then all outputs in outzuord order.
                If datasettyp(l1) = "L" Then
                    dz1 = " "
                    For inp = 1 To inpanz
                        i = inpzuord(inp)
                        m1 = clnum(i)
                        If m1 = 0 Then
                            If a(l1, i) = "" Then
                                ' 1.234E30 marks a missing value; kum1 is a String, so the number
                                ' is turned into text here and back into a number by Str.
                                kum1 = 1.234 * 10 ^ 30

                            Else
                                kum1 = a(l1, i)     '+ " "
                            End If
                            ' Str puts a leading space before a non-negative number and always
                            ' uses a period as decimal separator.
                            dz1 = dz1 & Str(kum1) & " "
                        Else
                            k = a(l1, i)
                            ' One column per class, named by clnames(clindex(i) + oa); example:
                            ' classes A, B, C and value B give 0 1 0.
                            For oa = 1 To m1
                                kum1 = 0
                                kum2 = clnames(clindex(i) + oa)
                                If k = kum2 Then kum1 = 1
                                ' Checked after the match, so an empty value puts the missing
                                ' marker in every class column.
                                If k = "" Then kum1 = 1.234 * 10 ^ 30
                                dz1 = dz1 & Str(kum1) & " "
                            Next oa
                        End If
                    Next inp

                    For j = 1 To outanz
                        i = outzuord(j)
                        m1 = clnum(i)
                        If m1 = 0 Then
                            If a(l1, i) = "" Then
                                kum1 = 1.234 * 10 ^ 30
                            Else
                                kum1 = a(l1, i)
                            End If
                            dz1 = dz1 & Str(kum1) & " "
                        Else
                            k = a(l1, i)
                            For oa = 1 To m1
                                kum1 = 0
                                kum2 = clnames(clindex(i) + oa)
                                If k = kum2 Then kum1 = 1
                                If k = "" Then kum1 = 1.234 * 10 ^ 30
                                dz1 = dz1 & Str(kum1) & " "
                            Next oa
                        End If
                    Next j
                    cw.WriteLine(dz1)
                End If
            Next l1
            cw.Close()
        End Using

        'Write weights to temporary file
        filename = path & "\" & applicationname & ".wgt"

        FileOpen(10, filename, OpenMode.Output)


        ' v(i, l1) starts at 1/(i*l1), for example v(2, 3) = 1/6 ≈ 0.1667; rows run to mpb and so
        ' include the bias rows.
        For i = 1 To mpb
            For l1 = 1 To n
                v(i, l1) = CSng(1 / (i * l1))
                WriteLine(10, v(i, l1))
            Next l1
        Next i

        ' w starts at zero; the .wgt file holds all of v row by row, then all of w.
        For i = 1 To n
            For l1 = 1 To l
                w(i, l1) = 0
                WriteLine(10, w(i, l1))
            Next l1
        Next i
        FileClose(10)

    End Sub

    ''' <summary>
    ''' Writes the .lts file: one learn/test value per record and output, the cross-validation
    ''' settings only when schrittzus is 3, then one weight per record.
    ''' </summary>
    Private Sub write_lt_matrix()
        On Error GoTo merrori

        Dim cw As StreamWriter = New StreamWriter(path & "\" & applicationname & ".lts")

        Dim i, j As Integer

        For i = 1 To datages
            For j = 1 To outanz
                cw.WriteLine(lerntestmatrix(i, j))
            Next j
        Next i

        ' The four settings are present only for schrittzus 3, so a reader must apply the same
        ' condition to find where the record weights start.
        If schrittzus = 3 Then
            cw.WriteLine(crossval_modus)
            cw.WriteLine(crossval_nfach)
            cw.WriteLine(crossval_anteil)
            cw.WriteLine(crossval_testset)
        End If


        For i = 1 To datages
            cw.WriteLine(Datensatzgewichte(i))
        Next i
        cw.Close()

        ' Set only after a complete write; the error path sets errmes and leaves LT_Konsistenz
        ' unchanged.
        LT_Konsistenz = True
        Exit Sub
merrori:
        errmes = All_Labels(3133, language)
        ' cw is Nothing when the StreamWriter constructor itself fails.
        If cw IsNot Nothing Then cw.Close()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Same layout as write_lt_matrix but through file number 10 and WriteLine, which writes in
    ''' delimited Write format, so string values come out quoted.
    ''' </summary>
    Private Sub write_lt_matrix_alt()
        On Error GoTo merrori

        FileOpen(10, path & "\" & applicationname & ".lts", OpenMode.Output)

        Dim i, j As Integer

        For i = 1 To datages
            For j = 1 To outanz
                WriteLine(10, lerntestmatrix(i, j))
            Next j
        Next i

        If schrittzus = 3 Then
            WriteLine(10, crossval_modus)
            WriteLine(10, crossval_nfach)
            WriteLine(10, crossval_anteil)
            WriteLine(10, crossval_testset)
        End If

        For i = 1 To datages
            WriteLine(10, Datensatzgewichte(i))
        Next i
        FileClose(10)

        LT_Konsistenz = True
        Exit Sub
merrori:
        errmes = All_Labels(3133, language)
        FileClose(10)
        Exit Sub
    End Sub

    Private Sub Dimension_Global_FieldsS()
        ' Example: m = 4 with Bias = 1 gives mpb = 5.
        mpb = m + Bias
        ' With n = 0, v, w and net keep whatever they held before.
        If n > 0 Then
            ReDim v(mpb, n), w(n, l), net(n)
        End If
        ReDim inpmin(m), inpmax(m), inpmittel(m), inpstdabw(m), inptranstype(m)
        ReDim Outmin(l), outmax(l), outmittel(l), outstdabw(l), outtranstype(l)
        ReDim inpzuord(inpanz), outzuord(outanz)
    End Sub



    ''' <summary>
    ''' Writes the .dsc description; its line order is fixed and must match whatever reads it back.
    ''' </summary>
    Private Sub rausschreiben_dsc()
        On Error GoTo merrori

        Dim i, i1, j1 As Integer
        filename = path & "\" & applicationname & ".dsc"
        FileOpen(10, filename, OpenMode.Output)

        PrintLine(10, paramsges)
        PrintLine(10, datages)
        PrintLine(10, clges)
        PrintLine(10, inpanz)
        PrintLine(10, outanz)
        PrintLine(10, m)
        PrintLine(10, n)
        PrintLine(10, l)
        PrintLine(10, p)
        PrintLine(10, Bias)
        PrintLine(10, automatik)
        PrintLine(10, mininnere)
        PrintLine(10, maxinnere)


        PrintLine(10, minlern)
        PrintLine(10, maxlern)
        PrintLine(10, steplern)
        PrintLine(10, Testsetanteil)
        PrintLine(10, lscount)
        PrintLine(10, tscount)

        PrintLine(10, itmaxa)
        PrintLine(10, itmax)

        PrintLine(10, weights)



        ' WriteLine quotes these names, so names containing spaces or commas stay one value.
        For i = 1 To paramsges
            WriteLine(10, namen(i))

        Next i

        For i = 1 To clges
            WriteLine(10, clnames(i))

        Next i

        For i = 1 To paramsges
            WriteLine(10, clnum(i))
        Next i

        For i = 1 To paramsges
            WriteLine(10, clindex(i))

        Next i

        ' Only numeric parameters (clnum 0) get min, max, mean, deviation and later median lines,
        ' so each block has one line per numeric parameter, not paramsges lines.
        For i = 1 To paramsges
            If clnum(i) = 0 Then
                PrintLine(10, Str(min(i)))
            End If
        Next i

        For i = 1 To paramsges
            If clnum(i) = 0 Then
                PrintLine(10, Str(max(i)))
            End If
        Next i

        For i = 1 To paramsges
            If clnum(i) = 0 Then
                PrintLine(10, Str(mittel(i)))
            End If
        Next i

        For i = 1 To paramsges
            If clnum(i) = 0 Then
                PrintLine(10, Str(stdabw(i)))
            End If
        Next i


        ' These blocks use the expanded per-slot values from Setdata: m lines for inputs and l
        ' lines for outputs.
        For i = 1 To m
            PrintLine(10, Str(inpmin(i)))
        Next i

        For i = 1 To m
            PrintLine(10, Str(inpmax(i)))
        Next i

        For i = 1 To l
            PrintLine(10, Str(Outmin(i)))
        Next i

        For i = 1 To l
            PrintLine(10, Str(outmax(i)))
        Next i

        For i = 1 To paramsges
            PrintLine(10, ea(i))
        Next i

        For i = 1 To paramsges
            PrintLine(10, ap(i))
        Next i

        PrintLine(10, namenzeile)
        PrintLine(10, spaltenzahl)
        For i = 1 To paramsges
            PrintLine(10, spaltenptr(i))
        Next i

        For i = 1 To paramsges
            PrintLine(10, delayptr(i))
        Next i

        PrintLine(10, anzbreaks)

        For i = 1 To anzbreaks
            PrintLine(10, breakpoints(i))
        Next i

        PrintLine(10, schrittzus)
        'ist Version
        version = 9828
        PrintLine(10, version)
        PrintLine(10, Str(dyntotzeit))
        PrintLine(10, durchsatzindex)
        For i = 1 To paramsges
            PrintLine(10, Str(delayval(i)))
        Next

        PrintLine(10, Str(errornodew))
        For i = 1 To paramsges
            PrintLine(10, transformtype(i))
        Next i
        For i = 1 To paramsges
            If clnum(i) = 0 Then
                PrintLine(10, Str(median(i)))
            End If
        Next i

        For i = 1 To m
            PrintLine(10, inptranstype(i))
        Next i

        For i = 1 To l
            PrintLine(10, outtranstype(i))
        Next i

        For i = 1 To m
            PrintLine(10, Str(inpmittel(i)))
        Next i
        For i = 1 To l
            PrintLine(10, Str(outmittel(i)))
        Next i
        For i = 1 To m
            PrintLine(10, Str(inpstdabw(i)))
        Next i
        For i = 1 To l
            PrintLine(10, Str(outstdabw(i)))
        Next i

        ' Written output by output, each with inpanz entries.
        For i1 = 1 To outanz
            For j1 = 1 To inpanz
                PrintLine(10, iozuordnung(i1, j1))
            Next j1
        Next i1

        ' The best-run results per output are written only when automatik is 1 and n > 0.
        If automatik = 1 And n > 0 Then
            For i = 1 To l
                PrintLine(10, iterbest(i))
            Next i
            For i = 1 To l
                PrintLine(10, nbest(i))

            Next i
            For i = 1 To l
                PrintLine(10, Str(korrbest(i)))
            Next i
            For i = 1 To l
                PrintLine(10, Str(errbest(i)))
            Next i
            For i = 1 To l
                PrintLine(10, lsanz(i))

            Next i
            For i = 1 To l
                PrintLine(10, tsanz(i))

            Next i
        End If
' Reached both at the normal end and on any error; an error skips the remaining writes and the
' file is closed without setting errmes.
merrori:
        FileClose(10)
    End Sub


End Class
