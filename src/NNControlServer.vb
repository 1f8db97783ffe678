''' <summary>
''' Exposes an OnLineApplicationForm as a plain object. Every member forwards to one private form
''' instance created with the server, so loading, record input, results and the dialog all share
''' that form's state. NNCSLoad loads a file into it and reports failure through a False result and
''' ErrorMessage. TransferRecord and EvaluateRecord hand string records in, and the read-only
''' properties return the form's current counts, values, shifts, indices and names. Indexed
''' properties pass i on unchanged, so its base and range are whatever the form accepts.
''' </summary>
Public Class NNControlServer
    Private OnlineAF As New OnLineApplicationForm
    ''' <summary>
    ''' Written only when NNCSLoad fails and never cleared, so after a success it can still hold an
    ''' older message.
    ''' </summary>
    Public ErrorMessage As String
    ''' <summary>
    ''' Returns False when the form reports failure or throws. The form's Errormessage or the
    ''' exception text then goes into ErrorMessage, and the exception does not propagate to the
    ''' caller.
    ''' </summary>
    Public Function NNCSLoad(ByVal Filename As String) As Boolean
        NNCSLoad = False
        Try
            NNCSLoad = OnlineAF.NNCSLoad(Filename)
            If NNCSLoad = False Then ErrorMessage = OnlineAF.Errormessage
        Catch ex As Exception
            ErrorMessage = ex.Message
        End Try
    End Function
    ''' <summary>
    ''' Write-only, so the last record cannot be read back through the server.
    ''' </summary>
    Public WriteOnly Property TransferRecord() As String
        Set(ByVal value As String)
            OnlineAF.TransferRecord = value
        End Set
    End Property
    Public ReadOnly Property NetCount() As Integer
        Get
            Return OnlineAF.NetCount
        End Get
    End Property
    ''' <summary>
    ''' As the default property, it lets a caller write server(i) to get the name of net i.
    ''' </summary>
    Default Public ReadOnly Property NetName(ByVal i As Integer) As String
        Get
            Return OnlineAF.NetName(i)
        End Get
    End Property
    Public ReadOnly Property InputVariablesCount() As Integer
        Get
            Return OnlineAF.InputVariablesCount
        End Get
    End Property
    Public ReadOnly Property InputVariable(ByVal i As Integer) As Double
        Get
            Return OnlineAF.InputVariable(i)
        End Get
    End Property
    Public ReadOnly Property InputVariableName(ByVal i As Integer) As String
        Get
            Return OnlineAF.InputVariableName(i)
        End Get
    End Property
    Public ReadOnly Property PredictedVariablesCount() As Integer
        Get
            Return OnlineAF.PredictedVariablesCount
        End Get
    End Property
    Public ReadOnly Property PredictedVariable(ByVal i As Integer) As Double
        Get
            Return OnlineAF.PredictedVariable(i)
        End Get
    End Property
    Public ReadOnly Property PredictedVariableShift(ByVal i As Integer) As Integer
        Get
            Return OnlineAF.PredictedVariableShift(i)
        End Get
    End Property
    Public ReadOnly Property PredictedVariableParameterIndex(ByVal i As Integer) As Integer
        Get
            Return OnlineAF.PredictedVariableParameterIndex(i)
        End Get
    End Property
    Public ReadOnly Property PredictedVariableName(ByVal i As Integer) As String
        Get
            Return OnlineAF.PredictedVariableName(i)
        End Get
    End Property
    Public ReadOnly Property PredCorrVariablesCount() As Integer
        Get
            Return OnlineAF.PredCorrVariablesCount
        End Get
    End Property
    Public ReadOnly Property PredCorrVariable(ByVal i As Integer) As Double
        Get
            Return OnlineAF.PredCorrVariable(i)
        End Get
    End Property
    Public ReadOnly Property ManipulatedVariablesCount() As Integer
        Get
            Return OnlineAF.ManipulatedVariablesCount
        End Get
    End Property
    Public ReadOnly Property ManipulatedVariable(ByVal i As Integer) As Double
        Get
            Return OnlineAF.ManipulatedVariable(i)
        End Get
    End Property
    Public ReadOnly Property ManipulatedVariableShift(ByVal i As Integer) As Integer
        Get
            Return OnlineAF.ManipulatedVariableShift(i)
        End Get
    End Property
    Public ReadOnly Property ManipulatedVariableInputIndex(ByVal i As Integer) As Integer
        Get
            Return OnlineAF.ManipulatedVariableInputIndex(i)
        End Get
    End Property
    Public ReadOnly Property ManipulatedVariableParameterIndex(ByVal i As Integer) As Integer
        Get
            Return OnlineAF.ManipulatedVariableParameterIndex(i)
        End Get
    End Property
    Public ReadOnly Property ManipulatedVariableName(ByVal i As Integer) As String
        Get
            Return OnlineAF.ManipulatedVariableName(i)
        End Get
    End Property
    Public ReadOnly Property ControlError() As Double
        Get
            Return OnlineAF.ControlError
        End Get
    End Property
    ''' <summary>
    ''' Shows the form modally, so the call returns only after the dialog closes. It is the same
    ''' instance the other members read from, so state set through them carries into the dialog.
    ''' </summary>
    Public Sub Display()
        OnlineAF.ShowDialog()
    End Sub
    ''' <summary>
    ''' language is not a member of this class. It is assigned first so that SetLabels runs after
    ''' the new value is in place.
    ''' </summary>
    Public WriteOnly Property DisplayLanguage() As Integer
        Set(ByVal value As Integer)
            language = value
            OnlineAF.SetLabels()
        End Set
    End Property
    ''' <summary>
    ''' Comes from the form, not from this class.
    ''' </summary>
    Public ReadOnly Property Version() As Integer
        Get
            Return OnlineAF.Version
        End Get
    End Property
    Public ReadOnly Property ActualRecordShift() As Integer
        Get
            Return OnlineAF.ActualRecordShift
        End Get
    End Property
    ''' <summary>
    ''' The Active members are separate form properties with their own count; nothing is filtered or
    ''' mapped here.
    ''' </summary>
    Public ReadOnly Property ActiveManipulatedVariablesCount() As Integer
        Get
            Return OnlineAF.ActiveManipulatedVariablesCount
        End Get
    End Property
    Public ReadOnly Property ActiveManipulatedVariable(ByVal i As Integer) As Double
        Get
            Return OnlineAF.ActiveManipulatedVariable(i)
        End Get
    End Property
    Public ReadOnly Property ActiveManipulatedVariableInputIndex(ByVal i As Integer) As Integer
        Get
            Return OnlineAF.ActiveManipulatedVariableInputIndex(i)
        End Get
    End Property
    Public ReadOnly Property ActiveManipulatedVariableParameterIndex(ByVal i As Integer) As Integer
        Get
            Return OnlineAF.ActiveManipulatedVariableParameterIndex(i)
        End Get
    End Property
    Public ReadOnly Property ActiveManipulatedVariableName(ByVal i As Integer) As String
        Get
            Return OnlineAF.ActiveManipulatedVariableName(i)
        End Get
    End Property
    Public ReadOnly Property ActiveManipulatedVariableFileColumnIndex(ByVal i As Integer) As Integer
        Get
            Return OnlineAF.ActiveManipulatedVariableFileColumnIndex(i)
        End Get
    End Property
    Public ReadOnly Property ActivePredictedVariablesCount() As Integer
        Get
            Return OnlineAF.ActivePredictedVariablesCount
        End Get
    End Property
    Public ReadOnly Property ActivePredictedVariableOutputIndex(ByVal i As Integer) As Integer
        Get
            Return OnlineAF.ActivePredictedVariableOutputIndex(i)
        End Get
    End Property
    Public ReadOnly Property ActivePredictedVariableParameterIndex(ByVal i As Integer) As Integer
        Get
            Return OnlineAF.ActivePredictedVariableParameterIndex(i)
        End Get
    End Property
    Public ReadOnly Property ActivePredictedVariableFileColumnIndex(ByVal i As Integer) As Integer
        Get
            Return OnlineAF.ActivePredictedVariableFileColumnIndex(i)
        End Get
    End Property
    Public ReadOnly Property ActivePredictedVariableName(ByVal i As Integer) As String
        Get
            Return OnlineAF.ActivePredictedVariableName(i)
        End Get
    End Property
    Public ReadOnly Property ActivePredictedVariable(ByVal i As Integer) As Double
        Get
            Return OnlineAF.ActivePredictedVariable(i)
        End Get
    End Property
    Public ReadOnly Property ActivePredCorrVariable(ByVal i As Integer) As Double
        Get
            Return OnlineAF.ActivePredCorrVariable(i)
        End Get
    End Property
    ''' <summary>
    ''' A second entry point for record strings besides TransferRecord; both are only forwarded.
    ''' </summary>
    Public WriteOnly Property EvaluateRecord() As String
        Set(ByVal value As String)
            OnlineAF.EvaluateRecord = value
        End Set
    End Property
    Public ReadOnly Property ControllerInputFile() As String
        Get
            Return OnlineAF.ControllerInputFile
        End Get
    End Property

    Public ReadOnly Property TargetVariablesCount() As Integer
        Get
            Return OnlineAF.TargetVariablesCount
        End Get
    End Property
    Public ReadOnly Property TargetVariableParameterIndex(ByVal i As Integer) As Integer
        Get
            Return OnlineAF.TargetVariableParameterIndex(i)
        End Get
    End Property
    Public ReadOnly Property TargetVariableFileIndex(ByVal i As Integer) As Integer
        Get
            Return OnlineAF.TargetVariableFileIndex(i)
        End Get
    End Property

    Public ReadOnly Property ActiveTargetVariablesCount() As Integer
        Get
            Return OnlineAF.ActiveTargetVariablesCount
        End Get
    End Property
    Public ReadOnly Property ActiveTargetVariableParameterIndex(ByVal i As Integer) As Integer
        Get
            Return OnlineAF.ActiveTargetVariableParameterIndex(i)
        End Get
    End Property
End Class
