''' <summary>
''' Training through nnrun, loading a saved net, evaluating it, learn/test statistics.
''' </summary>
Public Class TrainingTests

    <Fact>
    Public Sub Train_FindsNetInRangesThatFitsTheData()
        Dim net As NNToolNet = Trainiert("demo.pat", 0, 4)
        Assert.InRange(net.OutputNodeInnerNodes(1), 2, 4)
        Assert.InRange(net.OutputNodeIterations(1), 50, 200)
        Assert.True(net.HiddenNodesCount >= 2)
        Assert.True(net.CalcLernTestSetF())
        Assert.True(net.LernSetCorrelation(1) > 0.9, "R = " & net.LernSetCorrelation(1))
    End Sub

    <Fact>
    Public Sub Train_TooFewRecords_FailsWithMessage()
        ' 15 records cannot give four test shares of five.
        Dim datei As String = Kopie("demo.pat")
        File.WriteAllLines(datei, File.ReadAllLines(datei).Take(16))
        Dim net As New NNToolNet
        Assert.True(net.NNOpenPatfileF(datei))
        net.Ausgang(4)
        Assert.False(net.LernenF())
        Assert.Equal(Label(168), net.NNErrorMessage)
    End Sub

    <Fact>
    Public Sub LoadAndEvaluate_GivesTheTrainedNetsOutput()
        Dim trained As NNToolNet = Trainiert("demo.pat", 0, 4)
        Dim eingabe() As String = {"0.5", "0.25", "B"}
        For i As Integer = 1 To 3
            trained.NetInput(i) = eingabe(i - 1)
        Next
        Assert.True(trained.NetEvalF())

        Dim geladen As New NNToolNet
        Assert.True(geladen.NNLoadF(DscDatei(trained)))
        Dim kompakt As New NNToolNet
        Assert.True(kompakt.NNLoadCompactF(DscDatei(trained)))
        For Each net As NNToolNet In {geladen, kompakt}
            For i As Integer = 1 To 3
                net.NetInput(i) = eingabe(i - 1)
            Next
            Assert.True(net.NetEvalF())
            Assert.Equal(trained.NetOutput(1), net.NetOutput(1))
        Next
        ' y = 2 + 3 * 0.25 - 1.5 * 0.25 + 0.5 for this record
        Assert.InRange(CDbl(geladen.NetOutput(1)), 2.5, 3.25)
    End Sub

    <Fact>
    Public Sub Load_MissingFile_ReturnsFalse()
        Dim net As New NNToolNet
        Assert.False(net.NNLoadF(Path.Combine(Path.GetTempPath(), "fehlt_nicht_da.dsc")))
    End Sub

    <Fact>
    Public Sub Evaluate_ClassOutputGivesClass()
        Dim net As NNToolNet = Trainiert("klassen.pat", 0, 3)
        net.NetInput(1) = "0.9" : net.NetInput(2) = "0.8"
        Assert.True(net.NetEvalF())
        Assert.Equal("hoch", net.NetOutput(1))
        net.NetInput(1) = "0.1" : net.NetInput(2) = "0.2"
        Assert.True(net.NetEvalF())
        Assert.Equal("tief", net.NetOutput(1))
        Assert.True(net.CalcLernTestSetF())
        ' For a class output the correlation is the hit rate.
        Assert.True(net.LernSetCorrelation(1) > 0.8)
    End Sub

    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub Statistics_TestShareGivesCounts(ByVal modus As Integer)
        Dim net As NNToolNet = Trainiert("demo.pat", modus, 4)
        Assert.True(net.CalcLernTestSetF())
        Assert.Equal(12, net.TestSetCounts(1))
        Assert.Equal(48, net.LernSetCounts(1))
        Assert.True(net.TestSetCorrelation(1) > 0.8)
        Assert.True(net.TestSetRelativeError(1) >= 0)
    End Sub

    <Fact>
    Public Sub Statistics_OwnSplitOfMode2()
        Dim net As New NNToolNet
        Assert.True(net.NNOpenPatfileF(Kopie("demo.pat")))
        net.Ausgang(4)
        net.TestSetMode = 2
        For i As Integer = 1 To 10
            net.LernTestEinteilung(i, 1) = 2
        Next
        Assert.True(net.LernenF(), net.NNErrorMessage)
        Assert.True(net.CalcLernTestSetF())
        Assert.Equal(10, net.TestSetCounts(1))
        Assert.Equal(50, net.LernSetCounts(1))
    End Sub

    <Fact>
    Public Sub Statistics_CrossValidationUsesHeldOutPredictions()
        Dim net As NNToolNet = Trainiert("demo.pat", 3, 4)
        Assert.Equal("Crossval", net.OutputNodeCorrelation(1))
        Assert.True(net.CalcLernTestSetF())
        ' Every record gets a held-out prediction from the .cvt.
        Assert.Equal(60, net.TestSetCounts(1))
        Assert.True(net.TestSetCorrelation(1) > 0.8)
    End Sub

    ''' <summary>
    ''' A test share below 2 is taken as 5 before the records are split.
    ''' </summary>
    <Theory>
    <InlineData(0)>
    <InlineData(1)>
    Public Sub Train_TestShareOneGivesShareFive(ByVal modus As Integer)
        Dim net As New NNToolNet
        Assert.True(net.NNOpenPatfileF(Kopie("demo.pat")))
        net.Ausgang(4)
        net.MinInnerNodes = 2 : net.MaxInnerNodes = 4
        net.MinLernSteps = 50 : net.MaxLernSteps = 200 : net.LernStepSize = 50
        net.TestSetMode = modus
        net.TestSetShare = 1
        Assert.True(net.LernenF(), net.NNErrorMessage)
        Assert.True(net.CalcLernTestSetF())
        Assert.Equal(12, net.TestSetCounts(1))
        Assert.Equal(48, net.LernSetCounts(1))
    End Sub

    ''' <summary>
    ''' A load that fails on a broken weight file, or that reads a learn/test file with more
    ''' lines than it needs, leaves no file open for the next step of the same net; without data
    ''' and learn/test file the net is not reported as loaded.
    ''' </summary>
    <Fact>
    Public Sub Load_BrokenOrMissingSideFiles()
        Dim dsc As String = DscDatei(Trainiert("demo.pat", 0, 4))
        Dim net As New NNToolNet
        Dim wgt As String = Path.ChangeExtension(dsc, ".wgt")
        Dim gewichte() As String = File.ReadAllLines(wgt)
        File.WriteAllLines(wgt, gewichte.Take(3))
        Assert.False(net.NNLoadF(dsc))
        File.WriteAllLines(wgt, gewichte)
        Assert.True(net.NNLoadF(dsc))

        File.AppendAllText(Path.ChangeExtension(dsc, ".lts"), "1" & Environment.NewLine)
        Assert.True(net.NNLoadF(dsc))
        Assert.True(net.NNOpenPatfileF(Kopie("demo.pat")))

        File.Delete(Path.ChangeExtension(dsc, ".pat"))
        File.Delete(Path.ChangeExtension(dsc, ".lts"))
        Dim ohneDaten As New NNToolNet
        Assert.False(ohneDaten.NNLoadF(dsc))
        Assert.Equal(Label(3802), ohneDaten.NNErrorMessage)
    End Sub

    <Fact>
    Public Sub Statistics_TextInNumericInput_FailsWithMessage()
        Dim dsc As String = DscDatei(Trainiert("demo.pat", 0, 4))
        Dim pat As String = Path.ChangeExtension(dsc, ".pat")
        Dim zeilen() As String = File.ReadAllLines(pat)
        zeilen(1) = "n/a" & zeilen(1).Substring(zeilen(1).IndexOf(";"c))
        File.WriteAllLines(pat, zeilen)
        Dim net As New NNToolNet
        Assert.True(net.NNLoadF(dsc))
        Assert.False(net.CalcLernTestSetF())
        Assert.Equal(Label(3809), net.NNErrorMessage)
    End Sub

    ''' <summary>
    ''' Records marked as test records count in the test set once more after their held-out
    ''' predictions; a .cvt cut short fails the call, and once it is whole again the next call
    ''' reads it.
    ''' </summary>
    <Fact>
    Public Sub Statistics_CrossValidationWithMarkedTestRecordsAndShortCvt()
        Dim net As NNToolNet = Trainiert("demo.pat", 3, 4)
        For i As Integer = 1 To 5
            net.LernTestEinteilung(i, 1) = 2
        Next
        Assert.True(net.CalcLernTestSetF())
        Assert.Equal(65, net.TestSetCounts(1))

        Dim cvt As String = Path.ChangeExtension(DscDatei(net), ".cvt")
        Dim zeilen() As String = File.ReadAllLines(cvt)
        File.WriteAllLines(cvt, zeilen.Take(10))
        Record.Exception(Sub() net.CalcLernTestSetF())
        File.WriteAllLines(cvt, zeilen)
        Assert.True(net.CalcLernTestSetF())
        Assert.Equal(65, net.TestSetCounts(1))
    End Sub

End Class
