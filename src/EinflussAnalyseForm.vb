''' <summary>
''' Influences of the inputs of Net1 on its outputs.
''' </summary>
Friend Class EinflussAnalyseForm

    Public Sub MittlereEinfluesseAusgabe()
    End Sub

    Public Sub EinflussAnalyseAusgabe()
    End Sub

End Class
