''' <summary>
''' The input optimisation window. rauschen.pat has the inputs x1, rauschen (pseudo-random
''' noise), x2 and y = 1 + 2 x1 - 1.5 x2 + x1 x2.
''' </summary>
Public Class InputOptimizationTests

    Private Shared Function Fenster() As Form
        For Each f As Form In Application.OpenForms
            If f.Name = "InputOptimizationForm" Then Return f
        Next
        Return Nothing
    End Function

    Private Shared Function Element(ByVal f As Form, ByVal name As String) As Control
        Return f.Controls.Find(name, True)(0)
    End Function

    Private Shared Sub Schliessen()
        Dim f As Form = Fenster()
        While f IsNot Nothing
            f.Close()
            f = Fenster()
        End While
    End Sub

    <Fact>
    Public Sub SwitchOff_RemovesNoiseInputAndRetrains()
        Dim net As NNToolNet = Trainiert("rauschen.pat", 0, 4)
        Try
            Assert.True(net.InputOptimization(), net.NNErrorMessage)
            Dim f As Form = Fenster()
            Assert.Equal(1D, CType(Element(f, "NumericAnzahl"), NumericUpDown).Value)
            CType(Element(f, "ButtonAbschalten"), Button).PerformClick()

            Assert.Equal({1, 0, 1}, {net.NNIOZuordnung(1, 1), net.NNIOZuordnung(1, 2), net.NNIOZuordnung(1, 3)})
            ' Retrained without the noise: it has no weight to the hidden nodes any more.
            For h As Integer = 1 To net.HiddenNodesCount
                Assert.Equal(0.0F, net.InputToHiddenWeight(2, h))
            Next
            Dim zuordnung As DataGridView = CType(Element(f, "GridZuordnung"), DataGridView)
            Assert.Equal("-", zuordnung.Rows(0).Cells("E2").Value)
            Assert.Equal("X", zuordnung.Rows(0).Cells("E3").Value)
            Dim ergebnis As DataGridViewRow = CType(Element(f, "GridErgebnis"), DataGridView).Rows(0)
            Assert.Equal("1", ergebnis.Cells("ASwitchedOff").Value)
            Assert.Equal("48", ergebnis.Cells("LernSetCounts").Value)
            Assert.True(CDbl(ergebnis.Cells("LernCorr").Value) > 0.9, CStr(ergebnis.Cells("LernCorr").Value))
        Finally
            Schliessen()
        End Try
    End Sub

    ''' <summary>
    ''' A fixed cell stays linked even when it is the weakest, per output and in the total
    ''' switch-off over all outputs.
    ''' </summary>
    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub SwitchOff_NeverRemovesFixedCell(ByVal total As Boolean)
        Dim net As NNToolNet = Trainiert("rauschen.pat", 0, 4)
        Try
            Assert.True(net.InputOptimization(), net.NNErrorMessage)
            Dim f As Form = Fenster()
            CType(Element(f, "GridZuordnung"), DataGridView).Rows(0).Cells("F2").Value = True
            CType(Element(f, "CheckBoxTotal"), CheckBox).Checked = total
            CType(Element(f, "ButtonAbschalten"), Button).PerformClick()

            Assert.Equal(1, net.NNIOZuordnung(1, 2))
            ' Per output the next weakest input goes instead; the total switch-off only skips it.
            Assert.Equal(If(total, 2, 1), net.NNIOZuordnung(1, 1) + net.NNIOZuordnung(1, 3))
        Finally
            Schliessen()
        End Try
    End Sub

    <Fact>
    Public Sub WithoutNet_ReturnsFalseWithMessage()
        Dim net As New NNToolNet
        Assert.False(net.InputOptimization())
        Assert.Equal(Label(151), net.NNErrorMessage)
        Assert.Null(Fenster())
    End Sub

    ''' <summary>
    ''' A second total switch-off takes the next weakest input, not the one already off.
    ''' </summary>
    <Fact>
    Public Sub TotalSwitchOff_SecondRunTakesNextInput()
        Dim net As NNToolNet = Trainiert("rauschen.pat", 0, 4)
        Try
            Assert.True(net.InputOptimization(), net.NNErrorMessage)
            Dim f As Form = Fenster()
            CType(Element(f, "CheckBoxTotal"), CheckBox).Checked = True
            Dim knopf As Button = CType(Element(f, "ButtonAbschalten"), Button)
            knopf.PerformClick()
            Assert.Equal(0, net.NNIOZuordnung(1, 2))
            knopf.PerformClick()
            Assert.Equal(0, net.NNIOZuordnung(1, 2))
            Assert.Equal(1, net.NNIOZuordnung(1, 1) + net.NNIOZuordnung(1, 3))
        Finally
            Schliessen()
        End Try
    End Sub

End Class
