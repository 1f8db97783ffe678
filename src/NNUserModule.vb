''' <summary>
''' Computes an output vector of doubles from an input vector, either as an affine combination
''' through a connection matrix or, when USFType is nonzero, by one of a fixed set of built-in
''' formulas. InputCount and OutputCount must be set before init, which sizes every array with index
''' 0 left unused, names parameters X_i then Y_i, and fills an identity-like matrix. Callers set
''' inputs through the default indexer, or pass strings to nnfunction, which runs eval and turns the
''' outputs back into strings. save and load write and read one sequential text layout, so their
''' field order must stay in step, and load calls init itself once it has read the counts.
''' </summary>
Friend Class NNUserModule
    ' Output[i] = F(Input);
    'Input=[x[1],...,x[inpanz]]
    'Output=[y[1],...,y[outanz]]
    Private inpanz, outanz As Integer
    ''' <summary>
    ''' Both vectors are 1-based and sized by init, and youtputvector is passed ByRef to
    ''' USF_Function so the built-in formulas write into it directly.
    ''' </summary>
    Private xinputvector(), youtputvector() As Double '(input-, outputvector)
    ''' <summary>
    ''' There is one row per output from 1 to outanz, column 0 holds a constant offset that eval
    ''' adds, and columns 1 to inpanz weight each input.
    ''' </summary>
    Private connectionmatrix(,) As Double             '(connection)
    Public path, applicationname As String
    Private xin() As String 'Eingabewerte
    Private yout() As String 'Ausgabewerte
    Public UserModuleGeladen As Boolean
    Private InNamen(), OutNamen() As String 'Namen der Inputs und Outputs
    ''' <summary>
    ''' These map an input or output number to its parameter index in namen, min, max and mittel;
    ''' init sets inputs to 1..inpanz and outputs to inpanz+1..paramsges.
    ''' </summary>
    Private outzuord(), inpzuord() As Integer
    Private min(), max(), mittel() As Double
    Private namen() As String
    Private paramsges As Integer
    Public spaltenptr() As Integer
    Public USFType As Integer 'vordefinierte Funktion
    'USFType=0  ->  Eingabe Connection-Matrix samt Parameter
    '        <>0  ->  Y=USF(x)




    Public Function USFComment(ByVal USFType As Long) As String
        ' Types 0, 5, 6 and 7 take their text from the label table in the current language, the
        ' others use literal strings, and any type outside 0 to 19 returns an empty string.
        Dim cm As String = ""
        If USFType = 0 Then
            cm = All_Labels(3904, language)
        End If   'weitere Infos siehe Labels.txt 3901-3904 vordefiniert
        If USFType = 1 Then
            cm = "Y1 = X1 + X2"
        End If
        If USFType = 2 Then
            cm = "Y1 = X1 - X2"
        End If
        If USFType = 3 Then
            cm = "Y1 = X1 * X2"
        End If
        If USFType = 4 Then
            cm = "Y1 = X1 / X2"
        End If
        If USFType = 5 Then
            cm = All_Labels(3901, language)
        End If
        If USFType = 6 Then
            cm = All_Labels(3902, language)
        End If
        If USFType = 7 Then
            cm = All_Labels(3903, language)
        End If
        If USFType = 8 Then
            cm = "Y1 = SQRT(X1)"
        End If
        If USFType = 9 Then
            cm = "Y1 = Abs(X1)"
        End If
        If USFType = 10 Then
            cm = "Y1 = Exp(X1)"
        End If
        If USFType = 11 Then
            cm = "Y1 = Ln(X1)"
        End If
        If USFType = 12 Then
            cm = "Y1 = Sin(X1)"
        End If
        If USFType = 13 Then
            cm = "Y1 = Cos(X1)"
        End If
        If USFType = 14 Then
            cm = "Y1 = Tan(X1)"
        End If
        If USFType = 15 Then
            cm = "Y1 = ArcSin(X1)"
        End If
        If USFType = 16 Then
            cm = "Y1 = ArcCos(X1)"
        End If
        If USFType = 17 Then
            cm = "Y1 = ArcTan(X1)"
        End If
        If USFType = 18 Then
            cm = "Y1 = X1 * X2, Y2 = X3 * X4"
        End If
        If USFType = 19 Then
            cm = "Y1 = X1 * X2, Y2 = X3 * X4, Y3 = X5 * X6"
        End If
        Return cm
    End Function

    ''' <summary>
    ''' Only Y(1) is written, or Y(1..2) for type 18 and Y(1..3) for type 19, so other outputs keep
    ''' their earlier values, and an unknown type leaves Y untouched. X and Y are 1-based, so the
    ''' arrays must reach the highest index the formula reads.
    ''' </summary>
    Sub USF_Function(ByVal USFType As Integer, ByVal X() As Double, ByRef Y() As Double)
        If USFType = 1 Then
            Y(1) = X(1) + X(2)
        End If
        If USFType = 2 Then
            Y(1) = X(1) - X(2)
        End If
        If USFType = 3 Then
            Y(1) = X(1) * X(2)
        End If
        If USFType = 4 Then
            Y(1) = X(1) / X(2)
        End If
        If USFType = 5 Then
            ' X1 raised to X2 is computed as exp(X2·ln X1); for example, X1=2 and X2=3 gives
            ' exp(3·0.6931)=8.
            Y(1) = Math.Exp(X(2) * Math.Log(X(1)))
        End If
        If USFType = 6 Then
            Y(1) = X(1) * X(1)
        End If
        If USFType = 7 Then
            Y(1) = X(1) * X(1) * X(1)
        End If
        If USFType = 8 Then
            Y(1) = Math.Sqrt(X(1))
        End If
        If USFType = 9 Then
            Y(1) = Math.Abs(X(1))
        End If
        If USFType = 10 Then
            Y(1) = Math.Exp(X(1))
        End If
        If USFType = 11 Then
            Y(1) = Math.Log(X(1))
        End If
        If USFType = 12 Then
            Y(1) = Math.Sin(X(1))
        End If
        If USFType = 13 Then
            Y(1) = Math.Cos(X(1))
        End If
        If USFType = 14 Then
            Y(1) = Math.Tan(X(1))
        End If
        If USFType = 15 Then
            ' Arcsine is computed as atan(x/sqrt(1−x²)); for example, x=0.5 gives
            ' atan(0.5774)=0.5236, which is π/6.
            Y(1) = Math.Atan(X(1) / Math.Sqrt(1 - X(1) * X(1)))
        End If
        If USFType = 16 Then
            ' Arccos is computed as π/2 minus the arcsine, with 2·Math.Atan(1) equal to π/2; for
            ' example, x=0.5 gives −0.5236+1.5708=1.0472.
            Y(1) = Math.Atan(-X(1) / Math.Sqrt(1 - X(1) * X(1))) + 2 * Math.Atan(1)
        End If
        If USFType = 17 Then
            Y(1) = Math.Atan(X(1))
        End If
        If USFType = 18 Then
            Y(1) = X(1) * X(2)
            Y(2) = X(3) * X(4)
        End If
        If USFType = 19 Then
            Y(1) = X(1) * X(2)
            Y(2) = X(3) * X(4)
            Y(3) = X(5) * X(6)
        End If
    End Sub
    Public Property InputCount() As Integer
        Get
            Return inpanz
        End Get
        Set(ByVal Value As Integer)
            inpanz = Value
        End Set
    End Property
    Public Property OutputCount() As Integer
        Get
            Return outanz
        End Get
        Set(ByVal Value As Integer)
            outanz = Value
        End Set
    End Property

    ''' <summary>
    ''' As the default property, module(i) = v sets input i, and it is valid for i from 1 to
    ''' InputCount once init has run.
    ''' </summary>
    Default Public Property XInput(ByVal i As Integer) As Double
        Get
            Return xinputvector(i)
        End Get
        Set(ByVal Value As Double)
            xinputvector(i) = Value
        End Set
    End Property

    Public Property Connection(ByVal i As Integer, ByVal j As Integer) As Double
        Get
            Return connectionmatrix(i, j)
        End Get
        Set(ByVal Value As Double)
            connectionmatrix(i, j) = Value
        End Set
    End Property

    Public ReadOnly Property YOutput(ByVal i As Integer) As Double
        Get
            Return youtputvector(i)
        End Get
    End Property

    ''' <summary>
    ''' The name is read through the input mapping, so a rename made with ParameterNames on the
    ''' mapped index shows up here.
    ''' </summary>
    Public ReadOnly Property InputNames(ByVal i As Integer) As String
        Get
            Return namen(inpzuord(i))
        End Get
    End Property

    Public ReadOnly Property InputParentIndex(ByVal i As Integer) As Integer
        Get
            Return inpzuord(i)
        End Get
    End Property

    Public ReadOnly Property OutputNames(ByVal i As Integer) As String
        Get
            Return namen(outzuord(i))
        End Get
    End Property

    Public ReadOnly Property NNParamsges() As Integer ' Gesamtzahl aller Parameter
        Get
            Return paramsges
        End Get
    End Property

    Public ReadOnly Property NNClges() As Integer ' Gesamtzahl aller Charakteristiken
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property OutputParentIndex(ByVal i As Integer) As Integer
        Get
            Return outzuord(i)
        End Get
    End Property

    Public ReadOnly Property NNOutzuord(ByVal i As Integer) As Integer ' Zuordnung Output-Ausgabeparam 
        Get
            Return outzuord(i)
        End Get
    End Property

    Public ReadOnly Property NNInpzuord(ByVal i As Integer) As Integer ' Zuordnung Input-Parameterwert
        Get
            Return inpzuord(i)
        End Get
    End Property

    ''' <summary>
    ''' This and the other characteristic and delay properties here return 0 for any index and read
    ''' no state.
    ''' </summary>
    Public ReadOnly Property NNClnum(ByVal i As Integer) As Integer ' Zeigt, wieviele Zeilen zu einer Charakteristik gehören
        Get
            Return 0
        End Get
    End Property

    Public Property ParameterNames(ByVal i As Integer) As String
        Get
            Return namen(i)
        End Get
        Set(ByVal Value As String)
            namen(i) = Value
        End Set
    End Property

    Public Property NNMittel(ByVal i As Integer) As Double
        Get
            Return mittel(i)
        End Get
        Set(ByVal Value As Double)
            mittel(i) = Value
        End Set
    End Property

    Public Property NNMin(ByVal i As Integer) As Double
        Get
            Return min(i)
        End Get
        Set(ByVal Value As Double)
            min(i) = Value
        End Set
    End Property

    Public Property NNMax(ByVal i As Integer) As Double
        Get
            Return max(i)
        End Get
        Set(ByVal Value As Double)
            max(i) = Value
        End Set
    End Property

    Public Property NNSpaltenPtr(ByVal i As Integer) As Integer ' Zeigt nach Charakteristik auf num.Spalten-Nr.
        Get
            Return spaltenptr(i)
        End Get
        Set(ByVal Value As Integer)
            spaltenptr(i) = Value
        End Set
    End Property

    Public ReadOnly Property NNDelayPtr(ByVal i As Integer) As Integer ' Parameter-Nr. ---> DelayPtr(0: kein Delay) => Memory-Location with the old Value
        Get
            Return 0
        End Get
    End Property

    Public ReadOnly Property NNClindex(ByVal i As Integer) As Integer ' Zeigt von Charakteristik auf 1. Parameternummer
        Get
            Return 0
        End Get
    End Property



    Public ReadOnly Property DelayPtr(ByVal i As Integer) As Integer ' Parameter-Nr. ---> DelayPtr(0: kein Delay) => Write into memory-Location

        Get
            Return 0
        End Get
    End Property

    Public Sub init()
        Dim j, i, b As Integer

        ' paramsges is recomputed from the counts, so it always equals inpanz + outanz after init.
        paramsges = inpanz + outanz

        ReDim xinputvector(inpanz)
        ReDim youtputvector(outanz)
        ' The matrix gets column 0 for the offset, so each row has inpanz+1 entries.
        ReDim connectionmatrix(outanz, inpanz)

        ReDim InNamen(inpanz)
        ReDim OutNamen(outanz)
        ReDim xin(inpanz)
        ReDim yout(outanz)
        ReDim inpzuord(inpanz)
        ReDim outzuord(outanz)
        ReDim min(paramsges), max(paramsges), mittel(paramsges), namen(paramsges)
        ReDim spaltenptr(paramsges)

        For i = 1 To inpanz
            namen(i) = "X_" & i
            inpzuord(i) = i
        Next
        For i = 1 To outanz
            namen(inpanz + i) = "Y_" & i
            outzuord(i) = inpanz + i
        Next
        For i = 1 To paramsges

            min(i) = 0
            max(i) = 1
            mittel(i) = 0.5
            spaltenptr(i) = i
        Next
        For i = 1 To outanz
            ' j starts at 0, so the offset column is cleared along with the weights.
            For j = 0 To inpanz
                connectionmatrix(i, j) = 0
            Next
        Next
        ' Only the leading square part gets ones; for example, 3 inputs and 2 outputs give Y1=X1
        ' and Y2=X2, and X3 has no effect.
        b = inpanz
        If outanz < b Then
            b = outanz
        End If
        For i = 1 To b
            connectionmatrix(i, i) = 1
        Next
        ' init resets to matrix mode, so load must read USFType after calling init.
        USFType = 0
    End Sub

    Sub eval()
        Dim i, j As Integer
        Dim sum As Double

        ' Each output is its offset plus the weighted inputs; for example, row 1 = [0.5, 2, 0]
        ' with x = [3, 4] gives 0.5+2·3+0·4 = 6.5.
        If USFType = 0 Then
            For i = 1 To outanz
                sum = connectionmatrix(i, 0)
                For j = 1 To inpanz
                    sum += connectionmatrix(i, j) * xinputvector(j)
                Next
                youtputvector(i) = sum
            Next
        Else
            ' In formula mode the matrix is ignored entirely.
            USF_Function(USFType, xinputvector, youtputvector)
        End If


    End Sub

    Public Sub save()

        Dim filename As String
        Dim i, j As Integer



        ' If path or applicationname is empty, a message is shown and nothing is written.
        If path = "" Then
            MsgBox("Set path!")
            Exit Sub
        End If
        If applicationname = "" Then
            MsgBox("Set application!")
            Exit Sub
        End If

        filename = path & "\" & applicationname & ".mod"
        ' save uses file number 1, the same number load uses, so the two must not run at the same
        ' time.
        FileOpen(1, filename, OpenMode.Output)

        '   Planverbindung
        WriteLine(1, inpanz)
        WriteLine(1, outanz)
        WriteLine(1, paramsges)

        ' The layout is the three counts, then four per-parameter blocks (names, min, max,
        ' mittel), then the two mappings, then the matrix row by row with column 0 first.
        For j = 1 To paramsges
            WriteLine(1, namen(j))
        Next
        For j = 1 To paramsges
            WriteLine(1, min(j))
        Next
        For j = 1 To paramsges
            WriteLine(1, max(j))
        Next
        For j = 1 To paramsges
            WriteLine(1, mittel(j))
        Next

        For j = 1 To inpanz
            WriteLine(1, inpzuord(j))
        Next
        For j = 1 To outanz
            WriteLine(1, outzuord(j))
        Next

        For i = 1 To outanz
            For j = 0 To inpanz
                WriteLine(1, connectionmatrix(i, j))
            Next
        Next
        ' USFType is the last field; load reads it only when data remains, so a file that ends
        ' before it loads in matrix mode.
        WriteLine(1, USFType) 'Usertype Function

        MsgBox("Usermodule saved as: " & filename)
        FileClose(1)

    End Sub

    ''' <summary>
    ''' The result is the flag that load leaves behind: True only if every read succeeded.
    ''' </summary>
    Public Function UMLoadF(ByVal filename As String) As Boolean
        Dim yes As Boolean
        load(filename)
        If UserModuleGeladen Then
            yes = True
        Else
            yes = False
        End If
        UMLoadF = yes
    End Function


    ''' <summary>
    ''' The counts are read first, then init sizes the arrays and sets defaults, and the remaining
    ''' reads overwrite those defaults in the same order save writes them.
    ''' </summary>
    Sub load(ByRef filename As String)
        Dim i, j As Integer

        On Error GoTo ErrorHandler
        UserModuleGeladen = False
        ' The name and folder are taken from filename, and a later save builds its file name from
        ' them.
        applicationname = NNToolNet.appfile(filename)
        path = NNToolNet.pathfile(filename)
        FileOpen(1, filename, OpenMode.Input)


        Input(1, inpanz)
        Input(1, outanz)
        Input(1, paramsges)

        ' init recomputes paramsges from the two counts, so the loops below use that value and not
        ' the one read from the file.
        init()

        For i = 1 To paramsges
            Input(1, namen(i))
        Next
        For i = 1 To paramsges
            Input(1, min(i))
        Next
        For i = 1 To paramsges
            Input(1, max(i))
        Next
        For i = 1 To paramsges
            Input(1, mittel(i))
        Next

        For i = 1 To inpanz
            Input(1, inpzuord(i))
        Next

        For i = 1 To outanz
            Input(1, outzuord(i))
        Next

        For i = 1 To outanz
            For j = 0 To inpanz
                Input(1, connectionmatrix(i, j))
            Next
        Next

        ' This guard allows a file to stop after the matrix.
        If Not EOF(1) Then
            Input(1, USFType)
        End If

        FileClose(1)
        UserModuleGeladen = True
        Exit Sub
' Any read or conversion error lands here with UserModuleGeladen still False, which is what
' UMLoadF reports. The file is closed, so that number 1 is free for the next load or save.
ErrorHandler:
        FileClose(1)
    End Sub
    ''' <summary>
    ''' Each input string is converted with CDbl, which parses using the current culture, and each
    ''' output is written back with CStr. xin needs entries 1 to inpanz, and yout needs entries 1 to
    ''' outanz.
    ''' </summary>
    Public Sub nnfunction(ByRef xin() As String, ByRef yout() As String)
        Dim i As Integer
        For i = 1 To inpanz
            xinputvector(i) = CDbl(xin(i))
        Next
        eval()
        For i = 1 To outanz
            yout(i) = CStr(youtputvector(i))
        Next
    End Sub

End Class
