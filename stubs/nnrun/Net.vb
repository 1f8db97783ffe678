' A stand-in for the net file handling of the external training engine nnrun.exe and influence
' engine influ.exe of NNToolNetLib. Both stand-ins compile this one file: it reads the .dsc, .wgt
' and .ptp that the library writes, evaluates the net as the library's xscale/Propagate/yrescale
' do, and gives the derivative of a rescaled output with respect to a raw input.

''' <summary>
''' All arrays are used from index 1, like the library's. The field names follow Load_dsc.
''' </summary>
Friend Module Net

    ' Marker that rausschreibenS writes for a missing value (1.234E30).
    Friend Const FehltGrenze As Double = 1.0E+29

    ' Header of the .dsc, in the order Load_dsc reads it
    Friend paramsges, datages, clges, inpanz, outanz, m, n, l, p, Bias, mpb As Integer
    Friend automatik, mininnere, maxinnere, minlern, maxlern, steplern, Testsetanteil As Integer
    Friend schrittzus As Integer
    Friend namen(), ea(), ap() As String
    Friend clnum() As Integer
    Friend inpmin(), inpmax(), inpmittel(), inpstdabw() As Double
    Friend Outmin(), outmax(), outmittel(), outstdabw() As Double
    Friend inptranstype(), outtranstype() As Integer
    Friend iozuordnung(,) As Integer

    ' Parameter numbers of the inputs and outputs (Setdata: ea "E"/"A" with ap "A", in order)
    Friend inpzuord(), outzuord() As Integer
    ' For each net input column: its input number (1..inpanz) and class node (0 for a number).
    ' The same for each net output node.
    Friend inpspalte(), inpknoten(), outspalte(), outknoten() As Integer

    ' The .dsc as lines, so that nnrun can rewrite only the net size and the result block.
    Friend dsczeilen As List(Of String)
    Friend Const nZeile As Integer = 6
    Friend ergebniszeile As Integer

    ' Weights: v(mpb, n) input to hidden (row mpb is the bias), w(n, l) hidden to output
    Friend v(,), w(,) As Double

    ''' <summary>
    ''' The library writes paths with "\". Quotes from the command line are removed too.
    ''' </summary>
    Friend Function Pfad(ByVal s As String) As String
        Return s.Trim().Trim(""""c).Replace("\"c, IO.Path.DirectorySeparatorChar)
    End Function

    Private Function Ohne(ByVal s As String) As String
        ' WriteLine quotes strings, PrintLine does not.
        Return s.Trim().Trim(""""c)
    End Function

    ''' <summary>
    ''' Reads the .dsc line by line in Load_dsc's order. Every value sits on its own line there.
    ''' </summary>
    Friend Sub LeseDsc(ByVal datei As String)
        Dim z As Integer = 0
        Dim i, j, k As Integer
        dsczeilen = New List(Of String)(IO.File.ReadAllLines(Pfad(datei)))
        Dim zahl = Function() As Double
                       z += 1
                       Return Val(dsczeilen(z - 1))
                   End Function
        Dim text = Function() As String
                       z += 1
                       Return Ohne(dsczeilen(z - 1))
                   End Function

        paramsges = zahl() : datages = zahl() : clges = zahl() : inpanz = zahl() : outanz = zahl()
        m = zahl() : n = zahl() : l = zahl() : p = zahl() : Bias = zahl()
        mpb = m + Bias
        automatik = zahl() : mininnere = zahl() : maxinnere = zahl()
        minlern = zahl() : maxlern = zahl() : steplern = zahl() : Testsetanteil = zahl()
        z += 5 ' lscount, tscount, itmaxa, itmax, weights

        ReDim namen(paramsges), ea(paramsges), ap(paramsges), clnum(paramsges)
        For j = 1 To paramsges : namen(j) = text() : Next
        z += clges ' class names
        For j = 1 To paramsges : clnum(j) = zahl() : Next
        z += paramsges ' clindex
        Dim metrisch As Integer = 0
        For j = 1 To paramsges
            If clnum(j) = 0 Then metrisch += 1
        Next
        z += 4 * metrisch ' min, max, mittel, stdabw of the parameters

        ReDim inpmin(m), inpmax(m), Outmin(l), outmax(l), inptranstype(m), outtranstype(l)
        ReDim inpmittel(m), inpstdabw(m), outmittel(l), outstdabw(l)
        For j = 1 To m : inpmin(j) = zahl() : Next
        For j = 1 To m : inpmax(j) = zahl() : Next
        For j = 1 To l : Outmin(j) = zahl() : Next
        For j = 1 To l : outmax(j) = zahl() : Next
        For j = 1 To paramsges : ea(j) = text() : Next
        For j = 1 To paramsges : ap(j) = text() : Next
        z += 2 ' namenzeile, spaltenzahl
        z += 2 * paramsges ' spaltenptr, delayptr
        Dim anzbreaks As Integer = zahl()
        z += anzbreaks
        schrittzus = zahl()
        z += 3 ' version, dyntotzeit, durchsatzindex
        z += paramsges ' delayval
        z += 1 ' errornodew
        z += paramsges ' transformtype
        z += metrisch ' median
        For j = 1 To m : inptranstype(j) = zahl() : Next
        For j = 1 To l : outtranstype(j) = zahl() : Next
        For j = 1 To m : inpmittel(j) = zahl() : Next
        For j = 1 To l : outmittel(j) = zahl() : Next
        For j = 1 To m : inpstdabw(j) = zahl() : Next
        For j = 1 To l : outstdabw(j) = zahl() : Next
        ReDim iozuordnung(outanz, inpanz)
        For k = 1 To outanz
            For i = 1 To inpanz
                iozuordnung(k, i) = zahl()
            Next
        Next
        ' The result block (iterbest, nbest, korrbest, errbest, lsanz, tsanz) starts here.
        ergebniszeile = z

        ' Columns as Setdata and rausschreibenS lay them out
        ReDim inpzuord(inpanz), outzuord(outanz), inpspalte(m), inpknoten(m), outspalte(l), outknoten(l)
        Dim e As Integer = 0, a As Integer = 0, spe As Integer = 0, spa As Integer = 0
        For j = 1 To paramsges
            If ea(j) = "E" And ap(j) = "A" Then
                e += 1 : inpzuord(e) = j
                For k = 1 To Math.Max(clnum(j), 1)
                    spe += 1 : inpspalte(spe) = e : inpknoten(spe) = If(clnum(j) = 0, 0, k)
                Next
            ElseIf ea(j) = "A" And ap(j) = "A" Then
                a += 1 : outzuord(a) = j
                For k = 1 To Math.Max(clnum(j), 1)
                    spa += 1 : outspalte(spa) = a : outknoten(spa) = If(clnum(j) = 0, 0, k)
                Next
            End If
        Next
        If e <> inpanz Or a <> outanz Or spe <> m Or spa <> l Then
            Throw New Exception("dsc: inputs/outputs do not match inpanz/outanz/m/l")
        End If
    End Sub

    ''' <summary>
    ''' The .wgt as load_wgt reads it: one value per line, v row by row, then w row by row.
    ''' </summary>
    Friend Sub LeseWgt(ByVal datei As String)
        Dim zeilen() As String = IO.File.ReadAllLines(Pfad(datei))
        Dim z As Integer = 0
        Dim i, j As Integer
        ReDim v(mpb, n), w(n, l)
        For j = 1 To mpb
            For i = 1 To n
                v(j, i) = Val(zeilen(z)) : z += 1
            Next
        Next
        For j = 1 To n
            For i = 1 To l
                w(j, i) = Val(zeilen(z)) : z += 1
            Next
        Next
    End Sub

    Friend Sub SchreibeWgt(ByVal datei As String)
        Dim i, j As Integer
        Using sw As New IO.StreamWriter(Pfad(datei))
            For j = 1 To mpb
                For i = 1 To n
                    sw.WriteLine(CSng(v(j, i)).ToString("R", Globalization.CultureInfo.InvariantCulture))
                Next
            Next
            For j = 1 To n
                For i = 1 To l
                    sw.WriteLine(CSng(w(j, i)).ToString("R", Globalization.CultureInfo.InvariantCulture))
                Next
            Next
        End Using
    End Sub

    ''' <summary>
    ''' The .ptp: one line per complete record, m input columns then l output columns,
    ''' separated by spaces. Each row is returned with index 1..m+l.
    ''' </summary>
    Friend Function LesePtp(ByVal datei As String) As List(Of Double())
        Dim zeilen As New List(Of Double())
        For Each zeile As String In IO.File.ReadAllLines(Pfad(datei))
            Dim teile() As String = zeile.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If teile.Length = 0 Then Continue For
            Dim werte(m + l) As Double
            For i As Integer = 1 To Math.Min(teile.Length, m + l)
                werte(i) = Val(teile(i - 1))
            Next
            zeilen.Add(werte)
        Next
        Return zeilen
    End Function

    Friend Function Fehlt(ByVal x As Double) As Boolean
        Return x > FehltGrenze
    End Function

    ' --- scaling as in xscale / yrescale -------------------------------------------------------

    ''' <summary>
    ''' xscale for one value. Outputs are scaled the same way for training, since yrescale is its
    ''' inverse. Types other than 2 and 3 are taken as 1.
    ''' </summary>
    Friend Function Skaliere(ByVal x As Double, ByVal typ As Integer, ByVal mn As Double, ByVal mx As Double, ByVal mittel As Double, ByVal stdabw As Double) As Double
        Select Case typ
            Case 2
                If x <= 0 Then Return 0.1
                Return 0.8 * (Math.Log(x) - Math.Log(mn)) / (Math.Log(mx) - Math.Log(mn)) + 0.1
            Case 3
                Dim z As Double = -1.6 / stdabw * (x - mittel)
                If z > 100 Then Return 0.1
                If z < -100 Then Return 0.9
                Return 0.8 / (1 + Math.Exp(z)) + 0.1
            Case Else
                Return 0.8 * (x - mn) / (mx - mn) + 0.1
        End Select
    End Function

    ''' <summary>Derivative of Skaliere with respect to x.</summary>
    Friend Function SkaliereAbl(ByVal x As Double, ByVal typ As Integer, ByVal mn As Double, ByVal mx As Double, ByVal mittel As Double, ByVal stdabw As Double) As Double
        Select Case typ
            Case 2
                If x <= 0 Then Return 0
                Return 0.8 / (x * (Math.Log(mx) - Math.Log(mn)))
            Case 3
                Dim k As Double = 1.6 / stdabw
                Dim z As Double = -k * (x - mittel)
                If Math.Abs(z) > 100 Then Return 0
                Return 0.8 * k * Math.Exp(z) / ((1 + Math.Exp(z)) ^ 2)
            Case Else
                Return 0.8 / (mx - mn)
        End Select
    End Function

    ''' <summary>yrescale for output node j.</summary>
    Friend Function Rueckskaliere(ByVal y As Double, ByVal j As Integer) As Double
        Select Case outtranstype(j)
            Case 2
                Return Math.Exp((y - 0.1) * (Math.Log(outmax(j)) - Math.Log(Outmin(j))) / 0.8 + Math.Log(Outmin(j)))
            Case 3
                If y > 0.89347 Then y = 0.89347
                If y < 0.10653 Then y = 0.10653
                Dim z As Double = 0.8 / (y - 0.1) - 1
                Return -Math.Log(z) / (1.6 / outstdabw(j)) + outmittel(j)
            Case Else
                Return (y - 0.1) * (outmax(j) - Outmin(j)) / 0.8 + Outmin(j)
        End Select
    End Function

    ''' <summary>Derivative of Rueckskaliere with respect to the net output y.</summary>
    Friend Function RueckskaliereAbl(ByVal y As Double, ByVal j As Integer) As Double
        Select Case outtranstype(j)
            Case 2
                Return Rueckskaliere(y, j) * (Math.Log(outmax(j)) - Math.Log(Outmin(j))) / 0.8
            Case 3
                ' Flat where yrescale clamps
                If y > 0.89347 Or y < 0.10653 Then Return 0
                Dim z As Double = 0.8 / (y - 0.1) - 1
                Return 0.8 / ((1.6 / outstdabw(j)) * z * (y - 0.1) ^ 2)
            Case Else
                Return (outmax(j) - Outmin(j)) / 0.8
        End Select
    End Function

    ''' <summary>Scaled target of output node j for the raw value y.</summary>
    Friend Function Ziel(ByVal y As Double, ByVal j As Integer) As Double
        Return Skaliere(y, outtranstype(j), Outmin(j), outmax(j), outmittel(j), outstdabw(j))
    End Function

    ''' <summary>The net input vector xs(1..mpb) of one .ptp row, bias last.</summary>
    Friend Function Eingabe(ByVal zeile() As Double) As Double()
        Dim xs(mpb) As Double
        For i As Integer = 1 To m
            xs(i) = Skaliere(zeile(i), inptranstype(i), inpmin(i), inpmax(i), inpmittel(i), inpstdabw(i))
        Next
        If Bias = 1 Then xs(mpb) = 1
        Return xs
    End Function

    Friend Function Sigma(ByVal x As Double) As Double
        If x > 100 Then Return 1
        If x < -100 Then Return 0
        Return 1 / (1 + Math.Exp(-x))
    End Function

    ''' <summary>
    ''' Propagate: sigmoid hidden nodes over all mpb inputs, sigmoid outputs without bias.
    ''' hid(1..n) and ys(1..l) are filled.
    ''' </summary>
    Friend Sub Propagiere(ByVal xs() As Double, ByRef hid() As Double, ByRef ys() As Double)
        Dim i, j As Integer
        Dim s As Double
        ReDim hid(n), ys(l)
        For j = 1 To n
            s = 0
            For i = 1 To mpb
                s += xs(i) * v(i, j)
            Next
            hid(j) = Sigma(s)
        Next
        For j = 1 To l
            s = 0
            For i = 1 To n
                s += hid(i) * w(i, j)
            Next
            ys(j) = Sigma(s)
        Next
    End Sub

    ''' <summary>
    ''' d(rescaled output j)/d(raw input column c) at one .ptp row, by the chain rule through
    ''' yrescale, the output sigmoid, the hidden sigmoids and xscale.
    ''' </summary>
    Friend Function Ableitung(ByVal zeile() As Double, ByVal j As Integer, ByVal c As Integer) As Double
        Dim hid() As Double = Nothing, ys() As Double = Nothing
        Propagiere(Eingabe(zeile), hid, ys)
        Dim s As Double = 0
        For h As Integer = 1 To n
            s += w(h, j) * hid(h) * (1 - hid(h)) * v(c, h)
        Next
        Dim dxs As Double = SkaliereAbl(zeile(c), inptranstype(c), inpmin(c), inpmax(c), inpmittel(c), inpstdabw(c))
        Return RueckskaliereAbl(ys(j), j) * ys(j) * (1 - ys(j)) * s * dxs
    End Function

    ''' <summary>
    ''' True when output node j may use this row: its target (if asked) and every input assigned
    ''' to its output parameter are present.
    ''' </summary>
    Friend Function Brauchbar(ByVal zeile() As Double, ByVal j As Integer, ByVal mitZiel As Boolean) As Boolean
        If mitZiel AndAlso Fehlt(zeile(m + j)) Then Return False
        For c As Integer = 1 To m
            If iozuordnung(outspalte(j), inpspalte(c)) > 0 AndAlso Fehlt(zeile(c)) Then Return False
        Next
        Return True
    End Function

End Module
