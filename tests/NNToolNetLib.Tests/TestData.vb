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

End Module
