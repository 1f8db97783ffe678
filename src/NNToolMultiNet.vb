' Combines several networks into one chain and drives it for batch prediction and record-by-record
' control. Each slot of the 1-based array alle_netze holds either an NNToolNet (type 1) or an
' NNUserModule (type 2), reached by late binding. MultiNetFunction runs slot 1 on the caller's
' inputs, then builds every later slot's input from the outputs of up to three earlier slots, and
' appends the outputs of flagged slots into one overall vector. MN_save and MN_load persist the
' chain, the input-file column mapping and the register/controller settings in one fixed order,
' and MultinetInit must size the scratch buffers before any evaluation. For control, each
' semicolon-separated record is shifted into the history table Reg and filtered, the offset is
' smoothed by OffSetComp, and Controller searches the allowed input ranges to bring predicted
' outputs toward register setpoints.
Option Strict Off
Imports VB = Microsoft.VisualBasic
Imports System
Friend Class NNToolMultiNet
	Public Version As Integer = 17 '2.3.1 97
    Public fileinputs As Integer, fileoutputs As Integer
    ''' <summary>
    ''' Cleared at the start of OpenInputFile and set True only once file number 143 has been opened
    ''' on one of the candidate paths.
    ''' </summary>
    Public InputFileLoaded As Boolean
    Public inputlen As Integer
    ''' <summary>
    ''' Set to 1 to make MultiNetPrognoseInputfile drive an Excel sheet through late-bound COM; any
    ''' other value skips Excel.
    ''' </summary>
    Public MNPrognose_Excel As Integer
    ''' <summary>
    ''' Set to 1 to make MultiNetPrognoseInputfile write one result line per data row to
    ''' MultiNetOutputFilename.
    ''' </summary>
    Public MNPrognose_OutFile As Integer
    ''' <summary>
    ''' Set to 1 to make MultiNetPrognoseInputfile compare predictions with the measured columns and
    ''' fill results, Korr, AbsErr, RelErr and PredictionQuality.
    ''' </summary>
    Public MNPrognose_Error As Integer
    ''' <summary>
    ''' Set False at the start of MN_load and True only at its end, so an exception while reading
    ''' leaves it False and MultiNetLoad then shows its message.
    ''' </summary>
    Public MultiNetLoaded As Boolean
    Public MultinetName As String
    ''' <summary>
    ''' Index of the slot that change_net and change_UserModule overwrite; the caller must set it
    ''' before calling them.
    ''' </summary>
    Public NetNumber As Integer
    ''' <summary>
    ''' Becomes 1 when any net input taken from the current record is an empty string;
    ''' EvaluateRecord and TransferRecord then skip evaluation.
    ''' </summary>
    Public RecordIncomplete As Integer
    ''' <summary>
    ''' 1-based data row, counted after the header lines, that GetInputRecord,
    ''' RegisterGetFirstRecord and RegisterGetRecord skip forward to.
    ''' </summary>
    Public RecordNumber As Integer
    ''' <summary>
    ''' Filled by MultiNetPrognoseInputfile: for output k of the last net, column 2k-1 holds the
    ''' measured text and column 2k the prediction; rows are packed per output, so row r is that
    ''' output's r-th record with a measured value.
    ''' </summary>
    Public results(,) As String
    ''' <summary>
    ''' Per output of the last net, the number of rows in results that hold data; also the divisor
    ''' for the mean errors.
    ''' </summary>
    Public outcount() As Integer
    Public outcountges() As Integer
    Public Korr() As Double
    Public AbsErr() As Double
    Public RelErr() As Double
    ''' <summary>
    ''' DataSetpointer(r, k) gives the data-row index of the input file behind row r of results for
    ''' output k.
    ''' </summary>
    Public DataSetpointer(,) As Integer
    ''' <summary>
    ''' akoef and bkoef receive the coefficients from NNToolNet.ausgleichsgerade for each numeric
    ''' output; only bkoef feeds PredictionQuality, with thresholds 0.4 and 0.7.
    ''' </summary>
    Public akoef() As Double
    Public bkoef() As Double
    ''' <summary>
    ''' 0, 1 or 2 per output of the last net, raised from 0 by the thresholds in
    ''' MultiNetPrognoseInputfile.
    ''' </summary>
    Public PredictionQuality() As Integer
    ''' <summary>
    ''' 1-based, slot 0 unused; declared Object so that with Option Strict Off the same calls reach
    ''' NNToolNet and NNUserModule members at run time.
    ''' </summary>
    Private alle_netze() As Object
    Private alle_netze_count As Integer
    ''' <summary>
    ''' 1 for an NNToolNet, 2 for an NNUserModule; MN_load creates nothing for any other value,
    ''' leaving the slot Nothing.
    ''' </summary>
    Private alle_netze_typ() As Integer
    ''' <summary>
    ''' alle_netze_inputquelle(k, n), k = 1..3, is the slot whose outputs form part k of slot n's
    ''' input; 0 means unused. The slot index is the last dimension so that ReDim Preserve can grow
    ''' it.
    ''' </summary>
    Private alle_netze_inputquelle(,) As Integer
    Private alle_netze_FileInputParameter() As Integer
    Private alle_Netze_xin() As String
    Private alle_netze_yout() As String
    ''' <summary>
    ''' Cache written by AllOutputCounts each time it runs.
    ''' </summary>
    Private alle_outputs_anz As Integer
    Private mnapplication As String
    ''' <summary>
    ''' FileInpzuord(i) is the input-file column feeding net input i, FileOutzuord(o) the column
    ''' holding the target for output o of the last net; both are built from the column types.
    ''' </summary>
    Private FileInpzuord() As Integer
    Private FileOutzuord() As Integer
    Private intermediate_inputs() As String
    ''' <summary>
    ''' For each slot, the position in intermediate_outputs just before its first output;
    ''' MultiNetFunction writes it on every call.
    ''' </summary>
    Private intermediate_output_index() As Integer
    ''' <summary>
    ''' Every slot's outputs laid end to end in slot order during one MultiNetFunction call, so
    ''' later slots can pick up any earlier slot's results.
    ''' </summary>
    Private intermediate_outputs() As String
    ''' <summary>
    ''' Largest input or output count over all slots, set by MultinetInit; sizes the shared per-net
    ''' buffers XinCalc and alle_netze_yout.
    ''' </summary>
    Private MaxVectorLength As Integer
    ''' <summary>
    ''' Number of lines before the data rows; the column names are on the last of them.
    ''' InputFile_analyse sets it to 1.
    ''' </summary>
    Private MNInputFileNamenZeile As Integer
    Private MNInputFileSpaltenCount As Integer
    Private MNInputfileSpaltennamen() As String
    ''' <summary>
    ''' Per input-file column: a positive value k feeds net input k, a negative value -k holds the
    ''' measured value for output k of the last net, and 0 is ignored.
    ''' </summary>
    Private MNInputFileSpaltentyp() As Integer
    ''' <summary>
    ''' Slot used as the input net for sizing xinputvector; InputFile_analyse sets it to the first
    ''' slot without a first input source.
    ''' </summary>
    Private MNInputnetz As Integer
    Private MultiNetInputFilename As String
    Private MultiNetOutputFilename As String
    ''' <summary>
    ''' A value greater than 0 puts that slot's outputs into the overall output vector, in slot
    ''' order.
    ''' </summary>
    Private OutputNetzNummer() As Integer
    Private path As String
    ''' <summary>
    ''' Fields of the line currently being parsed, 1-based by column.
    ''' </summary>
    Private Record() As String
    ''' <summary>
    ''' Input buffer passed to each slot in MultiNetFunction; entries beyond a slot's input count
    ''' keep text from earlier slots.
    ''' </summary>
    Private XinCalc() As String
    ''' <summary>
    ''' Current multinet input as text; MN_load sizes it to the input count of slot MNInputnetz, and
    ''' record readers and MultiNetInput fill it.
    ''' </summary>
    Private xinputvector() As String
    ''' <summary>
    ''' Overall outputs of the last MultiNetEval, sized to AllOutputCounts by MN_load.
    ''' </summary>
    Private youtputvector() As String
    ''' <summary>
    ''' Greater than 0 when the saved file carries the register section; SetRegisterLen sets it to
    ''' 1.
    ''' </summary>
    Public Register As Integer
    ''' <summary>
    ''' Number of history rows kept in Reg, one more than the largest shift.
    ''' </summary>
    Public RegisterLen As Integer
    Public MultiNetRegisterFilename As String
    Public MNRegisterFileSpaltenCount As Integer
    Private MNRegisterFileSpaltennamen() As String
    ''' <summary>
    ''' RegInpzuord(i) is the register column for net input i and RegOutzuord(o) the column for
    ''' output o; RegInpShift and RegOutShift say how many records back the value is taken.
    ''' </summary>
    Private RegInpzuord() As Integer
    Private RegOutzuord() As Integer
    Private RegInpShift() As Integer
    Private RegOutShift() As Integer
    ''' <summary>
    ''' Reg(row, column): row 1 is the newest record and row r is r-1 records older; GetRecord and
    ''' RegisterGetRecord move every row down one before storing the new record.
    ''' </summary>
    Private Reg(,) As String
    ''' <summary>
    ''' Smallest input shift, starting from RegisterLen, so that in RegisterGetFirstRecord and
    ''' RegisterGetRecord the least-delayed input reads row 1.
    ''' </summary>
    Private MinInputShift As Integer
    ''' <summary>
    ''' Measured values for the outputs of the last net, read from the register columns in
    ''' RegOutzuord.
    ''' </summary>
    Private yOutTargetVector() As String
    ''' <summary>
    ''' Text of the first field of the record read by RegisterGetFirstRecord or GetFirstRecord.
    ''' </summary>
    Public RegisterZeit As String
    Public ZielAnzNum As Integer
    ''' <summary>
    ''' Regelgroesse(i) is a position in the overall output vector whose prediction ZielFu compares
    ''' with setpoint i.
    ''' </summary>
    Private Regelgroesse() As Integer
    ''' <summary>
    ''' Sollwert(i) is the register column whose value in the newest row is setpoint i.
    ''' </summary>
    Private Sollwert() As Integer
    ''' <summary>
    ''' In ZielFu, type 1 ignores predictions below the setpoint and type 3 ignores those above; any
    ''' other value penalises both directions.
    ''' </summary>
    Private SollwertTyp() As Integer
    ''' <summary>
    ''' Weight of each squared deviation in ZielFu; MN_load sets all to 1 before reading the
    ''' optional list at the end of the file.
    ''' </summary>
    Public ZielFuGew() As Double
    Public StellAnzNum As Integer
    ''' <summary>
    ''' StellGroesse(i) is the net input the controller may vary; StellMin and StellMax bound it,
    ''' and Stellvalue holds the values Controller returns.
    ''' </summary>
    Private StellGroesse() As Integer
    Private StellMin() As Double
    Private StellMax() As Double
    Private Stellvalue() As Double
    ''' <summary>
    ''' Raw semicolon-separated record parsed by GetFirstRecord and GetRecord; the record properties
    ''' set it.
    ''' </summary>
    Public linestring As String
    ''' <summary>
    ''' Running offset per output of the last net, smoothed by OffSetComp and added to predictions
    ''' in ZielFu and PrognoseGr; GetFirstRecord resets it.
    ''' </summary>
    Private yOffSetComp() As String
    ''' <summary>
    ''' Weight of the newest deviation in OffSetComp's smoothing; MN_load reads it from the register
    ''' section.
    ''' </summary>
    Public OffSetAlpha As Double
    ''' <summary>
    ''' Weight of the previous filtered value in GetRecord's input filter; 0 passes new readings
    ''' through unchanged.
    ''' </summary>
    Public InputFilter As Double
    ''' <summary>
    ''' Upper limit on outer iterations of Controller.
    ''' </summary>
    Public MaxIterationen As Integer
    ''' <summary>
    ''' Reset to 0 by GetRecord and set to -10000 minus the column number of a rejected register
    ''' column; the last rejected column wins.
    ''' </summary>
    Public MNErrorcode As Integer
    Private LineRecord As String
    Private NNCSerrcode As Integer
    ''' <summary>
    ''' After TransferRecord: the run count from 1 to 10000, wrapping to 1; an MNErrorcode; -100000
    ''' when the record was incomplete; or -1 after a runtime error.
    ''' </summary>
    Public NNCSerrcounter As Integer
    Private inpanz As Integer
    Private outanz As Integer
    Public xinp() As String
    Public YRegel() As String
    ''' <summary>
    ''' The caller sets it True so the next record fills the whole register; the record properties
    ''' then set it False.
    ''' </summary>
    Public FirstRecordYes As Boolean
    ''' <summary>
    ''' 100 times the square root of the final ZielFu value, set by regler.
    ''' </summary>
    Public Restabw As Double
    ''' <summary>
    ''' Reciprocal of Controller's final cost ratio, set by regler only when that ratio is not 0.
    ''' </summary>
    Public Reduktionsfaktor As Double
    Public Iterationsschritte As Integer
    ''' <summary>
    ''' Largest shift among the controller inputs; GetFirstRecord sets it and GetRecord reads input
    ''' rows relative to it, so the most delayed controller input comes from row 1.
    ''' </summary>
    Private ActualRecordShift As Integer

    ''' <summary>
    ''' Appends a network file at the end of the chain only if NNToolNet reports it loaded; the new
    ''' slot has type 1, no input sources and no output flag, because Preserve fills new entries
    ''' with 0.
    ''' </summary>
    Public Sub add_net(ByRef FileName As String)
        Dim newnet As NNToolNet = New NNToolNet
        Dim app As String, path As String
        path = NNToolNet.pathfile(FileName)
        app = NNToolNet.appfile(FileName)
        newnet.NNLoadF(FileName)
        If newnet.NetzGeladen Then
            alle_netze_count += 1
            ReDim Preserve alle_netze(alle_netze_count)
            alle_netze(alle_netze_count) = newnet
            ReDim Preserve alle_netze_typ(alle_netze_count)
            alle_netze_typ(alle_netze_count) = 1
            ' The slot index is the last dimension here, the only one ReDim Preserve may resize.
            ReDim Preserve alle_netze_inputquelle(3, alle_netze_count)
            ReDim Preserve OutputNetzNummer(alle_netze_count)
        End If
    End Sub
    ''' <summary>
    ''' Replaces slot NetNumber only when the new file loads; otherwise the old net stays and a
    ''' message taken from All_Labels is shown.
    ''' </summary>
    Public Sub change_net(ByRef filename As String)
        Dim newnet As New NNToolNet
        newnet.NNLoadF(filename)
        If newnet.NetzGeladen Then
            alle_netze(NetNumber) = Nothing
            alle_netze(NetNumber) = newnet
        Else
            MsgBox(All_Labels(3701, language))
        End If
    End Sub
    ''' <summary>
    ''' Drops the highest-numbered slot, whatever NetNumber says, keeping the sources and output
    ''' flags of the lower slots.
    ''' </summary>
    Public Sub delete_net()
        alle_netze_count -= 1
        ReDim Preserve alle_netze(alle_netze_count)
        ReDim Preserve alle_netze_inputquelle(3, alle_netze_count)
        ReDim Preserve OutputNetzNummer(alle_netze_count)
    End Sub
    ''' <summary>
    ''' Writes the chain with WriteLine on file number 10, so strings are quoted and read back by
    ''' Input. The order of items must match MN_load exactly, and an empty name writes nothing.
    ''' </summary>
    Public Sub MN_save(ByRef spfile As String)     '1.67 27 2.2 46
        Dim i As Integer, j As Integer, outputlen As Integer
        If spfile = "" Then Exit Sub
        FileOpen(10, spfile, OpenMode.Output)
        WriteLine(10, alle_netze_count)
        ' Per slot, only folder, application name and type are stored; MN_load rebuilds the file
        ' name with a .dsc or .mod extension.
        For i = 1 To alle_netze_count
            WriteLine(10, alle_netze(i).path)
            WriteLine(10, alle_netze(i).applicationname)
            WriteLine(10, alle_netze_typ(i))
        Next
        For i = 1 To alle_netze_count
            For j = 1 To 3
                WriteLine(10, alle_netze_inputquelle(j, i))
            Next
        Next
        WriteLine(10, MultiNetInputFilename)
        WriteLine(10, MNInputFileSpaltenCount)
        For i = 1 To MNInputFileSpaltenCount
            WriteLine(10, MNInputFileSpaltentyp(i))
        Next
        For i = 1 To MNInputFileSpaltenCount
            WriteLine(10, MNInputfileSpaltennamen(i))
        Next
        WriteLine(10, MNInputnetz)
        WriteLine(10, MNInputFileNamenZeile)
        For i = 1 To alle_netze_count
            WriteLine(10, OutputNetzNummer(i))
        Next
        WriteLine(10, fileinputs)
        WriteLine(10, fileoutputs)
        WriteLine(10, MultiNetOutputFilename)

        WriteLine(10, Register)
        ' Register lists are written with net 1's input count and the last slot's output count;
        ' MN_load reads them back with the same two counts, so the chain must not change between
        ' building and saving them.
        inputlen = alle_netze(1).InputCount 'MultiNetInputCount
        outputlen = alle_netze(alle_netze_count).OutputCount 'MultiNetOutputCount
        ' The register and controller section is written only when Register > 0, and MN_load reads
        ' it under the same condition.
        If (Register > 0) Then
            WriteLine(10, RegisterLen)
            WriteLine(10, MultiNetRegisterFilename)
            WriteLine(10, MNRegisterFileSpaltenCount)
            For i = 1 To MNRegisterFileSpaltenCount
                WriteLine(10, MNRegisterFileSpaltennamen(i))
            Next
            For i = 1 To inputlen
                WriteLine(10, RegInpzuord(i))
            Next
            For i = 1 To outputlen
                WriteLine(10, RegOutzuord(i))
            Next
            For i = 1 To inputlen
                WriteLine(10, RegInpShift(i))
            Next
            For i = 1 To outputlen
                WriteLine(10, RegOutShift(i))
            Next
            WriteLine(10, ZielAnzNum)
            For i = 1 To ZielAnzNum
                WriteLine(10, Regelgroesse(i))
            Next
            For i = 1 To ZielAnzNum
                WriteLine(10, Sollwert(i))
            Next
            For i = 1 To ZielAnzNum
                WriteLine(10, SollwertTyp(i))
            Next
            WriteLine(10, StellAnzNum)
            For i = 1 To StellAnzNum
                WriteLine(10, StellGroesse(i))
            Next
            For i = 1 To StellAnzNum
                WriteLine(10, StellMin(i))
            Next
            For i = 1 To StellAnzNum
                WriteLine(10, StellMax(i))
            Next
            ' InputFilter, OffSetAlpha and MaxIterationen, then the weights, close the section;
            ' MN_load treats the weights as optional.
            WriteLine(10, InputFilter)
            WriteLine(10, OffSetAlpha)
            WriteLine(10, MaxIterationen)
            For i = 1 To ZielAnzNum
                WriteLine(10, ZielFuGew(i))
            Next
        End If
        FileClose(10)
        MultinetName = spfile
    End Sub
    ''' <summary>
    ''' Reads the layout written by MN_save through file number 100, assigning LineInput text to
    ''' Integer fields by implicit conversion. Slot files are looked up first in their stored folder
    ''' and then next to the chain file. A slot that fails both attempts keeps its empty object,
    ''' shows a message, and loading continues.
    ''' </summary>
    Private Sub MN_load(ByRef spfile As String)     'loads mn-files 1.67 25, 1.95 46, 2.23 84, 2.31 87
        Dim IOpath As String
        Dim i As Integer, j As Integer, outputlen As Integer
        Dim newnet As New NNToolNet
        Dim NNUserModule1 As New NNUserModule
        MultiNetLoaded = False
        IOpath = NNToolNet.pathfile(spfile)
        FileOpen(100, spfile, OpenMode.Input)
        Input(100, alle_netze_count)
        ' Plain ReDim discards any earlier chain, so loading replaces rather than extends.
        ReDim alle_netze(alle_netze_count)
        ReDim alle_netze_typ(alle_netze_count)
        ReDim alle_netze_inputquelle(3, alle_netze_count)
        ReDim OutputNetzNummer(alle_netze_count)
        For i = 1 To alle_netze_count
            Dim netpath As String, netapplication As String

            netpath = ""
            netapplication = ""
            Input(100, netpath)
            Input(100, netapplication)
            alle_netze_typ(i) = LineInput(100)
            ' Slot objects exist only for types 1 and 2; the arrays stay sized for every slot.
            If alle_netze_typ(i) = 1 Then
                alle_netze(i) = New NNToolNet
                With alle_netze(i)
                    Dim FName As String, ok As Boolean
                    ' First attempt uses the stored folder; the fallback below uses the folder of
                    ' the chain file, so a chain moved together with its nets still loads.
                    FName = netpath & "\" & netapplication & ".dsc"
                    ok = .nnloadf(FName)
                    If ok Then
                        .path = NNToolNet.pathfile(FName)
                        .applicationname = NNToolNet.appfile(FName)
                    Else
                        FName = NNToolNet.pathfile(spfile) & "\" & netapplication & ".dsc"
                        ok = .nnloadf(FName)
                        If ok Then
                            .path = NNToolNet.pathfile(FName)
                            .applicationname = NNToolNet.appfile(FName)
                        Else
                            MsgBox(All_Labels(3703, language) & netapplication)
                        End If
                    End If
                End With
            End If
            If alle_netze_typ(i) = 2 Then
                alle_netze(i) = New NNUserModule
                With alle_netze(i)
                    Dim FName As String, ok As Boolean
                    FName = netpath & "\" & netapplication & ".mod"
                    ok = .umloadf(FName)
                    If ok Then
                        .path = NNToolNet.pathfile(FName)
                        .applicationname = NNToolNet.appfile(FName)
                    Else
                        FName = NNToolNet.pathfile(spfile) & "\" & netapplication & ".mod"
                        ok = .umloadf(FName)
                        If ok Then
                            .path = NNToolNet.pathfile(FName)
                            .applicationname = NNToolNet.appfile(FName)
                        Else
                            MsgBox(All_Labels(3703, language) & netapplication)
                        End If
                    End If
                End With
            End If
        Next
        For i = 1 To alle_netze_count
            For j = 1 To 3
                alle_netze_inputquelle(j, i) = LineInput(100)
            Next
        Next
        Input(100, MultiNetInputFilename)
        ' If the stored name cannot be opened and read, CheckIOFile rewrites it to the same name
        ' and extension inside the chain file's folder.
        CheckIOFile(MultiNetInputFilename, IOpath)
        MNInputFileSpaltenCount = LineInput(100)
        ReDim MNInputFileSpaltentyp(MNInputFileSpaltenCount)
        ReDim MNInputfileSpaltennamen(MNInputFileSpaltenCount)

        For i = 1 To MNInputFileSpaltenCount
            MNInputFileSpaltentyp(i) = LineInput(100)
        Next
        For i = 1 To MNInputFileSpaltenCount
            Input(100, MNInputfileSpaltennamen(i))
        Next
        MNInputnetz = LineInput(100)
        MNInputFileNamenZeile = 1 'default value
        MNInputFileNamenZeile = LineInput(100)
        For i = 1 To alle_netze_count
            OutputNetzNummer(i) = LineInput(100)
        Next

        fileinputs = LineInput(100) 'fileinputs
        fileoutputs = LineInput(100) 'fileoutputs
        Input(100, MultiNetOutputFilename)
        CheckIOFile(MultiNetOutputFilename, IOpath)

        ' Reads counts from the slots just loaded, so a slot that failed to load throws here.
        inputlen = NetInputCounts(1)
        outputlen = NetOutputCounts(alle_netze_count)
        Register = LineInput(100)

        If (Register > 0) Then
            RegisterLen = LineInput(100)
            Input(100, MultiNetRegisterFilename)
            CheckIOFile(MultiNetRegisterFilename, IOpath)
            MNRegisterFileSpaltenCount = LineInput(100)
            ReDim MNRegisterFileSpaltennamen(MNRegisterFileSpaltenCount)

            For i = 1 To MNRegisterFileSpaltenCount
                Input(100, MNRegisterFileSpaltennamen(i))
            Next

            ReDim RegInpzuord(inputlen)
            ReDim RegOutzuord(outputlen)
            ReDim RegInpShift(inputlen)
            ReDim RegOutShift(outputlen)

            For i = 1 To inputlen
                RegInpzuord(i) = LineInput(100)
            Next
            For i = 1 To outputlen
                RegOutzuord(i) = LineInput(100)
            Next

            For i = 1 To inputlen
                RegInpShift(i) = LineInput(100)
            Next
            For i = 1 To outputlen
                RegOutShift(i) = LineInput(100)
            Next

            ZielAnzNum = 0
            StellAnzNum = 0

            ZielAnzNum = LineInput(100)
            ReDim Regelgroesse(ZielAnzNum)
            ReDim Sollwert(ZielAnzNum)
            ReDim SollwertTyp(ZielAnzNum)
            ReDim ZielFuGew(ZielAnzNum)
            For i = 1 To ZielAnzNum
                Regelgroesse(i) = LineInput(100)
            Next
            For i = 1 To ZielAnzNum
                Sollwert(i) = LineInput(100)
            Next
            For i = 1 To ZielAnzNum
                SollwertTyp(i) = LineInput(100)
            Next
            ' Weights default to 1 so that files ending before the weight list still give every
            ' setpoint equal weight.
            For i = 1 To ZielAnzNum
                ZielFuGew(i) = 1
            Next
            StellAnzNum = LineInput(100)
            ReDim StellGroesse(StellAnzNum)
            ReDim StellMin(StellAnzNum)
            ReDim StellMax(StellAnzNum)
            For i = 1 To StellAnzNum
                StellGroesse(i) = LineInput(100)
            Next
            For i = 1 To StellAnzNum
                Input(100, StellMin(i))
            Next
            For i = 1 To StellAnzNum
                Input(100, StellMax(i))
            Next
            InputFilter = 0.0#
            OffSetAlpha = 0.2 'Default 86
            Input(100, InputFilter)
            Input(100, OffSetAlpha)
            MaxIterationen = 200 'Default 200 86
            MaxIterationen = LineInput(100)
            ' The weight list is read only if data remains.
            If Not EOF(100) Then
                For i = 1 To ZielAnzNum
                    Input(100, ZielFuGew(i))
                Next
            End If


        End If
        FileClose(100)
        ' Buffer sizes depend on all slots, so MultinetInit runs only after the last slot is
        ' loaded.
        MultinetInit() 'Initialisierung für die richtige Vektorlänge
        MultinetName = spfile

        ' xinputvector follows the input net chosen by MNInputnetz, while youtputvector covers
        ' every flagged slot's outputs.
        inputlen = NetInputCounts(InputNetIndex)
        ReDim xinputvector(inputlen)
        ReDim youtputvector(AllOutputCounts)
        MultiNetLoaded = True 'netloaded im Datum zeigt, dass alles ok ist
    End Sub

    ''' <summary>
    ''' Reads the input file's column header in two passes over file number 200: the first counts
    ''' the fields in the first line, the second splits it into names. Empty names become
    ''' "Parameter_" plus the column number. Errors such as a missing file or a line with no
    ''' semicolon close the file and show a message.
    ''' </summary>
    Public Sub InputFile_analyse() 'analysiert Inputfile
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim zeile As String
        Dim Input_spalten As Integer
        Dim spaltenl As Integer
        Dim spaltenlanglayer As Integer
        Dim spaltenbreite As Integer
        Dim spaltennamelayer As String
        Dim maxspaltenl As Integer
        On Error GoTo inputoutofindex
        Dim filename As String
        filename = MultiNetInputFilename
        MNInputFileNamenZeile = 1
        FileOpen(200, filename, OpenMode.Input)
        For j = 1 To MNInputFileNamenZeile - 1 'Zeilen vor den Spaltennamen überlesen
            zeile = LineInput(200)
        Next
        Input_spalten = 0 'variable zeilenlänge in spalten ausdrücken
        maxspaltenl = 0
        i = i + 1 '1. Zeile lesen, um Spaltenanzahl zu beobachten
        zeile = LineInput(200)
        zeile = NNToolNet.StringNormalizer(zeile)
        spaltenl = Len(zeile)
        If spaltenl > maxspaltenl Then
            maxspaltenl = spaltenl
        End If
        k = 1
        spaltenlanglayer = 0
        ' The search starts one character after the previous hit, so each pass counts one
        ' semicolon and the final miss counts the last field; "a;b;c" gives 3.
        Do While k > 0
            k = InStr(k + 1, zeile, ";")
            spaltenlanglayer = spaltenlanglayer + 1
        Loop

        If spaltenlanglayer > Input_spalten Then
            Input_spalten = spaltenlanglayer
        End If
        ' The decrement and the increment below cancel, so the column count equals the field
        ' count.
        Input_spalten = Input_spalten - 1
        MNInputFileSpaltenCount = Input_spalten + 1
        FileClose(200)

        Dim indexer As Integer
        ReDim MNInputfileSpaltennamen(MNInputFileSpaltenCount)
        ReDim MNInputFileSpaltentyp(MNInputFileSpaltenCount)
        FileOpen(200, filename, OpenMode.Input)
        For j = 1 To MNInputFileNamenZeile - 1
            zeile = LineInput(200)
        Next
        zeile = LineInput(200)
        zeile = NNToolNet.StringNormalizer(zeile)
        spaltenl = Len(zeile)
        indexer = InStr(1, zeile, ";")
        ' With no semicolon in the line indexer is 0, Left gets -1 and raises, which jumps to the
        ' error handler.
        spaltennamelayer = Left(zeile, indexer - 1)
        If spaltennamelayer = "" Then spaltennamelayer = "Parameter_1"
        MNInputfileSpaltennamen(1) = spaltennamelayer
        For k = 2 To MNInputFileSpaltenCount - 1
            Dim filesplit As Integer
            filesplit = InStr(indexer + 1, zeile, ";")
            spaltenbreite = filesplit - indexer - 1

            If spaltenbreite >= 0 Then

                spaltennamelayer = Mid(zeile, indexer + 1, spaltenbreite)
                If spaltennamelayer = "" Then spaltennamelayer = "Parameter_" & k
                MNInputfileSpaltennamen(k) = spaltennamelayer
                indexer = filesplit
            End If
        Next
        ' After the loop k equals MNInputFileSpaltenCount, so the last name goes into the last
        ' slot; for "a;b;c" the loop runs once for k = 2 and leaves k at 3.
        If spaltenbreite >= 0 Then

            spaltenbreite = spaltenl - indexer
            spaltennamelayer = Right(zeile, spaltenbreite)
            If spaltennamelayer = "" Then spaltennamelayer = "Parameter_" & MNInputFileSpaltenCount
            MNInputfileSpaltennamen(k) = spaltennamelayer
        End If

        FileClose(200)
        ' The first slot whose first input source is 0 becomes the input net; if every slot has a
        ' source, MNInputnetz keeps its value.
        For j = 1 To alle_netze_count 'Netz ohne Inputquelle ist das Inputnetz
            If alle_netze_inputquelle(1, j) = 0 Then
                MNInputnetz = j
                Exit Sub
            End If
        Next
        Exit Sub
inputoutofindex:
        FileClose(200)
        MsgBox(All_Labels(3704, language))
    End Sub

    Public ReadOnly Property NetCounts() As Integer 'netcounts in 2.1 durch NetzAnzahl ersetzt, weil 2.3 Zugriff auf NNToolMN aus NNToolNetDyn eingeführt wurde und dies NetCounts schon enthielt.
        Get
            NetCounts = alle_netze_count
        End Get
    End Property

    Public ReadOnly Property MultiNetMaxVectorlen() As Integer
        Get
            MultiNetMaxVectorlen = MaxVectorLength
        End Get
    End Property

    Private Overloads Sub MultiNetFunction_old(ByRef xin As String(), ByRef yout As String())

        Dim Netzn As Integer, i As Integer, outputlength As Integer
        For Netzn = 1 To alle_netze_count
            alle_netze(Netzn).NNFunction(xin, yout)
            outputlength = alle_netze(Netzn).OutputCount
            For i = 1 To outputlength
                xin(i) = yout(i)
            Next
        Next

    End Sub

    '2.2 neue Funktion, Steuerung der parallelen Ausführung
    Public Overloads Sub MultiNetFunction(ByRef xin As String(), ByRef youtges As String())
        Dim i As Integer, outputlength As Integer, Netzn As Integer, quelle As Integer
        Dim jstart As Integer, k As Integer
        Dim inputlength As Integer
        Dim j As Integer 'outputstart index, istart als anfangsindex eines Vektors
        Dim jges As Integer, jgesges As Integer   'outputstart index, istart als anfangsindex des Gesamtvektors

        inputlength = alle_netze(1).InputCount  'inputlength
        For Netzn = 1 To inputlength
            XinCalc(Netzn) = xin(Netzn)
        Next
        alle_netze(1).NNFunction(XinCalc, alle_netze_yout)

        intermediate_output_index(1) = 0
        outputlength = alle_netze(1).OutputCount
        ' Running end of intermediate_outputs; slot 1 starts at 0.
        jgesges = outputlength 'output_counts(netzn)
        For i = 1 To outputlength
            intermediate_outputs(i) = alle_netze_yout(i)
        Next

        If OutputNetzNummer(1) > 0 Then
            For i = 1 To outputlength
                youtges(i) = alle_netze_yout(i)
            Next
            ' If slot 1 is not flagged jges stays 0 and the first flagged slot starts at position
            ' 1.
            jges = outputlength
        End If

        For Netzn = 2 To alle_netze_count
            j = 0
            ' Sources are concatenated in order k = 1..3. Example: slot 1 has 3 outputs and slot 2
            ' has 2; sources (2, 1, 0) for slot 3 give XinCalc = slot 2's two outputs, then slot
            ' 1's three, with jstart 3 for slot 2 and 0 for slot 1.
            For k = 1 To 3 'inputquelle)
                quelle = alle_netze_inputquelle(k, Netzn)
                If quelle > 0 Then
                    jstart = intermediate_output_index(quelle)
                    outputlength = alle_netze(quelle).OutputCount
                    For i = 1 To outputlength
                        j = j + 1
                        XinCalc(j) = intermediate_outputs(jstart + i)
                    Next i
                End If
            Next
            For i = 1 To MaxVectorLength
            Next i
            alle_netze(Netzn).NNFunction(XinCalc, alle_netze_yout)
            outputlength = alle_netze(Netzn).OutputCount
            ' The offset is recorded before appending, so later slots find this slot's outputs at
            ' offset + 1 onward.
            intermediate_output_index(Netzn) = jgesges
            For i = 1 To outputlength
                intermediate_outputs(jgesges + i) = alle_netze_yout(i)
            Next
            jgesges += outputlength
            If OutputNetzNummer(Netzn) > 0 Then
                For i = 1 To outputlength
                    youtges(i + jges) = alle_netze_yout(i)
                Next
                jges += outputlength
            End If
        Next
    End Sub

    ''' <summary>
    ''' Forward-difference sensitivities of every overall output to each of net 1's inputs. youtges
    ''' first receives the base outputs; each numeric input is then raised by eps times its
    ''' parameter range and the whole chain is run again. Class inputs and non-numeric outputs leave
    ''' 0; dydx must span at least AllOutputCounts by net 1's input count.
    ''' </summary>
    Public Sub MultiNetDeriv(ByRef xin As String(), ByRef youtges As String(), ByRef eps As Double, ByRef dydx(,) As Double)
        Dim i As Integer, k As Integer, inputlength As Integer, xtmpn As Double
        Dim zaehler As Double, nenner As Double
        Dim Inputzuord As Integer
        Dim ydxlen As Integer
        inputlength = alle_netze(1).InputCount  'inputlength
        Dim xinlocal(MaxVectorLength) As String
        ydxlen = AllOutputCounts 'MultiNetOutputCount
        Dim youtgesder(ydxlen) As String
        MultiNetFunction(xin, youtges)

        For k = 1 To inputlength
            For i = 1 To inputlength
                xinlocal(i) = xin(i)
            Next
            For i = 1 To ydxlen
                dydx(i, k) = 0
            Next
            Inputzuord = alle_netze(1).NNInpzuord(k)
            ' NNClnum 0 marks a numeric parameter; only those are varied.
            If alle_netze(1).NNClnum(Inputzuord) = 0 Then
                ' Example: eps 0.01 and range 0..50 give a step of 0.5; moving x from 10 to 10.5
                ' while an output goes from 20 to 21 gives dydx = 2.
                xtmpn = xin(k) + eps * (alle_netze(1).NNMax(Inputzuord) - alle_netze(1).NNMin(Inputzuord)) 'variation in xselected
                xinlocal(k) = xtmpn
                MultiNetFunction(xinlocal, youtgesder)
                For i = 1 To ydxlen
                    If IsNumeric(youtgesder(i)) Then
                        ' Double division, so a zero range gives Infinity or NaN rather than an
                        ' exception.
                        nenner = xtmpn - CDbl(xin(k))
                        zaehler = CDbl(youtgesder(i)) - CDbl(youtges(i))
                        dydx(i, k) = zaehler / nenner
                    End If
                Next i
            End If
        Next k
    End Sub
    ''' <summary>
    ''' Runs MultiNetDeriv and rescales each entry by input range over output range, giving a
    ''' sensitivity in range units; for example dydx 2 with input range 50 and output range 100
    ''' becomes 1.
    ''' </summary>
    Public Sub MultiNetDerivScale(ByRef xin As String(), ByRef youtges As String(), ByRef eps As Double, ByRef dydx_scale(,) As Double)
        MultiNetDeriv(xin, youtges, eps, dydx_scale)
        Dim i As Integer, k As Integer, inputlength As Integer, outpminmax As Double, deltain As Double
        Dim Inputzuord As Integer
        Dim ydxlen As Integer, Clnum As Integer
        inputlength = alle_netze(1).InputCount  'inputlength
        ydxlen = AllOutputCounts 'MultiNetOutputCount

        For k = 1 To inputlength
            Inputzuord = alle_netze(1).NNInpzuord(k)
            Clnum = alle_netze(1).NNClnum(Inputzuord)
            If Clnum = 0 Then
                deltain = alle_netze(1).NNMax(Inputzuord) - alle_netze(1).NNMin(Inputzuord)

                For i = 1 To ydxlen
                    If IsNumeric(youtges(i)) Then
                        ' AllOutputMax and AllOutputMin find the range by the same flagged-slot
                        ' walk that orders youtges, so position i matches.
                        outpminmax = AllOutputMax(i) - AllOutputMin(i)
                        dydx_scale(i, k) = dydx_scale(i, k) * (deltain / outpminmax)

                    End If
                Next i

            End If
        Next k

    End Sub

    ''' <summary>
    ''' Records the chain file's folder in path, which OpenInputFile later uses as a fallback
    ''' folder. The parentheses pass a copy, so MN_load cannot change the caller's string.
    ''' </summary>
    Public Sub MultiNetLoad(ByRef mnafile As String)
        mnapplication = appfile(mnafile)
        path = pathfile(mnafile)
        MN_load((mnafile))
        If Not MultiNetLoaded Then
            MsgBox(All_Labels(3705, language))
        End If
    End Sub

    ''' <summary>
    ''' Returns the text before the last backslash or slash. Example: "C:\a\net.dsc" gives "C:\a".
    ''' </summary>
    Private Function pathfile(ByRef filen As String) As String
        Dim pos As Integer, lastpos As Integer
        pos = 1
        Do While pos > 0
            lastpos = pos
            pos = InStr(pos + 1, Replace(filen, "/", "\"), "\")
        Loop
        ' With no separator lastpos stays 1 and Left gets 0, so the result is an empty string.
        pathfile = Left(filen, lastpos - 1)
    End Function

    ''' <summary>
    ''' Returns the name between the last backslash or slash and the next dot. Example: "C:\a\net.dsc" gives
    ''' "net". With no dot after the name the result is "".
    ''' </summary>
    Private Function appfile(ByRef filen As String) As String
        Dim laenge As Integer, pos As Integer, lastpos As Integer
        pos = 1
        Do While pos > 0
            lastpos = pos
            pos = InStr(pos + 1, Replace(filen, "/", "\"), "\")
        Loop
        ' The dot search starts after the last separator, so dots in folder names are ignored and
        ' the first dot ends the name: "C:\a.b\net.v2.dsc" gives "net".
        laenge = InStr(lastpos + 1, filen, ".") - lastpos - 1
        appfile = ""
        If laenge >= 0 Then
            appfile = Mid(filen, lastpos + 1, laenge)
        End If
    End Function

    ''' <summary>
    ''' Returns the text after the last backslash, extension included: "D:\data\in.csv" gives
    ''' "in.csv". Unlike pathfile and appfile, forward slashes are not treated as separators.
    ''' </summary>
    Private Function AppFileExtension(ByRef filen As String) As String
        Dim laenge As Integer, pos As Integer, lastpos As Integer
        pos = 1
        Do While pos > 0
            lastpos = pos
            pos = InStr(pos + 1, filen, "\")
        Loop
        laenge = Len(filen) - lastpos
        AppFileExtension = ""
        If laenge >= 0 Then
            AppFileExtension = Mid(filen, lastpos + 1, laenge)
        End If
    End Function

    ''' <summary>
    ''' Default property: indexing the object with a slot number returns that slot's stored folder.
    ''' </summary>
    Default Public ReadOnly Property NetName(ByVal i As Integer) As String
        Get
            NetName = alle_netze(i).path
        End Get

    End Property

    Public ReadOnly Property NetApplication(ByVal i As Integer) As String
        Get
            NetApplication = alle_netze(i).applicationname
        End Get

    End Property

    Public ReadOnly Property NetType(ByVal i As Integer) As Integer
        Get
            NetType = alle_netze_typ(i)
        End Get

    End Property
    Public ReadOnly Property NetInputCounts(ByVal i As Integer) As Integer
        Get
            NetInputCounts = alle_netze(i).InputCount
        End Get

    End Property
    Public ReadOnly Property NetOutputCounts(ByVal i As Integer) As Integer
        Get
            NetOutputCounts = alle_netze(i).OutputCount
        End Get

    End Property

    Public Property OutputNetNumber(ByVal i As Integer) As Integer
        Get
            OutputNetNumber = OutputNetzNummer(i)
        End Get
        Set(ByVal Value As Integer)
            OutputNetzNummer(i) = Value
        End Set
    End Property
    Public Property InputFile() As String
        Get
            InputFile = MultiNetInputFilename
        End Get
        Set(ByVal Value As String)
            MultiNetInputFilename = Value
        End Set
    End Property
    Public Property OutputFile() As String
        Get
            OutputFile = MultiNetOutputFilename
        End Get
        Set(ByVal Value As String)
            MultiNetOutputFilename = Value
        End Set
    End Property

    Public Property InputSource(ByVal i As Integer, ByVal j As Integer) As Integer
        Get
            InputSource = alle_netze_inputquelle(i, j)
        End Get
        Set(ByVal Value As Integer)
            alle_netze_inputquelle(i, j) = Value
        End Set
    End Property

    Public Property InputFileColumnCounts() As Integer
        Get
            InputFileColumnCounts = MNInputFileSpaltenCount
        End Get
        Set(ByVal Value As Integer)
            MNInputFileSpaltenCount = Value
        End Set
    End Property
    Public ReadOnly Property InputFileNamesLine() As Integer
        Get
            InputFileNamesLine = MNInputFileNamenZeile
        End Get
    End Property

    Public ReadOnly Property InputFileColumnNames(ByVal i As Integer) As String
        Get
            InputFileColumnNames = MNInputfileSpaltennamen(i)
        End Get
    End Property

    Public Property InputFileColumnTyp(ByVal i As Integer) As Integer
        Get
            InputFileColumnTyp = MNInputFileSpaltentyp(i)
        End Get
        Set(ByVal Value As Integer)
            MNInputFileSpaltentyp(i) = Value
        End Set
    End Property
    Public ReadOnly Property InputNetIndex() As Integer
        Get
            InputNetIndex = MNInputnetz
        End Get
    End Property
    Public ReadOnly Property InputNames(ByVal i As Integer, ByVal j As Integer) As String
        Get
            InputNames = alle_netze(i).InputNames(j)
        End Get
    End Property
    Public ReadOnly Property OutputNames(ByVal i As Integer, ByVal j As Integer) As String
        Get
            OutputNames = alle_netze(i).OutputNames(j)
        End Get
    End Property
    Public ReadOnly Property OutputCounts(ByVal i As Integer) As Integer
        Get
            OutputCounts = alle_netze(i).OutputCount
        End Get
    End Property
    ''' <summary>
    ''' Sums the output counts of flagged slots, which is the length of youtputvector; it also
    ''' refreshes the alle_outputs_anz cache.
    ''' </summary>
    Public ReadOnly Property AllOutputCounts() As Integer
        Get
            Dim i As Integer, out1 As Integer
            out1 = 0
            For i = 1 To alle_netze_count
                If OutputNetzNummer(i) > 0 Then
                    out1 = out1 + alle_netze(i).OutputCount
                End If
            Next
            alle_outputs_anz = out1
            AllOutputCounts = out1
        End Get
    End Property
    ''' <summary>
    ''' Walks the flagged slots in the order MultiNetFunction appends them and returns the name of
    ''' overall output j; a j beyond the total returns "".
    ''' </summary>
    Public ReadOnly Property AllOutputNames(ByVal j As Integer) As String
        Get
            Dim i As Integer, k As Integer, out1 As Integer
            out1 = 0
            AllOutputNames = ""
            For i = 1 To alle_netze_count
                If OutputNetzNummer(i) > 0 Then
                    For k = 1 To alle_netze(i).OutputCount
                        out1 = out1 + 1
                        If out1 = j Then
                            AllOutputNames = alle_netze(i).OutputNames(k)
                            Exit Property
                        End If
                    Next
                End If

            Next
        End Get
    End Property


    ''' <summary>
    ''' Output j is first mapped through NNOutzuord to the slot's parameter index, and that
    ''' parameter's class count is returned; 0 means numeric. A j beyond the total returns 0.
    ''' </summary>
    Public ReadOnly Property AllOutputClnum(ByVal j As Integer) As Integer
        Get
            Dim i As Integer, k As Integer, out1 As Integer, outputsoll As Integer
            out1 = 0
            For i = 1 To alle_netze_count
                If OutputNetzNummer(i) > 0 Then
                    For k = 1 To alle_netze(i).OutputCount
                        out1 = out1 + 1
                        If out1 = j Then
                            outputsoll = alle_netze(i).NNOutzuord(k)
                            AllOutputClnum = alle_netze(i).NNClnum(outputsoll)
                            Exit Property
                        End If
                    Next
                End If

            Next
        End Get
    End Property
    ''' <summary>
    ''' Same walk as AllOutputNames, but maps through Outputparentindex before reading NNMin;
    ''' AllOutputMax does the same with NNMax.
    ''' </summary>
    Public ReadOnly Property AllOutputMin(ByVal j As Integer) As Double
        Get
            Dim i As Integer, k As Integer, out1 As Integer, outputsoll As Integer
            out1 = 0
            For i = 1 To alle_netze_count

                If OutputNetzNummer(i) > 0 Then
                    For k = 1 To alle_netze(i).OutputCount
                        out1 = out1 + 1
                        If out1 = j Then
                            outputsoll = alle_netze(i).Outputparentindex(k)
                            AllOutputMin = alle_netze(i).NNMin(outputsoll)
                            Exit Property
                        End If
                    Next
                End If
            Next
        End Get
    End Property
    Public ReadOnly Property AllOutputMax(ByVal j As Integer) As Double
        Get
            Dim i As Integer, k As Integer, out1 As Integer, outputsoll As Integer
            out1 = 0
            For i = 1 To alle_netze_count

                If OutputNetzNummer(i) > 0 Then
                    For k = 1 To alle_netze(i).OutputCount
                        out1 = out1 + 1
                        If out1 = j Then
                            outputsoll = alle_netze(i).Outputparentindex(k)
                            AllOutputMax = alle_netze(i).NNMax(outputsoll)
                            Exit Property
                        End If
                    Next
                End If
            Next
        End Get
    End Property

    Public ReadOnly Property MultiInpzuord(ByVal i As Integer, ByVal j As Integer) As Integer
        Get
            MultiInpzuord = alle_netze(i).inputparentindex(j)
        End Get
    End Property
    Public ReadOnly Property MultiOutzuord(ByVal i As Integer, ByVal j As Integer) As Integer
        Get
            MultiOutzuord = alle_netze(i).outputparentindex(j)
        End Get
    End Property

    Public ReadOnly Property MultiMin(ByVal i As Integer, ByVal j As Integer) As Single
        Get
            MultiMin = alle_netze(i).NNMin(j)
        End Get
    End Property

    Public ReadOnly Property MultiMax(ByVal i As Integer, ByVal j As Integer) As Single
        Get
            MultiMax = alle_netze(i).NNMax(j)
        End Get
    End Property
    Public ReadOnly Property MultiMittel(ByVal i As Integer, ByVal j As Integer) As Single
        Get
            MultiMittel = alle_netze(i).NNMittel(j)
        End Get
    End Property
    Public ReadOnly Property MultiClnum(ByVal i As Integer, ByVal j As Integer) As Integer
        Get
            MultiClnum = alle_netze(i).NNClnum(j)
        End Get
    End Property

    Public ReadOnly Property MultiClindex(ByVal i As Integer, ByVal j As Integer) As Integer
        Get
            MultiClindex = alle_netze(i).NNClindex(j)
        End Get
    End Property

    Public ReadOnly Property MultiClnames(ByVal i As Integer, ByVal j As Integer) As String
        Get
            MultiClnames = alle_netze(i).NNClnames(j)
        End Get
    End Property
    Public ReadOnly Property MultiParameterNames(ByVal i As Integer, ByVal j As Integer) As String
        Get
            MultiParameterNames = alle_netze(i).ParameterNames(j)
        End Get
    End Property

    ''' <summary>
    ''' Input count of slot 1 only, which MultiNetFunction copies from the caller's vector.
    ''' </summary>
    Public ReadOnly Property MultiInputCount() As Integer
        Get
            MultiInputCount = alle_netze(1).InputCount
        End Get
    End Property

    ''' <summary>
    ''' Output count of the last slot only, unlike AllOutputCounts, which covers every flagged slot.
    ''' </summary>
    Public ReadOnly Property MultiOutputCount() As Integer
        Get
            MultiOutputCount = alle_netze(alle_netze_count).OutputCount
        End Get
    End Property

    Public ReadOnly Property MultiParamsges(ByVal i As Integer) As Integer
        Get
            MultiParamsges = (alle_netze(i).NNParamsges())
        End Get
    End Property


    Public ReadOnly Property MultiClges(ByVal i As Integer) As Integer
        Get
            MultiClges = alle_netze(i).NNClges()
        End Get
    End Property

    Public Property MultiNetInput(ByVal i As Integer) As String
        Get
            MultiNetInput = xinputvector(i)
        End Get
        Set(ByVal Value As String)
            xinputvector(i) = Value
        End Set
    End Property

    Public ReadOnly Property MultiNetAllOutputs(ByVal i As Integer) As String
        Get
            MultiNetAllOutputs = youtputvector(i)
        End Get
    End Property

    ''' <summary>
    ''' Adds the output counts of flagged slots before slot i to find where slot i's outputs begin
    ''' in youtputvector, then returns output j from there. Example: slots 1 and 2 flagged with 3
    ''' and 2 outputs give offset 3, so (2, 1) returns youtputvector(4).
    ''' </summary>
    Public ReadOnly Property MultiNetOutput(ByVal i As Integer, ByVal j As Integer) As String
        Get
            Dim outputcount As Integer, k As Integer, outputwert As String, outputs As Integer
            outputs = 0
            outputwert = ""
            For k = 1 To i - 1
                If OutputNetzNummer(k) > 0 Then
                    outputcount = alle_netze(k).OutputCount
                    outputs = outputs + outputcount
                End If
            Next
            For k = 1 To j
                outputwert = youtputvector(outputs + j)
            Next
            MultiNetOutput = outputwert
        End Get
    End Property
    Public ReadOnly Property MultiNetTargetOutput(ByVal j As Integer) As String
        Get
            MultiNetTargetOutput = yOutTargetVector(j)
        End Get
    End Property
    Public ReadOnly Property RegisterFileColumnCounts() As Integer
        Get
            RegisterFileColumnCounts = MNRegisterFileSpaltenCount
        End Get
    End Property
    ''' <summary>
    ''' Field i of the newest register row.
    ''' </summary>
    Public ReadOnly Property AktRecord(ByVal i As Integer) As String
        Get
            AktRecord = Reg(1, i)
        End Get
    End Property
    Public ReadOnly Property RegisterFileColumnNames(ByVal i As Integer) As String
        Get
            ' An index outside the name array returns Nothing instead of raising.
            On Error Resume Next
            RegisterFileColumnNames = MNRegisterFileSpaltennamen(i)
        End Get
    End Property

    Public Property RegisterInpZuord(ByVal i As Integer) As Integer
        Get
            RegisterInpZuord = RegInpzuord(i)
        End Get
        Set(ByVal Value As Integer)
            RegInpzuord(i) = Value
        End Set
    End Property
    Public Property RegisterOutZuord(ByVal i As Integer) As Integer
        Get
            RegisterOutZuord = RegOutzuord(i)
        End Get
        Set(ByVal Value As Integer)
            RegOutzuord(i) = Value
        End Set
    End Property
    Public Property RegisterInpShift(ByVal i As Integer) As Integer
        Get
            RegisterInpShift = RegInpShift(i)
        End Get
        Set(ByVal Value As Integer)
            RegInpShift(i) = Value
        End Set
    End Property
    Public Property RegisterOutShift(ByVal i As Integer) As Integer
        Get
            RegisterOutShift = RegOutShift(i)
        End Get
        Set(ByVal Value As Integer)
            RegOutShift(i) = Value
        End Set
    End Property
    Public Property RegelgroesseZuord(ByVal i As Integer) As Integer
        Get
            RegelgroesseZuord = Regelgroesse(i)
        End Get
        Set(ByVal Value As Integer)
            Regelgroesse(i) = Value
        End Set
    End Property
    Public Property SollwertZuord(ByVal i As Integer) As Integer
        Get
            SollwertZuord = Sollwert(i)
        End Get
        Set(ByVal Value As Integer)
            Sollwert(i) = Value
        End Set
    End Property
    Public Property SollwertTypZuord(ByVal i As Integer) As Integer
        Get
            SollwertTypZuord = SollwertTyp(i)
        End Get
        Set(ByVal Value As Integer)
            SollwertTyp(i) = Value
        End Set
    End Property

    Public Property StellGroesseZuord(ByVal i As Integer) As Integer
        Get
            StellGroesseZuord = StellGroesse(i)
        End Get
        Set(ByVal Value As Integer)
            StellGroesse(i) = Value
        End Set
    End Property

    Public Property StellGrMin(ByVal i As Integer) As Double
        Get
            StellGrMin = StellMin(i)
        End Get
        Set(ByVal Value As Double)
            StellMin(i) = Value
        End Set
    End Property

    Public Property StellGrMax(ByVal i As Integer) As Double
        Get
            StellGrMax = StellMax(i)
        End Get
        Set(ByVal Value As Double)
            StellMax(i) = Value
        End Set
    End Property
    Public ReadOnly Property StellGr(ByVal i As Integer) As Double
        Get
            StellGr = Stellvalue(i)
        End Get
    End Property

    Public ReadOnly Property OffSet(ByVal i As Integer) As String
        Get
            OffSet = yOffSetComp(i)
        End Get
    End Property
    ''' <summary>
    ''' Largest input shift among the controller inputs, never below 1; GetFirstRecord computes a
    ''' similar maximum starting from 0.
    ''' </summary>
    Public ReadOnly Property ActualShift() As Integer 'Shift des aktuellen Records durch alle Stellgrößen
        Get
            Dim i As Integer, stgroesse As Integer, mnshift As Integer, tmpshift As Integer
            mnshift = 1
            For i = 1 To StellAnzNum
                stgroesse = StellGroesse(i)
                tmpshift = RegisterInpShift(stgroesse)
                If tmpshift > mnshift Then
                    mnshift = tmpshift
                End If
            Next
            ActualShift = mnshift
        End Get
    End Property
    ''' <summary>
    ''' Sizes the shared buffers from the current slots and must run again after slots are added or
    ''' removed. Example: slots with (4 in, 3 out) and (3 in, 2 out) give MaxVectorLength 4 and
    ''' intermediate_outputs of length 5.
    ''' </summary>
    Public Sub MultinetInit()
        'MaxVectorLength festlegen
        Dim i As Integer, VectorLength As Integer, j As Integer
        MaxVectorLength = 0
        For i = 1 To alle_netze_count
            VectorLength = alle_netze(i).InputCount

            If VectorLength > MaxVectorLength Then
                MaxVectorLength = VectorLength
            End If
            VectorLength = alle_netze(i).OutputCount

            If VectorLength > MaxVectorLength Then
                MaxVectorLength = VectorLength
            End If
        Next
        j = 0
        Dim jtot As Integer = 0
        For i = 1 To alle_netze_count
            VectorLength = alle_netze(i).InputCount
            j = j + VectorLength
            VectorLength = alle_netze(i).OutputCount
            jtot = jtot + VectorLength
        Next

        ReDim alle_Netze_xin(MaxVectorLength)
        ReDim XinCalc(MaxVectorLength)
        ReDim alle_netze_yout(MaxVectorLength)
        ReDim intermediate_inputs(j)
        ReDim intermediate_outputs(jtot)
        ReDim intermediate_output_index(alle_netze_count)
    End Sub


    ''' <summary>
    ''' Batch prediction over the whole input file. The file is read once to count lines and once
    ''' into records; each complete data row is pushed through MultiNetEval, and its results go to
    ''' an output file, an Excel sheet and, if chosen, error statistics. Returns True on success; a
    ''' missing file, a runtime error or a conversion failure returns False, after a message and
    ''' closing file numbers 10 and 20.
    ''' </summary>
    Public Function MultiNetPrognoseInputfile() As Boolean 'Funktion, liefert die Werte für alle Inputfile Zeilen

        'Aufgaben:
        'Preparation
        ' Einlesen der Inputfile
        ' Bestimmung der abhängigen und unabhängigen Variablenproperty
        ' Bestimmung der Anzahl der Records
        ' Sicherstellen, daß Speicher ausreicht
        'Gesteuerter Aufruf, abhängig von der inputfilenzeile
        ' Einlesen eines Records
        ' Überprüfung, ob Record nutzbar
        ' Eventuelles Überschreiben in Output_file (Ja/Nein)
        ' Eventuelles Überschreiben in Excel (Ja/Nein)

        'bestimmung der Anzahl der Datensätze

        Dim filezeile As Integer
        Dim filesplit As Integer
        Dim spaltenbreite As Integer
        Dim filehead As Integer
        Dim recindex As Integer
        Dim versucherfolg As Integer
        Dim recordindex As Integer
        Dim netrecord As String
        Dim zeilenlaenge As Integer
        Dim ResultIndex As Integer

        Dim conn As String
        Dim clvaluedat As String
        Dim versuchsval As Double

        Dim netarr As Double()
        Dim versuchsvalarr As Double()

        Dim datavector As String()
        Dim outputvector As String()
        Dim inzuord As Integer, clnum As Integer, paranum As Integer, kanzahl As Integer, i As Integer
        Dim netspalte As Integer, counter As Integer
        Dim High As Double, Low As Double


        Try



            Dim netcount As Integer, MNinputnet As Integer
            Dim netparamcount As Integer, Netinputcount As Integer, Netoutputcount As Integer, Netoutputanz As Integer
            Dim MNinputcount As Integer, MNinputlen As Integer, Spaltentyp As Integer, Param As Integer
            Dim ParamOffset As Integer
            Dim alle_outputs_anz As Integer, klasse_anz As Integer
            Dim mn_zuord_outparam As Integer(), mn_zuord_spaltentyp As Integer(), mn_zuord_netzn As Integer()
            Dim clnames As String(), xinput As String(), youtput As String(), yeach As String()
            Dim mn_parametername As String(), mn_parametermin As Double(), mn_parametermax As Double()
            Dim mn_parameter_cl As Integer(), mn_parameter_param As Integer()

            MNinputnet = InputNetIndex
            netcount = NetCounts
            Netinputcount = NetInputCounts(MNinputnet)
            Netoutputcount = NetOutputCounts(netcount)
            alle_outputs_anz = AllOutputCounts
            ' Position just before the last slot's outputs in the overall vector, valid when the
            ' last slot is flagged. Example: a flagged slot with 2 outputs before a last slot with
            ' 3 gives 5 - 3 = 2, so output k of the last slot is yeach(k + 2).
            ParamOffset = alle_outputs_anz - Netoutputcount
            MNinputcount = InputFileColumnCounts
            MultinetInit()  'Bestimmung der maximalen Vektor-Laenge
            MNinputlen = MultiNetMaxVectorlen

            ReDim xinput(Netinputcount)
            ReDim youtput(Netoutputcount)
            ReDim datavector(MNinputlen)
            ReDim mn_zuord_spaltentyp(Netinputcount)
            ReDim clnames(MNinputlen)
            ReDim outputvector(Netoutputcount)
            ReDim mn_zuord_netzn(Netoutputcount)
            ReDim yeach(alle_outputs_anz)
            Netoutputanz = Netoutputcount
            netparamcount = MultiParamsges(netcount)
            klasse_anz = MultiClges(netcount)

            ReDim mn_zuord_outparam(Netoutputanz)
            ReDim clnames(klasse_anz)
            ReDim mn_parameter_cl(netparamcount)
            ReDim mn_parameter_param(netparamcount)
            ReDim mn_parametername(netparamcount)

            ReDim mn_parametermin(netparamcount)
            ReDim mn_parametermax(netparamcount)

            ' Builds the column maps from the column types: positive type k maps net input k to
            ' the column and negative -k maps the measured value of the last slot's output k. If
            ' two columns share a type, the later one wins; a type beyond the array size raises
            ' and ends in Catch.
            For Param = 1 To MNinputcount 'Spaltentyp analysieren, Netzuordnung ermitteln

                Spaltentyp = InputFileColumnTyp(Param)
                If Spaltentyp > 0 Then
                    mn_zuord_spaltentyp(Spaltentyp) = Param
                End If
                If Spaltentyp < 0 Then
                    mn_zuord_netzn(-Spaltentyp) = Param
                End If
            Next
            ' Stores each output's parameter index and records its class count, which later picks
            ' the numeric or class branch.
            For Param = 1 To Netoutputcount
                netspalte = mn_zuord_netzn(Param)
                inzuord = MultiOutzuord(netcount, Param)
                clnum = MultiClnum(netcount, inzuord)
                mn_zuord_outparam(Param) = inzuord
                mn_parameter_cl(inzuord) = clnum
            Next
            'clnames
            For Param = 1 To klasse_anz
                clnames(Param) = MultiClnames(netcount, Param)
            Next
            'für normale (alternierende) Outputs geht es anders
            For Param = 1 To Netoutputanz
                mn_zuord_outparam(Param) = MultiOutzuord(netcount, Param)
            Next

            'Parameter bestimmen
            'für multinets

            For Param = 1 To netparamcount
                mn_parametername(Param) = MultiParameterNames(netcount, Param)
                mn_parameter_cl(Param) = MultiClnum(netcount, Param)
                mn_parameter_param(Param) = MultiClindex(netcount, Param)

                mn_parametermin(Param) = MultiMin(netcount, Param)
                mn_parametermax(Param) = MultiMax(netcount, Param)

            Next

            ' Dir returns "" for a missing file; the function then returns its default False.
            If Dir(MultiNetInputFilename) <> "" Then
                FileOpen(10, MultiNetInputFilename, OpenMode.Input)

                filezeile = 0 '1.67 33
                Do Until EOF(10)
                    filezeile = filezeile + 1

                    netrecord = LineInput(10)

                Loop

                FileClose(10)
            Else
                MsgBox(All_Labels(3706, language))
                Exit Function
            End If

            ' Header lines are removed from the count, leaving the number of data rows; an empty
            ' last line still counts as a row.
            filezeile = filezeile - InputFileNamesLine
            Dim records(filezeile, MNinputcount) As String
            FileOpen(10, MultiNetInputFilename, OpenMode.Input)


            For recindex = 1 To InputFileNamesLine 'Spaltennamen überlesen
                netrecord = LineInput(10)
            Next

            recindex = 0
            For recordindex = 1 + filehead To filezeile + filehead
                recindex = recindex + 1
                netrecord = LineInput(10) 'Einlesen der record parameter

                zeilenlaenge = Len(netrecord) 'Einlesen vorbereiten
                ' Fields are cut at semicolons as in InputFile_analyse: "1;;3" gives "1", "" and
                ' "3". A row without any semicolon makes Left raise and ends the run through
                ' Catch.
                ResultIndex = InStr(1, netrecord, ";") 'semikolon finden 1.67 35
                conn = Left(netrecord, ResultIndex - 1) 'parameter-wert bestimmen
                records(recindex, 1) = conn
                For Param = 2 To MNinputcount - 1
                    filesplit = InStr(ResultIndex + 1, netrecord, ";")
                    spaltenbreite = filesplit - ResultIndex - 1
                    ' When a middle semicolon is missing the width goes negative, so that field,
                    ' the ones after it and the last field keep Nothing, which compares equal to
                    ' "".
                    If spaltenbreite >= 0 Then
                        conn = Mid(netrecord, ResultIndex + 1, spaltenbreite) 'parameter-wert bestimmen
                        records(recindex, Param) = conn
                        ResultIndex = filesplit 'Pointer updaten
                    End If
                Next

                If spaltenbreite >= 0 Then
                    spaltenbreite = zeilenlaenge - ResultIndex 'letzten Wert bestimmen
                    conn = Right(netrecord, spaltenbreite) 'parameter-wert bestimmen
                    records(recindex, MNinputcount) = conn
                End If
            Next

            FileClose(10) 'Einlesen abgeschlossen

            Dim ExcelSheet As Object, ExcelInstance As Object
            ' Output header: every input-file column name, then each overall output name with the
            ' suffix from All_Labels.
            If MNPrognose_OutFile = 1 Then

                FileOpen(20, MultiNetOutputFilename, OpenMode.Output)
                netrecord = ""
                For Param = 1 To MNinputcount
                    netrecord = netrecord & InputFileColumnNames(Param) & ";"
                Next
                For kanzahl = 1 To alle_outputs_anz - 1
                    netrecord = netrecord & AllOutputNames(kanzahl) & All_Labels(3709, language) & ";"
                Next
                netrecord = netrecord & AllOutputNames(alle_outputs_anz) & All_Labels(3709, language)
                PrintLine(20, netrecord)

            End If
            If MNPrognose_Excel = 1 Then

                ' ExcelSheet.application refers to the Excel instance that owns the new sheet, and
                ' all cell writes go through it; row 1 holds the headers and row counter + 1 each
                ' complete data row.
                ExcelInstance = CreateObject("excel.application")
                ExcelSheet = CreateObject("excel.sheet")

                ExcelSheet.application.Visible = True
                ExcelSheet.application.Workbooks.Add()
                ExcelSheet.application.Sheets(1).Activate()
                ExcelSheet.application.activesheet.cells(1, 1).value = All_Labels(3708, language)
                For i = 1 To Netinputcount
                    ExcelSheet.application.activesheet.cells(1, i + 1).value = InputNames(InputNetIndex, i)
                Next
                For i = 1 To alle_outputs_anz
                    ExcelSheet.application.activesheet.cells(1, i + 1 + Netinputcount).value = AllOutputNames(i) & All_Labels(3709, language)
                Next

            End If

            ReDim results(filezeile, 2 * Netoutputcount)
            ReDim versuchsvalarr(filezeile)
            ReDim netarr(filezeile)
            ReDim outcount(alle_outputs_anz)
            ReDim outcountges(alle_outputs_anz)
            ReDim Korr(alle_outputs_anz)
            ReDim RelErr(alle_outputs_anz)
            ReDim AbsErr(alle_outputs_anz)
            ReDim DataSetpointer(filezeile, alle_outputs_anz)
            ReDim akoef(alle_outputs_anz)
            ReDim bkoef(alle_outputs_anz)
            ReDim PredictionQuality(Netoutputcount)

            For i = 1 To Netoutputcount
                outcount(i) = 0 'bestimmung der anzahl der calc-werte
                outcountges(i) = 0
                Korr(i) = 0
                RelErr(i) = 0
            Next
            counter = 0
            netrecord = ""

            ' A row missing any mapped net input is not evaluated; its output line is only
            ' Netoutputcount - 1 semicolons, without the input values.
            For recindex = 1 To filezeile
                versucherfolg = 0
                For paranum = 1 To Netinputcount
                    netspalte = mn_zuord_spaltentyp(paranum)
                    conn = records(recindex, netspalte)

                    If conn = "" Then versucherfolg = 1

                    datavector(paranum) = conn
                Next
                If MNPrognose_OutFile = 1 Then

                    netrecord = ""

                    For Param = 1 To MNinputcount
                        netrecord = netrecord & records(recindex, Param) & ";"
                    Next

                End If
                If versucherfolg = 0 Then

                    counter += 1

                    If MNPrognose_Excel = 1 Then
                        ExcelSheet.application.activesheet.cells(counter + 1, 1).value = recindex
                        For paranum = 1 To Netinputcount
                            If IsNumeric(datavector(paranum)) Then
                                versuchsval = datavector(paranum)
                                ExcelSheet.application.activesheet.cells(counter + 1, paranum + 1).value = versuchsval
                            Else
                                ExcelSheet.application.activesheet.cells(counter + 1, paranum + 1).value = datavector(paranum)
                            End If
                        Next paranum
                    End If
                    For paranum = 1 To Netinputcount
                        ' MultiNetEval reads xinputvector, so the mapped inputs are copied there
                        ' before each evaluation.
                        xinputvector(paranum) = datavector(paranum)
                    Next paranum

                    MultiNetEval()

                    For paranum = 1 To AllOutputCounts
                        yeach(paranum) = youtputvector(paranum)
                    Next

                    If MNPrognose_OutFile = 1 Then
                        For kanzahl = 1 To alle_outputs_anz - 1
                            netrecord = netrecord & yeach(kanzahl) & ";"
                        Next
                        netrecord = netrecord & yeach(alle_outputs_anz)
                        PrintLine(20, netrecord)

                    End If
                    If MNPrognose_Excel = 1 Then
                        For paranum = 1 To alle_outputs_anz
                            ExcelSheet.application.activesheet.cells(counter + 1, paranum + Netinputcount + 1).value = yeach(paranum)
                        Next

                    End If
                    ' Only outputs whose measured column is non-empty add a row to results, so
                    ' each output's rows are packed and counted separately in outcount.
                    If MNPrognose_Error = 1 Then
                        ' prüfung der abweichung vom soll wert
                        'prüfung auf gültigkeit des records

                        For kanzahl = 1 To Netoutputcount
                            netspalte = mn_zuord_netzn(kanzahl)
                            clvaluedat = records(recindex, netspalte)
                            If clvaluedat <> "" Then
                                outcountges(kanzahl) = outcountges(kanzahl) + 1
                                outcount(kanzahl) = outcount(kanzahl) + 1
                                inzuord = mn_zuord_outparam(kanzahl)
                                clnum = mn_parameter_cl(inzuord)
                                If clnum = 0 Then
                                    results(outcount(kanzahl), 2 * kanzahl - 1) = records(recindex, netspalte)
                                    ' The prediction for output k of the last slot sits at k +
                                    ' ParamOffset in the overall vector.
                                    results(outcount(kanzahl), 2 * kanzahl) = yeach(kanzahl + ParamOffset)
                                Else
                                    results(outcount(kanzahl), 2 * kanzahl - 1) = records(recindex, netspalte)
                                    results(outcount(kanzahl), 2 * kanzahl) = yeach(kanzahl + ParamOffset)

                                    If youtput(kanzahl) = records(recindex, netspalte) Then
                                        Korr(kanzahl) = Korr(kanzahl) + 1
                                    End If
                                End If
                                DataSetpointer(outcount(kanzahl), kanzahl) = recindex
                            End If

                        Next
                    End If
                Else

                    If MNPrognose_OutFile = 1 Then

                        netrecord = ""
                        For kanzahl = 1 To Netoutputcount - 1
                            netrecord = netrecord & ";"
                        Next
                        PrintLine(20, netrecord)
                    End If
                End If

            Next recindex 'outstrings sind ok 1.64 44 , so geht es, könnte doch die Klasse raussuchen 1.66 87

            If MNPrognose_OutFile = 1 Then

                FileClose(20)
                MsgBox(All_Labels(3710, language) & OutputFile)
            End If
            If MNPrognose_Excel = 1 Then
                ExcelSheet = Nothing
                ExcelInstance = Nothing
            End If

            If (MNPrognose_Error = 1) Then
                'jetzt kommt die Evaluierung der Ergebnisse

                'Prüfung der Wertigkeit der Ergebnisse:


                For kanzahl = 1 To Netoutputcount
                    inzuord = mn_zuord_outparam(kanzahl)
                    clnum = mn_parameter_cl(inzuord)
                    If clnum > 0 Then
                        'Klassenausgang
                        Korr(kanzahl) = 0
                        For recindex = 1 To outcount(kanzahl)
                            If results(recindex, 2 * kanzahl - 1) = results(recindex, 2 * kanzahl) Then
                                Korr(kanzahl) = Korr(kanzahl) + 1
                            End If
                        Next
                    End If
                Next


                counter = 0
                For kanzahl = 1 To Netoutputcount
                    RelErr(kanzahl) = 0
                    inzuord = mn_zuord_outparam(kanzahl)
                    clnum = mn_parameter_cl(inzuord)
                    If clnum = 0 Then
                        'numerischer Ausgang

                        For recindex = 1 To outcount(kanzahl)
                            ' Measured text in a numeric output column must convert with CDbl;
                            ' otherwise the run ends in Catch.
                            versuchsvalarr(recindex) = CDbl(results(recindex, 2 * kanzahl - 1))
                            netarr(recindex) = CDbl(results(recindex, 2 * kanzahl))
                            High = versuchsvalarr(recindex)
                            Low = netarr(recindex)
                            ' RelErr first holds the sum of absolute errors; below it becomes the
                            ' mean (AbsErr) and then a percentage of the output's parameter range.
                            ' Example: errors 1 and 3 give AbsErr 2, and a range of 0..50 gives
                            ' RelErr 4.
                            RelErr(kanzahl) = RelErr(kanzahl) + Math.Abs(High - Low)
                        Next
                        NNToolNet.korrel(outcount(kanzahl), versuchsvalarr, netarr, Korr(kanzahl))
                        NNToolNet.ausgleichsgerade(outcount(kanzahl), versuchsvalarr, netarr, akoef(kanzahl), bkoef(kanzahl))

                        ' Double division, so an output with no measured rows yields NaN rather
                        ' than an exception.
                        AbsErr(kanzahl) = RelErr(kanzahl) / outcount(kanzahl)
                        RelErr(kanzahl) = 100 * AbsErr(kanzahl) / (mn_parametermax(mn_zuord_outparam(kanzahl)) - mn_parametermin(mn_zuord_outparam(kanzahl)))
                        High = RelErr(kanzahl)

                        ' Quality stays 0 unless bkoef exceeds 0.4; 0.7 raises it to 2.
                        If bkoef(kanzahl) > 0.4 Then PredictionQuality(kanzahl) = 1
                        If bkoef(kanzahl) > 0.7 Then PredictionQuality(kanzahl) = 2

                    Else
                        'Klassenausgang
                        Korr(kanzahl) = Korr(kanzahl) / outcount(kanzahl)
                        ' For class outputs Korr becomes the fraction of exact matches; above 0.8
                        ' is quality 1 and above 0.9 quality 2.
                        If Korr(kanzahl) > 0.8 Then PredictionQuality(kanzahl) = 1
                        If Korr(kanzahl) > 0.9 Then PredictionQuality(kanzahl) = 2

                    End If
                Next

                ResultIndex = 1
                recindex = filezeile
                counter = 1
                Netoutputanz = Netoutputcount


            End If
            Return True
        Catch ex As Exception
            MsgBox(ex.Message)
            FileClose(10)
            FileClose(20)
        End Try
    End Function
    ''' <summary>
    ''' Evaluates the chain on xinputvector and stores the overall outputs in youtputvector.
    ''' </summary>
    Public Sub MultiNetEval()
        MultiNetFunction(xinputvector, youtputvector)
    End Sub

    ''' <summary>
    ''' Reads the next line from file number 143, left open by OpenInputFile or GetInputRecord, and
    ''' uses the FileInpzuord and Record arrays they built. Any error, including reading past the
    ''' end, sets errorcode 1 and closes the file, so later calls also fail until it is reopened.
    ''' </summary>
    Public Sub GetNextInputRecord(ByRef errorcode As Integer) 'liest weitere Records nach GetInputRecord ein
        Dim netrecord As String, i As Integer, ResultIndex As Integer, filespalte As Integer, zeilenlaenge As Integer
        Dim filesplit As Integer, spaltenbreite As Integer
        Dim conn As String, inputs As Integer, outputs As Integer

        On Error GoTo Nextrecordfehler 'inputs sind (nach füllen des array unterschiedlich)

        inputs = NetInputCounts(InputNetIndex)
        outputs = NetOutputCounts(NetCounts)
        errorcode = 0
        netrecord = LineInput(143)
        zeilenlaenge = Len(netrecord) 'Einlesen vorbereiten
        ResultIndex = InStr(1, netrecord, ";") 'semikolon finden 1.67 35
        conn = Left(netrecord, ResultIndex - 1) 'parameter-wert bestimmen
        Record(1) = conn

        For filespalte = 2 To InputFileColumnCounts - 1
            filesplit = InStr(ResultIndex + 1, netrecord, ";")
            spaltenbreite = filesplit - ResultIndex - 1
            If spaltenbreite >= 0 Then
                conn = Mid(netrecord, ResultIndex + 1, spaltenbreite) 'parameter-wert bestimmen
                Record(filespalte) = conn
                ResultIndex = filesplit 'Pointer updaten
            End If
        Next
        'and letzten Wert bestimmen
        If spaltenbreite >= 0 Then
            spaltenbreite = zeilenlaenge - ResultIndex 'letzten Wert bestimmen
            conn = Right(netrecord, spaltenbreite) 'parameter-wert bestimmen
            Record(InputFileColumnCounts) = conn
        End If
        'Record auslesen

        RecordIncomplete = 0

        ' Inputs are placed in net-input order through FileInpzuord, and an empty field marks the
        ' record incomplete.
        For i = 1 To inputs
            filespalte = FileInpzuord(i)
            conn = Record(filespalte)
            If conn = "" Then
                RecordIncomplete = 1
            End If
            xinputvector(i) = conn
        Next i

        Exit Sub
Nextrecordfehler:
        errorcode = 1
        FileClose(143)

    End Sub
    ''' <summary>
    ''' Opens the input file on number 143, skips the header lines and RecordNumber - 1 data rows,
    ''' and parses the next row into xinputvector. The file stays open so GetNextInputRecord
    ''' continues with the following row.
    ''' </summary>
    Public Sub GetInputRecord(ByRef errorcode As Integer) 'liest Records aus File aus und baut multinet input auf
        Dim conn As String
        Dim netrecord As String, i As Integer, ResultIndex As Integer, filespalte As Integer, zeilenlaenge As Integer
        Dim filesplit As Integer, spaltenbreite As Integer, inputs As Integer, outputs As Integer, filezuord As Integer

        errorcode = 0
        On Error GoTo Getinputrecordfehler 'nur o länge von der netze, in der Inputdaten gespeichert sind
        inputs = NetInputCounts(InputNetIndex) 'func statt subfunc

        outputs = NetOutputCounts(NetCounts) '= outputcounts
        ReDim FileInpzuord(inputs)
        ReDim FileOutzuord(outputs)

        ' Positive column types give input columns and negative ones target columns, as in
        ' MultiNetPrognoseInputfile.
        For i = 1 To InputFileColumnCounts
            filezuord = InputFileColumnTyp(i)
            If filezuord > 0 Then
                FileInpzuord(filezuord) = i 'jetzt ist die Inputfile nach xin sortiert
            End If
            If filezuord < 0 Then
                FileOutzuord(-filezuord) = i 'analog der Outputfile
            End If
        Next
        ReDim Record(InputFileColumnCounts)

        FileOpen(143, MultiNetInputFilename, OpenMode.Input)

        For i = 1 To InputFileNamesLine
            netrecord = LineInput(143)
        Next

        For i = 1 To RecordNumber - 1 'Record suchen
            netrecord = LineInput(143)
        Next

        netrecord = LineInput(143)
        zeilenlaenge = Len(netrecord) 'Einlesen vorbereiten
        ResultIndex = InStr(1, netrecord, ";") 'semikolon finden 1.67 35
        conn = Left(netrecord, ResultIndex - 1) 'parameter-wert bestimmen
        Record(1) = conn

        For filespalte = 2 To InputFileColumnCounts - 1
            filesplit = InStr(ResultIndex + 1, netrecord, ";")
            spaltenbreite = filesplit - ResultIndex - 1
            If spaltenbreite >= 0 Then
                conn = Mid(netrecord, ResultIndex + 1, spaltenbreite) 'parameter-wert bestimmen
                Record(filespalte) = conn
                ResultIndex = filesplit 'Pointer updaten
            End If
        Next
        'and letzten Wert bestimmen
        If spaltenbreite >= 0 Then
            spaltenbreite = zeilenlaenge - ResultIndex 'letzten Wert bestimmen
            conn = Right(netrecord, spaltenbreite) 'parameter-wert bestimmen
            Record(InputFileColumnCounts) = conn
        End If
        'Record auslesen

        RecordIncomplete = 0

        For i = 1 To inputs
            filespalte = FileInpzuord(i)
            conn = Record(filespalte)
            If conn = "" Then
                RecordIncomplete = 1
            End If
            xinputvector(i) = conn
        Next i

        Exit Sub
Getinputrecordfehler:
        errorcode = 1
        FileClose(143)
    End Sub

    ''' <summary>
    ''' Opens the input file on number 143, trying the stored name, then the same file name in the
    ''' chain file's folder, then in the executable's folder; each retry overwrites
    ''' MultiNetInputFilename. On success it builds the column maps and leaves the file after the
    ''' header lines, ready for GetNextInputRecord.
    ''' </summary>
    Public Sub OpenInputFile()
        'Datensatztyp im Register festhalten
        Dim IOpath As String
        InputFileLoaded = False
        Dim openresult As Integer
        openresult = OpenFileTry()
        If openresult = 1 Then
            IOpath = AppFileExtension(MultiNetInputFilename)
            MultiNetInputFilename = path & "\" & IOpath
            openresult = OpenFileTry()
            If openresult = 1 Then
                MultiNetInputFilename = pathfile(Application.ExecutablePath) & "\" & IOpath
                openresult = OpenFileTry()
                If openresult = 1 Then
                    MsgBox(All_Labels(3704, language))
                    Exit Sub
                End If
            End If
        End If

        InputFileLoaded = True

        Dim filezeile As Integer
        Dim netrecord As String
        Dim inputs As Integer, outputs As Integer, filezuord As Integer

        'die müssen in initaddmodul gerechnet bzw. gefüllt werden.

        inputs = NetInputCounts(InputNetIndex) 'func statt subfunc
        outputs = NetOutputCounts(NetCounts)
        ReDim FileInpzuord(inputs)
        ReDim FileOutzuord(outputs)

        For filezeile = 1 To InputFileColumnCounts
            filezuord = InputFileColumnTyp(filezeile)
            If filezuord > 0 Then
                FileInpzuord(filezuord) = filezeile 'jetzt ist die Inputfile nach xin sortiert
            End If
            If filezuord < 0 Then
                FileOutzuord(-filezuord) = filezeile 'analog der Outputfile
            End If
        Next


        ReDim Record(InputFileColumnCounts)

        For filezeile = 1 To InputFileNamesLine
            netrecord = LineInput(143)
        Next


    End Sub
    ''' <summary>
    ''' Returns 1 when FileOpen raises, because the handler falls through to the end with the value
    ''' set beforehand; returns 0 once number 143 is open.
    ''' </summary>
    Private Function OpenFileTry() As Integer

        'wird von OpenInputFile aufgerufen
        'Return 0 im Normalfall, 1 bei Fehler
        On Error GoTo OpenFileTryError
        OpenFileTry = 1
        FileOpen(143, MultiNetInputFilename, OpenMode.Input)
        Return 0
OpenFileTryError:
    End Function

    ''' <summary>
    ''' Clears and sizes the register maps: inputs by slot 1's input count, outputs by the overall
    ''' output count.
    ''' </summary>
    Public Sub RegisterInit()
        inputlen = alle_netze(1).InputCount
        alle_outputs_anz = AllOutputCounts
        ReDim RegInpzuord(inputlen)
        ReDim RegOutzuord(alle_outputs_anz)
        ReDim RegInpShift(inputlen)
        ReDim RegOutShift(alle_outputs_anz)
    End Sub
    ''' <summary>
    ''' Reads the register file's first line and derives its column count and names, following the
    ''' same steps as InputFile_analyse. The count comes from the raw line, the names from the
    ''' normalized line, and there is no header skip. Errors close file number 200 and show a
    ''' message.
    ''' </summary>
    Public Sub RegisterFile_analyse() 'analysiert Inputfile RegisterStart
        Dim i As Integer
        Dim k As Integer
        Dim zeile As String
        Dim Register_spalten As Integer
        Dim spaltenl As Integer
        Dim spaltenlanglayer As Integer
        Dim spaltennamelayer As String
        Dim maxspaltenl As Integer
        On Error GoTo registroutofindex
        Dim filename As String
        filename = MultiNetRegisterFilename
        i = 0 'registerline
        Register_spalten = 0 'variable zeilenlänge in spalten ausdrücken
        maxspaltenl = 0
        FileOpen(200, filename, OpenMode.Input)
        i = i + 1 '1. Zeile lesen, um Spaltenanzahl zu beobachten
        zeile = LineInput(200)
        spaltenl = Len(zeile)
        If spaltenl > maxspaltenl Then
            maxspaltenl = spaltenl
        End If
        k = 1 '1. Zeile lesen, um Spaltenanzahl zu beobachten
        spaltenlanglayer = 0
        Do While k > 0
            k = InStr(k + 1, zeile, ";")
            spaltenlanglayer = spaltenlanglayer + 1
        Loop

        If spaltenlanglayer > Register_spalten Then
            Register_spalten = spaltenlanglayer
        End If
        Register_spalten = Register_spalten - 1
        MNRegisterFileSpaltenCount = Register_spalten + 1
        FileClose(200)

        Dim indexer As Integer
        ReDim MNRegisterFileSpaltennamen(MNRegisterFileSpaltenCount)
        FileOpen(200, filename, OpenMode.Input)
        zeile = LineInput(200)
        zeile = NNToolNet.StringNormalizer(zeile)
        spaltenl = Len(zeile)
        indexer = InStr(1, zeile, ";")
        spaltennamelayer = Left(zeile, indexer - 1)
        If spaltennamelayer = "" Then spaltennamelayer = "Parameter_" & 1
        MNRegisterFileSpaltennamen(1) = spaltennamelayer
        For k = 2 To MNRegisterFileSpaltenCount - 1
            Dim filesplit As Integer
            filesplit = InStr(indexer + 1, zeile, ";")
            spaltenlanglayer = filesplit - indexer - 1

            If spaltenlanglayer >= 0 Then

                spaltennamelayer = Mid(zeile, indexer + 1, spaltenlanglayer)
                If spaltennamelayer = "" Then spaltennamelayer = "Parameter_" & k
                MNRegisterFileSpaltennamen(k) = spaltennamelayer
                indexer = filesplit
            End If
        Next
        If spaltenlanglayer >= 0 Then

            spaltenlanglayer = spaltenl - indexer
            spaltennamelayer = Right(zeile, spaltenlanglayer)
            If spaltennamelayer = "" Then spaltennamelayer = "Parameter_" & MNRegisterFileSpaltenCount
            MNRegisterFileSpaltennamen(k) = spaltennamelayer
        End If

        FileClose(200)
        Exit Sub
registroutofindex:
        FileClose(200)
        MsgBox(All_Labels(3711, language))
    End Sub
    ''' <summary>
    ''' Reads the register file line after the header and RecordNumber - 1 further lines, closes the
    ''' file, and copies that record into every row of Reg, so all delayed inputs start equal to it.
    ''' Inputs come from row RegInpShift - MinInputShift + 1 and targets from row 1; errors show a
    ''' message and set errorcode 1.
    ''' </summary>
    Public Sub RegisterGetFirstRecord(ByRef errorcode As Integer) 'liest Records aus File aus und baut multinet input auf
        Dim conn As String
        Dim netrecord As String, i As Integer, ResultIndex As Integer, filespalte As Integer, zeilenlaenge As Integer
        Dim filesplit As Integer, spaltenbreite As Integer, inputs As Integer, outputs As Integer, filezuord As Integer
        Dim filezeile As Integer, registerindex As Integer

        errorcode = 0

        On Error GoTo GetRegisterrecordfehler 'nur o länge von der netze, in der Inputdaten gespeichert sind
        inputs = NetInputCounts(InputNetIndex) 'func statt subfunc

        outputs = NetOutputCounts(NetCounts) '= outputcounts

        ReDim Reg(RegisterLen, RegisterFileColumnCounts)
        ReDim yOutTargetVector(outputs)
        ReDim yOffSetComp(outputs)

        ' Starting at RegisterLen caps MinInputShift. Example: input shifts 0 and 2 give a minimum
        ' of 0, so those inputs read rows 1 and 3.
        MinInputShift = RegisterLen
        For filezeile = 1 To inputs
            filezuord = RegisterInpShift(filezeile)
            If filezuord < MinInputShift Then MinInputShift = filezuord
        Next
        ReDim Record(RegisterFileColumnCounts)
        FileOpen(143, MultiNetRegisterFilename, OpenMode.Input)

        netrecord = LineInput(143)

        For i = 1 To RecordNumber - 1 'Record suchen
            netrecord = LineInput(143)
        Next

        netrecord = LineInput(143)
        FileClose(143)
        zeilenlaenge = Len(netrecord) 'Einlesen vorbereiten
        ResultIndex = InStr(1, netrecord, ";") 'semikolon finden 1.67 35
        conn = Left(netrecord, ResultIndex - 1) 'parameter-wert bestimmen
        Record(1) = conn

        For filespalte = 2 To RegisterFileColumnCounts - 1
            filesplit = InStr(ResultIndex + 1, netrecord, ";")
            spaltenbreite = filesplit - ResultIndex - 1
            If spaltenbreite >= 0 Then
                conn = Mid(netrecord, ResultIndex + 1, spaltenbreite) 'parameter-wert bestimmen
                Record(filespalte) = conn
                ResultIndex = filesplit 'Pointer updaten
            End If
        Next
        'and letzten Wert bestimmen
        If spaltenbreite >= 0 Then
            spaltenbreite = zeilenlaenge - ResultIndex 'letzten Wert bestimmen
            conn = Right(netrecord, spaltenbreite) 'parameter-wert bestimmen
            Record(RegisterFileColumnCounts) = conn
        End If
        'Record auslesen

        For registerindex = 1 To RegisterLen
            For filezeile = 1 To RegisterFileColumnCounts
                Reg(registerindex, filezeile) = Record(filezeile)
            Next
        Next

        RecordIncomplete = 0

        For i = 1 To inputs
            filezuord = RegInpzuord(i)
            filespalte = RegInpShift(i) - MinInputShift + 1
            conn = Reg(filespalte, filezuord)

            If conn = "" Then
                RecordIncomplete = 1
            End If
            xinputvector(i) = conn

        Next i
        For i = 1 To outputs
            filezuord = RegOutzuord(i)
            conn = Reg(1, filezuord)
            yOutTargetVector(i) = conn
        Next
        RegisterZeit = Record(1)
        Exit Sub
GetRegisterrecordfehler:
        MsgBox(All_Labels(3712, language) & MultiNetRegisterFilename)
        errorcode = 1
        FileClose(143)
    End Sub
    ''' <summary>
    ''' Like RegisterGetFirstRecord, but first moves every Reg row down one so the new record
    ''' becomes row 1 and the oldest row is dropped. Reg must already be sized by
    ''' RegisterGetFirstRecord. The file is reopened and read from the start on every call.
    ''' </summary>
    Public Sub RegisterGetRecord(ByRef errorcode As Integer) 'liest Records aus File aus und baut multinet input auf
        Dim conn As String
        Dim netrecord As String, i As Integer, ResultIndex As Integer, filespalte As Integer, zeilenlaenge As Integer
        Dim filesplit As Integer, spaltenbreite As Integer, inputs As Integer, outputs As Integer, filezuord As Integer
        Dim filezeile As Integer, registerindex As Integer

        errorcode = 0
        On Error GoTo Getrecordfehler 'nur o länge von der netze, in der Inputdaten gespeichert sind
        inputs = NetInputCounts(InputNetIndex) 'func statt subfunc
        outputs = NetOutputCounts(NetCounts) '= outputcounts

        MinInputShift = RegisterLen
        For filezeile = 1 To inputs
            filezuord = RegisterInpShift(filezeile)
            If filezuord < MinInputShift Then MinInputShift = filezuord
        Next
        ReDim Record(RegisterFileColumnCounts)
        FileOpen(143, MultiNetRegisterFilename, OpenMode.Input)
        netrecord = LineInput(143)

        For i = 1 To RecordNumber - 1 'Record suchen
            netrecord = LineInput(143)
        Next

        netrecord = LineInput(143)
        FileClose(143)
        zeilenlaenge = Len(netrecord) 'Einlesen vorbereiten
        ResultIndex = InStr(1, netrecord, ";") 'semikolon finden 1.67 35
        conn = Left(netrecord, ResultIndex - 1) 'parameter-wert bestimmen
        Record(1) = conn

        For filespalte = 2 To RegisterFileColumnCounts - 1
            filesplit = InStr(ResultIndex + 1, netrecord, ";")
            spaltenbreite = filesplit - ResultIndex - 1
            If spaltenbreite >= 0 Then
                conn = Mid(netrecord, ResultIndex + 1, spaltenbreite) 'parameter-wert bestimmen
                Record(filespalte) = conn
                ResultIndex = filesplit 'Pointer updaten
            End If
        Next
        'and letzten Wert bestimmen
        If spaltenbreite >= 0 Then
            spaltenbreite = zeilenlaenge - ResultIndex 'letzten Wert bestimmen
            conn = Right(netrecord, spaltenbreite) 'parameter-wert bestimmen
            Record(RegisterFileColumnCounts) = conn
        End If
        'Record auslesen

        For registerindex = RegisterLen To 2 Step -1

            For filezeile = 1 To RegisterFileColumnCounts
                Reg(registerindex, filezeile) = Reg(registerindex - 1, filezeile)
            Next
        Next
        For registerindex = 1 To RegisterFileColumnCounts
            Reg(1, registerindex) = Record(registerindex)
        Next


        RecordIncomplete = 0

        For i = 1 To inputs
            filezuord = RegInpzuord(i)
            filespalte = RegInpShift(i) - MinInputShift + 1
            conn = Reg(filespalte, filezuord)


            If conn = "" Then
                RecordIncomplete = 1
            End If
            xinputvector(i) = conn

        Next i
        For i = 1 To outputs
            filezuord = RegOutzuord(i)
            conn = Reg(1, filezuord)
            yOutTargetVector(i) = conn
        Next
        Exit Sub
Getrecordfehler:
        MsgBox(All_Labels(3712, language) & MultiNetRegisterFilename)
        errorcode = 1
        FileClose(143)
    End Sub
    ''' <summary>
    ''' Resizes the setpoint arrays to ZielAnzNum, keeping existing entries, after the caller
    ''' changes the count.
    ''' </summary>
    Public Sub ZielFuInit()
        ReDim Preserve Regelgroesse(ZielAnzNum)
        ReDim Preserve Sollwert(ZielAnzNum)
        ReDim Preserve SollwertTyp(ZielAnzNum)
        ReDim Preserve ZielFuGew(ZielAnzNum)
    End Sub
    ''' <summary>
    ''' Resizes the controller-input arrays to StellAnzNum, keeping existing entries.
    ''' </summary>
    Public Sub StellGrInit()
        ReDim Preserve StellGroesse(StellAnzNum)
        ReDim Preserve StellMin(StellAnzNum)
        ReDim Preserve StellMax(StellAnzNum)
    End Sub


    ''' <summary>
    ''' Cost of a set of controller values XStell(1..StellAnzNum): the current inputs with those
    ''' entries replaced are evaluated, and each setpoint adds its weight times the squared
    ''' deviation divided by the output range. Needs Reg row 1 for setpoints and yOffSetComp sized,
    ''' as after GetFirstRecord.
    ''' </summary>
    Public Function ZielFu(ByRef XStell As Double()) As Double 'Zielfuktion 1.64 67, 2.3 95
        Dim i As Integer, zielgroesse As Integer    'i=> zaehler, zielgroesse => index der regelgröße
        Dim sollwertaktuell As Double, istwert As Double, XEnd As Double, DeltaX As Double, ZielFunc As Double
        Dim xinplocal(inputlen) As String, youtputlocal(AllOutputCounts) As String, stellgrlocal As Integer 'yout um die extra Ausgänge des Registers erweitert

        'Initialisierung der lokalen xin
        For i = 1 To inputlen
            xinplocal(i) = xinputvector(i)
        Next

        'Übernahme des netzinputs und update der Stellgröße
        For i = 1 To StellAnzNum
            stellgrlocal = StellGroesse(i)
            XEnd = XStell(i) 'aktueller updatewert der Stellgröße
            xinplocal(stellgrlocal) = XEnd
        Next
        '2.2 hier wechsel zu neuer Funktion
        MultiNetFunction(xinplocal, youtputlocal)
        ZielFunc = 0
        Dim regelminmax As Double

        For i = 1 To ZielAnzNum
            zielgroesse = Regelgroesse(i)
            sollwertaktuell = CDbl(Reg(1, Sollwert(i))) 'aktueller Wert des Registers, der dem Sollwert entspricht

            regelminmax = AllOutputMax(zielgroesse) - AllOutputMin(zielgroesse) 'Range des Outputs
            ' With Option Strict Off the output text is converted, so + adds numbers rather than
            ' joining strings.
            istwert = youtputlocal(zielgroesse) + CDbl(yOffSetComp(zielgroesse)) 'Prognose mit Offsetkompensation

            DeltaX = istwert - sollwertaktuell
            XEnd = DeltaX 'Istwert - sollwert
            ' Example: prediction 48, offset 1, setpoint 50 and range 100 give (-1 / 100)^2 =
            ' 0.0001 times the weight; with type 1 the negative deviation counts as 0.
            If (DeltaX < 0) And SollwertTyp(i) = 1 Then XEnd = 0  'Minumum
            If (DeltaX > 0) And SollwertTyp(i) = 3 Then XEnd = 0 'Maximum
            ZielFunc = ZielFunc + ZielFuGew(i) * (XEnd / regelminmax) ^ 2 'Wertung mit Gewichtungsfaktor
        Next
        ZielFu = ZielFunc

    End Function
    'Funktion für Gradientenberechnung
    Public Sub ZFGradient(ByRef X As Double(), ByRef GradScale As Double()) 'X als eingabe, Gradscale als Return
        'Calculates gradient of target function in X[1..n].
        Dim eps As Double
        Dim j As Integer
        Dim i As Integer
        Dim dX(StellAnzNum) As Double
        Dim Grad1 As Double
        Dim Grad0 As Double
        Dim Grad As Double
        Dim Delta As Double
        Grad0 = ZielFu(X)
        eps = 0.0001 'Achtung Konstante
        For j = 1 To StellAnzNum
            For i = 1 To StellAnzNum
                dX(i) = X(i)
            Next
            Delta = 0.0001
            ' The step is 0.0001 of the value, so 20 gives 0.002; values near zero use an absolute
            ' step of 0.0001. A negative value gives a negative step, which the division still
            ' handles.
            If Math.Abs(X(j)) > 0.0001 Then
                Delta = X(j) * eps
            End If
            dX(j) = X(j) + Delta
            Grad1 = ZielFu(dX)
            Grad = (Grad1 - Grad0) / Delta
            GradScale(j) = Grad * (StellMax(j) - StellMin(j)) ^ 2
        Next
    End Sub

    'Eigentlicher Controller

    Public Sub Controller(ByRef XCont As Double(), ByRef ZF As Double, ByRef ZFNorm As Double, ByRef itera As Integer)
        'sub to optimize the current record to minimum error.
        'Steepest decent direction nach Reklaitis, Schrittweite wird halbiert, bis die Zielfunktion sinkt
        'Abbruch bei kleinem Gradienten, kleiner relativer Zielfunktion oder nach MaxIterationen
        Dim counter As Integer      ' Iterationszähler

        'AlgorithmVariablen
        ReDim XCont(StellAnzNum)
        'StellAnzNum Anzahl der Veränderlichen
        'Abfangen out of range input variable
        Dim ZFdash As Double, ZFStart As Double, sigmaz As Double, sigmex As Double, sigmamu As Double, magnom As Double


        Dim Znaq As Double, Zx As Double, Zgrad As Double, ZFDiff As Double, ZFDiffmy As Double
        Dim XStell(StellAnzNum) As Double, ZGradient(StellAnzNum) As Double   'Verzeichnis Stellgrößen und Zielgrößen
        ReDim Stellvalue(StellAnzNum)
        Dim i As Integer, index As Integer
        Dim tmpwert As Double, XInp As Double   'Variablendefinition

        'Generation of initial point
        Zx = 1   'Starting interval
        counter = 0
        For i = 1 To StellAnzNum              'Schleife alle eingangsparameter durchgehen
            index = StellGroesse(i)      'Verlinkung Stellgröße zu xin
            XInp = xinputvector(index)  'Xin im entsprechenden Record laden
            ' Example: range 0..100 and a current value of 3 gives 10, the nearest point a tenth
            ' of the range inside.
            If XInp < StellMin(i) Then XInp = StellMin(i)   ' Abfangen Xin outof Range, oder Xstellers bereits auf Max bzw. Min eingestellt
            If XInp > StellMax(i) Then XInp = StellMax(i)
            sigmaz = (StellMax(i) - StellMin(i)) / 10 'Abfangen variationsbereich knapp eingestellt
            sigmamu = StellMin(i) + sigmaz
            sigmex = StellMax(i) - sigmaz
            If XInp < sigmamu Then XInp = sigmamu
            If XInp > sigmex Then XInp = sigmex
            XCont(i) = XInp
            XStell(i) = XInp
        Next

        ZFdash = ZielFu(XCont) 'Anfangsfunktionswert generieren
        ZFStart = ZFdash
        'Iteration
        Do
            counter += 1  'Iterationszähler
            ZFdash = ZielFu(XCont) 'aktuelle Zielfunktion
            ZFDiffmy = ZFdash
            ZFGradient(XCont, ZGradient)
            Zgrad = 0
            For i = 1 To StellAnzNum
                Zgrad = Zgrad + (ZGradient(i)) ^ 2
            Next
            Zgrad = Math.Sqrt(Zgrad)
            ' A scaled gradient norm below 1e-5 counts as converged.
            If Zgrad < 0.00001 Then Exit Do
            ' Normierung auf Länge 1
            Do
                ' Step length Zx along the unit direction; every trial point is clamped to the
                ' bounds.
                magnom = Zx / Zgrad
                For i = 1 To StellAnzNum 'suchen des minimums in Richtung des Gradienten
                    XStell(i) = XCont(i) - magnom * ZGradient(i)
                    If XStell(i) < StellMin(i) Then XStell(i) = StellMin(i)
                    If XStell(i) > StellMax(i) Then XStell(i) = StellMax(i)
                Next

                tmpwert = ZielFu(XStell)
                ' The search ends early when the starting cost or the ratio of the trial cost to
                ' it is below 1e-7.
                If ZFStart < 0.0000001 Then GoTo Iterationsende
                ZFDiff = tmpwert / ZFStart 'Verhältnis zur Anfangszielfunktion
                If ZFDiff < 0.0000001 Then GoTo Iterationsende
                If tmpwert < ZFdash Then GoTo Schrittweite  ' schleife nur durchlaufen, bis ZF verringert
                ' Holds the cost of the last rejected trial, the point at twice the next trial
                ' step, for the parabola fit.
                ZFDiffmy = tmpwert
                Zx = Zx / 2
            Loop Until Zx < 0.00000001 'Abfangen mögliches maximum bei range
            Exit Do
Schrittweite:
            ' Fits a parabola through the costs at steps 0, Zx and 2Zx and moves to its vertex,
            ' Zx*(1 + (f0 - f2) / (2*(f0 - 2f1 + f2))). When the first trial already improves, f2
            ' equals f0 and the step stays Zx.
            Znaq = ZFDiffmy - 2 * tmpwert + ZFdash
            Zx = Zx * (1 + 0.5 * (ZFdash - ZFDiffmy) / Znaq)
            magnom = Zx / Zgrad 'Neuberechnung der Schrittweite
            For i = 1 To StellAnzNum
                XCont(i) = XCont(i) - magnom * ZGradient(i)

                If XCont(i) < StellMin(i) Then XCont(i) = StellMin(i)
                If XCont(i) > StellMax(i) Then XCont(i) = StellMax(i)
            Next

            Zx = 2 * Zx

            If counter >= MaxIterationen Then Exit Do  'achtung userinput aus menü
        Loop
Iterationsende:
        For i = 1 To StellAnzNum
            Stellvalue(i) = XCont(i)
        Next
        ' ZF is the cost at the returned point. ZFNorm is the last trial's cost as a fraction of
        ' the starting cost, and regler turns it into Reduktionsfaktor.
        ZF = ZielFu(XCont)
        ' ZFDiff stays 0 if the loop ends before any trial step, and regler then leaves
        ' Reduktionsfaktor unchanged.
        ZFNorm = ZFDiff
        itera = counter

    End Sub


    ''' <summary>
    ''' Starts the register from linestring instead of a file: the parsed record fills every Reg row
    ''' and the offsets in yOffSetComp are reset. Inputs are read relative to the largest
    ''' controller-input shift, and targets come from row 1.
    ''' </summary>
    Public Sub GetFirstRecord(ByRef errorcode As Integer) 'liest Records aus File aus und baut multinet input auf
        Dim conn As String
        Dim i As Integer, ResultIndex As Integer, filespalte As Integer, zeilenlaenge As Integer
        Dim filesplit As Integer, spaltenbreite As Integer, inputs As Integer, outputs As Integer, filezuord As Integer
        Dim filezeile As Integer, registerindex As Integer

        errorcode = 0

        inputs = NetInputCounts(InputNetIndex) 'func statt subfunc

        outputs = NetOutputCounts(NetCounts) '= outputcounts

        ReDim Reg(RegisterLen, RegisterFileColumnCounts)
        ReDim yOutTargetVector(outputs)
        ReDim yOffSetComp(outputs)
        MinInputShift = RegisterLen
        For filezeile = 1 To inputs
            filezuord = RegisterInpShift(filezeile)
            If filezuord < MinInputShift Then MinInputShift = filezuord
        Next
        ' Largest shift among the controller inputs, or 0 when there are none.
        ActualRecordShift = 0
        For filezeile = 1 To StellAnzNum
            filespalte = StellGroesse(filezeile)
            filezuord = RegisterInpShift(filespalte)
            If filezuord > ActualRecordShift Then ActualRecordShift = filezuord
        Next

        ReDim Record(RegisterFileColumnCounts)

        zeilenlaenge = Len(linestring) 'Einlesen vorbereiten
        ResultIndex = InStr(1, linestring, ";") 'semikolon finden 1.67 35
        conn = Left(linestring, ResultIndex - 1) 'parameter-wert bestimmen 2.1 28
        Record(1) = conn

        For filespalte = 2 To RegisterFileColumnCounts - 1
            filesplit = InStr(ResultIndex + 1, linestring, ";")
            spaltenbreite = filesplit - ResultIndex - 1
            If spaltenbreite >= 0 Then
                conn = Mid(linestring, ResultIndex + 1, spaltenbreite) 'parameter-wert bestimmen
                Record(filespalte) = conn
                ResultIndex = filesplit 'Pointer updaten
            End If
        Next
        'and letzten Wert bestimmen
        If spaltenbreite >= 0 Then
            spaltenbreite = zeilenlaenge - ResultIndex 'letzten Wert bestimmen
            conn = Right(linestring, spaltenbreite) 'parameter-wert bestimmen
            Record(RegisterFileColumnCounts) = conn
        End If
        'Record auslesen

        For registerindex = 1 To RegisterLen
            For filezeile = 1 To RegisterFileColumnCounts
                Reg(registerindex, filezeile) = Record(filezeile)
            Next
        Next
        'Reg Befüllung mit wert record
        RecordIncomplete = 0

        For i = 1 To inputs
            filezuord = RegInpzuord(i)
            ' Rows are counted back from the most delayed controller input, and anything before
            ' row 1 is clamped to row 1. Example: ActualRecordShift 2 with input shifts 0 and 2
            ' gives rows -1, clamped to 1, and 1.
            filespalte = RegInpShift(i) - ActualRecordShift + 1
            If filespalte < 1 Then filespalte = 1
            conn = Reg(filespalte, filezuord)

            If conn = "" Then
                RecordIncomplete = 1
            End If
            xinputvector(i) = conn
        Next i
        For i = 1 To outputs
            filezuord = RegOutzuord(i)
            conn = Reg(1, filezuord)
            yOutTargetVector(i) = conn
        Next
        RegisterZeit = Record(1)

    End Sub
    ''' <summary>
    ''' Adds linestring as the newest register row: rows move down, and each field is accepted only
    ''' if numeric, in an ignored column, or non-empty in a class column. Numeric net-1 inputs are
    ''' then clamped to their parameter range and smoothed with the previous row before the inputs
    ''' and delayed targets are read out.
    ''' </summary>
    Public Sub GetRecord(ByRef errorcode As Integer) 'liest Records aus File aus und baut multinet input auf
        Dim conn As String
        Dim i As Integer, ResultIndex As Integer, filespalte As Integer, zeilenlaenge As Integer
        Dim filesplit As Integer, spaltenbreite As Integer, inputs As Integer, outputs As Integer, filezuord As Integer
        Dim Inpzuord As Integer, Parameterzuord As Integer, Klassennummer As Integer
        Dim filezeile As Integer, registerindex As Integer
        errorcode = 0
        MNErrorcode = 0
        inputs = NetInputCounts(InputNetIndex) 'func statt subfunc
        outputs = NetOutputCounts(NetCounts) '= outputcounts

        MinInputShift = RegisterLen
        For filezeile = 1 To inputs
            filezuord = RegisterInpShift(filezeile)
            If filezuord < MinInputShift Then MinInputShift = filezuord
        Next
        ReDim Record(RegisterFileColumnCounts)
        zeilenlaenge = Len(linestring) 'Einlesen vorbereiten
        ResultIndex = InStr(1, linestring, ";") 'semikolon finden 1.67 35
        conn = Left(linestring, ResultIndex - 1) 'parameter-wert bestimmen 2.1 28
        Record(1) = conn

        For filespalte = 2 To RegisterFileColumnCounts - 1
            filesplit = InStr(ResultIndex + 1, linestring, ";")
            spaltenbreite = filesplit - ResultIndex - 1
            If spaltenbreite >= 0 Then
                conn = Mid(linestring, ResultIndex + 1, spaltenbreite) 'parameter-wert bestimmen
                Record(filespalte) = conn
                ResultIndex = filesplit 'Pointer updaten
            End If
        Next
        'and letzten Wert bestimmen
        If spaltenbreite >= 0 Then
            spaltenbreite = zeilenlaenge - ResultIndex 'letzten Wert bestimmen
            conn = Right(linestring, spaltenbreite) 'parameter-wert bestimmen
            Record(RegisterFileColumnCounts) = conn
        End If
        'Record auslesen

        For registerindex = RegisterLen To 2 Step -1

            For filezeile = 1 To RegisterFileColumnCounts
                Reg(registerindex, filezeile) = Reg(registerindex - 1, filezeile)
            Next
        Next
        For registerindex = 1 To RegisterFileColumnCounts
            'Kommt jetzt die Abfrage, welchem Zeilentyp er zugeordnet ist
            Dim Parameterindex As Integer
            ' Column types come from the input-file mapping, so register columns must be in the
            ' same order as input-file columns.
            Parameterindex = MNInputFileSpaltentyp(registerindex)
            Parameterzuord = 0 'Netzwerktyp bestimmen (wenn Steller ungleich 1, bei Hop Aufbau 0) 2.3 87
            If Parameterindex > 0 Then
                Parameterzuord = MultiInpzuord(1, Parameterindex)
                'Inputparameter überprüfen
            End If

            If Parameterindex < 0 Then
                Parameterzuord = MultiOutzuord(alle_netze_count, -Parameterindex)
            End If


            If IsNumeric(Record(registerindex)) Or (MNInputFileSpaltentyp(registerindex) = 0) Or (MultiClnum(1, Parameterzuord) > 0 And Record(registerindex) <> "") Then
                Reg(1, registerindex) = Record(registerindex) '2.3 91 aufbau extension files
            Else
                MNErrorcode = -10000 - registerindex

            End If

        Next
        'Range des Eingangswertes überprüfen
        For registerindex = 1 To inputs
            filezuord = RegInpzuord(registerindex)
            Inpzuord = MultiInpzuord(1, registerindex)
            Klassennummer = MultiClnum(1, Inpzuord)
            If Klassennummer = 0 Then 'Achtung konvention 0=numerisch

                ' With Option Strict Off the stored text is compared and replaced numerically.
                If Reg(1, filezuord) < MultiMin(1, Inpzuord) Then Reg(1, filezuord) = MultiMin(1, Inpzuord)
                If Reg(1, filezuord) > MultiMax(1, Inpzuord) Then Reg(1, filezuord) = MultiMax(1, Inpzuord)
            End If
        Next


        'Registerfilter
        If RegisterLen > 1 Then
            For registerindex = 1 To inputs
                filezuord = RegInpzuord(registerindex)
                Inpzuord = MultiInpzuord(1, registerindex)
                Klassennummer = MultiClnum(1, Inpzuord)
                If Klassennummer = 0 Then
                    ' First-order filter on the stored value, which is then also kept in the
                    ' history. Example: InputFilter 0.3, new 10 and previous 20 give 0.7*10 +
                    ' 0.3*20 = 13.
                    Reg(1, filezuord) = (1 - InputFilter) * CDbl(Reg(1, filezuord)) + InputFilter * CDbl(Reg(2, filezuord))

                End If

            Next
        End If
        RecordIncomplete = 0

        For i = 1 To inputs
            filezuord = RegInpzuord(i)
            filespalte = RegInpShift(i) - ActualRecordShift + 1
            If filespalte < 1 Then filespalte = 1 'analyse register only up to greatest shift
            conn = Reg(filespalte, filezuord)

            If conn = "" Then
                RecordIncomplete = 1
            End If
            xinputvector(i) = conn

        Next i
        For i = 1 To outputs
            filezuord = RegOutzuord(i)
            ' Each target comes from the row given by its own output shift, unlike the register
            ' readers, which use row 1.
            filespalte = RegOutShift(i) + 1
            conn = Reg(filespalte, filezuord)
            yOutTargetVector(i) = conn
        Next
    End Sub

    ''' <summary>
    ''' Re-evaluates the chain on inputs taken from the rows at their absolute shifts and compares
    ''' the last slot's numeric outputs with the measured targets. Each offset is smoothed as
    ''' alpha*deviation + (1 - alpha)*old; for example alpha 0.2, deviation 5 and old 0 give 1.
    ''' </summary>
    Public Sub OffSetComp()
        'Routine, die die Offsetkompensation übernimmt
        'rekursiv fortschreitender Wert, der gearbeitet wird durch die Auswahl von Setting und OffSetAlpha
        'Implementierung parameter für offsetalpha

        Dim Value As String, ZeilenIndex As Integer, SpaltenIndex As Integer
        Dim InputAnz As Integer, Nummer As Integer, OutputAnz As Integer, InputNummer As Integer, OutputNummer As Integer
        Dim DeltaY As Double
        Dim xcomp(), yout() As String 'xcomp Größe = multinet_input count
        InputAnz = NetInputCounts(InputNetIndex)
        OutputAnz = NetOutputCounts(NetCounts)
        ReDim xcomp(InputAnz)
        ReDim yout(AllOutputCounts)

        For SpaltenIndex = 1 To InputAnz
            InputNummer = RegInpzuord(SpaltenIndex)
            ZeilenIndex = RegInpShift(SpaltenIndex) + 1
            Value = Reg(ZeilenIndex, InputNummer)
            ' An empty field marks the record incomplete but the evaluation still runs.
            If Value = "" Then RecordIncomplete = 1
            xcomp(SpaltenIndex) = Value
        Next

        MultiNetFunction(xcomp, yout)

        For SpaltenIndex = 1 To OutputAnz
            OutputNummer = MultiOutzuord(NetCounts, SpaltenIndex) 'Sollwert Spaltenindex
            Nummer = MultiClnum(NetCounts, OutputNummer) 'OutputTyp
            'der errechnete wert wird aufsummiert
            If Nummer = 0 Then
                DeltaY = 0
                ' A missing target counts as zero deviation, so the offset decays by the factor 1
                ' - OffSetAlpha.
                If yOutTargetVector(SpaltenIndex) <> "" Then 'Registerfile vorhanden
                    ' The last slot's outputs sit at the end of the overall vector, so its output
                    ' k is at AllOutputCounts - OutputAnz + k.
                    DeltaY = CDbl(yOutTargetVector(SpaltenIndex)) - CDbl(yout(AllOutputCounts - OutputAnz + SpaltenIndex))
                End If
                yOffSetComp(SpaltenIndex) = OffSetAlpha * DeltaY + (1 - OffSetAlpha) * CDbl(yOffSetComp(SpaltenIndex))
            End If

        Next
    End Sub

    ''' <summary>
    ''' Builds the default register map. A type 1 input slot gives each input the column and delay
    ''' stored in the net, with the delay negated into a shift; a user module takes the column whose
    ''' input-file type equals the input number, with shift 0. Outputs always come from the last
    ''' slot; columns past the input-file width are clamped with a message, and the register length
    ''' is recalculated.
    ''' </summary>
    Public Sub SetDefaultRegister()
        Dim i As Integer, j As Integer, parindex As Integer
        With alle_netze(1)
            If alle_netze_typ(1) = 1 Then
                ' Uses the inputlen field, so it must already be set by MN_load, MN_save or
                ' RegisterInit.
                For i = 1 To inputlen
                    parindex = .InputParentIndex(i)
                    RegisterInpZuord(i) = .SpaltenPtr(parindex)
                    RegisterInpShift(i) = -.DelayPtr(parindex)
                    If RegisterInpZuord(i) > MNInputFileSpaltenCount Then
                        MsgBox(All_Labels(3713, language) & i)
                        RegisterInpZuord(i) = MNInputFileSpaltenCount
                    End If
                Next
            Else
                parindex = 0
                For i = 1 To .InputCount
                    For j = 1 To MNInputFileSpaltenCount
                        If InputFileColumnTyp(j) = i Then RegisterInpZuord(i) = j
                    Next
                    RegisterInpShift(i) = 0
                Next
            End If
        End With

        With alle_netze(alle_netze_count) 'letztes Netz = Output
            For i = 1 To .OutputCount
                parindex = .OutPutParentIndex(i) 'Welchem Eintrag entspricht er
                RegisterOutZuord(i) = .SpaltenPtr(parindex)
                RegisterOutShift(i) = -.DelayPtr(parindex)
                If RegisterOutZuord(i) > MNInputFileSpaltenCount Then
                    MsgBox(All_Labels(3714, language) & i)
                    RegisterOutZuord(i) = MNInputFileSpaltenCount
                End If
            Next
        End With

        SetRegisterLen()

    End Sub
    ''' <summary>
    ''' The register must keep the largest shift plus the current row; for example shifts 0 and 3
    ''' give length 4. It also sets Register to 1 so MN_save writes the register section.
    ''' </summary>
    Public Sub SetRegisterLen()
        inpanz = NetInputCounts(1)
        outanz = AllOutputCounts
        Dim i As Integer
        ' mndefaultregisterlen
        Dim tmplen As Integer
        tmplen = 0
        For i = 1 To inpanz
            If RegisterInpShift(i) > tmplen Then tmplen = RegisterInpShift(i)
        Next
        For i = 1 To outanz
            If RegisterOutShift(i) > tmplen Then tmplen = RegisterOutShift(i)
        Next
        tmplen = tmplen + 1
        Register = 1 'Assumption
        RegisterLen = tmplen
    End Sub
    ''' <summary>
    ''' Like add_net for a user module: folder and name are set before loading, and the slot is
    ''' appended with type 2 only if it reports loaded.
    ''' </summary>
    Public Sub add_UserModule(ByRef filename As String)
        'Add module according the addnet
        Dim newuserm As New NNUserModule
        Dim app As String, path As String
        path = pathfile(filename)
        app = appfile(filename)
        With newuserm
            .path = path
            .applicationname = app
            .load(filename)
            If .UserModuleGeladen Then
                alle_netze_count += 1
                ReDim Preserve alle_netze(alle_netze_count)
                alle_netze(alle_netze_count) = newuserm
                ReDim Preserve alle_netze_typ(alle_netze_count)
                alle_netze_typ(alle_netze_count) = 2
                ReDim Preserve alle_netze_inputquelle(3, alle_netze_count)
                ReDim Preserve OutputNetzNummer(alle_netze_count)
            End If
        End With
    End Sub
    ''' <summary>
    ''' Replaces slot NetNumber with a newly loaded user module only if loading succeeds.
    ''' </summary>
    Public Sub change_UserModule(ByRef filename As String)
        'aktuelles UserModule neu laden
        Dim newuserm As New NNUserModule
        newuserm.load(filename)
        If newuserm.UserModuleGeladen Then
            alle_netze(NetNumber) = Nothing
            alle_netze(NetNumber) = newuserm
        Else
            MsgBox(All_Labels(3701, language))
        End If
    End Sub

    ''' <summary>
    ''' Opens the file and reads its first item; if that fails, as for a missing or empty file,
    ''' FileName is rewritten in place to the default folder plus the name and extension taken by
    ''' NNToolNet.
    ''' </summary>
    Public Sub CheckIOFile(ByRef FileName As String, ByVal DefaultVerzeichnis As String)
        Dim checked As String
        Try
            FileOpen(7, FileName, OpenMode.Input)
            checked = ""
            Input(7, checked)
            FileClose(7)
        Catch
            FileClose(7)
            FileName = DefaultVerzeichnis & "\" & NNToolNet.appfile(FileName) & "." & NNToolNet.Extensionfile(FileName)
        End Try
    End Sub

    ''' <summary>
    ''' Getting returns the last record text. Setting parses it, through GetFirstRecord the first
    ''' time or GetRecord after that, and evaluates the chain without offset compensation or
    ''' control. An incomplete record shows a message and sets NNCSerrcounter to -100000.
    ''' </summary>
    Property EvaluateRecord() As String
        Get
            EvaluateRecord = LineRecord
        End Get
        Set(ByVal Value As String)
            Dim errorkenn As Integer
            NNCSerrcode = 0
            LineRecord = Value
            linestring = LineRecord
            ' Set to 1 before the first record only. GetFirstRecord then replaces it with the
            ' largest control-input delay, which GetRecord keeps using for the later records.
            If FirstRecordYes = True Then ActualRecordShift = 1 'for multinet case with no registerfile, otherwise getrecord_getfirstsets correct value
            If FirstRecordYes = True Then
                GetFirstRecord(errorkenn)
                FirstRecordYes = False
            Else
                GetRecord(errorkenn)
            End If
            If RecordIncomplete = 0 Then
                MultiNetEval()
            Else
                MsgBox(All_Labels(3715, language))
                NNCSerrcounter = -100000 'wenn der Record nicht in Ordnung ist, darf nicht weitergezählt werde
                Exit Property
            End If
            NNCSerrcode = MNErrorcode
        End Set
    End Property

    ''' <summary>
    ''' Full per-record cycle: parse into the register, evaluate, update offsets, then run regler.
    ''' NNCSerrcounter records the outcome, and runtime errors go to the handler, which sets it to
    ''' -1.
    ''' </summary>
    Property TransferRecord() As String
        Get
            TransferRecord = LineRecord
        End Get
        Set(ByVal Value As String)
            Dim errorkenn As Integer
            On Error GoTo NNCSREgSeterror
            NNCSerrcode = 0
            LineRecord = Value
            linestring = LineRecord
            If FirstRecordYes = True Then
                GetFirstRecord(errorkenn)
                FirstRecordYes = False
            Else
                GetRecord(errorkenn)
            End If
            If RecordIncomplete = 0 Then
                MultiNetEval()
            Else
                MsgBox(All_Labels(3715, language))
                NNCSerrcounter = -100000 'wenn der Record nicht in Ordnung ist, darf nicht weitergezählt werden
                Exit Property
            End If
            NNCSerrcode = MNErrorcode
            OffSetComp()
            regler()
            If NNCSerrcode = 0 Then
                NNCSerrcounter = NNCSerrcounter + 1
                ' A counter left negative or 0 by an earlier failure restarts at 1; above 10000 it
                ' wraps to 1.
                If NNCSerrcounter <= 0 Then NNCSerrcounter = 1
                If NNCSerrcounter > 10000 Then
                    NNCSerrcounter = 1
                End If
            Else

                NNCSerrcounter = NNCSerrcode ' ERRCODE 4000-4099 Registerialisierungsfehler
            End If
            Exit Property
NNCSREgSeterror:
            NNCSerrcounter = -1 'im Sonderfallt, wo beim ersten zurücksetzen die Register nicht zurückgesetzt werden konnten

        End Set
    End Property
    ''' <summary>
    ''' Runs Controller from the current inputs, then evaluates the chain with the controller values
    ''' put into their inputs and stores the outputs in YRegel. Example: a final cost of 0.0004
    ''' gives Restabw 2, and a cost ratio of 0.25 gives Reduktionsfaktor 4.
    ''' </summary>
    Public Sub regler()
        inpanz = NetInputCounts(1)
        outanz = AllOutputCounts

        Dim i As Integer
        ReDim xinp(inpanz)
        ReDim YRegel(outanz)
        Dim itera As Integer, ZF As Double, ZFNorm As Double
        Controller(Stellvalue, ZF, ZFNorm, itera)
        For i = 1 To inpanz
            xinp(i) = MultiNetInput(i)
        Next
        Dim stellgr As Integer
        For i = 1 To StellAnzNum
            stellgr = StellGroesseZuord(i)
            xinp(stellgr) = Me.StellGr(i)
        Next
        MultiNetFunction(xinp, YRegel)
        Iterationsschritte = itera
        Restabw = 100 * Math.Sqrt(ZF)
        If ZFNorm <> 0 Then
            Reduktionsfaktor = 1 / ZFNorm
        End If
    End Sub

    ReadOnly Property StellGrAnz() As Integer 'Steuerung Summary
        Get
            StellGrAnz = StellAnzNum
        End Get
    End Property

    ReadOnly Property PrognoseGrAnz() As Integer   'Prognosegröße mit berücksichtigung Offset
        Get
            PrognoseGrAnz = AllOutputCounts  'Overall Count of the relevant OutputCounts
        End Get
    End Property

    ''' <summary>
    ''' Output i of the last slot, read through MultiNetOutput; numeric outputs get their offset
    ''' added and are returned as text, while class outputs are returned unchanged.
    ''' </summary>
    ReadOnly Property PrognoseGr(ByVal i As Integer) As String
        Get
            Dim clnum As Integer, outputindex As Integer, neti As Integer
            neti = NetCounts
            outputindex = MultiOutzuord(neti, i)
            clnum = MultiClnum(neti, outputindex)
            If clnum = 0 Then
                PrognoseGr = CDbl(MultiNetOutput(neti, i)) + CDbl(OffSet(i))
            Else
                PrognoseGr = MultiNetOutput(neti, i)
            End If
        End Get
    End Property
End Class
