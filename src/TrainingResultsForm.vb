''' <summary>
''' Training results of Net1 per output.
''' </summary>
Friend Class TrainingResultsForm

    Public Sub New(ByRef ReturnParam As Boolean)
        InitializeComponent()
        Me.Show()
        ReturnParam = True
    End Sub

End Class
