''' <summary>
''' Copies a data file of the tests into a fresh folder, so that the files a run writes beside it
''' stay apart from other tests.
''' </summary>
Friend Module TestData

    Friend Function Kopie(ByVal name As String) As String
        Dim ordner As String = Path.Combine(Path.GetTempPath(), "nntest_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(ordner)
        Dim ziel As String = Path.Combine(ordner, name)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", name), ziel)
        Return ziel
    End Function

    ''' <summary>
    ''' A net with demo.pat opened.
    ''' </summary>
    Friend Function DemoNetz() As NNToolNet
        Dim net As New NNToolNet
        Assert.True(net.NNOpenPatfileF(Kopie("demo.pat")))
        Return net
    End Function

    ''' <summary>
    ''' A net trained on a copy of the data file, with the given columns as outputs, 2 to 4 hidden
    ''' nodes and 50 to 200 epochs.
    ''' </summary>
    Friend Function Trainiert(ByVal name As String, ByVal modus As Integer, ParamArray ausgaenge() As Integer) As NNToolNet
        Dim net As New NNToolNet
        Assert.True(net.NNOpenPatfileF(Kopie(name)))
        For Each i As Integer In ausgaenge
            net.Ausgang(i)
        Next
        net.MinInnerNodes = 2 : net.MaxInnerNodes = 4
        net.MinLernSteps = 50 : net.MaxLernSteps = 200 : net.LernStepSize = 50
        net.TestSetMode = modus
        Assert.True(net.LernenF(), net.NNErrorMessage)
        Return net
    End Function

    ''' <summary>
    ''' The English text of label n, as the host's all_labels.lanx holds it.
    ''' </summary>
    Friend Function Label(ByVal n As Integer) As String
        Return File.ReadLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "all_labels.lanx")).ElementAt(n).Split(";"c)(3)
    End Function

    Friend Function DscDatei(ByVal net As NNToolNet) As String
        Return Path.Combine(net.path, net.applicationname & ".dsc")
    End Function

End Module
