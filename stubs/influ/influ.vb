' A stand-in for the external influence engine influ.exe of NNToolNetLib. EinflussAnalyse calls it
' with a .tsk naming the .wgt, .dsc, .ptp (or .spt), .inf and .ifc, the influence type and the
' shift flag. For every output node and input column it computes the mean derivative and the mean
' absolute derivative of the rescaled net output over the records, and writes the .ifc in the
' order CalcInfluencesF reads it, plus a readable table in the .inf.

Module Influ

    Function Main(ByVal args() As String) As Integer
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
        Try
            Einfluss(args(0))
            Return 0
        Catch ex As Exception
            Console.Error.WriteLine("influ: " & ex.Message)
            Return 1
        End Try
    End Function

    Private Sub Einfluss(ByVal tskdatei As String)
        ' .tsk: .wgt, .dsc, .ptp or .spt, .inf, .ifc, type, shift
        Dim tsk() As String = IO.File.ReadAllLines(Pfad(tskdatei))
        LeseDsc(tsk(1))
        LeseWgt(tsk(0))
        ' The setpoint file (.spt) is used when it exists, the records of the .ptp otherwise.
        Dim daten As String = tsk(2)
        If Not IO.File.Exists(Pfad(daten)) Then daten = IO.Path.ChangeExtension(Pfad(daten), ".ptp")
        Dim ptp As List(Of Double()) = LesePtp(daten)

        ' The derivative is taken in shares of the ranges: the share of the output range that the
        ' output moves when the input moves across its whole range. So inputs with different
        ' units compare, and class nodes (range 0..1) compare with numbers.
        Dim dydx(l, m), dydxabs(l, m) As Double
        For j As Integer = 1 To l
            Dim anzahl As Integer = 0
            For Each zeile As Double() In ptp
                If Not Brauchbar(zeile, j, False) Then Continue For
                anzahl += 1
                For c As Integer = 1 To m
                    Dim d As Double = Ableitung(zeile, j, c) * (inpmax(c) - inpmin(c)) / (outmax(j) - Outmin(j))
                    dydx(j, c) += d
                    dydxabs(j, c) += Math.Abs(d)
                Next
            Next
            For c As Integer = 1 To m
                If anzahl > 0 Then dydx(j, c) /= anzahl : dydxabs(j, c) /= anzahl
            Next
        Next

        ' .ifc: a count, then per output node and input column: parameter of the input, class
        ' node (0 for a number), mean and mean absolute derivative; one closing value.
        Using sw As New IO.StreamWriter(Pfad(tsk(4)))
            sw.WriteLine(l)
            For j As Integer = 1 To l
                For c As Integer = 1 To m
                    sw.WriteLine(inpzuord(inpspalte(c)))
                    sw.WriteLine(inpknoten(c))
                    sw.WriteLine(CSng(dydx(j, c)).ToString("R"))
                    sw.WriteLine(CSng(dydxabs(j, c)).ToString("R"))
                Next
            Next
            sw.WriteLine(m)
        End Using

        ' .inf: the same as a table
        Using sw As New IO.StreamWriter(Pfad(tsk(3)))
            sw.WriteLine("output;input;node;mean dy/dx;mean |dy/dx|")
            For j As Integer = 1 To l
                For c As Integer = 1 To m
                    sw.WriteLine(String.Format("{0};{1};{2};{3:0.000000};{4:0.000000}", namen(outzuord(outspalte(j))),
                                               namen(inpzuord(inpspalte(c))), inpknoten(c), dydx(j, c), dydxabs(j, c)))
                Next
            Next
        End Using
    End Sub

End Module
