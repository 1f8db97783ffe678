''' <summary>
''' The online application through NNControlServer: loading, evaluating a record,
''' the controller step, the window and its simulation.
''' </summary>
Public Class OnlineTests

    ''' <summary>
    ''' data/online.mna (written on another machine, so its paths point nowhere here) with its files
    ''' beside it: net demo (x1;x2;typ -> y), the user module umrechnung (u = y) and net stufe
    ''' (u -> z), both nets trained in this run. The register takes the records of prozess.pat
    ''' (zeit;x1;x2;typ;z;zsoll); the controller sets x2 within 0..1 so that z meets zsoll.
    ''' </summary>
    Private Shared Function Anwendung() As String
        Dim ordner As String = Trainiert("demo.pat", 0, 4).path
        For Each datei As String In Directory.GetFiles(Trainiert("stufe.pat", 0, 2).path)
            File.Copy(datei, Path.Combine(ordner, Path.GetFileName(datei)))
        Next
        For Each name As String In {"online.mna", "umrechnung.mod", "prozess.pat"}
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", name), Path.Combine(ordner, name))
        Next
        Return Path.Combine(ordner, "online.mna")
    End Function

    ''' <summary>
    ''' Replaces <paramref name="anzahl"/> lines of the application file from line <paramref name="ab"/> on (1-based).
    ''' </summary>
    Private Shared Sub Ersetzen(ByVal mna As String, ByVal ab As Integer, ByVal anzahl As Integer, ParamArray neu() As String)
        Dim zeilen As List(Of String) = File.ReadAllLines(mna).ToList()
        zeilen.RemoveRange(ab - 1, anzahl)
        zeilen.InsertRange(ab - 1, neu)
        File.WriteAllLines(mna, zeilen)
    End Sub

    ''' <summary>
    ''' Runs the action with a timer that counts and closes the modal message boxes it shows.
    ''' </summary>
    Private Shared Function Meldungen(ByVal aktion As Action) As Integer
        Dim anzahl As Integer = 0
        Dim uhr As New Timer With {.Interval = 50}
        AddHandler uhr.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList()
                    anzahl += 1
                    f.Close()
                Next
            End Sub
        uhr.Start()
        aktion()
        uhr.Stop()
        Return anzahl
    End Function

    <Fact>
    Public Sub Load_TakesNetsAndVariablesFromTheFile()
        Dim cs As New NNControlServer
        Assert.True(cs.NNCSLoad(Anwendung()), cs.ErrorMessage)
        Assert.Equal(3, cs.NetCount)
        Assert.EndsWith("\demo", cs.NetName(1))
        Assert.EndsWith("\umrechnung", cs.NetName(2))
        Assert.EndsWith("\stufe", cs.NetName(3))
        Assert.Equal({"x1", "x2", "typ"}, Enumerable.Range(1, cs.InputVariablesCount).Select(Function(i) cs.InputVariableName(i)))
        Assert.Equal(1, cs.PredictedVariablesCount)
        Assert.Equal("z", cs.PredictedVariableName(1))
        Assert.Equal(1, cs.ManipulatedVariablesCount)
        Assert.Equal("x2", cs.ManipulatedVariableName(1))
        Assert.Equal(1, cs.ManipulatedVariableShift(1))
        Assert.Equal(1, cs.TargetVariablesCount)
        Assert.Equal(6, cs.TargetVariableFileIndex(1))
        ' Files that are not where the application names them are taken from its folder.
        Assert.EndsWith("\prozess.pat", cs.ControllerInputFile)
    End Sub

    <Fact>
    Public Sub Load_MissingFile_ReturnsFalseWithMessage()
        Dim cs As New NNControlServer
        Assert.False(cs.NNCSLoad(Path.Combine(Path.GetTempPath(), "fehlt_nicht_da.mna")))
        Assert.False(String.IsNullOrEmpty(cs.ErrorMessage))
    End Sub

    <Fact>
    Public Sub EvaluateRecord_PredictsWhatTheNetsGiveInTurn()
        Dim mna As String = Anwendung()
        Dim cs As New NNControlServer
        Assert.True(cs.NNCSLoad(mna))
        cs.EvaluateRecord = "1;0.5;0.3;A;2.15;2"

        Dim a As New NNToolNet, b As New NNToolNet
        Assert.True(a.NNLoadF(Path.Combine(Path.GetDirectoryName(mna), "demo.dsc")))
        Assert.True(b.NNLoadF(Path.Combine(Path.GetDirectoryName(mna), "stufe.dsc")))
        a.NetInput(1) = "0.5" : a.NetInput(2) = "0.3" : a.NetInput(3) = "A"
        Assert.True(a.NetEvalF())
        b.NetInput(1) = a.NetOutput(1)
        Assert.True(b.NetEvalF())
        Assert.Equal(CDbl(b.NetOutput(1)), cs.PredictedVariable(1))
        Assert.Equal(0.5, cs.InputVariable(1))
        ' No offset before the first controller step.
        Assert.Equal(cs.PredictedVariable(1), cs.PredCorrVariable(1))
    End Sub

    <Fact>
    Public Sub Load_AfterATruncatedUserModule_LoadsTheRepairedOne()
        Dim mna As String = Anwendung()
        Dim modul As String = Path.Combine(Path.GetDirectoryName(mna), "umrechnung.mod")
        Dim inhalt() As String = File.ReadAllLines(modul)
        File.WriteAllLines(modul, inhalt.Take(5))
        ' The truncated module is reported once; the repaired one then loads without a message.
        Assert.Equal(1, Meldungen(Sub() Call New NNControlServer().NNCSLoad(mna)))
        File.WriteAllLines(modul, inhalt)
        Dim cs As New NNControlServer
        Assert.Equal(0, Meldungen(Sub() Assert.True(cs.NNCSLoad(mna), cs.ErrorMessage)))
    End Sub

    <Fact>
    Public Sub EvaluateRecord_ControlInputDelayedBy2_ComesFromTheNewestRecord()
        Dim mna As String = Anwendung()
        ' Register of 3 rows; x2, the manipulated variable, with delay 2.
        Ersetzen(mna, 43, 1, "3")
        Ersetzen(mna, 57, 1, "2")
        Dim cs As New NNControlServer
        Assert.True(cs.NNCSLoad(mna), cs.ErrorMessage)
        cs.EvaluateRecord = "1;0.5;0.3;A;2.15;2"
        cs.EvaluateRecord = "2;0.5;0.6;A;2.15;2"
        ' The largest control delay is the controller's present, as in TransferRecord.
        Assert.Equal(0.6, cs.InputVariable(2))
    End Sub

    <Fact>
    Public Sub ActiveTargets_TwoBoundsOnOneOutput_GiveThatOutputsParameter()
        Dim mna As String = Anwendung()
        ' Two targets on output z: at least zsoll (type 1) and at most zsoll (type 3), weights 1 and 1.
        Ersetzen(mna, 71, 1, "1", "1")
        Ersetzen(mna, 60, 4, "2", "1", "1", "6", "6", "1", "3")
        Dim cs As New NNControlServer
        Assert.True(cs.NNCSLoad(mna), cs.ErrorMessage)
        Assert.Equal(2, cs.ActiveTargetVariablesCount)
        Assert.Equal(cs.PredictedVariableParameterIndex(1), cs.ActiveTargetVariableParameterIndex(2))
    End Sub

    <Fact>
    Public Sub TransferRecord_SetsManipulatedVariableTowardTarget()
        Dim cs As New NNControlServer
        Assert.True(cs.NNCSLoad(Anwendung()))
        ' At x2 = 0.3 the nets give z near 2.15: a setpoint of 2 needs a larger x2.
        cs.TransferRecord = "1;0.5;0.3;A;2.15;2"
        Assert.InRange(cs.ManipulatedVariable(1), 0.4, 0.7)
        Assert.InRange(cs.ControlError, 0, 1)
        Assert.Equal(1, cs.ActualRecordShift)
        ' 9 lies beyond what x2 can reach: it stops at its minimum and the error stays large.
        cs.TransferRecord = "2;0.5;0.3;A;2.15;9"
        Assert.Equal(0, cs.ManipulatedVariable(1))
        Assert.True(cs.ControlError > 10, "ControlError " & cs.ControlError)
    End Sub

    <Fact>
    Public Sub TransferRecord_IncompleteFirstRecord_OnlyShowsMessage()
        Dim cs As New NNControlServer
        Assert.True(cs.NNCSLoad(Anwendung()))
        ' The message box is modal: a timer inside its message loop notes and closes it.
        Dim meldungen As Integer = 0
        Dim uhr As New Timer With {.Interval = 50}
        AddHandler uhr.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList()
                    meldungen += 1
                    f.Close()
                Next
            End Sub
        uhr.Start()
        cs.TransferRecord = "2;0.5"
        uhr.Stop()
        Assert.Equal(1, meldungen)
        cs.TransferRecord = "3;0.55;0.3;B;2.4788;2"
        Assert.InRange(cs.ManipulatedVariable(1), 0.01, 1)
    End Sub

    <Fact>
    Public Sub Display_ShowsWindowAndSimulatesTheInputFile()
        Dim mna As String = Anwendung()
        Dim cs As New NNControlServer
        Assert.True(cs.NNCSLoad(mna))
        ' Display is modal: a timer works the window from inside its message loop and closes it.
        Dim titel As New List(Of String)
        Dim stellgroesse As Object = Nothing
        Dim fehler As Exception = Nothing
        Dim ende As DateTime = DateTime.MaxValue
        Dim uhr As New Timer With {.Interval = 50}
        AddHandler uhr.Tick,
            Sub()
                Dim f As Form = Application.OpenForms("OnLineApplicationForm")
                Try
                    If ende = DateTime.MaxValue Then
                        ende = DateTime.Now.AddSeconds(20)
                        titel.Add(f.Text)
                        cs.DisplayLanguage = 3
                        titel.Add(f.Text)
                        cs.DisplayLanguage = 4
                        titel.Add(f.Text)
                        stellgroesse = CType(f.Controls.Find("DGV7", True)(0), DataGridView).Rows(0).Cells(1).Value
                        ' Start on the last tab page runs the records of prozess.pat through the controller.
                        CType(f.Controls.Find("TabControl1", True)(0), TabControl).SelectedIndex = 4
                        f.Controls.Find("TextBox7", True)(0).Text = "10"
                        CType(f.Controls.Find("Button22", True)(0), Button).PerformClick()
                        ' At the end the counter shows the records read, the one past the last included.
                    ElseIf f.Controls.Find("TextBox10", True)(0).Text = "7" OrElse DateTime.Now > ende Then
                        uhr.Stop()
                        f.Close()
                    End If
                Catch ex As Exception
                    fehler = ex
                    uhr.Stop()
                    f.Close()
                End Try
            End Sub
        uhr.Start()
        cs.Display()
        Assert.Null(fehler)
        Assert.Equal({"Online Application", "Online-Anwendung", "Online Application"}, titel)
        Assert.Equal("x2", stellgroesse)
        Dim zeilen() As String = File.ReadAllLines(Path.Combine(Path.GetDirectoryName(mna), "prozess_output.txt"))
        Assert.Equal("zeit;x1;x2;typ;z;zsoll;z (prediction);x2 (manipulated)", zeilen(0))
        Assert.Equal(7, zeilen.Length)
        Assert.Equal(8, zeilen(6).Split(";"c).Length)
    End Sub

End Class
