' Loads a multi-net model into one NNToolMultiNet object, shows its nets, shift-register
' assignments, target variables and manipulated variables in grids, lets the user edit and save
' them, and runs a timer-driven simulation over an input file. A load (OLALoad, Button26 or
' Button27) must come first, because it sizes the range arrays and counts that every grid routine
' and click handler reads. Each simulation tick reads one record and passes it to MNA. It then
' appends the predictions and manipulated values to an output file and redraws the simulation
' grids. The read-only properties and TransferRecord expose the same MNA state to an outside
' caller, which can feed records itself instead of using the timer.
Imports System.Math
Imports System.IO

Friend Class OnLineApplicationForm

#Region "private Variables"
    ''' <summary>
    ''' Holds all net, register, target and manipulated-variable state for the form; every grid and
    ''' property reads from it, and loading a file refills this same instance through MultiNetLoad.
    ''' </summary>
    Private MNA As New NNToolMultiNet
    Private InputsIst As Integer
    Private OutputsIst As Integer
    Public OLEServer As Boolean
    Public mnafile As String
    Private excelausgabe, fileausgabe As Integer
    Private datensatz As Integer
    Private GetRecordModus As Integer
    Private MeanErrorsScale() As Double
    Private MeanErrors() As Double

    ''' <summary>
    ''' One-based value ranges copied from MNA on each load: inputs are indexed by first-net input
    ''' number, outputs by overall output number, and slot 0 is never filled by the copy loops.
    ''' </summary>
    Private inpmin(), inpmax(), outmin(), outmax() As Double
    Public FirstRecordYes As Boolean
    ' Simulation
    Private LfdDatensatzNr As Integer
    Private ZeitAktuell As Integer
    Private StellGr() As Double, xinp(), YRegel() As Object
    Private inputlen As Object
    ''' <summary>
    ''' inpanz is the first net's input count; outanz is set from AllOutputCounts on load but from
    ''' MultiOutputCount in RegisterAusgabe and Button5, so DGV5 is sized by whichever assignment
    ''' ran last.
    ''' </summary>
    Private inpanz As Integer
    Private outanz As Integer
    Private MK1aktiv As Boolean
    ''' <summary>
    ''' Tracks whether file number 23 is open for output; NextRecord1 writes the header line only
    ''' while this is False, so resetting it makes the next run start a fresh file.
    ''' </summary>
    Private OutFile1Open As Boolean
    ''' <summary>
    ''' Number of data records consumed in the current run; zero means the next tick reads the first
    ''' line after the header.
    ''' </summary>
    Private datensatz1 As Integer
    ''' <summary>
    ''' Set to the last net's number; NextRecord1 takes prediction names from this net when building
    ''' the output header.
    ''' </summary>
    Private OutputNetNumber As Integer
    ''' <summary>
    ''' Button22 refuses to start a simulation unless this is True; both loading and saving set it.
    ''' </summary>
    Private OLASaved As Boolean
    ''' <summary>
    ''' Set by the first start; Button23 leaves it True so a restart skips the file check and
    ''' resumes at datensatz1, while Button24 clears it.
    ''' </summary>
    Private ContinueSimulation As Boolean
    ''' <summary>
    ''' Receives the exception message when NNCSLoad fails, since that function reports failure by
    ''' its return value instead of throwing.
    ''' </summary>
    Public Errormessage As String   'Für OLE-Interface

#End Region

#Region "Projekt: Konstruktor,Destruktor"

    ''' <summary>
    ''' Loads labels, sets the language and caption texts, and gives MNA its filter, offset and
    ''' iteration defaults; KonfigurationAusgabe later shows these in TextBox8, TextBox9 and
    ''' TextBox14, and Button15 reads them back from there.
    ''' </summary>
    Sub New()
        InitializeComponent()
        ' Labels einlesen
        Dim n As New NNToolNet
        ' Label reading runs before SetLabels so that the All_Labels lookups there and in every
        ' later routine come after it.
        n.ReadLabels()
        ' Initialisierung
        TabControl1.TabIndex = 6
        ' language is not declared in this class; the value set here is read by every label lookup
        ' and also selects the alternative filter wording in the file dialogs.
        language = 4
        Call SetLabels()
        'neues NET-Projekt
        MNA.InputFilter = 0
        MNA.OffSetAlpha = 0
        MNA.MaxIterationen = 50
    End Sub

    ''' <summary>
    ''' Closes file numbers 10 and 23, the channels NextRecord1 uses for input and output, so
    ''' closing the form during a run does not leave them open.
    ''' </summary>
    Private Sub OnLineApplicationForm_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        FileClose(10)
        FileClose(23)
    End Sub


#End Region

#Region "OnLineClass: Neue Eigenschaften"



    ''' <summary>
    ''' Loads a multi-net file for an outside caller: it returns True when OLALoad completes and
    ''' False otherwise, storing the exception text in Errormessage instead of letting the exception
    ''' escape.
    ''' </summary>
    Shadows Function NNCSLoad(ByVal Filename As String) As Boolean
        Dim OK As Boolean
        OK = False
        Try
            OLALoad(Filename)
            OK = True
        Catch ex As Exception
            Errormessage = ex.Message
        End Try
        NNCSLoad = OK
    End Function

    ''' <summary>
    ''' Replaces MNA's content from the file, sizes and fills the range arrays, redraws the
    ''' configuration, and draws the register, target and manipulated grids only when MNA reports
    ''' registers. It ends by rewinding the record position and marking the state as saved.
    ''' Exceptions from MultiNetLoad are not caught here.
    ''' </summary>
    Friend Sub OLALoad(ByVal Filename As String)
        Dim i, xpos As Integer
        'Neue Netzdatei öffnen
        MNA.MultiNetLoad(Filename)
        With MNA
            inpanz = .NetInputCounts(1)
            outanz = .AllOutputCounts
            OutputNetNumber = .NetCounts
            ' ReDim to a count gives indices 0 to that count, so the one-based loops fit; with
            ' inpanz = 3 there are four slots and slot 0 stays unused.
            ReDim MeanErrors(inpanz)
            ReDim MeanErrorsScale(inpanz)
            ReDim inpmin(inpanz)
            ReDim inpmax(inpanz)
            ReDim outmin(outanz)
            ReDim outmax(outanz)

            For i = 1 To inpanz
                ' xpos is input i's position in the first net's input layer, so the ranges come
                ' from that layer position while the arrays stay in input-number order.
                xpos = .MultiInpzuord(1, i)
                inpmin(i) = .MultiMin(1, xpos)
                inpmax(i) = .MultiMax(1, xpos)
            Next i
            ' Output ranges come from MNA's combined output list rather than from a single net.
            For i = 1 To outanz
                outmin(i) = .AllOutputMin(i)
                outmax(i) = .AllOutputMax(i)
            Next i

        End With
        ' Konfiguration ausgeben
        Call KonfigurationAusgabe()
        ' Weitere Einstellungen
        If MNA.Register > 0 Then
            Call RegisterAusgabe()
            Call RegelGroessenAusgabe()
            Call StellGroessenAusgabe()
        Else
            MsgBox(All_Labels(4028, language))
        End If
        ' A fresh load restarts reading at the first data line and tells MNA that the next record
        ' is its first one.
        MNA.FirstRecordYes = True
        datensatz1 = 0
        OLASaved = True
        ' Both buttons are disabled after any load, including the reload at the end of a save.
        Button4.Enabled = False
        Button26.Enabled = False

    End Sub

#End Region

#Region "Konfiguration"

    ''' <summary>
    ''' Fills DGV2 with a register-file row 0 followed by one row per net, so two nets give three
    ''' rows. It also fills ComboBox1 with a leading entry plus "k = application" per net, so net k
    ''' sits at index k. The three filter parameters are copied into their text boxes.
    ''' </summary>
    Sub KonfigurationAusgabe()
        Dim i As Integer
        ' Tabelle0
        Dim nc As Integer = MNA.NetCounts
        With Me.DGV2
            .RowCount = nc + 1
            .ColumnCount = 5
            .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
            .Columns(0).Name = All_Labels(4029, language)
            .Columns(1).Name = All_Labels(4030, language)
            .Columns(2).Name = "Name"
            .Columns(3).Name = All_Labels(4031, language)
            .Columns(4).Name = "Outputs"

            .Columns(0).Width = 30
            .Columns(1).Width = 400
            .Columns(2).Width = 400
            ' Columns 3 and 4 hold the input and output counts and get the narrow width.
            For i = 3 To .ColumnCount - 1
                .Columns(i).Width = 70
            Next
        End With
        With MNA
            Me.DGV2.Rows(0).Cells(0).Value = 0
            ' Row 0 describes the register file, with its folder in column 1 and its name plus
            ' extension in column 2, highlighted yellow.
            Me.DGV2.Rows(0).Cells(1).Value = NNToolNet.pathfile(.MultiNetRegisterFilename)
            Me.DGV2.Rows(0).Cells(2).Value = NNToolNet.appfile(.MultiNetRegisterFilename) & "." & NNToolNet.Extensionfile(.MultiNetRegisterFilename)
            Me.DGV2.Rows(0).Cells(2).Style.BackColor = Color.Yellow
            ' For row 0 the Outputs column carries the number of register-file columns, and the
            ' Inputs cell is left empty.
            Me.DGV2.Rows(0).Cells(4).Value = .RegisterFileColumnCounts
            For i = 1 To nc
                Me.DGV2.Rows(i).Cells(0).Value = i                                          'Nr
                Me.DGV2.Rows(i).Cells(1).Value = .NetName(i)                                'Netzdatei
                Me.DGV2.Rows(i).Cells(2).Value = .NetApplication(i)                         'Netzname
                Me.DGV2.Rows(i).Cells(2).Style.BackColor = Color.LightBlue
                ' Nets of type 2 have their name cell recolored green over the default light blue.
                If .NetType(i) = 2 Then Me.DGV2.Rows(i).Cells(2).Style.BackColor = Color.LightGreen
                Me.DGV2.Rows(i).Cells(3).Value = .NetInputCounts(i)
                Me.DGV2.Rows(i).Cells(4).Value = .NetOutputCounts(i)
            Next
        End With
        ' Netzkomponenten
        With Me.ComboBox1
            Dim k As Integer
            .Items.Clear()
            .Items.Add(All_Labels(4032, language))
            For k = 1 To MNA.NetCounts
                .Items.Add(CStr(k) & " = " & MNA.NetApplication(k))
            Next k
            .SelectedIndex = 0
        End With
        Me.TextBox8.Text = CStr(MNA.InputFilter)
        Me.TextBox9.Text = CStr(MNA.OffSetAlpha)
        Me.TextBox14.Text = CStr(MNA.MaxIterationen)
        ' Clearing the selection means no net row appears chosen after a refill.
        Me.DGV2.ClearSelection()
    End Sub


#End Region

#Region "Schieberegister"

    ''' <summary>
    ''' Fills DGV3 with first-net inputs in rows 0 to inpanz-1 and last-net outputs after them; with
    ''' inpanz = 3 and outanz = 2, output 1 lands in row 3. Each row shows its range, or "Class"
    ''' with the class count, plus shift, file column number and name. The routine also refills
    ''' ComboBox5 in the same order and ComboBox6 with the register-file columns, which Button5
    ''' relies on.
    ''' </summary>
    Sub RegisterAusgabe()
        Dim i, zpos, j As Integer
        Dim nc As Integer = MNA.NetCounts
        inpanz = MNA.NetInputCounts(1)
        ' Here outanz follows MultiOutputCount, which replaces the AllOutputCounts value set on
        ' load.
        outanz = MNA.MultiOutputCount
        With Me.DGV3
            .RowCount = inpanz + outanz
            .ColumnCount = 7
            .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
            .Columns(0).Name = All_Labels(4033, language)
            .Columns(1).Name = All_Labels(4034, language)
            .Columns(2).Name = "Min"
            .Columns(3).Name = "Max"
            .Columns(4).Name = "Shift"
            .Columns(5).Name = All_Labels(4035, language)
            .Columns(6).Name = All_Labels(4036, language)
            For i = 0 To .ColumnCount - 1
                .Columns(i).Width = 70
            Next
            .Columns(1).Width = 300
            .Columns(6).Width = 300
        End With
        With MNA
            For i = 1 To inpanz
                Me.DGV3.Rows(i - 1).Cells(0).Value = i
                Me.DGV3.Rows(i - 1).Cells(1).Value = .InputNames(1, i)
                Me.DGV3.Rows(i - 1).Cells(1).Style.BackColor = Color.White
                zpos = .MultiInpzuord(1, i) 'Zuordnung zum I-Layer
                ' A nonzero class count marks a class-type variable: the grid then shows "Class"
                ' in red and puts the count in the Max column instead of a numeric range.
                j = .MultiClnum(1, zpos)    'Typ
                If j = 0 Then
                    Me.DGV3.Rows(i - 1).Cells(2).Value = Format(inpmin(i), "0.00")
                    Me.DGV3.Rows(i - 1).Cells(3).Value = Format(inpmax(i), "0.00")
                Else
                    Me.DGV3.Rows(i - 1).Cells(2).Value = "Class"
                    Me.DGV3.Rows(i - 1).Cells(2).Style.BackColor = Color.Red
                    Me.DGV3.Rows(i - 1).Cells(3).Value = j
                End If
                Me.DGV3.Rows(i - 1).Cells(4).Value = .RegisterInpShift(i)
                Me.DGV3.Rows(i - 1).Cells(5).Value = .RegisterInpZuord(i)
                Me.DGV3.Rows(i - 1).Cells(6).Value = ""
                ' A file-column assignment of 0 means unassigned, so the name cell stays empty.
                zpos = .RegisterInpZuord(i)
                If zpos > 0 Then Me.DGV3.Rows(i - 1).Cells(6).Value = .RegisterFileColumnNames(zpos)
            Next i
            For i = 1 To outanz
                Me.DGV3.Rows(i + inpanz - 1).Cells(0).Value = i
                Me.DGV3.Rows(i + inpanz - 1).Cells(1).Value = .AllOutputNames(i)
                Me.DGV3.Rows(i + inpanz - 1).Cells(1).Style.BackColor = Color.LightGreen
                ' Outputs are resolved through the last net's layer, so type and range belong to
                ' the final net in the chain.
                zpos = .MultiOutzuord(nc, i) 'Zuordnung zum O-Layer
                j = .MultiClnum(nc, zpos)    'Typ
                If j = 0 Then
                    Me.DGV3.Rows(i + inpanz - 1).Cells(2).Value = Format(outmin(i), "0.00")
                    Me.DGV3.Rows(i + inpanz - 1).Cells(3).Value = Format(outmax(i), "0.00")
                Else
                    Me.DGV3.Rows(i + inpanz - 1).Cells(2).Value = "Class"
                    Me.DGV3.Rows(i + inpanz - 1).Cells(2).Style.BackColor = Color.Red

                    Me.DGV3.Rows(i + inpanz - 1).Cells(3).Value = j
                End If
                Me.DGV3.Rows(i + inpanz - 1).Cells(4).Value = .RegisterOutShift(i)
                Me.DGV3.Rows(i + inpanz - 1).Cells(5).Value = .RegisterOutZuord(i)
                Me.DGV3.Rows(i + inpanz - 1).Cells(6).Value = ""
                zpos = .RegisterOutZuord(i)
                If zpos > 0 Then Me.DGV3.Rows(i + inpanz - 1).Cells(6).Value = .RegisterFileColumnNames(zpos)
            Next i
            ' Input und Outputs übertragen
            Me.ComboBox5.Items.Clear()
            ' ComboBox5 lists inputs first and outputs second, matching the split at inpanz that
            ' Button5 uses to map a choice back.
            For i = 1 To inpanz
                Me.ComboBox5.Items.Add(.InputNames(1, i))
            Next
            For i = 1 To outanz
                Me.ComboBox5.Items.Add(.AllOutputNames(i))
            Next i
            Me.ComboBox5.SelectedIndex = 0
            ' Register-File-Parameter übertragen
            Me.ComboBox6.Items.Clear()
            ' ComboBox6 position plus one is the file-column number stored in the register
            ' assignments; selecting index 0 needs at least one column in the list.
            For j = 1 To .RegisterFileColumnCounts
                Me.ComboBox6.Items.Add(.RegisterFileColumnNames(j))
            Next j
            Me.ComboBox6.SelectedIndex = 0
        End With
    End Sub

#End Region

#Region "Simulation"

    ''' <summary>
    ''' Hands one record string to MNA and redraws the simulation grids unless MNA's error counter
    ''' is the value -100000 afterwards; this is the same call NextRecord1 makes for each timer
    ''' tick.
    ''' </summary>
    Shadows WriteOnly Property TransferRecord() As String

        Set(ByVal Value As String)
            With MNA
                .TransferRecord = Value
                If .NNCSerrcounter <> -100000 Then Call SimulationAusgabe()
            End With
        End Set
    End Property

    ''' <summary>
    ''' The read-only properties that follow pass MNA's current values through to an outside caller,
    ''' so they reflect the last load and the last record handed over.
    ''' </summary>
    ReadOnly Property NetCount() As Integer
        Get
            With MNA
                NetCount = .NetCounts
            End With
        End Get
    End Property
    ''' <summary>
    ''' Default property: for a net named N with application A, item i returns "N\A".
    ''' </summary>
    Default ReadOnly Property NetName(ByVal i As Integer) As String
        Get
            With MNA
                NetName = .NetName(i) & "\" & .NetApplication(i)
            End With
        End Get
    End Property
    ReadOnly Property InputVariablesCount() As Integer
        Get
            With MNA
                InputVariablesCount = .inputlen
            End With
        End Get
    End Property
    ''' <summary>
    ''' Index i is a first-net input number, the same numbering used by InputVariableName.
    ''' </summary>
    ReadOnly Property InputVariable(ByVal i As Integer) As Double
        Get
            With MNA
                InputVariable = .MultiNetInput(i)
            End With
        End Get
    End Property
    ReadOnly Property InputVariableName(ByVal i As Integer) As String
        Get
            With MNA
                InputVariableName = .InputNames(1, i)
            End With
        End Get
    End Property

    ''' <summary>
    ''' Prediction count comes from PrognoseGrAnz; PredCorrVariablesCount below returns the same
    ''' count.
    ''' </summary>
    ReadOnly Property PredictedVariablesCount() As Integer
        Get
            With MNA
                PredictedVariablesCount = .PrognoseGrAnz
            End With
        End Get
    End Property
    ''' <summary>
    ''' Raw prediction i is taken from the last net's outputs.
    ''' </summary>
    ReadOnly Property PredictedVariable(ByVal i As Integer) As Double
        Get
            With MNA
                PredictedVariable = .MultiNetOutput(.NetCounts, i)
            End With
        End Get
    End Property
    ReadOnly Property PredictedVariableShift(ByVal i As Integer) As Integer
        Get
            With MNA
                PredictedVariableShift = .RegisterOutShift(i)
            End With
        End Get
    End Property
    ''' <summary>
    ''' Returns output i's position in the last net's output layer, not a register-file column.
    ''' </summary>
    ReadOnly Property PredictedVariableParameterIndex(ByVal i As Integer) As Integer
        Get
            With MNA
                PredictedVariableParameterIndex = .MultiOutzuord(.NetCounts, i)
            End With
        End Get
    End Property
    ReadOnly Property PredictedVariableName(ByVal i As Integer) As String
        Get
            With MNA
                PredictedVariableName = .OutputNames(.NetCounts, i)
            End With
        End Get
    End Property
    ReadOnly Property PredCorrVariablesCount() As Integer
        Get
            With MNA
                PredCorrVariablesCount = .PrognoseGrAnz
            End With
        End Get
    End Property
    ''' <summary>
    ''' Adds MNA's offset for output i to the raw prediction; a prediction of 2.5 with offset 0.3
    ''' gives 2.8.
    ''' </summary>
    ReadOnly Property PredCorrVariable(ByVal i As Integer) As Double
        Get
            With MNA
                PredCorrVariable = CDbl(.MultiNetOutput(.NetCounts, i)) + CDbl(.OffSet(i))
            End With
        End Get
    End Property
    ReadOnly Property ManipulatedVariablesCount() As Integer
        Get
            With MNA
                ManipulatedVariablesCount = .StellGrAnz
            End With
        End Get
    End Property
    ReadOnly Property ManipulatedVariable(ByVal i As Integer) As Double
        Get
            With MNA
                ManipulatedVariable = .StellGr(i)
            End With
        End Get
    End Property
    ''' <summary>
    ''' Rounds through a three-decimal string that is converted back to Double, so 0.12345 comes
    ''' back as 0.123.
    ''' </summary>
    ReadOnly Property ControlError() As Double
        Get
            With MNA
                ControlError = Format(.Restabw, "0.000")
            End With
        End Get
    End Property
    ReadOnly Property Version() As Integer
        Get
            With MNA
                Version = .Version
            End With
        End Get
    End Property
    ''' <summary>
    ''' Maps manipulated variable i to its first-net input number; the next three properties resolve
    ''' shift, layer position and name through that input.
    ''' </summary>
    ReadOnly Property ManipulatedVariableInputIndex(ByVal i As Integer) As Integer
        Get
            With MNA
                ManipulatedVariableInputIndex = .StellGroesseZuord(i)
            End With
        End Get
    End Property
    ''' <summary>
    ''' With manipulated variable 2 assigned to input 5, this returns RegisterInpShift(5).
    ''' </summary>
    ReadOnly Property ManipulatedVariableShift(ByVal i As Integer) As Integer
        Get
            With MNA
                ManipulatedVariableShift = .RegisterInpShift(.StellGroesseZuord(i))
            End With
        End Get
    End Property
    ReadOnly Property ManipulatedVariableParameterIndex(ByVal i As Integer) As Integer
        Get
            With MNA
                ManipulatedVariableParameterIndex = .MultiInpzuord(1, .StellGroesseZuord(i))
            End With
        End Get
    End Property
    ReadOnly Property ManipulatedVariableName(ByVal i As Integer) As String
        Get
            With MNA
                ManipulatedVariableName = .InputNames(1, .StellGroesseZuord(i))
            End With
        End Get
    End Property
    ReadOnly Property ActualRecordShift() As Integer
        Get
            With MNA
                ActualRecordShift = .ActualShift
            End With
        End Get
    End Property



    ''' <summary>
    ''' Counts manipulated variables whose register shift equals MNA's current shift; the Active
    ''' index properties below walk the same list in the same order, so active index k means the
    ''' k-th match.
    ''' </summary>
    ReadOnly Property ActiveManipulatedVariablesCount() As Integer
        Get
            Dim anz As Integer = 0
            For i As Integer = 1 To ManipulatedVariablesCount
                If ManipulatedVariableShift(i) = ActualRecordShift Then
                    anz += 1
                End If
            Next i
            ActiveManipulatedVariablesCount = anz
        End Get
    End Property
    ''' <summary>
    ''' Returns the index-th match. With shifts 1, 0, 1, a current shift of 1 and index 2, the
    ''' counter reaches 2 only at i = 3, so item 3 is returned. An index beyond the matches leaves
    ''' the default 0.
    ''' </summary>
    ReadOnly Property ActiveManipulatedVariable(ByVal index As Integer) As Double
        Get
            Dim neu As Integer = 0
            For i As Integer = 1 To ManipulatedVariablesCount
                If ManipulatedVariableShift(i) = ActualRecordShift Then
                    neu += 1
                End If
                If neu = index Then ActiveManipulatedVariable = ManipulatedVariable(i) : Exit For
            Next i
        End Get
    End Property
    ReadOnly Property ActiveManipulatedVariableInputIndex(ByVal index As Integer) As Integer
        Get
            Dim neu As Integer = 0
            For i As Integer = 1 To ManipulatedVariablesCount
                If ManipulatedVariableShift(i) = ActualRecordShift Then
                    neu += 1
                End If
                If neu = index Then ActiveManipulatedVariableInputIndex = ManipulatedVariableInputIndex(i) : Exit For
            Next i
        End Get
    End Property
    ReadOnly Property ActiveManipulatedVariableParameterIndex(ByVal index As Integer) As Integer
        Get
            Dim neu As Integer = 0
            For i As Integer = 1 To ManipulatedVariablesCount
                If ManipulatedVariableShift(i) = ActualRecordShift Then
                    neu += 1
                End If
                If neu = index Then ActiveManipulatedVariableParameterIndex = ManipulatedVariableParameterIndex(i) : Exit For
            Next i
        End Get
    End Property
    ''' <summary>
    ''' Looks up the register-file column assigned to the input of the index-th active manipulated
    ''' variable.
    ''' </summary>
    ReadOnly Property ActiveManipulatedVariableFileColumnIndex(ByVal index As Integer) As Integer
        Get
            ActiveManipulatedVariableFileColumnIndex = MNA.RegisterInpZuord(ActiveManipulatedVariableInputIndex(index))
        End Get
    End Property
    ''' <summary>
    ''' Starts from an empty string so an index with no match returns "".
    ''' </summary>
    ReadOnly Property ActiveManipulatedVariableName(ByVal index As Integer) As String
        Get
            Dim neu As Integer = 0
            ActiveManipulatedVariableName = ""
            For i As Integer = 1 To ManipulatedVariablesCount
                If ManipulatedVariableShift(i) = ActualRecordShift Then
                    neu += 1
                End If
                If neu = index Then ActiveManipulatedVariableName = ManipulatedVariableName(i) : Exit For
            Next i
        End Get
    End Property

    ''' <summary>
    ''' Predicted variables count as active when their shift is one step behind the manipulated
    ''' variables; with a current shift of 2, outputs with shift 1 are counted.
    ''' </summary>
    ReadOnly Property ActivePredictedVariablesCount() As Integer
        Get
            Dim neu As Integer = 0
            For i As Integer = 1 To PredictedVariablesCount
                If PredictedVariableShift(i) = ActualRecordShift - 1 Then
                    neu += 1
                End If
            Next i
            ActivePredictedVariablesCount = neu
        End Get
    End Property
    ''' <summary>
    ''' Returns the output number itself rather than a layer position, which lets
    ''' ActivePredictedVariableFileColumnIndex look up the output's register column.
    ''' </summary>
    ReadOnly Property ActivePredictedVariableOutputIndex(ByVal index As Integer) As Integer

        Get
            Dim neu As Integer = 0
            For i As Integer = 1 To PredictedVariablesCount
                If PredictedVariableShift(i) = ActualRecordShift - 1 Then
                    neu += 1
                End If
                If neu = index Then ActivePredictedVariableOutputIndex = i : Exit For
            Next i
        End Get
    End Property
    ReadOnly Property ActivePredictedVariableParameterIndex(ByVal index As Integer) As Integer
        Get

            Dim neu As Integer = 0
            For i As Integer = 1 To PredictedVariablesCount
                If PredictedVariableShift(i) = ActualRecordShift - 1 Then
                    neu += 1
                End If
                If neu = index Then ActivePredictedVariableParameterIndex = PredictedVariableParameterIndex(i) : Exit For
            Next i
        End Get
    End Property
    ReadOnly Property ActivePredictedVariableFileColumnIndex(ByVal index As Integer) As Integer
        Get
            ActivePredictedVariableFileColumnIndex = MNA.RegisterOutZuord(ActivePredictedVariableOutputIndex(index))
        End Get
    End Property
    ReadOnly Property ActivePredictedVariableName(ByVal index As Integer) As String
        Get
            Dim neu As Integer = 0
            ActivePredictedVariableName = ""
            For i As Integer = 1 To PredictedVariablesCount
                If PredictedVariableShift(i) = ActualRecordShift - 1 Then
                    neu += 1
                End If
                If neu = index Then ActivePredictedVariableName = PredictedVariableName(i) : Exit For
            Next i
        End Get
    End Property
    ''' <summary>
    ''' Returns Double.MinValue when no output matches the index, unlike the manipulated-variable
    ''' properties, which fall back to 0.
    ''' </summary>
    ReadOnly Property ActivePredictedVariable(ByVal index As Integer) As Double

        Get
            Dim neu As Integer = 0
            ActivePredictedVariable = Double.MinValue
            For i As Integer = 1 To PredictedVariablesCount
                If PredictedVariableShift(i) = ActualRecordShift - 1 Then
                    neu += 1
                End If
                If neu = index Then ActivePredictedVariable = PredictedVariable(i) : Exit For
            Next i
        End Get
    End Property
    ''' <summary>
    ''' Same selection as ActivePredictedVariable but returns prediction plus offset, again with
    ''' Double.MinValue when nothing matches.
    ''' </summary>
    ReadOnly Property ActivePredCorrVariable(ByVal index As Integer) As Double
        ' OffsetOutput

        Get
            Dim neu As Integer = 0
            ActivePredCorrVariable = Double.MinValue
            For i As Integer = 1 To PredictedVariablesCount
                If PredictedVariableShift(i) = ActualRecordShift - 1 Then
                    neu += 1
                End If
                If neu = index Then ActivePredCorrVariable = PredCorrVariable(i) : Exit For
            Next i
        End Get
    End Property


    ''' <summary>
    ''' Passes a record string to MNA without redrawing the grids, unlike TransferRecord.
    ''' </summary>
    WriteOnly Property EvaluateRecord() As String

        Set(ByVal Value As String)
            MNA.EvaluateRecord = Value
        End Set
    End Property

    ''' <summary>
    ''' Each call advances datensatz1, reopens the input file, skips the header and all records
    ''' already read, and takes the next line. That line goes to MNA, and the prediction and
    ''' manipulated values are appended to the output file. Any error, including running past the
    ''' last line, jumps to Fehler, which ends the run.
    ''' </summary>
    Private Sub NextRecord1()
        On Error GoTo Fehler
        Dim Kopfzeile As String
        Dim Line As String
        'Zeilenweise aus Datei lesen
        With MNA
            datensatz1 += 1
            ' File number 10 is shared with CheckIOFiles and closed again before the record is
            ' processed, so the position survives only through datensatz1.
            FileOpen(10, .InputFile, OpenMode.Input)
            Kopfzeile = LineInput(10) 'Kopfzeile einlesen
            For i As Integer = 1 To datensatz1 - 1
                Line = LineInput(10)
            Next
            ' When datensatz1 passes the last data line, LineInput raises an end-of-file error,
            ' and On Error sends control to Fehler.
            Line = LineInput(10)
            FileClose(10)
            ' Register Ausgaben
            If OutFile1Open = False Then
                ' The header is register-file column names, then each prediction name with one
                ' label suffix, then each manipulated input name with another, all separated by
                ' semicolons.
                Kopfzeile = .RegisterFileColumnNames(1) 'Kopfzeilen
                For i As Integer = 2 To .RegisterFileColumnCounts
                    Kopfzeile = Kopfzeile & ";" & .RegisterFileColumnNames(i)
                Next
                For i As Integer = 1 To .PrognoseGrAnz
                    Kopfzeile = Kopfzeile & ";" & .OutputNames(Me.OutputNetNumber, i) & All_Labels(4037, language)
                Next
                Dim ix As Integer
                For i As Integer = 1 To .StellGrAnz
                    ix = .StellGroesseZuord(i)
                    Kopfzeile = Kopfzeile & ";" & .InputNames(1, ix) & All_Labels(4038, language)
                Next
                ' OpenMode.Output creates or empties the output file, so this happens only once
                ' per run while OutFile1Open is False.
                FileOpen(23, .OutputFile, OpenMode.Output)
                PrintLine(23, Kopfzeile)
                OutFile1Open = True
            End If
            .TransferRecord = Line
            ' When MNA reports -100000 no line is written and control falls through to Fehler,
            ' ending the run the same way an error does.
            If MNA.NNCSerrcounter <> -100000 Then
                ' Zeile vervollständigen
                For i As Integer = 1 To MNA.PrognoseGrAnz
                    ' A record "a;b" with prediction 1.5 and manipulated value 0.2 is written as
                    ' "a;b;1.5;0.2".
                    Line = Line & ";" & MNA.PrognoseGr(i)
                Next
                For i As Integer = 1 To MNA.StellGrAnz
                    Line = Line & ";" & CStr(MNA.StellGr(i))
                Next
                If OutFile1Open Then PrintLine(23, Line)
                Exit Sub
            End If
        End With
        ' Simulation beenden 
Fehler:
        Timer1.Enabled = False
        FileClose(10)
        FileClose(23)
        OutFile1Open = False
        ' -4242 is the marker SimulationAusgabe checks to show the record count instead of the
        ' error counter.
        MNA.NNCSerrcounter = -4242
        TextBox10.Text = CStr(MNA.NNCSerrcounter)
        TextBox10.BackColor = Color.Red

    End Sub

    ''' <summary>
    ''' Starts or resumes the timer run. A first start requires a saved state and a passing
    ''' CheckIOFiles, while a resume after Button23 skips the check. The interval is taken from
    ''' TextBox7 in milliseconds, and CInt throws on text that is not numeric.
    ''' </summary>
    Private Sub Button22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button22.Click
        If OLASaved = True Then

            If ContinueSimulation = False Then
                If CheckIOFiles() = False Then Exit Sub
            End If

            Timer1.Interval = CInt(TextBox7.Text)
            Timer1.Enabled = True
            ContinueSimulation = True
        Else
            MsgBox(All_Labels(4039, language))
        End If
    End Sub

    ''' <summary>
    ''' Sizes DGV4 to inpanz rows and DGV5 to outanz rows and fills them with current input,
    ''' prediction and offset values from MNA. Manipulated inputs and target outputs are highlighted
    ''' green, and target rows show their setpoint from the current record. It also updates the
    ''' counter, residual, iteration and reduction-factor boxes.
    ''' </summary>
    Private Sub SimulationAusgabe()
        ' Simulationstabellen füllen
        Dim i, j, zpos As Integer
        Dim nc As Integer = MNA.NetCounts
        Dim corinp, prognose, offsetcor As Double
        With Me.DGV4
            .RowCount = inpanz
            .ColumnCount = 4
            .Columns(0).Name = All_Labels(4033, language)
            .Columns(1).Name = "Input"
            .Columns(2).Name = All_Labels(4040, language)
            .Columns(3).Name = All_Labels(4041, language)
            For i = 0 To .ColumnCount - 1
                .Columns(i).Width = 70
            Next
            .Columns(0).Width = 70
            .Columns(1).Width = 185
        End With
        With Me.DGV5
            .RowCount = outanz
            .ColumnCount = 6
            .Columns(0).Name = All_Labels(4033, language)
            .Columns(1).Name = "Output"
            .Columns(2).Name = All_Labels(4042, language)
            .Columns(3).Name = All_Labels(4043, language)
            .Columns(4).Name = All_Labels(4044, language)
            .Columns(5).Name = All_Labels(4045, language)
            For i = 0 To .ColumnCount - 1
                .Columns(i).Width = 70
            Next
            .Columns(0).Width = 70
            .Columns(1).Width = 185
        End With
        With MNA
            For i = 1 To inpanz
                Me.DGV4.Rows(i - 1).Cells(0).Value = i
                Me.DGV4.Rows(i - 1).Cells(1).Value = .InputNames(1, i)
                ' Values that are not numeric are shown unchanged; numeric ones are formatted to
                ' three decimals.
                Me.DGV4.Rows(i - 1).Cells(2).Value = If(IsNumeric(.MultiNetInput(i)), Sformat(CDbl(.MultiNetInput(i)), 3), .MultiNetInput(i))
                Me.DGV4.Rows(i - 1).Cells(3).Value = If(IsNumeric(.xinp(i)), Sformat(CDbl(.xinp(i)), 3), .xinp(i))
                Me.DGV4.Rows(i - 1).Cells(3).Style.BackColor = Color.White
            Next i
            For i = 1 To .StellGrAnz
                zpos = .StellGroesseZuord(i)
                ' StellGroesseZuord holds one-based input numbers, so input 4 colors row 3.
                Me.DGV4.Rows(zpos - 1).Cells(3).Style.BackColor = Color.LightGreen
            Next i
            For i = 1 To outanz
                Me.DGV5.Rows(i - 1).Cells(0).Value = i
                Me.DGV5.Rows(i - 1).Cells(1).Value = .OutputNames(nc, i)
                prognose = .MultiNetOutput(nc, i)
                ' corinp is prediction plus offset, while offsetcor applies the same offset to
                ' YRegel instead of the prediction.
                corinp = prognose + CDbl(.OffSet(i))
                offsetcor = CDbl(.YRegel(i)) + CDbl(.OffSet(i))
                Me.DGV5.Rows(i - 1).Cells(2).Value = Sformat(prognose, 3)
                Me.DGV5.Rows(i - 1).Cells(3).Value = Sformat(corinp, 3)
                Me.DGV5.Rows(i - 1).Cells(4).Value = Sformat(offsetcor, 3)
                Me.DGV5.Rows(i - 1).Cells(4).Style.BackColor = Color.White
                Me.DGV5.Rows(i - 1).Cells(5).Style.BackColor = Color.White
            Next i
            ' Stopping at outanz keeps target rows within the rows DGV5 was given.
            For i = 1 To .ZielAnzNum
                If i > outanz Then Exit For
                zpos = .RegelgroesseZuord(i)
                Me.DGV5.Rows(zpos - 1).Cells(4).Style.BackColor = Color.LightGreen
                Me.DGV5.Rows(zpos - 1).Cells(5).Style.BackColor = Color.LightGreen
                j = .SollwertZuord(i)
                ' The setpoint is read from the current record at the register-file column
                ' assigned to this target.
                Me.DGV5.Rows(zpos - 1).Cells(5).Value = Sformat(CDbl(.AktRecord(j)), 3)
            Next i
        End With
        ' Kennzahlen
        Me.TextBox10.Text = CStr(MNA.NNCSerrcounter)
        Me.TextBox10.BackColor = Color.LightGreen
        If MNA.NNCSerrcounter < 0 Then Me.TextBox10.BackColor = Color.Red
        ' After NextRecord1 ends a run with -4242, the box shows how many records were processed,
        ' still on red.
        If MNA.NNCSerrcounter = -4242 Then Me.TextBox10.Text = CStr(datensatz1)
        Me.TextBox11.Text = Sformat(MNA.Restabw, 2)
        Me.TextBox12.Text = CStr(MNA.Iterationsschritte)
        Me.TextBox13.Text = Sformat(MNA.Reduktionsfaktor, 2)
    End Sub

    ''' <summary>
    ''' The grids are redrawn even on the tick where NextRecord1 ended the run, which shows the
    ''' final record count.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Call NextRecord1()
        Call SimulationAusgabe()
    End Sub

    ''' <summary>
    ''' Pauses only: files stay open, and datensatz1 and ContinueSimulation are kept, so Button22
    ''' resumes at the next record.
    ''' </summary>
    Private Sub Button23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button23.Click
        Timer1.Enabled = False
        TextBox10.BackColor = Color.Red
    End Sub

    ''' <summary>
    ''' Full reset: both files are closed and the record count is zeroed, so the next start
    ''' re-checks the files, empties the output file and writes a new header.
    ''' </summary>
    Private Sub Button24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button24.Click
        Timer1.Enabled = False
        FileClose(10)
        FileClose(23)
        OutFile1Open = False
        datensatz1 = 0
        MNA.NNCSerrcounter = 0
        TextBox10.Text = "0"
        TextBox10.BackColor = Color.Red
        ContinueSimulation = False
    End Sub

#End Region

#Region "Regelgrößen"

    ''' <summary>
    ''' Fills DGV6 with one row per target: output name, comparison text, setpoint file column and
    ''' weight. The comparison text is ListBox1's item at SollwertTypZuord minus one, so ListBox1's
    ''' order defines what the stored type means. ComboBox2 and ComboBox3 are refilled so Button1
    ''' can pick output and setpoint by position.
    ''' </summary>
    Private Sub RegelGroessenAusgabe()
        Dim i, zpos As Integer
        Dim anz As Integer = MNA.ZielAnzNum
        With Me.DGV6
            .RowCount = anz
            .ColumnCount = 5
            .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
            .Columns(0).Name = All_Labels(4033, language)
            .Columns(1).Name = All_Labels(4046, language)
            .Columns(2).Name = ""
            .Columns(3).Name = All_Labels(4047, language)
            .Columns(4).Name = All_Labels(4122, language)
            For i = 0 To .ColumnCount - 1
                .Columns(i).Width = 70
            Next
            .Columns(1).Width = 300
            .Columns(3).Width = 300
        End With
        With MNA
            For i = 1 To anz
                Me.DGV6.Rows(i - 1).Cells(0).Value = i
                zpos = MNA.RegelgroesseZuord(i) 'Spaltennummer rausfinden
                Me.DGV6.Rows(i - 1).Cells(1).Value = .AllOutputNames(zpos)
                zpos = MNA.SollwertTypZuord(i) - 1 'Soll, <, >
                ' A stored type of 2 shows the second ListBox1 entry.
                Me.DGV6.Rows(i - 1).Cells(2).Value = Me.ListBox1.Items.Item(zpos)
                zpos = .SollwertZuord(i)    'Zuordnung Soll
                If zpos > 0 Then Me.DGV6.Rows(i - 1).Cells(3).Value = .RegisterFileColumnNames(zpos)
                Me.DGV6.Rows(i - 1).Cells(4).Value = .ZielFuGew(i)
            Next i
            ' Output-Gruppen übertragen
            Me.ComboBox2.Items.Clear()
            For i = 1 To .AllOutputCounts
                Me.ComboBox2.Items.Add(.AllOutputNames(i))
            Next i
            Me.ComboBox2.SelectedIndex = 0
            ' Input-Gruppen übertragen
            Me.ComboBox3.Items.Clear()
            For i = 1 To .RegisterFileColumnCounts
                Me.ComboBox3.Items.Add(.RegisterFileColumnNames(i))
            Next i
            Me.ComboBox3.SelectedIndex = 0
        End With
    End Sub


    ''' <summary>
    ''' Adds a target from the current selections: output k from ComboBox2, setpoint column x from
    ''' ComboBox3, and type y from ListBox1, where no selection defaults to 2. Class-type outputs
    ''' are rejected. ZielFuInit runs after the count grows and before the new slot is filled.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim i, k, zpos, x, y As Integer
        With MNA
            k = Me.ComboBox2.SelectedIndex + 1  'Regelgröße
            x = Me.ComboBox3.SelectedIndex + 1  'Sollwert
            y = Me.ListBox1.SelectedIndex + 1   '<,=,>
            If y < 1 Then y = 2
            'Typunterschied vergleichen
            zpos = .MultiOutzuord(.NetCounts, k) 'Layer
            i = .MultiClnum(.NetCounts, zpos)
            If i > 0 Then
                MsgBox(All_Labels(4048, language))
                Exit Sub
            End If
            .ZielAnzNum = .ZielAnzNum + 1
            i = .ZielAnzNum
            .ZielFuInit()   'Funktionsgewichte löschen
            .RegelgroesseZuord(i) = k
            .SollwertZuord(i) = x
            .SollwertTypZuord(i) = y
        End With
        ' Regler-Grössen ausgeben
        Call RegelGroessenAusgabe()
    End Sub

    ''' <summary>
    ''' Removes the selected target by moving every later entry down one slot; with three targets
    ''' and row 2 selected, slot 2 takes slot 3's values and the count drops to 2. With no selected
    ''' row, k stays 0 and nothing changes.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim i, k As Integer
        With Me.DGV6
            'entsprechende Zeile auswählen
            For i = 0 To .RowCount - 1
                If .SelectedRows.Contains(.Rows(i)) Then
                    k = i + 1
                    Exit For
                End If
            Next i
            If k < 1 Then Exit Sub
        End With
        ' Regelgröße entfernen
        With MNA
            i = .ZielAnzNum
            For y As Integer = k To i - 1
                .RegelgroesseZuord(y) = .RegelgroesseZuord(y + 1)
                .SollwertZuord(y) = .SollwertZuord(y + 1)
                .SollwertTypZuord(y) = .SollwertTypZuord(y + 1)
            Next
            i = i - 1
            .ZielAnzNum = i
        End With

        Call RegelGroessenAusgabe()
    End Sub
#End Region

#Region "Stellgrößen"

    ''' <summary>
    ''' Fills DGV7 with one row per manipulated variable, showing the input name and its min and max
    ''' to three decimals. It refills ComboBox4 with first-net inputs and selects the first one,
    ''' which raises SelectedIndexChanged and loads that input's range into the text boxes.
    ''' </summary>
    Private Sub StellGroessenAusgabe()
        Dim i, zpos As Integer
        Dim anz As Integer = MNA.StellGrAnz
        With Me.DGV7
            .RowCount = anz
            .ColumnCount = 4
            .SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
            .Columns(0).Name = All_Labels(4033, language)
            .Columns(1).Name = All_Labels(4049, language)
            .Columns(2).Name = "Min"
            .Columns(3).Name = "Max"
            For i = 0 To .ColumnCount - 1
                .Columns(i).Width = 70
            Next
            .Columns(1).Width = 300
        End With
        With MNA
            For i = 1 To anz
                Me.DGV7.Rows(i - 1).Cells(0).Value = i
                zpos = MNA.StellGroesseZuord(i) 'Spaltennummer rausfinden
                Me.DGV7.Rows(i - 1).Cells(1).Value = .InputNames(1, zpos)
                Me.DGV7.Rows(i - 1).Cells(2).Value = Sformat(.StellGrMin(i), 3)
                Me.DGV7.Rows(i - 1).Cells(3).Value = Sformat(.StellGrMax(i), 3)
            Next i
            ' Input-Gruppen übertragen
            Me.ComboBox4.Items.Clear()
            For i = 1 To .NetInputCounts(1)
                Me.ComboBox4.Items.Add(.InputNames(1, i))
            Next i
            Me.ComboBox4.SelectedIndex = 0
        End With
    End Sub
    ''' <summary>
    ''' Copies the chosen input's load-time range into TextBox1 and TextBox15, where Button3 and
    ''' Button21 pick it up as min and max.
    ''' </summary>
    Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
        Dim k As Integer
        k = Me.ComboBox4.SelectedIndex + 1  'Achtung ab 0
        Me.TextBox1.Text = Format(inpmin(k), "0.00")
        Me.TextBox15.Text = Format(inpmax(k), "0.00")
    End Sub

    ''' <summary>
    ''' Adds the ComboBox4 input as a manipulated variable with the text-box range, rejecting
    ''' class-type inputs. It then moves ComboBox4 to the next input. With four inputs and input 2
    ''' added, SelectedIndex 2 selects input 3; the last input stays selected.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim i, k, x, y As Integer
        With MNA
            x = Me.ComboBox4.SelectedIndex + 1
            y = .MultiInpzuord(1, x) 'Zuordnungs-Nummer
            i = .MultiClnum(1, y)   'Typ
            If i > 0 Then
                MsgBox(All_Labels(4048, language))
                Exit Sub
            End If
            .StellAnzNum = .StellAnzNum + 1
            .StellGrInit()
            k = .StellAnzNum
            .StellGrInit() 'Variablen neu definieren
            .StellGroesseZuord(k) = x
            .StellGrMin(k) = Me.TextBox1.Text
            .StellGrMax(k) = Me.TextBox15.Text

        End With
        If x < MNA.NetInputCounts(1) Then Me.ComboBox4.SelectedIndex = x
        Call StellGroessenAusgabe()
    End Sub

    ''' <summary>
    ''' Overwrites the selected manipulated variable's input and range with the current ComboBox4
    ''' choice and text-box values.
    ''' </summary>
    Private Sub Button21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button21.Click
        Dim i, j As Integer
        'entsprechende Zeile auswählen
        For i = 0 To Me.DGV7.RowCount - 1
            If Me.DGV7.SelectedRows.Contains(Me.DGV7.Rows(i)) Then
                j = i + 1
                Exit For
            End If
        Next i
        i = Me.ComboBox4.SelectedIndex + 1
        With MNA
            .StellGroesseZuord(j) = i
            .StellGrMin(j) = Me.TextBox1.Text
            .StellGrMax(j) = Me.TextBox15.Text

        End With
        Call StellGroessenAusgabe()
    End Sub

    ''' <summary>
    ''' Removes the selected manipulated variable by moving later entries down one slot and lowering
    ''' StellAnzNum; with no selected row it returns before changing anything.
    ''' </summary>
    Private Sub Button25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button25.Click
        Dim i, j, k As Integer
        'entsprechende Zeile auswählen
        For i = 0 To Me.DGV7.RowCount - 1
            If Me.DGV7.SelectedRows.Contains(Me.DGV7.Rows(i)) Then
                j = i + 1
                Exit For
            End If
        Next i
        i = Me.ComboBox4.SelectedIndex + 1 'Input
        If j < 1 Then Exit Sub
        ' Stellgröße entfernen
        With MNA
            i = .StellAnzNum
            For k = j To i - 1
                .StellGroesseZuord(k) = .StellGroesseZuord(k + 1)
                .StellGrMin(k) = .StellGrMin(k + 1)
                .StellGrMax(k) = .StellGrMax(k + 1)
            Next
            i = i - 1
            .StellAnzNum = i
        End With

        Call StellGroessenAusgabe()
    End Sub

    ''' <summary>
    ''' Loads the selected manipulated variable back into the editors. Setting ComboBox4 first
    ''' raises SelectedIndexChanged, which writes the input's load-time range, and the two lines
    ''' after it then replace that with the stored min and max, so this order must be kept.
    ''' </summary>
    Private Sub DGV7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DGV7.Click
        Dim i, j, k As Integer
        For i = 0 To Me.DGV7.RowCount - 1
            If Me.DGV7.SelectedRows.Contains(Me.DGV7.Rows(i)) Then
                j = i + 1
                Exit For
            End If
        Next i
        With MNA
            k = .StellGroesseZuord(j)
            Me.ComboBox4.SelectedIndex = k - 1
            Me.TextBox1.Text = .StellGrMin(j)
            Me.TextBox15.Text = .StellGrMax(j)
        End With

    End Sub

#End Region

#Region "SaveLoad"

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
    End Sub

    ''' <summary>
    ''' Repeats OLALoad's count, array and range setup without redrawing or touching the buttons,
    ''' for use after the register file changes.
    ''' </summary>
    Private Sub SetInternalParameter()
        Dim i, xpos As Integer

        With MNA
            inpanz = .NetInputCounts(1)
            outanz = .AllOutputCounts
            OutputNetNumber = .NetCounts
            ReDim MeanErrors(inpanz)
            ReDim MeanErrorsScale(inpanz)
            ReDim inpmin(inpanz)
            ReDim inpmax(inpanz)
            ReDim outmin(outanz)
            ReDim outmax(outanz)

            For i = 1 To inpanz
                xpos = .MultiInpzuord(1, i)
                inpmin(i) = .MultiMin(1, xpos)
                inpmax(i) = .MultiMax(1, xpos)
            Next i
            For i = 1 To outanz
                outmin(i) = .AllOutputMin(i)
                outmax(i) = .AllOutputMax(i)
            Next i

        End With

        MNA.FirstRecordYes = True
        datensatz1 = 0
    End Sub
    ''' <summary>
    ''' Saves the configuration after validation. It needs at least one net with an output-net
    ''' number above 0, and each later net needs a first input source whose source output counts sum
    ''' to its input count. It also needs an input file. It then copies the filter values from the
    ''' text boxes, saves, and reloads through OLALoad, which redraws everything and rewinds the
    ''' record position.
    ''' </summary>
    Private Sub Button15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button15.Click
        Dim knotenstatus As Integer
        Dim i, x, y, j, zpos, netyp As Integer
        Dim a1 As String

        Dim saveFileDialog1 As New SaveFileDialog
        saveFileDialog1.Filter = "NN-Tool Multinetzfiles (*.mna)|*.mna|Alle Dateien (*.*)|*.*"
        If language = 4 Then saveFileDialog1.Filter = "NN-Tool Multinet Files (*.mna)|*.mna|All Files (*.*)|*.*"
        If saveFileDialog1.ShowDialog(Me) = DialogResult.OK Then
            a1 = saveFileDialog1.FileName
            With MNA
                ' When no output file is set, it defaults to the chosen file's folder plus its
                ' base name with "_output.txt".
                If .OutputFile = "" Then .OutputFile = NNToolNet.pathfile(a1) & "\" & NNToolNet.appfile(a1) & "_output.txt"
                ' Ist OutputNetNumber definiert ?
                knotenstatus = 1
                For i = 1 To .NetCounts
                    netyp = .OutputNetNumber(i)
                    If netyp > 0 Then
                        knotenstatus = 0
                    End If
                Next
                If knotenstatus = 1 Then
                    MsgBox(All_Labels(4050, language))
                    Exit Sub
                End If
                ' InputVektoren testen
                If .NetCounts > 1 Then
                    For i = 2 To .NetCounts
                        x = .InputSource(1, i)
                        If x = 0 Then
                            MsgBox(All_Labels(4051, language) & CStr(i))
                            Exit Sub
                        End If
                    Next i
                    For i = 2 To .NetCounts
                        zpos = 0
                        ' x is reused as the source slot 1 to 3; for example, net 3 fed by net 1
                        ' with 2 outputs and net 2 with 3 outputs must have 5 inputs.
                        For x = 1 To 3
                            y = .InputSource(x, i)
                            j = 0
                            If y > 0 Then j = .NetOutputCounts(y)
                            zpos = zpos + j
                        Next x
                        If zpos <> .NetInputCounts(i) Then
                            MsgBox(All_Labels(4052, language) & CStr(i))
                            Exit Sub
                        End If
                    Next i
                End If
                ' InputFile
                If .InputFile = "" Then
                    MsgBox(All_Labels(4053, language))
                    Exit Sub
                End If
                ' Filtereigenschaften 
                .InputFilter = CDbl(TextBox8.Text)
                .OffSetAlpha = CDbl(TextBox9.Text)
                .MaxIterationen = CInt(TextBox14.Text)
                ' File speichern

                .MN_save(a1)
                Call OLALoad(a1)
                Me.Text = a1
            End With
            OLASaved = True

        End If


    End Sub

    ''' <summary>
    ''' Uses the chosen file as both the input file and the register file. Both are analysed and the
    ''' register is initialised. SetInternalParameter then resizes the range arrays before
    ''' SetDefaultRegister and the redraws, which read them.
    ''' </summary>
    Private Sub Button27_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button27.Click
        Dim a1 As String
        Dim openFileDialog1 As New OpenFileDialog
        openFileDialog1.Filter = "NN-Tool Inputfiles (*.pat)|*.pat|Alle Dateien (*.*)|*.*"
        If language = 4 Then openFileDialog1.Filter = "NN-Tool Inputfiles (*.pat)|*.pat|All Files (*.*)|*.*"
        If openFileDialog1.ShowDialog(Me) = DialogResult.OK Then
            a1 = openFileDialog1.FileName
            With MNA
                .InputFile = a1
                .InputFile_analyse()
                .MultiNetRegisterFilename = a1
                .RegisterFile_analyse()
                .RegisterInit()
            End With
            'Parameter transferieren
            Call SetInternalParameter()
            ' Register setzen
            MNA.SetDefaultRegister()
            ' und ausgeben
            Call KonfigurationAusgabe()
            Call RegisterAusgabe()
            Call RegelGroessenAusgabe()
            Call StellGroessenAusgabe()

        End If
    End Sub

    ''' <summary>
    ''' Opens a saved multi-net file, clears the output-net number of every net except the last, and
    ''' re-bases the register on the input file. It sets a default output file when none is set,
    ''' then rebuilds ranges, registers and all grids in the same order as Button27.
    ''' </summary>
    Private Sub Button26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button26.Click
        Dim i As Integer
        Dim a1 As String
        Dim openFileDialog1 As New OpenFileDialog
        openFileDialog1.Filter = "NN-Tool Multinetzfiles (*.mna)|*.mna|Alle Dateien (*.*)|*.*"
        If language = 4 Then openFileDialog1.Filter = "NN-Tool Multinet Files (*.mna)|*.mna|All Files (*.*)|*.*"
        If openFileDialog1.ShowDialog(Me) = DialogResult.OK Then
            a1 = openFileDialog1.FileName
            ' Daten Laden
            Call OLALoad(a1)
            ' Register neu setzen
            With MNA
                For i = 1 To .NetCounts - 1
                    ' The loop stops at NetCounts - 1, so only the last net keeps its stored
                    ' value.
                    MNA.OutputNetNumber(i) = 0
                Next
                .MultiNetRegisterFilename = .InputFile
                .RegisterFile_analyse()
                .RegisterInit()
                ' OutputFilename setzen
                If .OutputFile = "" Then
                    a1 = NNToolNet.pathfile(a1) & "\" & NNToolNet.appfile(a1) & "_Output.txt"
                    .OutputFile = a1
                End If

            End With
            Call SetInternalParameter()
            ' Register setzen
            MNA.SetDefaultRegister()
            ' und ausgeben
            Call KonfigurationAusgabe()
            Call RegisterAusgabe()
            Call RegelGroessenAusgabe()
            Call StellGroessenAusgabe()
            Button4.Enabled = False
            Button26.Enabled = False
        End If
    End Sub


    ' Neue Funktion für Spaltenzuordnung
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Schiftregister setzen
        inpanz = MNA.NetInputCounts(1)
        ' Assigns a file column and shift to the ComboBox5 choice: positions up to inpanz are
        ' inputs, and later ones are outputs after subtracting inpanz, so with inpanz = 3 the
        ' fifth entry becomes output 2. CInt raises on non-numeric shift text.
        outanz = MNA.MultiOutputCount

        Dim k As Integer = Me.ComboBox5.SelectedIndex + 1   'Output oder Input
        Dim x As Integer = Me.ComboBox6.SelectedIndex + 1   'Dateispalte
        Dim shift As Integer = CInt(Me.TextBox16.Text)      'Shift

        ' Neuzuordnung innerhalb der Files
        If k <= inpanz Then
            MNA.RegisterInpZuord(k) = x
            MNA.RegisterInpShift(k) = shift
        Else    'Output
            k = k - inpanz
            MNA.RegisterOutZuord(k) = x
            MNA.RegisterOutShift(k) = shift
        End If
        Call RegisterAusgabe()

    End Sub

    ' Prüft des Inputfile, ob zur online anwendung geeignet
    Private Function CheckIOFiles() As Boolean
        ' Returns True only if the input file's first line can be read and the output file can be
        ' opened for output; opening it this way creates or empties the output file before the
        ' run.
        Dim Line As String
        CheckIOFiles = False
        'Zeilenweise aus Datei lesen
        Try
            FileOpen(10, MNA.InputFile, OpenMode.Input)
            Line = LineInput(10)
            FileClose(10)
        Catch
            MsgBox(All_Labels(4054, language))
            FileClose(10)
            Exit Function
        End Try

        Try
            FileOpen(10, MNA.OutputFile, OpenMode.Output)
            FileClose(10)
        Catch
            MsgBox(All_Labels(4055, language))
            FileClose(10)
            Exit Function
        End Try
        CheckIOFiles = True
    End Function

#End Region

#Region "public Services"

    ReadOnly Property ControllerInputFile() As String
        Get
            ControllerInputFile = MNA.InputFile
        End Get
    End Property
    ReadOnly Property TargetVariablesCount() As Integer
        Get
            TargetVariablesCount = MNA.ZielAnzNum
        End Get
    End Property
    ''' <summary>
    ''' The target's output number is passed as the position within the active predicted list, and
    ''' the register-file column found there is returned.
    ''' </summary>
    ReadOnly Property TargetVariableParameterIndex(ByVal index As Integer) As Integer
        Get
            TargetVariableParameterIndex = ActivePredictedVariableFileColumnIndex(MNA.RegelgroesseZuord(index))
        End Get
    End Property
    ReadOnly Property TargetVariableFileIndex(ByVal i As Integer) As Integer
        Get
            TargetVariableFileIndex = MNA.SollwertZuord(i)
        End Get
    End Property
    ''' <summary>
    ''' Counts targets whose output shift is one step behind MNA's current shift, the same rule used
    ''' for active predicted variables.
    ''' </summary>
    ReadOnly Property ActiveTargetVariablesCount() As Integer
        Get
            Dim neu As Integer = 0
            For i As Integer = 1 To TargetVariablesCount
                Dim ia As Integer = MNA.RegelgroesseZuord(i)
                Dim VarShift As Integer = PredictedVariableShift(ia)

                If VarShift = ActualRecordShift - 1 Then
                    neu += 1
                End If
            Next i
            ActiveTargetVariablesCount = neu
        End Get
    End Property
    ''' <summary>
    ''' Walks the targets with that rule and returns the last-net layer position of the index-th
    ''' active target's output.
    ''' </summary>
    ReadOnly Property ActiveTargetVariableParameterIndex(ByVal index As Integer) As Integer
        Get
            Dim neu As Integer = 0
            For i As Integer = 1 To TargetVariablesCount

                Dim ia As Integer = MNA.RegelgroesseZuord(i)
                Dim VarShift As Integer = PredictedVariableShift(ia)
                If VarShift = ActualRecordShift - 1 Then
                    neu += 1
                End If
                If neu = index Then ActiveTargetVariableParameterIndex = PredictedVariableParameterIndex(ia) : Exit For
            Next i
        End Get
    End Property

#End Region

#Region "Language-Interface"

    ''' <summary>
    ''' Sets every caption from All_Labels for the current language; Button1 and Button3 share one
    ''' text, as do Label3 and Label4.
    ''' </summary>
    Sub SetLabels()
        Me.Text = All_Labels(4001, language)
        Me.Button1.Text = All_Labels(4002, language)
        Me.Button2.Text = All_Labels(4003, language)
        Me.Button3.Text = All_Labels(4002, language)
        Me.Button4.Text = All_Labels(4004, language)
        Me.Button5.Text = All_Labels(4007, language)
        Me.Button15.Text = All_Labels(4006, language)
        Me.Button21.Text = All_Labels(4008, language)
        Me.Button25.Text = All_Labels(4009, language)
        Me.Button27.Text = All_Labels(4005, language)
        Me.TabPage1.Text = All_Labels(4010, language)
        Me.TabPage2.Text = All_Labels(4011, language)
        Me.TabPage4.Text = All_Labels(4012, language)
        Me.TabPage5.Text = All_Labels(4013, language)
        Me.TabPage6.Text = All_Labels(4014, language)
        Me.GroupBox1.Text = All_Labels(4016, language)
        Me.GroupBox2.Text = All_Labels(4015, language)
        Me.GroupBox10.Text = All_Labels(4017, language)
        Me.GroupBox11.Text = All_Labels(4018, language)
        Me.GroupBox12.Text = All_Labels(4019, language)
        Me.Label1.Text = All_Labels(2723, language)
        Me.Label2.Text = All_Labels(2717, language)
        Me.Label3.Text = All_Labels(2716, language)
        Me.Label4.Text = All_Labels(2716, language)
        Me.Label5.Text = All_Labels(810, language)
        Me.Label6.Text = All_Labels(4020, language)
        Me.Label8.Text = All_Labels(4021, language)
        Me.Label9.Text = All_Labels(4022, language)
        Me.Label10.Text = All_Labels(4023, language)
        Me.Label11.Text = All_Labels(4024, language)
        Me.Label12.Text = All_Labels(4025, language)
        Me.Label13.Text = All_Labels(4026, language)
        Me.Label14.Text = All_Labels(4027, language)
    End Sub

#End Region

End Class
