''' <summary>
''' Console host of NNToolNetLib: runs its jobs on the files given on the command line and prints
''' what comes back.
''' </summary>
Module Program

    Function Main(ByVal args() As String) As Integer
        If args.Length < 2 Then
            Console.WriteLine("usage: NNToolDemo open <file.pat> [output column ...]")
            Console.WriteLine("       NNToolDemo train <file.pat> <test set mode 0-3> [output column ...]")
            Console.WriteLine("       NNToolDemo eval <file.dsc> <v1;v2;...>")
            Console.WriteLine("       NNToolDemo docu <file.pat> [output column ...]")
            Console.WriteLine("       NNToolDemo influence <file.pat> [output column ...]")
            Console.WriteLine("       NNToolDemo inputopt <file.pat> [output column ...]")
            Console.WriteLine("       NNToolDemo results <file.pat> [output column ...]")
            Console.WriteLine("       NNToolDemo online <file.mna> <v1;v2;...> [--show]")
            Return 2
        End If
        Select Case args(0)
            Case "open"
                Return Oeffnen(args)
            Case "train"
                Dim net As NNToolNet = Lernen(args(1), CInt(args(2)), args, 3)
                If net Is Nothing Then Return 1
                Statistik(net)
                Return 0
            Case "eval"
                Return Auswerten(args)
            Case "docu"
                Dim net As NNToolNet = Lernen(args(1), 0, args, 2)
                If net Is Nothing Then Return 1
                Dim ok As Boolean = net.Autodocu()
                Console.WriteLine("Autodocu: " & ok & " " & net.NNErrorMessage)
                Console.WriteLine("documentation: " & IO.Path.Combine(net.path, net.applicationname & "_protokoll.xlsx"))
                Return If(ok, 0, 1)
            Case "influence"
                Return Einfluesse(args)
            Case "inputopt"
                Return Zeigen(args, "InputOptimization", Function(n) n.InputOptimization())
            Case "results"
                Return Zeigen(args, "ShowTrainingResults", Function(n) n.ShowTrainingResults())
            Case "online"
                Return Online(args)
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
    ''' Opens a data file, marks the columns args(ab..) as outputs, sets the test set mode and
    ''' trains; Nothing when it fails.
    ''' </summary>
    Function Lernen(ByVal datei As String, ByVal modus As Integer, ByVal args() As String, ByVal ab As Integer) As NNToolNet
        Dim net As New NNToolNet
        If Not net.NNOpenPatfileF(IO.Path.GetFullPath(datei)) Then
            Console.WriteLine(net.NNErrorMessage)
            Return Nothing
        End If
        Ausgaenge(net, args, ab)
        net.TestSetMode = modus
        Dim ok As Boolean = net.LernenF()
        Console.WriteLine("LernenF: " & ok)
        If Not ok Then
            Console.WriteLine(net.NNErrorMessage)
            Return Nothing
        End If
        Console.WriteLine("net: " & IO.Path.Combine(net.path, net.applicationname & ".dsc") & ", hidden nodes " & net.HiddenNodesCount)
        Return net
    End Function

    ''' <summary>
    ''' Prints training results and learn/test statistics of each output.
    ''' </summary>
    Sub Statistik(ByVal net As NNToolNet)
        Dim i As Integer
        Console.WriteLine("CalcLernTestSetF: " & net.CalcLernTestSetF())
        For i = 1 To net.OutputNodeCount
            Console.WriteLine(String.Format("  node {0}: hidden {1}, iterations {2}, correlation {3}, rel. error {4}", net.OutputNodeNames(i),
                net.OutputNodeInnerNodes(i), net.OutputNodeIterations(i), net.OutputNodeCorrelation(i), net.OutputNodeRelError(i)))
        Next
        For i = 1 To net.OutputCount
            Console.WriteLine(String.Format("  {0}:", net.OutputNames(i)))
            Console.WriteLine(String.Format("     learn set: {0} records, R {1:0.0000}, rel. error {2:0.00} %, abs. error {3:0.0000}, A {4:0.0000}, B {5:0.0000}",
                net.LernSetCounts(i), net.LernSetCorrelation(i), net.LernSetRelativeError(i), net.LernSetAbsoluteError(i), net.LernSetACoefficient(i), net.LernSetBCoefficient(i)))
            Console.WriteLine(String.Format("     test set:  {0} records, R {1:0.0000}, rel. error {2:0.00} %, abs. error {3:0.0000}, A {4:0.0000}, B {5:0.0000}",
                net.TestSetCounts(i), net.TestSetCorrelation(i), net.TestSetRelativeError(i), net.TestSetAbsoluteError(i), net.TestSetACoefficient(i), net.TestSetBCoefficient(i)))
        Next
    End Sub

    ''' <summary>
    ''' Loads a saved net and evaluates one record of input values.
    ''' </summary>
    Function Auswerten(ByVal args() As String) As Integer
        Dim net As New NNToolNet
        Dim ok As Boolean = net.NNLoadF(IO.Path.GetFullPath(args(1)))
        Console.WriteLine("NNLoadF: " & ok)
        If Not ok Then Return 1
        Dim werte() As String = args(2).Split(";"c)
        Dim i As Integer
        For i = 1 To net.InputCount
            net.NetInput(i) = werte(i - 1)
        Next
        Console.WriteLine("NetEvalF: " & net.NetEvalF())
        For i = 1 To net.OutputCount
            Console.WriteLine("  " & net.OutputNames(i) & " = " & net.NetOutput(i))
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Trains a net on a data file (test set mode 0), opens the influence window, prints the
    ''' influences of every input node on every output node and waits until the window is closed.
    ''' </summary>
    Function Einfluesse(ByVal args() As String) As Integer
        Dim net As NNToolNet = Lernen(args(1), 0, args, 2)
        If net Is Nothing Then Return 1
        ' EinflussAnalyseF runs CalcInfluencesF and shows the window non-modally.
        Dim ok As Boolean = net.EinflussAnalyseF()
        Console.WriteLine("EinflussAnalyseF: " & ok)
        If Not ok Then
            Console.WriteLine(net.NNErrorMessage)
            Return 1
        End If
        Dim i, j As Integer
        For j = 1 To net.OutputNodeCount
            Console.WriteLine(net.OutputNodeNames(j))
            For i = 1 To net.InputNodeCount
                Console.WriteLine(String.Format("  {0}: influence {1:0.0000}, abs. influence {2:0.0000}, norm. influence {3:0.0000}",
                    net.InputNodeNames(i), net.Influence(i, j), net.InfluenceAbs(i, j), net.NormInfluence(i, j)))
            Next
        Next
        FensterOffen()
        Return 0
    End Function

    ''' <summary>
    ''' Trains a net on the data file (test set mode 0) and opens one of the library's windows
    ''' with fenster; waits until the user has closed it and the windows opened from it.
    ''' </summary>
    Function Zeigen(ByVal args() As String, ByVal name As String, ByVal fenster As Func(Of NNToolNet, Boolean)) As Integer
        Dim net As NNToolNet = Lernen(args(1), 0, args, 2)
        If net Is Nothing Then Return 1
        Dim ok As Boolean = fenster(net)
        Console.WriteLine(name & ": " & ok)
        If Not ok Then
            Console.WriteLine(net.NNErrorMessage)
            Return 1
        End If
        FensterOffen()
        Return 0
    End Function

    ''' <summary>
    ''' Loads an online application, prints its nets and variables, evaluates one record (the
    ''' columns of its input file), runs one controller step on it and, with --show, shows the
    ''' window until it is closed.
    ''' </summary>
    Function Online(ByVal args() As String) As Integer
        Dim cs As New NNControlServer
        Dim ok As Boolean = cs.NNCSLoad(IO.Path.GetFullPath(args(1)))
        Console.WriteLine("NNCSLoad: " & ok)
        If Not ok Then
            Console.WriteLine(cs.ErrorMessage)
            Return 1
        End If
        Dim i As Integer
        For i = 1 To cs.NetCount
            Console.WriteLine("  net " & i & ": " & cs.NetName(i))
        Next
        For i = 1 To cs.InputVariablesCount
            Console.WriteLine("  input " & i & ": " & cs.InputVariableName(i))
        Next
        For i = 1 To cs.ManipulatedVariablesCount
            Console.WriteLine(String.Format("  manipulated variable {0}: {1} (input {2}, shift {3})", i, cs.ManipulatedVariableName(i), cs.ManipulatedVariableInputIndex(i), cs.ManipulatedVariableShift(i)))
        Next
        For i = 1 To cs.TargetVariablesCount
            Console.WriteLine("  target " & i & ": setpoint in file column " & cs.TargetVariableFileIndex(i))
        Next
        Console.WriteLine("input file: " & cs.ControllerInputFile)
        cs.EvaluateRecord = args(2)
        For i = 1 To cs.PredictedVariablesCount
            Console.WriteLine("  " & cs.PredictedVariableName(i) & " = " & cs.PredictedVariable(i))
        Next
        cs.TransferRecord = args(2)
        For i = 1 To cs.ManipulatedVariablesCount
            Console.WriteLine("  " & cs.ManipulatedVariableName(i) & " -> " & cs.ManipulatedVariable(i))
        Next
        Console.WriteLine("control error: " & cs.ControlError & " %")
        If args.Length > 3 AndAlso args(3) = "--show" Then
            cs.Display()
            FensterOffen()
        End If
        Return 0
    End Function

    ''' <summary>
    ''' The library shows its windows non-modally: runs the message loop until the last one is closed.
    ''' </summary>
    Sub FensterOffen()
        While System.Windows.Forms.Application.OpenForms.Count > 0
            System.Windows.Forms.Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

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
