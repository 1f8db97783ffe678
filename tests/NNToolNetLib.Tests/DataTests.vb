''' <summary>
''' Creating a net, opening and analysing a data file, configuring the net.
''' </summary>
Public Class DataTests

    <Fact>
    Public Sub NewNet_ReadsDefaultsAndLabels_MessagesFollowLanguage()
        ' A new net starts with language 4; a pattern file that does not exist fails to open and
        ' leaves a non-empty message.
        Dim net As New NNToolNet
        Assert.Equal(4, net.NNLanguage)
        Assert.False(net.NNOpenPatfileF(Path.Combine(Path.GetTempPath(), "fehlt_nicht_da.pat")))
        Dim englisch As String = net.NNErrorMessage
        Assert.False(String.IsNullOrEmpty(englisch))
        net.NNLanguage = 3
        ' The same failing open under language 3 must give a different text, so the message
        ' follows the current language.
        net.NNOpenPatfileF(Path.Combine(Path.GetTempPath(), "fehlt_nicht_da.pat"))
        Assert.NotEqual(englisch, net.NNErrorMessage)
        ' Puts the language back to the value a new net starts with.
        net.NNLanguage = 4
    End Sub

    <Fact>
    Public Sub OpenPatfile_AnalysesColumns()
        Dim net As NNToolNet = DemoNetz()
        ' demo.pat holds 60 records in the columns x1, x2, typ and y.
        Assert.Equal(60, net.NNDatages)
        Assert.Equal(4, net.NNParamsges)
        Assert.Equal("x1", net.ParameterNames(1))
        Assert.Equal("y", net.ParameterNames(4))
        ' The class column typ reports 3 classes, while a numeric column reports 0.
        Assert.Equal(3, net.NNClnum(3))
        Assert.Equal(0, net.NNClnum(1))
        Assert.Equal(60, net.NNAnzahl(2))
        Assert.True(net.NNMin(1) >= 0 And net.NNMax(1) <= 1 And net.NNMin(1) < net.NNMax(1))
        Assert.InRange(net.NNMittel(1), net.NNMin(1), net.NNMax(1))
        Assert.True(net.NNStdabw(4) > 0)
    End Sub

    <Fact>
    Public Sub Configure_InputsOutputsAndTransformation()
        Dim net As NNToolNet = DemoNetz()
        ' Marking y as the output leaves the other three columns as inputs.
        net.Ausgang(4)
        Assert.Equal("O", net.NNIO(4))
        Assert.Equal("I", net.NNIO(1))
        Assert.Equal(1, net.OutputCount)
        ' Three inputs; the class input takes one node per class.
        Assert.Equal(5, net.InputNodeCount)
        ' Every input starts linked to the output: the link of input 2 reads 1 until it is set to
        ' 0.
        Assert.Equal(1, net.NNIOZuordnung(1, 2))
        net.NNIOZuordnung(1, 2) = 0
        Assert.Equal(0, net.NNIOZuordnung(1, 2))
        net.SigTrafo(4)
        Assert.Equal("Sig", net.TrafoType(4))
        ' A class column cannot be log-transformed: it keeps Lin and the net says why.
        net.LogTrafo(3)
        Assert.Equal("Lin", net.TrafoType(3))
        Assert.False(String.IsNullOrEmpty(net.NNErrorMessage))
        net.Eingang(4)
        Assert.Equal("I", net.NNIO(4))
    End Sub

    <Fact>
    Public Sub OpenPatfile_BlankLineFails_NextFileStillOpens()
        Dim datei As String = Kopie("demo.pat")
        ' Appending one empty line to an otherwise valid file makes the open fail with message
        ' 3802.
        File.WriteAllLines(datei, File.ReadAllLines(datei).Concat({""}))
        Dim net As New NNToolNet
        Assert.False(net.NNOpenPatfileF(datei))
        Assert.Equal(Label(3802), net.NNErrorMessage)
        ' A fresh copy then opens on the same net, so the failed open leaves the net usable.
        Assert.True(net.NNOpenPatfileF(Kopie("demo.pat")))
    End Sub

    <Fact>
    Public Sub OpenPatfile_ShortRowKeepsItsLastField()
        ' Record 1 lacks y: its class value is still read into typ.
        Dim datei As String = Kopie("demo.pat")
        Dim zeilen() As String = File.ReadAllLines(datei)
        zeilen(1) = "0.655;0.305;A"
        File.WriteAllLines(datei, zeilen)
        Dim net As New NNToolNet
        Assert.True(net.NNOpenPatfileF(datei))
        Assert.Equal(60, net.NNAnzahl(3))
        ' The short row still counts for typ in all 60 records, but for y in only 59.
        Assert.Equal(59, net.NNAnzahl(4))
    End Sub

End Class
