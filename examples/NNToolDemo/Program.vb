''' <summary>
''' Console host of NNToolNetLib: runs its jobs on the files given on the command line and prints
''' what comes back.
''' </summary>
Module Program

    Function Main(ByVal args() As String) As Integer
        If args.Length < 2 Then
            Console.WriteLine("usage: NNToolDemo open <file.pat> [output column ...]")
            Return 2
        End If
        Select Case args(0)
            Case "open"
                Return Oeffnen(args)
        End Select
        Console.WriteLine("unknown verb: " & args(0))
        Return 2
    End Function

    ''' <summary>
    ''' Opens and analyses a data file; the columns given after it become outputs (default the
    ''' last one), the others inputs.
    ''' </summary>
    Function Oeffnen(ByVal args() As String) As Integer
        Dim net As New NNToolNet
        Dim ok As Boolean = net.NNOpenPatfileF(IO.Path.GetFullPath(args(1)))
        Console.WriteLine("NNOpenPatfileF: " & ok)
        If Not ok Then
            Console.WriteLine(net.NNErrorMessage)
            Return 1
        End If
        Console.WriteLine("records: " & net.NNDatages & ", parameters: " & net.NNParamsges)
        Dim i As Integer
        For i = 1 To net.NNParamsges
            Console.WriteLine(String.Format("  {0}: {1}  min {2}  max {3}  mean {4}  classes {5}", i, net.ParameterNames(i), net.NNMin(i), net.NNMax(i), net.NNMittel(i), net.NNClnum(i)))
        Next
        Ausgaenge(net, args, 2)
        For i = 1 To net.NNParamsges
            Console.WriteLine(String.Format("  {0}: {1}  {2}  {3}", i, net.ParameterNames(i), net.NNIO(i), net.TrafoType(i)))
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Marks the columns args(ab..) as outputs, or the last column when none is given.
    ''' </summary>
    Sub Ausgaenge(ByVal net As NNToolNet, ByVal args() As String, ByVal ab As Integer)
        Dim i As Integer
        If args.Length <= ab Then
            net.Ausgang(net.NNParamsges)
        Else
            For i = ab To args.Length - 1
                net.Ausgang(CInt(args(i)))
            Next
        End If
    End Sub

End Module
