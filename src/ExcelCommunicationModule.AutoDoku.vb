' Builds an Excel documentation workbook for the network held in Net1 and fills one sheet per
' topic: overview values, input statistics, training settings, the input/output assignment matrix,
' per-node results with transform coefficients and weights, learn-set and test-set statistics, and
' influence plots. Text sheets are written cell by cell with labels from All_Labels in the current
' language. Plot sheets receive bitmaps from the plot functions through the clipboard. Two
' calculations on Net1 run along the way, CalcLernTestSetF before the node sheet and
' CalcInfluencesF before the influence plots, and either can stop the routine. Option Strict Off
' is what allows the Object-typed Excel references to be called late-bound. The finished workbook
' is saved in Net1.path under the application name.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic

Partial Module ExcelCommunicationModule
    ''' <summary>
    ''' ErrMess gets an exception message only from the two Catch blocks; the two early exits after
    ''' a failed Net1 calculation report through a message box and leave ErrMess empty.
    ''' </summary>
    Public Sub AutoDoku(ByRef ErrMess As String)
        'erzeuge ein Arbeitsblatt für Autodokumentation
        'ErrMess: Fehlermeldung bei Rückkehr, "" wenn ok
        Dim q, p, i, j, k As Integer
        Dim errch As Boolean
        Dim ImageBmp As System.Drawing.Bitmap
        Dim Text, DokuDateiname As String
        ' Row cursor on the text sheets; on the plot sheets it holds the top row where the next
        ' picture is pasted.
        Dim NNRowIndex As Integer
        Dim oXL As Object
        Dim oWB As Object
        ' X_Min and X_Max hold the P0 and P1 columns of the transform tables, an offset and a
        ' factor, not a minimum and a maximum.
        Dim X_Min, X_Max, LogMin, LogMax, A_faktor As Double
        Dim HiddenCount As Integer
        Dim ParamIndex As Integer
        ' Start row of the current block on the node sheet, moved down past each finished table.
        Dim n1 As Integer
        Dim Index As Integer

        ErrMess = ""

        ' Any COM or Net1 exception in the body ends in the outer Catch, which returns the message
        ' and quits oXL.
        Try

            'AutoDokumentation
            oXL = CreateObject("excel.application")
            ' oXL is read only for its version when the file extension is chosen, and quit at the
            ' end. All sheets are built through oWB.application.
            oWB = CreateObject("excel.sheet")
            oWB.application.Visible = True
            ' The added workbook becomes the active one, so every later Sheets.Add call and the
            ' final activeworkbook.saveas act on it.
            oWB.application.Workbooks.Add()

            NNRowIndex = 1
            ' Sheets.Add with no arguments inserts the new sheet before the active one and
            ' activates it, so the sheet tabs end up in reverse order of creation, with the
            ' influence sheet first.
            oWB.application.Sheets.Add()
            ' Text is reused as the sheet name; Excel rejects a name longer than 31 characters or
            ' one that is already in use, and that COM error reaches the outer Catch.
            Text = All_Labels(505, language)
            With oWB.application.activesheet
                .name = Text

                .cells(NNRowIndex, 1).value = All_Labels(2213, language)
                NNRowIndex = NNRowIndex + 1
                .cells(NNRowIndex, 1).value = All_Labels(2214, language)
                .cells(NNRowIndex, 2).value = Net1.path
                NNRowIndex = NNRowIndex + 1
                .cells(NNRowIndex, 1).value = All_Labels(2215, language)
                .cells(NNRowIndex, 2).value = Net1.applicationname
                NNRowIndex = NNRowIndex + 1
                .cells(NNRowIndex, 1).value = All_Labels(2216, language)
                .cells(NNRowIndex, 2).value = Net1.NNDatages
                NNRowIndex = NNRowIndex + 1
                .cells(NNRowIndex, 1).value = All_Labels(2217, language)
                .cells(NNRowIndex, 2).value = Net1.NNParamsges
                NNRowIndex = NNRowIndex + 1
                .cells(NNRowIndex, 1).value = All_Labels(2218, language)
                .cells(NNRowIndex, 2).value = Net1.InputCount
                NNRowIndex = NNRowIndex + 1
                .cells(NNRowIndex, 1).value = All_Labels(2219, language)
                .cells(NNRowIndex, 2).value = Net1.OutputCount
                NNRowIndex = NNRowIndex + 1
                .cells(NNRowIndex, 1).value = All_Labels(2220, language)
                ' The remaining parameters are neither inputs nor outputs, for example 12
                ' parameters with 3 outputs and 7 inputs gives 2.
                .cells(NNRowIndex, 2).value = Net1.NNParamsges - Net1.OutputCount - Net1.InputCount
                NNRowIndex = NNRowIndex + 1

                ' Three rows of space, then a "---" marker to close the list.
                NNRowIndex = NNRowIndex + 3
                .cells(NNRowIndex, 1).value = "---"

                'Spaltenbreite anpassen und an den Anfang gehen
                .cells.Select()
                ' The width fit runs after all values are written so that the columns fit the
                ' longest entry; activating A1 afterwards makes the sheet open at its top-left
                ' corner.
                oWB.application.selection.Columns.AutoFit()
                .cells(1, 1).Activate()
                .cells(1, 1).select()
            End With


            'Eingangsdaten
            '******************************************************************
            oWB.application.Sheets.Add()
            Text = All_Labels(2199, language)
            With oWB.application.activesheet
                .name = Text

                .cells(1, 1).value = Text
                .cells(2, 1).value = All_Labels(506, language)
                .cells(2, 2).value = All_Labels(507, language)
                .cells(2, 3).value = "Min"
                .cells(2, 4).value = "Max"
                .cells(2, 5).value = All_Labels(508, language)
                .cells(2, 6).value = All_Labels(509, language)
                .cells(2, 7).value = "Median"
                .cells(2, 8).value = All_Labels(510, language)
                .cells(2, 9).value = "Transform."
                .cells(2, 10).value = All_Labels(511, language)
                .cells(2, 11).value = "A/P"

                ' One row per parameter, starting at row 3 below the title and header rows.
                For q = 1 To Net1.NNParamsges

                    'Zeilenindex p
                    p = q + 2
                    ' The leading apostrophe makes Excel store the number as text, so it stays as
                    ' written and is not turned into a numeric cell.
                    .Cells(p, 1).Value = "' " & CStr(q)
                    .Cells(p, 2).Value = Net1.ParameterNames(q)
                    ' NNClnum of zero takes the numeric branch with statistics; any other value
                    ' takes the class branch.
                    If Net1.NNClnum(q) = 0 Then
                        .Cells(p, 3).Value = ""
                        ' Values at or beyond plus or minus 1E+30 act as "no value" markers here,
                        ' so the Min and Max cells stay empty for them.
                        If Net1.NNMin(q) < 1.0E+30 Then
                            .Cells(p, 3).Value = Sformat(Net1.NNMin(q), 4)
                        End If
                        ' Net1(q) uses the default indexed member of Net1; for "K" the Min column
                        ' gets a fixed label instead of a number.
                        If Net1(q) = "K" Then
                            .Cells(p, 3).Value = All_Labels(734, language)
                        End If
                        .Cells(p, 4).Value = ""
                        If Net1.NNMax(q) > -1.0E+30 Then
                            .Cells(p, 4).Value = Sformat(Net1.NNMax(q), 4)
                        End If
                        .Cells(p, 5).Value = Sformat(Net1.NNMittel(q), 4)
                        .Cells(p, 6).Value = Sformat(Net1.NNStdabw(q), 4)
                        .Cells(p, 7).Value = Sformat(Net1.NNMedian(q), 4)
                        ' For "K" parameters this clears the mean, standard deviation and median
                        ' written just above, leaving those three columns empty.
                        For j = 5 To 7
                            If Net1(q) = "K" Then
                                .Cells(p, j).Value = ""
                            End If
                        Next j
                    Else
                        ' Class parameters reuse columns 3 to 6: the word "Class", NNClnum, then
                        ' the name and count of the class at ClassMaxIndex(q).
                        .Cells(p, 3).Value = "Class"
                        .Cells(p, 4).Value = CStr(Net1.NNClnum(q))
                        .Cells(p, 5).Value = Net1.ClassNames(Net1.ClassMaxIndex(q))
                        .Cells(p, 6).Value = CStr(Net1.ClassCount(Net1.ClassMaxIndex(q)))
                    End If
                    .Cells(p, 8).Value = Net1.NNAnzahl(q)

                    .Cells(p, 9).Value = Net1.TrafoType(q)
                    .Cells(p, 10).Value = Net1.NNIO(q)
                    .Cells(p, 11).Value = Net1.NNAP(q)
                Next q

                ' Same width fit and return to A1 as on the first sheet; it must run after the
                ' loop so every row is measured.
                .cells.Select()
                oWB.application.selection.Columns.AutoFit()
                .cells(1, 1).Activate()
                .cells(1, 1).select()
            End With


            ' The row cursor is reset because this sheet builds its list from row 1 again.
            NNRowIndex = 1
            'Einstellungen neues Arbeitsblatt
            '******************************************************************
            oWB.application.Sheets.Add()
            Text = All_Labels(2248, language)
            With oWB.application.activesheet
                .name = Text

                .cells(NNRowIndex, 1).value = All_Labels(2248, language)
                NNRowIndex = NNRowIndex + 2

                .cells(NNRowIndex, 1).value = All_Labels(2249, language)
                .cells(NNRowIndex, 2).value = Net1.MinInnerNodes
                NNRowIndex = NNRowIndex + 1
                .cells(NNRowIndex, 1).value = All_Labels(2250, language)
                .cells(NNRowIndex, 2).value = Net1.MaxInnerNodes
                NNRowIndex = NNRowIndex + 2
                .cells(NNRowIndex, 1).value = All_Labels(2251, language)
                .cells(NNRowIndex, 2).value = Net1.MinLernSteps
                NNRowIndex = NNRowIndex + 1
                .cells(NNRowIndex, 1).value = All_Labels(2252, language)
                .cells(NNRowIndex, 2).value = Net1.MaxLernSteps
                NNRowIndex = NNRowIndex + 1
                .cells(NNRowIndex, 1).value = All_Labels(2253, language)
                .cells(NNRowIndex, 2).value = Net1.LernStepSize
                NNRowIndex = NNRowIndex + 2
                .cells(NNRowIndex, 1).value = All_Labels(2254, language)
                .cells(NNRowIndex, 2).value = Net1.TestSetShare
                ' In test-set mode 3 the share cell is overwritten with NNCrossvalNfach, so that
                ' row shows one value or the other.
                If Net1.TestSetMode = 3 Then
                    .cells(NNRowIndex, 2).value = Net1.NNCrossvalNfach
                End If

                NNRowIndex = NNRowIndex + 2
                .cells(NNRowIndex, 1).value = All_Labels(2255, language)
                ' Modes 0 to 3 each write a label in column 2; any other mode leaves the cell
                ' empty, and in mode 3 the label depends on NNCrossvalMode.
                Select Case Net1.TestSetMode
                    Case 0
                        .cells(NNRowIndex, 2).value = All_Labels(2256, language)
                    Case 1
                        .cells(NNRowIndex, 2).value = All_Labels(2257, language)
                    Case 2
                        .cells(NNRowIndex, 2).value = All_Labels(2258, language)
                    Case 3
                        Select Case Net1.NNCrossvalMode

                            Case 0
                                .cells(NNRowIndex, 2).value = All_Labels(2259, language)
                            Case 1
                                .cells(NNRowIndex, 2).value = All_Labels(2260, language)
                                .cells(NNRowIndex, 3).value = All_Labels(2261, language)
                                ' Only cross-validation mode 1 adds a second label and
                                ' NNCrossvalAnteil in columns 3 and 4.
                                .cells(NNRowIndex, 4).value = Net1.NNCrossvalAnteil
                            Case 2
                                .cells(NNRowIndex, 2).value = All_Labels(2262, language)
                            Case 3
                                .cells(NNRowIndex, 2).value = All_Labels(2263, language)
                        End Select
                End Select

                NNRowIndex = NNRowIndex + 2
                .cells(NNRowIndex, 1).value = All_Labels(2264, language)
                .cells(NNRowIndex, 2).value = Net1.ErrNodeW
                NNRowIndex = NNRowIndex + 1
                .cells(NNRowIndex, 1).value = All_Labels(2265, language)
                ' Any InitialWeightsMode other than 1 is shown as "Standard".
                If Net1.InitialWeightsMode = 1 Then
                    .cells(NNRowIndex, 2).value = All_Labels(2266, language)
                Else
                    .cells(NNRowIndex, 2).value = "Standard"
                End If

                NNRowIndex = NNRowIndex + 3
                .cells(NNRowIndex, 1).value = "---"

                .cells.Select()
                oWB.application.selection.Columns.AutoFit()
                .cells(1, 1).Activate()
                .cells(1, 1).select()
            End With


            'Eingangsvariabel
            '****************************************************************
            oWB.application.Sheets.Add()
            Text = All_Labels(2200, language)
            With oWB.application.activesheet
                .name = Text

                .cells(1, 1).value = Text
                ' Inputs run across row 2 from column 2, outputs run down column 1 from row 3, so
                ' cell (q + 2, p + 1) belongs to output q and input p.
                For p = 1 To Net1.InputCount
                    .cells(2, p + 1).value = Net1.InputNames(p)
                Next p

                For q = 1 To Net1.OutputCount
                    .cells(q + 2, 1).value = Net1.OutputNames(q)
                Next q

                For q = 1 To Net1.OutputCount
                    For p = 1 To Net1.InputCount
                        ' "X" is the default; NNIOZuordnung 0 turns it into "-" and 2 into "M",
                        ' and any other value keeps "X".
                        .Cells(q + 2, p + 1).Value = "X"
                        If Net1.NNIOZuordnung(q, p) = 0 Then .Cells(q + 2, p + 1).Value = "-"
                        If Net1.NNIOZuordnung(q, p) = 2 Then .Cells(q + 2, p + 1).Value = "M"
                    Next p
                Next q
                .cells.Select()
                oWB.application.selection.Columns.AutoFit()
                .cells(1, 1).Activate()
                .cells(1, 1).select()
            End With

            'Lernsatzanzahl und abbruch
            errch = Net1.CalcLernTestSetF
            '*****************************************************************
            If errch = False Then
                ' On failure the message box shows Net1's message, oXL is quit and the routine
                ' returns; the sheets already built stay open and unsaved.
                MsgBox(Net1.NNErrorMessage)
                oXL.Quit()
                Exit Sub
            End If

            ' Writes one row per output node, starting at row 3; the transform tables and weight
            ' matrices follow further down on the same sheet.
            oWB.application.Sheets.Add()
            Text = All_Labels(2201, language)
            With oWB.application.activesheet
                .name = Text

                .cells(1, 1).value = Text
                .cells(2, 1).value = All_Labels(2267, language)
                .cells(2, 2).value = All_Labels(2268, language)
                .cells(2, 3).value = All_Labels(2269, language)
                .cells(2, 4).value = All_Labels(2270, language)
                .cells(2, 5).value = All_Labels(2271, language)
                .cells(2, 6).value = All_Labels(2272, language)
                .cells(2, 7).value = All_Labels(2273, language)
                .cells(2, 8).value = All_Labels(2274, language)

                For q = 1 To Net1.OutputNodeCount

                    'Zeilenindex p
                    p = q + 2
                    .Cells(p, 1).Value = "' " & CStr(q)
                    .Cells(p, 2).Value = Net1.OutputNodeNames(q)
                    .Cells(p, 3).Value = CStr(Net1.OutputNodeLernSetCount(q))
                    .Cells(p, 4).Value = CStr(Net1.OutputNodeTestSetCount(q))
                    .Cells(p, 5).Value = CStr(Net1.OutputNodeInnerNodes(q))
                    .Cells(p, 6).Value = CStr(Net1.OutputNodeIterations(q))
                    ' With cross-validation (mode 3) the correlation cell holds the text
                    ' "Crossval" instead of a value.
                    If Net1.TestSetMode = 3 Then
                        .Cells(p, 7).Value = "Crossval"
                    Else
                        .Cells(p, 7).Value = Sformat(CDbl(Net1.OutputNodeCorrelation(q)), 4)
                    End If
                    .Cells(p, 8).Value = Sformat(Net1.OutputNodeRelError(q), 4)

                Next q

                ' The next block starts two empty rows below the last node row, for example 4
                ' output nodes end at row 6, so the title goes to row 9, the headers to row 10 and
                ' the first input node to row 11.
                n1 = p + 3
                .cells(n1, 1).value = "Input-Transformation"

                n1 = n1 + 1
                .cells(n1, 1).value = All_Labels(2267, language)
                .cells(n1, 2).value = All_Labels(2288, language)
                .cells(n1, 3).value = "Transform"
                .cells(n1, 4).value = "P0"
                .cells(n1, 5).value = "P1"
                For q = 1 To Net1.InputNodeCount
                    p = q + n1
                    ' Two lookups lead from the input node to its input and then to the parameter
                    ' whose TrafoType and statistics decide the coefficients.
                    Index = Net1.InputNodeInput(q)
                    ParamIndex = Net1.InputParentIndex(Index)
                    .Cells(p, 1).Value = "' " & CStr(q)
                    .Cells(p, 2).Value = Net1.InputNodeNames(q)
                    .Cells(p, 3).Value = Net1.TrafoType(ParamIndex)
                    X_Min = 0.0
                    X_Max = 0.0
                    ' For "Lin", read as P0 + P1 * x: with NNMin 10 and NNMax 50, P0 = 0.1 - 0.8 *
                    ' 10 / 40 = -0.1 and P1 = 0.8 / 40 = 0.02, so x = 10 gives 0.1 and x = 50
                    ' gives 0.9.
                    If Net1.TrafoType(ParamIndex) = "Lin" Then
                        X_Min = 0.1 'Min
                        X_Max = 0.8 'Max
                        ' Class parameters keep the fixed pair 0.1 and 0.8, which maps 0 to 0.1
                        ' and 1 to 0.9.
                        If Net1.NNClnum(ParamIndex) = 0 Then
                            X_Min = 0.1 - 0.8 * Net1.NNMin(ParamIndex) / (Net1.NNMax(ParamIndex) - Net1.NNMin(ParamIndex))
                            X_Max = 0.8 / (Net1.NNMax(ParamIndex) - Net1.NNMin(ParamIndex))
                        End If
                    End If
                    ' "Log" applies the same formulas to the natural logarithms: a minimum of 1
                    ' and a maximum of about 54.6 give logs 0 and 4, so P0 = 0.1 and P1 = 0.2.
                    ' Math.Log returns -Infinity for 0 and NaN for negative values, and CStr
                    ' writes those as text.
                    If Net1.TrafoType(ParamIndex) = "Log" Then
                        LogMin = System.Math.Log(Net1.NNMin(ParamIndex))
                        LogMax = System.Math.Log(Net1.NNMax(ParamIndex))
                        X_Min = 0.1 - 0.8 * LogMin / (LogMax - LogMin)
                        X_Max = 0.8 / (LogMax - LogMin)
                    End If
                    ' For "Sig", A = 1.6 / standard deviation, P0 = A * mean and P1 = -A, so P0 +
                    ' P1 * x = A * (mean - x); standard deviation 2 and mean 10 give A = 0.8, P0 =
                    ' 8, P1 = -0.8.
                    If Net1.TrafoType(ParamIndex) = "Sig" Then
                        A_faktor = 1.6 / Net1.NNStdabw(ParamIndex)
                        X_Min = A_faktor * Net1.NNMittel(ParamIndex)
                        X_Max = -A_faktor
                    End If
                    .Cells(p, 4).Value = CStr(X_Min)
                    .Cells(p, 5).Value = CStr(X_Max)
                Next q

                n1 = p + 3
                .cells(n1, 1).value = All_Labels(2309, language)
                n1 = n1 + 1
                .cells(n1, 1).value = All_Labels(2267, language)
                .cells(n1, 2).value = All_Labels(2268, language)
                .cells(n1, 3).value = "Transform"
                .cells(n1, 4).value = "P0"
                .cells(n1, 5).value = "P1"
                For q = 1 To Net1.OutputNodeCount
                    p = q + n1
                    Index = Net1.OutputNodeOutput(q)
                    ParamIndex = Net1.OutputParentIndex(Index)
                    .Cells(p, 1).Value = "' " & CStr(q)
                    .Cells(p, 2).Value = Net1.OutputNodeNames(q)
                    .Cells(p, 3).Value = Net1.TrafoType(ParamIndex)
                    X_Min = 0.0
                    X_Max = 0.0
                    ' Output coefficients run in the opposite direction, from the 0.1 to 0.9 range
                    ' back to the value: NNMin 10 and NNMax 50 give P0 = 10 - 40 / 8 = 5 and P1 =
                    ' 40 / 0.8 = 50, so 0.1 gives 10 and 0.9 gives 50.
                    If Net1.TrafoType(ParamIndex) = "Lin" Then
                        X_Min = -0.125 'Min
                        X_Max = 1.25 'Max
                        ' For class outputs the fixed pair -0.125 and 1.25 maps 0.1 to 0 and 0.9
                        ' to 1.
                        If Net1.NNClnum(ParamIndex) = 0 Then
                            X_Min = Net1.NNMin(ParamIndex) - (Net1.NNMax(ParamIndex) - Net1.NNMin(ParamIndex)) / 8
                            X_Max = (Net1.NNMax(ParamIndex) - Net1.NNMin(ParamIndex)) / 0.8
                        End If
                    End If
                    If Net1.TrafoType(ParamIndex) = "Log" Then
                        LogMin = System.Math.Log(Net1.NNMin(ParamIndex))
                        LogMax = System.Math.Log(Net1.NNMax(ParamIndex))
                        X_Min = LogMin - (LogMax - LogMin) / 8
                        X_Max = (LogMax - LogMin) / 0.8
                    End If
                    ' Output "Sig" gives P0 = mean and P1 = -1 / A = -standard deviation / 1.6,
                    ' for example -1.25 for a standard deviation of 2.
                    If Net1.TrafoType(ParamIndex) = "Sig" Then
                        A_faktor = 1.6 / Net1.NNStdabw(ParamIndex)
                        X_Min = Net1.NNMittel(ParamIndex)
                        X_Max = -1 / A_faktor
                    End If
                    .Cells(p, 4).Value = CStr(X_Min)
                    .Cells(p, 5).Value = CStr(X_Max)

                Next q

                n1 = p + 3
                .cells(n1, 1).value = All_Labels(2310, language)
                n1 = n1 + 1
                HiddenCount = Net1.HiddenNodesCount
                ' The cap keeps the last weight column at 256, the column count of the older .xls
                ' sheet format; hidden nodes beyond 255 are left out of both weight tables.
                If HiddenCount > 255 Then HiddenCount = 255
                .Cells(n1, 1).Value = "Inputnode/Hiddennode"
                For q = 1 To HiddenCount
                    .Cells(n1, q + 1).Value = CStr(q)
                Next q
                ' The extra row k = InputNodeCount + 1 holds the weights of the bias input, so its
                ' label is replaced by "Bias = 1".
                For k = 1 To Net1.InputNodeCount + 1
                    p = k + n1
                    Text = "' " & CStr(k)
                    .Cells(p, 1).Value = Text

                    If k > Net1.InputNodeCount Then
                        .Cells(p, 1).Value = "Bias = 1"
                    End If

                    For q = 1 To HiddenCount
                        .Cells(p, q + 1).Value = CStr(Net1.InputToHiddenWeight(k, q))
                    Next q
                Next k

                n1 = p + 3
                .cells(n1, 1).value = All_Labels(2311, language)
                n1 = n1 + 1
                .Cells(n1, 1).Value = "Hiddennode/Outputnode"
                ' Output nodes run across the header row and hidden nodes down the rows; this
                ' table has no bias row.
                For i = 1 To Net1.OutputNodeCount
                    .Cells(n1, i + 1).Value = CStr(i)
                Next i

                For q = 1 To HiddenCount
                    p = q + n1
                    Text = "' " & CStr(q)
                    .Cells(p, 1).Value = Text
                    For j = 1 To Net1.OutputNodeCount
                        .Cells(p, j + 1).Value = CStr(Net1.HiddenToOutputWeight(q, j))
                    Next j
                Next q

                .cells.Select()
                oWB.application.selection.Columns.AutoFit()
                .cells(1, 1).Activate()
                .cells(1, 1).select()
            End With

            'Lernsatzstatistik
            '*********************************************************************
            oWB.application.Sheets.Add()
            Text = All_Labels(2202, language)
            With oWB.application.activesheet
                .name = Text

                .cells(1, 1).value = Text
                .cells(2, 1).value = All_Labels(2267, language)
                .cells(2, 2).value = All_Labels(2268, language)
                .cells(2, 3).value = All_Labels(2273, language)
                .cells(2, 4).value = All_Labels(2275, language)
                .cells(2, 5).value = All_Labels(2276, language)
                .cells(2, 6).value = All_Labels(2277, language)
                .cells(2, 7).value = All_Labels(2278, language)
                .cells(2, 8).value = All_Labels(2279, language)

                ' These rows are per output (OutputCount), not per output node as on the node
                ' sheet.
                For q = 1 To Net1.OutputCount

                    'Zeilenindex p
                    p = q + 2
                    .Cells(p, 1).Value = "' " & CStr(q)
                    .Cells(p, 2).Value = Net1.OutputNames(q)
                    ' Class outputs get a "Class " prefix and only correlation and count; the four
                    ' error and coefficient cells stay empty.
                    If Net1.OutputClassCount(q) > 0 Then .Cells(p, 2).Value = "Class " & Net1.OutputNames(q)
                    .Cells(p, 3).Value = Sformat(Net1.LernSetCorrelation(q), 4)
                    If Net1.OutputClassCount(q) = 0 Then
                        .Cells(p, 4).Value = Sformat(Net1.LernSetRelativeError(q), 4)
                        .Cells(p, 5).Value = Sformat(Net1.LernSetAbsoluteError(q), 4)
                        .Cells(p, 6).Value = Sformat(Net1.LernSetACoefficient(q), 4)
                        .Cells(p, 7).Value = Sformat(Net1.LernSetBCoefficient(q), 4)
                    End If
                    .Cells(p, 8).Value = CStr(Net1.LernSetCounts(q))
                Next q

                .cells.Select()
                oWB.application.selection.Columns.AutoFit()
                .cells(1, 1).Activate()
                .cells(1, 1).select()
            End With


            'Testssatzstatistik
            '*********************************************************************
            oWB.application.Sheets.Add()
            Text = All_Labels(2203, language)
            oWB.application.activesheet.name = Text

            ' Each plot is put on the clipboard, the anchor cell is activated and Paste places the
            ' picture there, so Activate must come before Paste.
            For q = 1 To Net1.OutputCount
                ImageBmp = ScatterPlotLernsetBitMap(q)

                System.Windows.Forms.Clipboard.SetDataObject(ImageBmp)
                'Zeilenindex p
                NNRowIndex = (q - 1) * 30 + 1
                oWB.application.activesheet.cells(NNRowIndex, 1).Activate()

                oWB.application.activesheet.Paste()
                ' The bitmap is released after the paste, and the next plot replaces it on the
                ' clipboard.
                ImageBmp.Dispose()
            Next q

            With oWB.application.activesheet.PageSetup
                ' Zoom must be False for the FitToPages settings to apply: one page wide, up to
                ' 1000 pages tall, portrait orientation (1).
                .Zoom = False
                .FitToPagesWide = 1
                .FitToPagesTall = 1000
                .Orientation = 1
            End With
            oWB.application.activesheet.cells(1, 1).select()

            oWB.application.Sheets.Add()
            Text = All_Labels(2204, language)
            oWB.application.activesheet.name = Text

            For q = 1 To Net1.OutputCount
                ImageBmp = VerlaufsPlotLernsetBitMap(q)

                System.Windows.Forms.Clipboard.SetDataObject(ImageBmp)
                NNRowIndex = (q - 1) * 20 + 1
                oWB.application.activesheet.cells(NNRowIndex, 1).Activate()
                oWB.application.activesheet.Paste()
                ImageBmp.Dispose()
            Next q
            With oWB.application.activesheet.PageSetup
                .Zoom = False
                .FitToPagesWide = 1
                .FitToPagesTall = 1000
                .Orientation = 1
            End With
            oWB.application.activesheet.cells(1, 1).select()

            ' The test-set sheets are skipped only when TestSetMode is 3 and NNCrossvalMode is 1
            ' together.
            If Net1.TestSetMode <> 3 Or Net1.NNCrossvalMode <> 1 Then

                oWB.application.Sheets.Add()
                Text = All_Labels(2205, language)
                With oWB.application.activesheet
                    .name = Text

                    .cells(1, 1).value = Text
                    .cells(2, 1).value = All_Labels(2267, language)
                    .cells(2, 2).value = All_Labels(2268, language)
                    .cells(2, 3).value = All_Labels(2273, language)
                    .cells(2, 4).value = All_Labels(2275, language)
                    .cells(2, 5).value = All_Labels(2276, language)
                    .cells(2, 6).value = All_Labels(2277, language)
                    .cells(2, 7).value = All_Labels(2278, language)
                    .cells(2, 8).value = All_Labels(2279, language)
                    For q = 1 To Net1.OutputCount

                        'Zeilenindex p
                        p = q + 2
                        .Cells(p, 1).Value = "' " & CStr(q)
                        .Cells(p, 2).Value = Net1.OutputNames(q)
                        If Net1.OutputClassCount(q) > 0 Then .Cells(p, 2).Value = "Class " & Net1.OutputNames(q)
                        ' Same layout and class handling as the learn-set sheet, filled from the
                        ' test-set values.
                        .Cells(p, 3).Value = Sformat(Net1.TestSetCorrelation(q), 4)
                        If Net1.OutputClassCount(q) = 0 Then
                            .Cells(p, 4).Value = Sformat(Net1.TestSetRelativeError(q), 4)
                            .Cells(p, 5).Value = Sformat(Net1.TestSetAbsoluteError(q), 4)
                            .Cells(p, 6).Value = Sformat(Net1.TestSetACoefficient(q), 4)
                            .Cells(p, 7).Value = Sformat(Net1.TestSetBCoefficient(q), 4)
                        End If
                        .Cells(p, 8).Value = CStr(Net1.TestSetCounts(q))
                    Next q

                    .cells.Select()
                    oWB.application.selection.Columns.AutoFit()
                    .cells(1, 1).Activate()
                    .cells(1, 1).select()
                End With

                'Statistik Testsatz
                oWB.application.Sheets.Add()
                Text = All_Labels(2206, language)
                oWB.application.activesheet.name = Text


                For q = 1 To Net1.OutputCount

                    ImageBmp = ScatterPlotTestsetBitMap(q)
                    System.Windows.Forms.Clipboard.SetDataObject(ImageBmp)

                    'Zeilenindex p
                    NNRowIndex = (q - 1) * 30 + 1
                    oWB.application.activesheet.cells(NNRowIndex, 1).Activate()

                    oWB.application.activesheet.Paste()
                    ImageBmp.Dispose()
                Next q
                With oWB.application.activesheet.PageSetup
                    .Zoom = False
                    .FitToPagesWide = 1
                    .FitToPagesTall = 1000
                    .Orientation = 1
                End With
                oWB.application.activesheet.cells(1, 1).select()

                oWB.application.Sheets.Add()
                Text = All_Labels(2207, language)
                oWB.application.activesheet.name = Text

                For q = 1 To Net1.OutputCount
                    ImageBmp = VerlaufsPlotTestsetBitMap(q)
                    System.Windows.Forms.Clipboard.SetDataObject(ImageBmp)
                    NNRowIndex = (q - 1) * 20 + 1
                    oWB.application.activesheet.cells(NNRowIndex, 1).Activate()
                    oWB.application.activesheet.Paste()
                    ImageBmp.Dispose()
                Next q

                With oWB.application.activesheet.PageSetup
                    .Zoom = False
                    .FitToPagesWide = 1
                    .FitToPagesTall = 1000
                    .Orientation = 1
                End With
                oWB.application.activesheet.cells(1, 1).select()
            End If

            Net1.EinflussAnalyseSetpoint = False
            'Einflussanalyse für die Eingänge
            '**********************************************
            errch = Net1.CalcInfluencesF
            '**********************************************
            If errch = False Then
                MsgBox(Net1.NNErrorMessage)
                oXL.Quit()
                Exit Sub
            End If
            oWB.application.Sheets.Add()
            Text = All_Labels(2209, language)
            oWB.application.activesheet.name = Text


            ' One influence plot per output node, spaced 19 rows apart.
            For q = 1 To Net1.OutputNodeCount

                ImageBmp = EinflussPlotBitMap(q)

                System.Windows.Forms.Clipboard.SetDataObject(ImageBmp)
                'Zeilenindex p
                NNRowIndex = (q - 1) * 19 + 1
                oWB.application.activesheet.cells(NNRowIndex, 1).Activate()
                oWB.application.activesheet.Paste()
                ImageBmp.Dispose()
            Next q


            'Seite einrichten
            With oWB.application.activesheet.PageSetup
                .Zoom = False
                .FitToPagesWide = 1
                .FitToPagesTall = 1000
                .Orientation = 1
            End With

            oWB.application.activesheet.cells(1, 1).select()


            Try
                ' Excel 12.0 (2007) and later save .xlsx by default, so the name ends in .xlsx
                ' from version 12 on; older versions keep .xls.
                DokuDateiname = Net1.path & "\" & Net1.applicationname & "_protokoll.xls"
                ' Val reads the leading number of the version string, so "16.0" gives 16.
                If Val(oXL.version) >= 12 Then
                    DokuDateiname = Net1.path & "\" & Net1.applicationname & "_protokoll.xlsx"
                End If
                ' A save error leaves the workbook open unsaved and its message in ErrMess.
                oWB.application.activeworkbook.saveas(DokuDateiname)
            Catch ex As Exception
                ErrMess = ex.Message
            End Try
            ' Only oXL is quit. The documentation workbook stays open and visible in its own
            ' Excel.
            oXL.Quit()
            ' Clearing both references releases the COM objects held by this routine.
            oWB = Nothing
            oXL = Nothing

        Catch ex As System.Exception
            ErrMess = ex.Message
            ' If CreateObject failed, oXL is still Nothing, and calling Quit on it would throw a
            ' second exception inside the Catch.
            If oXL IsNot Nothing Then oXL.Quit()
            oWB = Nothing
            oXL = Nothing
        End Try

    End Sub
End Module
