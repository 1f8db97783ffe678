''' <summary>
''' Input optimisation of Net1 through InputOptimizer.
''' </summary>
Friend Class InputOptimizationForm

    ''' <summary>
    ''' Correlation of parameters (p, q) over the data.
    ''' </summary>
    Friend CrossCorrMatrix(,) As Double
    ''' <summary>
    ''' 1 keeps the link of (output, input) when inputs are switched off.
    ''' </summary>
    Friend IOFix(,) As Integer

End Class
