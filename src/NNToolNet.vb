' Reads a semicolon-separated pattern file into a string table and tracks which columns feed a
' network as inputs or outputs. NNOpenPatfileF derives the folder and base name from the given
' path. OpenPatFile then makes a first pass to count data rows and the widest row, and sizes the
' per-column arrays. It then calls readnames for the header line and readpattern for the data
' rows, all on file number 10. Eingang and Ausgang switch a column's role, and inout recounts
' inputs and outputs and rebuilds the column maps that iozuordnung and the properties index into.
' Row and column indices start at 1.
Imports System.Windows.Forms
Imports System.Math
Imports System.IO
Imports System.IO.StreamWriter
Imports System.IO.File
Imports System.Threading.Thread

Partial Public Class NNToolNet

    Dim TaskFileName As String
    ''' <summary>
    ''' Set False at the start of OpenPatFile and True only after names and data have been read;
    ''' NNOpenPatfileF returns it.
    ''' </summary>
    Dim PatFileOpen As Boolean
    ''' <summary>
    ''' Holds the label text set when OpenPatFile fails.
    ''' </summary>
    Dim errmes As String
    ''' <summary>
    ''' Full path of the .pat file, set by readnames and reused by readpattern, so readnames must
    ''' run first.
    ''' </summary>
    Dim PatFile As String
    Dim ladefehlerdsc As Long
    Dim ladefehlerwgt As Long
    Dim CancelButton As Boolean

    Friend NetzGeladen As Boolean


    Dim xin() As String, inpvekt() As Single
    Dim xs(), ys() As Single
    Dim outvekt() As Single
    Dim yresc() As Single

    Dim yout() As String
    Dim xinputvector() As String
    Dim youtputvector() As String

    Friend LernSetResults(,) As String
    Friend TestSetResults(,) As String
    Dim LernSetCount() As Int32, TestSetCount() As Int32
    Dim LernSetCount_gew() As Int32, TestSetCount_gew() As Int32

    Friend LernSetPointer(,) As Int32
    Friend TestSetPointer(,) As Int32

    Dim LernSetKorr() As Double, TestSetKorr() As Double
    Dim LernSetRelErr() As Double, TestSetRelErr() As Double
    Dim LernSetAKoeff() As Double, LernSetBKoeff() As Double
    Dim TestSetAKoeff() As Double, TestSetBKoeff() As Double

    Dim outcountdata() As Int32
    Dim TotZeitArray(,) As Double
    Dim BefehlsPuffer() As String
    Dim BefehlsAnzahl As Int32
    Dim Befehlspos As Int32

    Friend EinflussAnalyseSetpoint As Boolean
    Friend LernenUnVisible As Boolean
    Dim ErrorPredictionPessimistic As Boolean


    ''' <summary>
    ''' When 0, readnames passes the header line through StringNormalizer before splitting it.
    ''' </summary>
    Dim ModusParameterUmlaute As Int32

    Dim AusreisserListenLaenge As Int32
    Dim AusreissList() As Ausreisser
    Dim defpath As String
    Dim defapplication As String
    Dim cdir As String

    Dim DefApplicationName As String
    Dim defitmaxa As Int32
    Dim defitmax As Int32
    Dim defmininnere As Int32
    Dim defmaxinnere As Int32
    Dim defminlern As Int32
    Dim defmaxlern As Int32
    Dim defsteplern As Int32
    Dim deftestsetanteil As Int32
    Dim maxtotzeit As Int32
    Dim maxbreaks As Int32
    Dim anzbreaks As Int32
    Dim lsdrin As Int32
    ''' <summary>
    ''' Field count of the widest line in the file, header included; every per-column array is sized
    ''' by it.
    ''' </summary>
    Dim paramsges As Int32
    ''' <summary>
    ''' Number of data rows after OpenPatFile, excluding the line or lines up to namenzeile.
    ''' </summary>
    Dim datages As Int32
    Dim lscount As Int32
    ''' <summary>
    ''' Equal to paramsges after OpenPatFile; readpattern splits every row into this many fields.
    ''' </summary>
    Dim spaltenzahl As Int32
    Dim tscount As Int32
    Dim weights As Int32
    Dim clges As Int32
    Dim filename As String
    Dim linestring As String
    Public path As String
    Public applicationname As String
    Dim lt As String
    ''' <summary>
    ''' Cell text by data row and column; numeric cells hold the re-formatted number and empty cells
    ''' stay Nothing.
    ''' </summary>
    Dim a(,) As String
    Dim namen() As String
    Dim min(), max(), mittel(), stdabw() As Single
    ''' <summary>
    ''' anzahl(j) counts the non-empty cells of column j in the data rows.
    ''' </summary>
    Dim anzahl(), clnum(), clindex() As Int32
    Dim clanzahl(), clmaxindex() As Int32
    ''' <summary>
    ''' ea(i) is a column's role code, with "E" counted as input and "A" as output by inout; a
    ''' column counts toward either side only while ap(i) is "A".
    ''' </summary>
    Dim ea(), ap(), datasettyp() As String
    Dim complete(), clnames() As String
    ''' <summary>
    ''' After inout, m is the number of input units and l the number of output units: a column with
    ''' clnum classes adds clnum units, a column with clnum 0 adds one.
    ''' </summary>
    Dim m, mpb, n, l, p, Bias As Int32
    ''' <summary>
    ''' Numbers of active input and output columns, recomputed by inout.
    ''' </summary>
    Dim completecount, inpanz, outanz, version As Int32
    Dim installverz As String
    Dim spaltenptr() As Int32
    Dim delayptr() As Int32
    Dim delayval() As Single
    Dim breakpoints() As Int32
    Dim dyntotzeit As Int32
    Dim durchsatzindex As Int32

    Dim itmax As Int32
    Dim itmaxa As Int32

    Dim faktor As Single
    Dim v(,) As Single, w(,) As Single
    Dim net() As Single
    Dim inpmin(), inpmax() As Single
    Dim Outmin(), outmax() As Single
    ''' <summary>
    ''' inpzuord(k) and outzuord(k) give the column of the k-th active input or output, in column
    ''' order.
    ''' </summary>
    Dim inpzuord(), outzuord() As Int32
    Dim completepointer() As Int32
    Dim korr() As Single
    Dim SetPoint() As String

    Dim Results(,) As String
    Dim jspalte, pointsanzahl, automatik As Int32
    Dim mininnere, maxinnere As Int32
    Dim minlern, maxlern, steplern As Int32
    ''' <summary>
    ''' Line number of the header: readnames reads that line and readpattern skips it along with any
    ''' lines before it. NNOpenPatfileF sets it to 1.
    ''' </summary>
    Dim Testsetanteil, namenzeile As Int32
    Dim outcount() As Int32
    Dim schrittzus As Int32
    Dim scatverlauf As Int32
    Dim cdfilename As String
    Dim cdinitdir As String
    Dim cdfilter As String
    Dim grafikart As Int32
    Dim databasename As String
    Dim setpointcall As Int32


    Dim dydx(,), dydxabs(,) As Single
    Dim inpptr(,), inpclptr(,) As Int32
    Dim outselected As Int32
    Dim outselectedname As String
    Dim schalter, schalter2 As Int32
    Dim Crossc() As Double
    Dim contipar As Int32
    Dim captglobal As String
    Dim headtitleglobal As String
    Dim xnamesglobal() As String
    Dim xvaluesglobal() As Double
    Dim xnumbersglobal As Int32
    Dim relerr() As Double
    Dim datachangestatus As Int32

    Dim datasetpointer(,) As Int32
    Dim akoef() As Double, bkoef() As Double

    Dim dbexist, dbcreate_error As Int32, dbformloaded As Int32
    Dim data_net As Int32, testsetexists As Int32
    Dim errornodew As Double
    Dim ibrowser As String
    Dim BATCHMODE As Boolean, BATCHMODE_ERROR As Boolean, BATCHMODE_MINI As Boolean
    Dim AUTONETZ_LADEN As Boolean


    Dim DDE_aktiv As Boolean
    Dim minanz_cob As Int32
    Dim class_m() As Int32

    Dim relerrtest() As Double
    Dim anz_prototypes As Int32
    Dim prototype_label() As Int32
    Dim prototype_nr() As Int32
    Dim Validationfile As String
    Dim valdata As Int32
    Dim a_valdata() As String
    Dim parameterchoosen As Int32
    Dim transformtype() As Int32

    Dim median() As Single

    Dim inptranstype() As Int32
    Dim outtranstype() As Int32

    Dim inpmittel() As Single
    Dim inpstdabw() As Single
    Dim outmittel() As Single
    Dim outstdabw() As Single
    ''' <summary>
    ''' Matrix indexed by (output position, input position); Eingang and Ausgang resize it and keep
    ''' existing entries aligned when a column changes sides.
    ''' </summary>
    Dim iozuordnung(,) As Int32
    Dim iterbest() As Int32
    Dim nbest() As Int32
    Dim korrbest() As Double
    Dim errbest() As Double
    Dim lsanz() As Int32
    Dim tsanz() As Int32
    Dim audio As Int32

    Dim nonlintransinp As Int32
    Dim nonlintransout As Int32
    Dim nonlintransk1 As Double
    Dim nonlintransk2 As Double
    Dim nonlintranskritshow As Int32

    Dim abbrechen As Int32

    Dim mdiformloadcount As Int32
    Dim dezimal As Int32

    Dim outanzr As Int32
    Dim paramsgesr As Int32
    Dim clgesr As Int32
    Dim outzuordr() As Int32
    Dim clnumr() As Int32
    Dim clnamesr() As String
    Dim clindexr() As Int32
    Dim namenr() As String

    Dim lerntestmatrix(,) As Int32
    Dim verfuegbar() As Int32
    Dim LT_Konsistenz As Boolean
    Dim crossval_modus As Int32
    Dim crossval_nfach As Int32
    Dim crossval_anteil As Double
    Dim crossval_testset As Int32
    Dim crossval_test_output(,) As Double

    Dim Msgstring As String



    Dim versionstype As String

    Dim Datensatzgewichte() As Int32
    Dim datages_gew As Int32
    Dim lerndaten(), testdaten() As Int32

    Dim xcolorsglobal() As Int32

    Dim tipnr As Int32, akt_tipnr As Int32, anztips As Int32
    Dim all_tips() As String, tips As Int32
    Dim asim() As String

    Dim inpanz_indep As Int32
    Dim inpzuord_indep() As Int32

    Dim yAxisStatus() As Int32
    Dim yAxisLeftMin As Double
    Dim yAxisLeftMax As Double
    Dim yAxisRiMin As Double
    Dim yAxisRiMax As Double


    Dim AnzMarks As Int32
    Dim xAxistype As Int32
    Dim AbtastIntervall As Double
    Dim ErrStatus As Boolean
    Dim CorrectExe As Boolean
    Dim BM_NNmini As Int32, BM_LernAlgVisible As Int32


    Public Property NNLanguage() As Int32
        Get
            Return language
        End Get
        Set(ByVal value As Int32)
            language = value
        End Set
    End Property

    Public Property CultureInfo() As System.Globalization.CultureInfo
        Get
            Return CulInfo
        End Get
        Set(ByVal value As System.Globalization.CultureInfo)
            CulInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the text before the last backslash or slash. Example: "C:\data\x.pat" gives "C:\data". With
    ''' no backslash, ppos stays 1 and the result is "".
    ''' </summary>
    Friend Shared Function pathfile(ByVal filen As String) As String
        Dim npos, ppos As Int32
        npos = 1
        ppos = 0
        While npos > 0
            ppos = npos
            npos = InStr(npos + 1, filen.Replace("/", "\"), "\")
        End While
        Return Left(filen, ppos - 1)
    End Function
    ''' <summary>
    ''' Returns the text after the last dot by walking InStr from one dot to the next. Example:
    ''' "a.b.pat" finds dots at 2 and 4, so ppos is 4, slen is 7 - 4 = 3 and the result is "pat".
    ''' The search begins at position 2, so a dot in the first position is not seen.
    ''' </summary>
    Friend Shared Function Extensionfile(ByVal filen As String) As String
        Dim npos, ppos, slen As Int32
        Dim pf As String
        npos = 1
        ppos = 0
        While npos > 0
            ppos = npos
            npos = InStr(npos + 1, filen, ".")
        End While
        slen = Len(filen)
        slen = slen - ppos
        pf = ""
        If slen >= 0 Then pf = Mid(filen, ppos + 1, slen)
        Return pf
    End Function
    ''' <summary>
    ''' Returns the file name without folder and extension. LastIndexOf is zero-based while ppos is
    ''' one-based, so their difference is the length of the name part. Example: "C:\data\x.pat"
    ''' gives ppos 8 and a dot index of 9, so slen is 1 and the result is "x". With no dot, or with
    ''' the last dot inside the folder part, slen is negative and the result is "".
    ''' </summary>
    Friend Shared Function appfile(ByVal filen As String) As String
        Dim npos, ppos, slen As Int32
        Dim pf As String
        appfile = ""
        Try
            ' The search starts at the first backslash, so a name without one keeps ppos 0.
            npos = InStr(filen.Replace("/", "\"), "\")
            ppos = 0
            While npos > 0
                ppos = npos
                npos = InStr(npos + 1, filen.Replace("/", "\"), "\")
            End While
            slen = filen.LastIndexOf("."c)
            slen = slen - ppos
            pf = ""
            If slen >= 0 Then pf = Mid(filen, ppos + 1, slen)
            appfile = pf
        Catch
            'should not happen
        End Try

    End Function

    ''' <summary>
    ''' Fills SortPointer(1..n) with the indices of Feld ordered from largest to smallest value, or
    ''' by absolute value when abssort is 1, by picking the current maximum n times. Strict
    ''' comparison makes equal values come out in index order. Example: Feld(1..3) = 2, 5, -7 gives
    ''' 2, 1, 3 for abssort 0 and 3, 2, 1 for abssort 1. Any other abssort leaves every pointer 0.
    ''' </summary>
    Friend Shared Sub Sorter(ByVal Feld() As Single, ByVal n As Int32, ByVal aufab As Int32, ByVal abssort As Int32, ByRef SortPointer() As Int32)

        Dim i, j, i0 As Int32
        ReDim SortPointer(n)
        Dim Feld2(n) As Single
        Dim c, c0, cMax As Single

        ' Each chosen element is overwritten with -1E+38 so it is not picked again; because arrays
        ' pass by reference, the caller's Feld is left filled with that value, so pass a copy when
        ' the values are still needed.
        If abssort = 0 Then
            For i = 1 To n
                c0 = -1.0E+38
                For j = 1 To n
                    c = Feld(j)
                    If c > c0 Then
                        i0 = j
                        c0 = c
                    End If
                Next j
                SortPointer(i) = i0
                Feld(i0) = -1.0E+38
            Next i
        End If
        ' Absolute values go into the local Feld2, so this mode leaves Feld unchanged; -1 marks
        ' taken entries because every absolute value is at least 0.
        If abssort = 1 Then
            For i = 1 To n
                Feld2(i) = Abs(Feld(i))
            Next i
            For i = 1 To n
                cMax = -1.0
                For j = 1 To n
                    c = Feld2(j)
                    If c > cMax Then
                        i0 = j
                        cMax = c
                    End If
                Next j
                SortPointer(i) = i0
                Feld2(i0) = -1.0
            Next i
        End If
    End Sub
    ''' <summary>
    ''' The file opened is always path\applicationname.pat, so an extension on the given name is
    ''' replaced: "C:\data\x.txt" opens "C:\data\x.pat". namenzeile 1 makes the first line the
    ''' header.
    ''' </summary>
    Public Function NNOpenPatfileF(ByRef PatFile As String) As Boolean

        applicationname = appfile(PatFile)
        path = pathfile(PatFile)
        namenzeile = 1
        OpenPatFile()
        ' Analyse runs only after a complete, error-free read.
        If PatFileOpen Then Analyse()
        NNOpenPatfileF = PatFileOpen

    End Function

    ''' <summary>
    ''' Reads the file twice: this pass only measures it, and readnames and readpattern reopen it to
    ''' fill the arrays.
    ''' </summary>
    Private Sub OpenPatFile()
        Dim laenge, maxfelder, maxlaenge, n0, semipos As Int32
        Dim filenamep As String
        Dim i As Int32
        PatFileOpen = False
        ' The handler also catches errors raised inside readnames and readpattern, so any failure
        ' there leaves PatFileOpen False and closes file 10.
        On Error GoTo L1
        filenamep = path + "\" + applicationname + ".pat"
        FileOpen(10, filenamep, OpenMode.Input)
        datages = 0
        maxfelder = 0
        maxlaenge = 0

        While Not EOF(10) ' Loop until end of file.
            datages = datages + 1
            linestring = LineInput(10) ' Read line into variable.
            laenge = Len(linestring)
            ' An empty line, including a blank last line, jumps to the error handler, so the whole
            ' load fails.
            If laenge = 0 Then
                datages = datages - 1
                GoTo L1
            End If
            If laenge > maxlaenge Then
                maxlaenge = laenge
            End If
            ' n0 ends as the number of separators plus one, which is the field count. Example:
            ' "1;2;3" finds ";" at 2 and 4, then 0, so n0 is 3. The search starts at position 2,
            ' so a separator in the first position is not counted.
            semipos = 1
            n0 = 0
            While semipos > 0
                semipos = InStr(semipos + 1, linestring, ";")
                n0 = n0 + 1
            End While
            If n0 > maxfelder Then maxfelder = n0
        End While
        ' The decrement and increment cancel out: paramsges is the largest field count of any
        ' line, header included.
        maxfelder = maxfelder - 1
        paramsges = maxfelder + 1
        spaltenzahl = paramsges
        FileClose(10)
        ' Arrays are sized before the header row is subtracted from datages; readpattern resizes a
        ' to the final count.
        ReDim a(datages, paramsges)
        ReDim datasettyp(datages), complete(datages)
        ReDim namen(paramsges), min(paramsges), max(paramsges), mittel(paramsges), stdabw(paramsges)
        ReDim anzahl(paramsges), clnum(paramsges), clindex(paramsges), ea(paramsges), ap(paramsges)
        ReDim spaltenptr(paramsges), delayptr(paramsges), delayval(paramsges)
        ReDim transformtype(paramsges), median(paramsges)
        For i = 1 To paramsges
            anzahl(i) = 0
            namen(i) = "Parameter_" + CStr(i)
        Next i
        datages = datages - namenzeile

        readnames()
        readpattern()

        PatFileOpen = True
        Exit Sub

L1:
        errmes = All_Labels(3802, language)
        FileClose(10)

    End Sub


    Public ReadOnly Property NNDatages() As Int32
        Get
            Return datages
        End Get
    End Property

    Public ReadOnly Property NNClges() As Int32
        Get
            Return clges
        End Get
    End Property

    ''' <summary>
    ''' Default indexer: obj(i) reads or writes ea(i) directly, without the recount and matrix
    ''' update that Eingang and Ausgang perform.
    ''' </summary>
    Default Friend Property NNEA(ByVal i As Int32) As String
        Get
            Return ea(i)
        End Get
        Set(ByVal value As String)
            ea(i) = value
        End Set
    End Property

    ''' <summary>
    ''' For language 3 the stored code is returned; otherwise "A" becomes "O", "K" becomes "M" and
    ''' any other code, including "E", becomes "I".
    ''' </summary>
    Public ReadOnly Property NNIO(ByVal i As Int32) As String
        Get
            If language = 3 Then
                Return ea(i)
            Else
                Dim o As String = "I"
                If ea(i) = "A" Then o = "O"
                If ea(i) = "K" Then o = "M"
                Return o
            End If
        End Get
    End Property

    Public ReadOnly Property NNAP(ByVal i As Int32) As String
        Get
            Return ap(i)
        End Get
    End Property

    Public ReadOnly Property NNClnum(ByVal i As Int32) As Int32
        Get
            Return clnum(i)
        End Get
    End Property

    Public ReadOnly Property NNMin(ByVal i As Int32) As Single
        Get
            Return min(i)
        End Get
    End Property

    ''' <summary>
    ''' Codes 2 and 3 map to "Log" and "Sig"; every other code, including 0 for a column never set,
    ''' maps to "Lin".
    ''' </summary>
    Public ReadOnly Property TrafoType(ByVal i As Int32) As String
        Get
            Dim tn As Integer = transformtype(i)
            Dim tnames As String = "Lin"
            If tn = 2 Then tnames = "Log"
            If tn = 3 Then tnames = "Sig"
            Return tnames
        End Get
    End Property

    Public ReadOnly Property NNMax(ByVal i As Int32) As Single
        Get
            Return max(i)
        End Get
    End Property

    Public ReadOnly Property NNMittel(ByVal i As Int32) As Single
        Get
            Return mittel(i)
        End Get
    End Property

    Public ReadOnly Property NNStdabw(ByVal i As Int32) As Single
        Get
            Return stdabw(i)
        End Get
    End Property
    Public ReadOnly Property NNMedian(ByVal i As Int32) As Single
        Get
            Return median(i)
        End Get
    End Property
    Public ReadOnly Property NNAnzahl(ByVal i As Int32) As Int32
        Get
            Return anzahl(i)
        End Get
    End Property
    Public ReadOnly Property NNParamsges() As Int32
        Get
            Return paramsges
        End Get
    End Property

    Public Property NNIOZuordnung(ByVal i As Int32, ByVal j As Int32) As Int32
        Get
            Return iozuordnung(i, j)
        End Get
        Set(ByVal value As Int32)
            iozuordnung(i, j) = value
        End Set
    End Property

    Public Property ParameterNames(ByVal i As Int32) As String
        Get
            Return namen(i)
        End Get
        Set(ByVal Value As String)
            namen(i) = Value
        End Set
    End Property

    ''' <summary>
    ''' Turns column i into an input; a column that is already an input or marked "K" is left alone.
    ''' For an active column the old matrix is copied before inout changes the counts. The new
    ''' matrix drops the row at the column's former output position odx and inserts a column of 1s
    ''' at its new input position idx. Example: with 2 outputs and 1 input, moving output 1 to input
    ''' position 2 gives a 1x2 matrix holding old (2,1), then 1.
    ''' </summary>
    Public Sub Eingang(ByRef i As Int32)

        If ea(i) = "E" Or ea(i) = "K" Then Exit Sub
        Dim iozuor(outanz, inpanz) As Int32
        Dim idx, odx As Int32
        For j = 1 To outanz
            For k = 1 To inpanz
                iozuor(j, k) = iozuordnung(j, k)
            Next k
        Next j
        If ap(i) = "A" Then
            For j = 1 To outanz
                If outzuord(j) = i Then odx = j
            Next j
            ea(i) = "E"
            Call inout()
            ' odx was looked up in the old outzuord before inout, while idx must come from the new
            ' inpzuord, so these steps keep that order.
            ReDim iozuordnung(outanz, inpanz)
            For j = 1 To inpanz
                If inpzuord(j) = i Then idx = j
            Next j
            ' Rows above odx keep their index; columns from idx on read one column to the left in
            ' the old copy.
            For j = 1 To odx - 1
                For k = 1 To idx - 1
                    iozuordnung(j, k) = iozuor(j, k)
                Next k
                iozuordnung(j, idx) = 1
                For k = idx + 1 To inpanz
                    iozuordnung(j, k) = iozuor(j, k - 1)
                Next k
            Next j
            ' Rows from odx on read the next old row, which closes the gap left by the removed
            ' output row.
            For j = odx To outanz
                For k = 1 To idx - 1
                    iozuordnung(j, k) = iozuor(j + 1, k)
                Next k
                iozuordnung(j, idx) = 1
                For k = idx + 1 To inpanz
                    iozuordnung(j, k) = iozuor(j + 1, k - 1)
                Next k
            Next j
            Exit Sub
        End If
        ' An inactive column only gets its code changed and the counts refreshed; iozuordnung is
        ' not touched.
        ea(i) = "E"
        inout()

    End Sub
    ''' <summary>
    ''' Mirror of Eingang: the column's old input position idx is removed from every row and a row
    ''' is inserted at its new output position odx. Example: 1 output and 2 inputs, with input 1
    ''' becoming output 2, gives a 2x1 matrix: row 1 holds old (1,2) and row 2 holds 1.
    ''' </summary>
    Public Sub Ausgang(ByRef i As Int32)

        If ea(i) = "A" Or ea(i) = "K" Then Exit Sub
        Dim iozuor(outanz, inpanz) As Int32
        Dim idx, odx As Int32
        For j = 1 To outanz
            For k = 1 To inpanz
                iozuor(j, k) = iozuordnung(j, k)
            Next k
        Next j
        If ap(i) = "A" Then
            For j = 1 To inpanz
                If inpzuord(j) = i Then idx = j
            Next j
            ea(i) = "A"
            Call inout()
            ReDim iozuordnung(outanz, inpanz)
            For j = 1 To outanz
                If outzuord(j) = i Then odx = j
            Next j
            For j = 1 To odx - 1
                For k = 1 To idx - 1
                    iozuordnung(j, k) = iozuor(j, k)
                Next k
                For k = idx To inpanz
                    iozuordnung(j, k) = iozuor(j, k + 1)
                Next k
            Next j
            ' The new output row is connected to every input.
            For k = 1 To inpanz
                iozuordnung(odx, k) = 1
            Next k
            For j = odx + 1 To outanz
                For k = 1 To idx - 1
                    iozuordnung(j, k) = iozuor(j - 1, k)
                Next k
                For k = idx To inpanz
                    iozuordnung(j, k) = iozuor(j - 1, k + 1)
                Next k
            Next j
            Exit Sub
        End If
        ea(i) = "A"
        inout()

    End Sub
    ''' <summary>
    ''' Only sets the code; unlike Eingang and Ausgang it neither recounts inputs and outputs nor
    ''' touches iozuordnung.
    ''' </summary>
    Friend Sub Kennung(ByVal i As Int32)
        ea(i) = "K"
    End Sub
    ''' <summary>
    ''' Recounts from ea and ap alone. Example: active columns 1 (E, clnum 0), 2 (A, clnum 3) and 3
    ''' (E, clnum 2) give inpanz 2 with m 3, outanz 1 with l 3, inpzuord = 1, 3 and outzuord = 2.
    ''' </summary>
    Private Sub inout()

        Dim i, j, ipos, opos As Int32
        m = 0
        inpanz = 0
        For i = 1 To paramsges
            If ea(i) = "E" And ap(i) = "A" Then
                inpanz = inpanz + 1
                If clnum(i) = 0 Then
                    m = m + 1
                Else
                    m = m + clnum(i)
                End If
            End If
        Next i
        l = 0
        outanz = 0
        For i = 1 To paramsges
            If ea(i) = "A" And ap(i) = "A" Then
                outanz = outanz + 1
                If clnum(i) = 0 Then
                    l = l + 1
                Else
                    l = l + clnum(i)
                End If
            End If
        Next i

        Dim nn As Int32
        ' Both maps are recreated, so any position taken from the previous maps is stale after
        ' this call.
        ReDim inpzuord(inpanz), outzuord(outanz)

        ipos = 0
        opos = 0
        For i = 1 To paramsges
            If ea(i) = "E" And ap(i) = "A" Then
                ipos = ipos + 1
                inpzuord(ipos) = i
            Else
                If ea(i) = "A" And ap(i) = "A" Then
                    opos = opos + 1
                    outzuord(opos) = i
                End If
            End If
        Next i

        If dyntotzeit = 1 Then
            j = 0
            For i = 1 To paramsges
                If delayval(i) = 0 Then
                    j = j + 1
                    If j = durchsatzindex Then nn = i
                End If
            Next i
        End If
    End Sub
    ''' <summary>
    ''' Splits the header line at ";" into namen(1..paramsges), cutting each name to 200 characters
    ''' and keeping "Parameter_i" for empty fields.
    ''' </summary>
    Private Sub readnames()

        Dim linestring As String
        PatFile = path + "\" + applicationname + ".pat"
        FileOpen(10, PatFile, OpenMode.Input) ' Datei 0ffnen.
        For i = 1 To namenzeile - 1  ' Schleife für Dateieinlesung
            linestring = LineInput(10)
        Next i
        If namenzeile > 0 Then  ' nur in diesem Fall enthaelt Pat-File Parameternamen
            Dim pos1, pos2, Look As Integer
            Dim cnamen As String
            linestring = LineInput(10) ' Read line into variable.
            ' Lesen der Strings fuer namen()
            If ModusParameterUmlaute = 0 Then linestring = StringNormalizer(linestring)
            Dim laenge = Len(linestring)
            pos2 = InStr(1, linestring, ";") ' Trennzeichen suchen.
            cnamen = Left(linestring, pos2 - 1)
            If cnamen <> "" Then
                namen(1) = Left(cnamen, 200)
            Else
                namen(1) = "Parameter_1"

            End If
            For i = 2 To paramsges - 1
                ' When a separator is missing, Look is negative and pos2 stays put. The remaining
                ' names then keep the defaults set in OpenPatFile, and the last name is skipped
                ' too.
                pos1 = InStr(pos2 + 1, linestring, ";") ' Trennzeichen suchen.
                Look = pos1 - pos2 - 1
                If Look >= 0 Then
                    cnamen = Mid(linestring, pos2 + 1, Look)
                    If cnamen <> "" Then
                        namen(i) = Left(cnamen, 200)
                    Else
                        namen(i) = "Parameter_" + CStr(i)
                    End If
                    pos2 = pos1
                End If
            Next i
            ' The last name is everything after the final separator used; with paramsges 2 the
            ' loop does not run, Look is still 0 and this branch reads the second name.
            If Look >= 0 Then
                Look = laenge - pos2
                cnamen = Right(linestring, Look)
                If cnamen <> "" Then
                    namen(paramsges) = Left(cnamen, 200)
                Else : namen(paramsges) = "Parameter_" + CStr(paramsges)
                End If
            End If
        End If
        FileClose(10)
    End Sub

    ''' <summary>
    ''' Reads the data rows after the header into a(row, column) and counts the filled cells per
    ''' column in anzahl.
    ''' </summary>
    Private Sub readpattern()

        Dim zzl As Int32
        Dim linestring As String
        Dim laenge As Int32
        ReDim a(datages, paramsges)
        ReDim anzahl(paramsges)
        FileOpen(10, PatFile, OpenMode.Input) ' Datei 0ffnen.
        For i = 1 To namenzeile  ' Schleife für Dateieinlesung  !!!!
            linestring = LineInput(10)
        Next i
        Dim pos1, pos2, Look As Integer
        Dim lstring As String
        Dim datval As Double

        zzl = 0
        For i = namenzeile + 1 To datages + namenzeile

            zzl = zzl + 1
            linestring = LineInput(10) ' Read line into variable.
            ' A row with fewer fields than the widest row gets empty fields at its end, so its last
            ' field is read into its own column and a row without a separator still has one.
            linestring = linestring & New String(";"c, Math.Max(0, spaltenzahl - 1 - (Len(linestring) - Len(linestring.Replace(";", "")))))
            ' Example: with spaltenzahl 4, "5;6" has one separator and gets two more, becoming
            ' "5;6;;", so columns 3 and 4 read as empty.
            laenge = Len(linestring)

            pos2 = InStr(1, linestring, ";") ' Trennzeichen suchen.
            lstring = Left(linestring, pos2 - 1)

            If lstring <> "" Then
                anzahl(1) = anzahl(1) + 1
                ' Numbers are parsed with CulInfo but written back with Double.ToString, which
                ' uses the thread's current culture, so the stored text may use another decimal
                ' separator than the file; non-numeric text is stored unchanged.
                If (IsNumeric(lstring)) Then

                    datval = Double.Parse(lstring, CulInfo)


                    a(zzl, 1) = datval.ToString()
                Else
                    a(zzl, 1) = lstring
                End If
            End If

            For j = 2 To spaltenzahl - 1
                ' Each middle field lies between pos2 and the next separator; pos2 then advances,
                ' so empty fields still move the position forward.
                pos1 = InStr(pos2 + 1, linestring, ";") ' Trennzeichen suchen.
                Look = pos1 - pos2 - 1
                If Look >= 0 Then
                    lstring = Mid(linestring, pos2 + 1, Look)
                    If lstring <> "" Then
                        anzahl(j) = anzahl(j) + 1
                        If (IsNumeric(lstring)) Then

                            datval = Double.Parse(lstring, CulInfo)

                            a(zzl, j) = datval.ToString()

                        Else
                            a(zzl, j) = lstring
                        End If
                    End If
                    pos2 = pos1
                End If
            Next j
            ' The last column takes the rest of the line after the final separator.
            If Look >= 0 Then
                Look = laenge - pos2
                lstring = Right(linestring, Look)
                If lstring <> "" Then
                    anzahl(spaltenzahl) = anzahl(spaltenzahl) + 1
                    If (IsNumeric(lstring)) Then

                        datval = Double.Parse(lstring, CulInfo)

                        a(zzl, spaltenzahl) = datval.ToString()
                    Else : a(zzl, spaltenzahl) = lstring
                    End If
                End If
            End If
        Next i

        FileClose(10)

    End Sub

End Class
