' Loads a saved network into the shared fields of this partial class: first the description file
' named by filename on channel 7, then the weight file (.wgt) and the learn/test matrix file
' (.lts) from path and applicationname on channel 10. Reading errors set errmes from All_Labels
' and clear CorrectExe. A failed description also sets ladefehlerdsc, so nothing after it is
' loaded. Aktiv and Passiv switch one parameter between active and passive: each calls inout, then
' rebuilds the output-by-input matrix iozuordnung by inserting or removing one row or column.
' SetDefaults fills in training and cross-validation settings, and CalcLernSetF reports whether
' PrognoseLernSet set CorrectExe.
Option Strict Off
Option Explicit On 
Imports VB = Microsoft.VisualBasic
Imports System
Imports System.IO
Imports System.Windows.Forms


Partial Public Class NNToolNet

#Region " --- Netz laden(speicher_laden) --------------------------------"
    ''' <summary>
    ''' The order is required. Load_dsc sets m, n, l, mpb, datages, outanz and schrittzus, and the
    ''' later steps size their arrays and choose their file layout from these, so nothing is loaded
    ''' after a description that fails.
    ''' </summary>
    Private Sub Netz_ladenS()
        ' Reset so that a failure left over from an earlier load does not stop this one.
        ladefehlerdsc = 0
        Load_dsc()
        If ladefehlerdsc = 1 Then Exit Sub
        Setdata()
        speicher_ladenS()
        read_lt_matrix()
        ' Net1 is set even when the weight or matrix step reported an error, because those steps
        ' only set errmes and CorrectExe and do not stop this method.
        Net1 = Me
    End Sub
#End Region

#Region " --- Load_dsc --------------------"
    ''' <summary>
    ''' The fields are read in a fixed order, and each block's length comes from counts read earlier
    ''' (paramsges, clges, m, l, inpanz, outanz). Any exception jumps to the Catch, so one bad field
    ''' fails the whole description.
    ''' </summary>
    Private Sub Load_dsc()
        Dim lb As String
        Dim i, j, k As Integer

        Try

            FileOpen(7, filename, OpenMode.Input)

            Input(7, paramsges)
            Input(7, datages)
            Input(7, clges)
            Input(7, inpanz)
            Input(7, outanz)
            Input(7, m)
            Input(7, n)
            Input(7, l)
            Input(7, p)
            Input(7, Bias)

            ' mpb is the number of input rows including bias. For example, m = 4 and Bias = 1 give
            ' mpb = 5, which is the first dimension of v in speicher_ladenS.
            mpb = m + Bias

            Input(7, automatik)
            Input(7, mininnere)
            Input(7, maxinnere)
            Input(7, minlern)
            Input(7, maxlern)
            Input(7, steplern)
            Input(7, Testsetanteil)

            Input(7, lscount)               'recorddaten
            Input(7, tscount)
            Input(7, itmaxa)
            Input(7, itmax)
            Input(7, weights)

            ' After these two lines, weights is 1 when automatik is 0, or when automatik is 1 and
            ' weights was 0. Other automatik values keep the weights that were read.
            If automatik = 0 Then weights = 1        'weights wird nur beim zae-netz gespeichert
            If automatik = 1 And weights = 0 Then weights = 1

            ' All arrays are filled from index 1, so index 0 is left unused.
            ReDim namen(paramsges), clnames(clges), clnum(paramsges), clindex(paramsges)

            ReDim min(paramsges), max(paramsges), mittel(paramsges), stdabw(paramsges)

            ReDim inpmin(m), inpmax(m), Outmin(l), outmax(l)
            ReDim inpmittel(m), inpstdabw(m), outmittel(l), outstdabw(l)
            ReDim ea(paramsges), ap(paramsges), spaltenptr(paramsges), delayptr(paramsges), delayval(paramsges)
            For j = 1 To paramsges
                Input(7, namen(j))
            Next

            For j = 1 To clges                'klassenbezeichnungen
                Input(7, clnames(j))
            Next

            For j = 1 To paramsges
                Input(7, clnum(j))
            Next

            For k = 1 To paramsges
                Input(7, clindex(k))
            Next

            ' Statistics are stored only for parameters with clnum 0, one per line. Val parses the
            ' leading number of the line. For example, with clnum = (0, 3, 0), two min lines are
            ' read (for parameters 1 and 3), and parameter 2 keeps 0.
            For j = 1 To paramsges
                If clnum(j) = 0 Then lb = LineInput(7) : min(j) = CSng(Val(lb))
            Next
            For j = 1 To paramsges
                If clnum(j) = 0 Then lb = LineInput(7) : max(j) = CSng(Val(lb))
            Next
            For j = 1 To paramsges
                If clnum(j) = 0 Then lb = LineInput(7) : mittel(j) = CSng(Val(lb))
            Next
            For j = 1 To paramsges
                If clnum(j) = 0 Then lb = LineInput(7) : stdabw(j) = CSng(Val(lb))
            Next

            For j = 1 To m
                Input(7, inpmin(j))
            Next
            For j = 1 To m
                Input(7, inpmax(j))
            Next
            For j = 1 To l
                Input(7, Outmin(j))
            Next
            For j = 1 To l
                Input(7, outmax(j))
            Next

            For j = 1 To paramsges
                Input(7, ea(j))
            Next
            For j = 1 To paramsges
                Input(7, ap(j))                          'soll-abh. params. aktivieren, soll-unabh. params. passiv schalten
            Next
            ' This default stands for files that end before the column block.
            spaltenzahl = paramsges
            ' The trailing blocks are optional and are detected with EOF. Version becomes 53 when
            ' a name line follows, and 54 when a column block follows. The explicit version read
            ' at 147 then overrides both.
            If Not EOF(7) Then
                Input(7, namenzeile)
                version = 53
            End If

            If Not EOF(7) Then
                version = 54
                Input(7, spaltenzahl)
                For j = 1 To paramsges
                    Input(7, spaltenptr(j))
                Next j
                For j = 1 To paramsges
                    Input(7, delayptr(j))
                Next j
                Input(7, anzbreaks)
                ' When anzbreaks is 0, the array has only index 0 and the loop reads nothing.
                ReDim breakpoints(anzbreaks)
                For j = 1 To anzbreaks
                    Input(7, breakpoints(j))
                Next
                Input(7, schrittzus)
            End If

            If Not EOF(7) Then
                Input(7, version)
                Input(7, dyntotzeit)
                Input(7, durchsatzindex)
                For j = 1 To paramsges
                    Input(7, delayval(j))
                Next j
            End If

            If Not EOF(7) Then
                Input(7, errornodew)
            End If
            ReDim transformtype(paramsges), median(paramsges)
            ReDim inptranstype(m), outtranstype(l)

            ' iozuordnung is read row by row below: outanz rows, each holding inpanz values.
            ReDim iozuordnung(outanz, inpanz)

            ReDim nbest(l), iterbest(l), korrbest(l), errbest(l)
            ReDim lsanz(l), tsanz(l)
            For j = 1 To paramsges
                Input(7, transformtype(j))
            Next j
            For j = 1 To paramsges
                If clnum(j) = 0 Then lb = LineInput(7) : median(j) = CSng(Val(lb))
            Next
            For j = 1 To m
                Input(7, inptranstype(j))
            Next j
            For j = 1 To l
                Input(7, outtranstype(j))
            Next j

            For j = 1 To m
                Input(7, inpmittel(j))
            Next j
            For j = 1 To l
                Input(7, outmittel(j))
            Next j
            For j = 1 To m
                Input(7, inpstdabw(j))
            Next j
            For j = 1 To l
                Input(7, outstdabw(j))
            Next j
            For k = 1 To outanz
                For i = 1 To inpanz
                    Input(7, iozuordnung(k, i))
                Next i
            Next k

            ' The per-output best values are stored only for automatic nets with hidden nodes (n >
            ' 0).
            If automatik = 1 And n > 0 Then           'rbf-netze
                For j = 1 To l
                    Input(7, iterbest(j))
                Next j
                For j = 1 To l
                    Input(7, nbest(j))
                Next j
                For j = 1 To l
                    Input(7, korrbest(j))
                Next j
                For j = 1 To l
                    ' If an errbest value cannot be read, -100 is stored and reading goes on,
                    ' unlike the other fields, where an error ends the whole description.
                    Try
                        Input(7, errbest(j))
                    Catch
                        errbest(j) = -100
                    End Try
                Next j
                For j = 1 To l
                    Input(7, lsanz(j))
                Next j
                For j = 1 To l
                    Input(7, tsanz(j))
                Next j
                For j = 1 To l
                Next
            End If     'rbf

            FileClose(7)
        Catch
            errmes = All_Labels(3807, language)
            CorrectExe = False
            ladefehlerdsc = 1
            FileClose(7)
            Return
        End Try

    End Sub
#End Region


#Region " --- Speicher_lade --------------------------------------------------"
    ' Speicher_laden beinhaltet:
    '   v (Eingangsgewichte (mpb,n))
    '   w (Ausgangsgewichte (n,l)))

    Private Sub speicher_ladenS()
        Dim i, j As Integer
        ' A short or unreadable file ends at lesefehler, as a missing one does, with channel 10
        ' closed.
        On Error GoTo lesefehler

        ' From here on, the shared field filename holds the .wgt path and no longer the
        ' description path.
        filename = path & "\" & applicationname & ".wgt"

        ' Dir returns an empty string when no file matches, so a missing file gives the same
        ' message as a read error, without opening channel 10.
        If Dir(filename) = "" Then
            errmes = All_Labels(3808, language)
            CorrectExe = False
            Return
        End If

        FileOpen(10, filename, OpenMode.Input)

        ' With hidden nodes, the file holds v as mpb by n values, row by row, followed by w as n
        ' by l values. For example, mpb = 5, n = 3 and l = 2 give 15 values for v and then 6 for
        ' w.
        If n > 0 Then          'rbf- bzw. ZAE-netz

            ReDim v(mpb, n), w(n, l)

            For j = 1 To mpb
                For i = 1 To n
                    Input(10, v(j, i))
                Next
            Next

            For j = 1 To n
                For i = 1 To l
                    Input(10, w(j, i))
                Next
            Next

        Else
            ' Without hidden nodes, the layout is: the prototype count, then m values per
            ' prototype, then one label per prototype, then one number per prototype, then m
            ' values stored in column 1 of w.
            Input(10, anz_prototypes)
            ReDim v(anz_prototypes, m)
            ReDim prototype_label(anz_prototypes)
            ReDim prototype_nr(anz_prototypes)
            ReDim w(m, 1)
            For j = 1 To anz_prototypes
                For i = 1 To m
                    Input(10, v(j, i))
                Next
            Next
            For i = 1 To anz_prototypes
                Input(10, prototype_label(i))
            Next

            For i = 1 To anz_prototypes
                Input(10, prototype_nr(i))
            Next

            For i = 1 To m
                Input(10, w(i, 1))
            Next
        End If

        FileClose(10)
        ' Return keeps a successful read from falling through into the error handler.
        Return
lesefehler:
        errmes = All_Labels(3808, language)
        CorrectExe = False
        FileClose(10)
    End Sub
#End Region

#Region "Read_lt_matrix (Lerntestmatrix lesen)"
    Private Sub read_lt_matrix()

        ' Any error, including a missing .lts file, goes to read_exit, which rebuilds the matrix
        ' instead of failing the load.
        On Error GoTo read_exit

        ' Both arrays are sized before the file is opened, so they exist even when the open fails.
        ReDim lerntestmatrix(datages, outanz)
        ReDim Datensatzgewichte(datages)
        Dim j, i As Integer

        FileOpen(10, path & "\" & applicationname & ".lts", OpenMode.Input)
        For j = 1 To datages
            For i = 1 To outanz
                Input(10, lerntestmatrix(j, i))
            Next i
        Next j

        ' The four cross-validation settings are stored in the file only when schrittzus is 3.
        If schrittzus = 3 Then
            Input(10, crossval_modus)
            Input(10, crossval_nfach)
            Input(10, crossval_anteil)
            Input(10, crossval_testset)
        End If

        ' The record weight vector is optional. When the file ends after the matrix, every record
        ' gets weight 1.
        If Not EOF(10) Then                                      'Datensatzgewichtungs-vektor vorhanden
            For j = 1 To datages
                Input(10, Datensatzgewichte(j))
            Next
        Else                                                                     'Datensatzgewichtungs-vektor auf ‚1' setzen
            For j = 1 To datages
                Datensatzgewichte(j) = 1
            Next
        End If

        ' LT_Konsistenz is set True only when nothing follows the last value read. If extra data
        ' remains, the file is closed and the flag is left as it was.
        If EOF(10) Then                                         'Test, ob Datei zu Ende war beim letzten Input
            FileClose(10)
            LT_Konsistenz = True
            Return
        End If
        FileClose(10)
        Exit Sub

read_exit:
        FileClose(10)
        ' Mode 2 is dropped to 0 before the rebuild, so set_lt_matrix and the calls after it see
        ' mode 0.
        If schrittzus = 2 Then                      'lts fehlerhaft oder existiert nicht --> lts nicht verwenden
            schrittzus = 0
        End If
        ' The rebuilt matrix and weights are passed to write_lt_matrix, so the next load can find
        ' a .lts file.
        set_lt_matrix()                                 '(erzeugt bei nicht vorhandenem Testset eine Lerntestmatrix)
        set_datensatzgewichte()
        write_lt_matrix()                           'alle Datensätze kommen in die Lernmenge

    End Sub
#End Region

#Region "AKTIV, PASsiv"
    ''' <summary>
    ''' vmx keeps the old assignment because the ReDim at 394 clears iozuordnung, and its values are
    ''' copied back around the new position.
    ''' </summary>
    Sub Aktiv(ByVal i As Integer)
        Dim zp, j, k As Integer
        Dim vmx(,) As Integer

        If ap(i) = "A" Then Return

        ReDim vmx(outanz, inpanz)
        For k = 1 To outanz
            For j = 1 To inpanz
                vmx(k, j) = iozuordnung(k, j)
            Next j
        Next k

        'Passiven Ein/Aus Gang einbauen
        If anzahl(i) > 2 And (max(i) > min(i) Or clnum(i) > 1) Then
            ap(i) = "A"
        Else
            errmes = namen(i) & All_Labels(729, language)
            Return
        End If

        inout()

        ' zp is the last position in inpzuord (for inputs) or outzuord (for outputs) that holds i
        ' after inout.
        If ea(i) = "E" Then
            For j = 1 To inpanz
                If inpzuord(j) = i Then zp = j
            Next j
        End If

        If ea(i) = "A" Then
            For j = 1 To outanz
                If outzuord(j) = i Then zp = j
            Next j
        End If
        ReDim iozuordnung(outanz, inpanz)
        ' For an input, column zp becomes all 1s and the later columns move one step right. For
        ' example, with zp = 2 and inpanz = 4, the new column 3 is the old column 2 and the new
        ' column 4 is the old column 3.
        If ea(i) = "E" Then
            For k = 1 To outanz
                For j = 1 To zp - 1
                    iozuordnung(k, j) = vmx(k, j)
                Next j
                iozuordnung(k, zp) = 1
                For j = zp + 1 To inpanz
                    iozuordnung(k, j) = vmx(k, j - 1)
                Next j
            Next k
        End If

        ' For an output, row zp becomes all 1s (connected to every input), and the later rows move
        ' one row down.
        If ea(i) = "A" Then
            For k = 1 To zp - 1
                For j = 1 To inpanz
                    iozuordnung(k, j) = vmx(k, j)
                Next j
            Next k

            For j = 1 To inpanz
                iozuordnung(zp, j) = 1
            Next j

            For k = zp + 1 To outanz
                For j = 1 To inpanz
                    iozuordnung(k, j) = vmx(k - 1, j)
                Next j
            Next k
        End If

    End Sub

    ''' <summary>
    ''' vmx is sized with the counts from before inout, and the reads at j + 1 and k + 1 take from
    ''' it.
    ''' </summary>
    Sub Passiv(ByVal i As Integer)                              'jetzt vorbereitet für multioutput
        Dim zp, j, k As Integer
        Dim vmx(,) As Integer

        If ap(i) = "P" Then Return

        ReDim vmx(outanz, inpanz)
        For k = 1 To outanz
            For j = 1 To inpanz
                vmx(k, j) = iozuordnung(k, j)
            Next j
        Next k

        If ea(i) = "E" Then
            For j = 1 To inpanz
                If inpzuord(j) = i Then zp = j
            Next j
        End If

        If ea(i) = "A" Then
            For j = 1 To outanz
                If outzuord(j) = i Then zp = j
            Next j
        End If

        ' A parameter that is not found in the current input or output lists is left unchanged,
        ' including its ap flag.
        If zp = 0 Then Exit Sub
        ' ap is changed before inout is called.
        ap(i) = "P"

        inout()

        ReDim iozuordnung(outanz, inpanz)

        ' For an input, column zp is removed by shifting the later columns left. For example, with
        ' zp = 2, the new column 2 is the old column 3.
        If ea(i) = "E" Then
            For k = 1 To outanz
                For j = 1 To zp - 1
                    iozuordnung(k, j) = vmx(k, j)
                Next j
                For j = zp To inpanz
                    iozuordnung(k, j) = vmx(k, j + 1)
                Next j
            Next k
        End If

        ' For an output, row zp is removed by moving the later rows up one.
        If ea(i) = "A" Then
            For k = 1 To zp - 1
                For j = 1 To inpanz
                    iozuordnung(k, j) = vmx(k, j)
                Next j
            Next k
            For k = zp To outanz
                For j = 1 To inpanz
                    iozuordnung(k, j) = vmx(k + 1, j)
                Next j
            Next k
        End If

    End Sub
#End Region

#Region " --- Set defaults --------------------"
    ''' <summary>
    ''' Only the training range, test-set, cross-validation and transform constants get values here.
    ''' Sizes and arrays are left untouched.
    ''' </summary>
    Private Sub SetDefaults()

        mininnere = 1
        maxinnere = 8
        minlern = 10
        maxlern = 100
        steplern = 10
        Testsetanteil = 5
        TestSetMode = 0
        TestSetShare = 5
        ErrNodeW = 0

        crossval_modus = 0
        crossval_nfach = 5
        crossval_anteil = 20
        crossval_testset = 1

        nonlintransk1 = 5.7
        nonlintransk2 = 2.5
        maxtotzeit = 50
        ErrorPredictionPessimistic = True
    End Sub
#End Region

#Region "CALCLERNSET_F (call Prognoselernset)"
    Friend Function CalcLernSetF() As Boolean
        ' CorrectExe is cleared first, so the function returns True only if PrognoseLernSet sets
        ' it to True.
        CorrectExe = False
        PrognoseLernSet()
        CalcLernSetF = CorrectExe
    End Function
#End Region


End Class
