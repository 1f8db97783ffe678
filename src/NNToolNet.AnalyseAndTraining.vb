' Analyses the loaded table column by column, trains networks through the external nnrun.exe, and
' exposes the training results. Analyse must run first. It decides for each column whether it is
' numeric or class-valued, fills min, max, mittel, stdabw and median or appends to the shared
' clnames list, and marks usable columns with "A"; maxclass then counts class frequencies. The
' training parameters are plain properties, and set_lt_matrix splits records into learn and test
' sets for each output. Lernen checks the parameters, calls rausschreibenS and write_lt_matrix,
' runs nnrun.exe and calls Load_net, and the result properties map output node numbers back to
' columns and classes.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic

Partial Public Class NNToolNet

#Region "Analyser"
  ''' <summary>
  ''' Any exception stops the analysis and leaves only its message in errmes; in that case maxclass,
  ''' set_datensatzgewichte and NetReset are not reached.
  ''' </summary>
  Public Sub Analyse()
    Dim e, k, i, j As Integer
    Dim y As String
    Dim z As Single
    Dim class1 As String()
    Dim classl As String()
    Dim werte As Double()
    Dim mi, ma, mit, stda, med As Double

    errmes = ""
    Try
      ' Arrays are used from index 1 to datages, so index 0 stays unused; class1 must hold one
      ' slot per record because a column can have as many distinct values as records.
      ReDim class1(datages)
      ReDim classl(datages)
      ReDim werte(datages)
      clges = 0
      paramsges = spaltenzahl
      dyntotzeit = 0
      ' anzahl(j) counts the non-empty cells a(e, j) of each column; later steps use it for
      ' statistics and the class baseline share.
      For j = 1 To paramsges
        anzahl(j) = 0
        For e = 1 To datages
          If a(e, j) <> "" Then anzahl(j) = anzahl(j) + 1
        Next
      Next
      For j = 1 To paramsges
        ' Columns marked "K" get zero statistics and clnum 0, so maxclass skips them and they are
        ' never marked "A"; every other column is reset to "E".
        If ea(j) = "K" Then
          ap(j) = "P" : min(j) = 0 : max(j) = 0 : mittel(j) = 0 : stdabw(j) = 0
          clnum(j) = 0 : spaltenptr(j) = j : delayptr(j) = 0
        Else
          ' These sentinels remain when a numeric column has fewer than two values, because
          ' Statistik is only called when anzahl(j) > 1.
          min(j) = 1.0E+38
          max(j) = -1.0E+38
          ea(j) = "E"
          ap(j) = "P" : mittel(j) = 0 : stdabw(j) = 0 : clnum(j) = 0 : spaltenptr(j) = j
          delayptr(j) = 0 : delayval(j) = 0
          transformtype(j) = 1

          ' A single non-empty, non-numeric cell is enough to treat the whole column as a class
          ' column.
          For e = 1 To datages ' Klassendefinition auslesen und nach anzahl zaehlen
            y = a(e, j)
            If ((y <> "") AndAlso (Not IsNumeric(y))) Then
              clnum(j) = 1
            End If
          Next

          If clnum(j) = 0 Then 'Kein Klassifizierungsfeld

            ' Compacts the non-empty values into werte(1..k), so k ends equal to anzahl(j); CType
            ' cannot fail here because every non-empty cell passed IsNumeric.
            k = 0
            For e = 1 To datages
              y = a(e, j)
              If y <> "" Then
                z = CType(y, Single)
                k = k + 1
                werte(k) = z
              End If
            Next
            ' Statistik divides by n - 1, so it needs at least two values.
            If anzahl(j) > 1 Then
              Statistik(werte, k, mi, ma, mit, stda, med)
              min(j) = CType(mi, Single)
              max(j) = CType(ma, Single)
              mittel(j) = CType(mit, Single)
              stdabw(j) = CType(stda, Single)
              median(j) = CType(med, Single)
            End If
            ' A numeric column becomes usable only if it has spread; a constant column such as 5,
            ' 5, 5 has max = min and stays "P".
            If ((anzahl(j) > 1) And (max(j) > min(j))) Then ap(j) = "A"
          Else ' Klassifizierungsfeld
            ' clindex(j) is the offset of this column's classes in clnames, so class i of column j
            ' is clnames(clindex(j) + i).
            clindex(j) = clges
            clnum(j) = 0
            ' Collects distinct values in order of first appearance: each value is stored at a new
            ' slot, and the slot is given back if it matches an earlier entry. Values "a", "b",
            ' "a", "c" give class1 = a, b, c and clnum(j) = 3.
            For e = 1 To datages
              y = a(e, j)
              If y <> "" Then
                clnum(j) = clnum(j) + 1
                class1(clnum(j)) = y
                For i = 1 To clnum(j) - 1
                  If y = class1(i) Then clnum(j) = clnum(j) - 1
                Next i
              End If
            Next
            ' ReDim without Preserve clears clnames, so the names of earlier columns are saved in
            ' classl and copied back before this column's classes are appended.
            ReDim classl(clges)
            For i = 1 To clges
              classl(i) = clnames(i)
            Next
            ReDim clnames(clges + clnum(j))
            For i = 1 To clges
              clnames(i) = classl(i)
            Next
            For i = 1 To clnum(j)
              clnames(clges + i) = class1(i)
            Next
            clges = clges + clnum(j)
            ' A class column is usable only with at least two distinct classes.
            If ((anzahl(j) > 1) And (clnum(j) > 1)) Then ap(j) = "A"
          End If
        End If
      Next
      ' maxclass relies on clindex, clnum and clnames being complete for all columns, so it must
      ' follow the loop.
      maxclass()
      set_datensatzgewichte()
      NetReset()
    Catch ex As Exception
      errmes = ex.Message
    End Try
  End Sub

  ''' <summary>
  ''' Returns min, max, mean, sample standard deviation and median of a(1..n); needs n &gt;= 2 and
  ''' ignores a(0).
  ''' </summary>
  Friend Shared Sub Statistik(ByVal a() As Double, ByRef n As Integer, ByRef min As Double, ByRef max As Double, ByRef mittel As Double, ByRef stdabw As Double, ByRef median As Double)
    Dim i As Integer
    Dim s As Double
    ' The array is a reference type, so this sorts the caller's array in place from index 1 to n.
    Array.Sort(a, 1, n)
    min = a(1)
    max = a(n)
    s = 0
    For i = 1 To n
      s = s + a(i)
    Next
    mittel = s / n
    s = 0
    For i = 1 To n
      s = s + (a(i) - mittel) ^ 2
    Next

    ' Example: 3, 1, 4, 2 sorts to 1, 2, 3, 4, mean 2.5, squared deviations sum to 5, stdabw =
    ' Sqrt(5 / 3) ≈ 1.29, and with even n the median is (2 + 3) / 2 = 2.5.
    stdabw = Math.Sqrt(s / (n - 1))
    i = n Mod 2
    If i = 0 Then
      median = (a(n \ 2) + a(n \ 2 + 1)) / 2.0#
    Else
      median = a((n + 1) \ 2)
    End If
  End Sub

  ''' <summary>
  ''' Sorts a(first..last) ascending in place: values below the middle pivot are moved left and
  ''' values above it are moved right, swapping pairs until the two indexes cross, and then each
  ''' side is sorted recursively.
  ''' </summary>
  Friend Shared Sub QSort(ByRef a As Double(), ByRef first As Integer, ByRef last As Integer)
    Dim z As Double
    Dim t As Double
    Dim y As Integer
    Dim x As Integer
    x = first : y = last : z = a((first + last) \ 2)
    Do
      While a(x) < z : x = x + 1 : End While
      While a(y) > z : y = y - 1 : End While
      If x <= y Then
        t = a(x) : a(x) = a(y) : a(y) = t
        x = x + 1 : y = y - 1
      End If
    Loop While x <= y
    If first < y Then QSort(a, first, y)
    If x < last Then QSort(a, x, last)
  End Sub

  ''' <summary>
  ''' Trims the text and keeps only ASCII letters, digits, space and ( ) - ; _. The listed umlaut
  ''' and sharp s codes are spelled out as two letters, and every other character is dropped, so "
  ''' Temp-1 #a " becomes "Temp-1 a".
  ''' </summary>
  Friend Shared Function StringNormalizer(ByVal X As String) As String
    Dim c, i As Integer
    Dim y As String
    Dim result As String

    X = Trim(X)
    c = Len(X)
    result = ""
    For i = 1 To c
      y = Mid(X, i, 1)
      Dim asci As Integer = Asc(y)
      Dim z As String = ""
      If (asci >= 97) And (asci <= 122) Then z = y
      If (asci >= 65) And (asci <= 90) Then z = y
      If (asci >= 48) And (asci <= 57) Then z = y
      If asci = 32 Then z = " "
      If asci = 40 Then z = "("
      If asci = 41 Then z = ")"
      If asci = 45 Then z = "-"
      If asci = 59 Then z = ";"
      If asci = 95 Then z = "_"
      If asci = 228 Then z = "ae"
      If asci = 246 Then z = "oe"
      If asci = 252 Then z = "ue"
      If asci = 223 Then z = "ss"
      If asci = 196 Then z = "Ae"
      If asci = 214 Then z = "Oe"
      If asci = 220 Then z = "Ue"
      result = result & z
    Next
    StringNormalizer = result
  End Function

  ''' <summary>
  ''' For every class column, counts how many records hold each class and stores the count in
  ''' clanzahl(clindex + i). clmaxindex(column) gets the global index of the most frequent class,
  ''' and max(column) gets that count.
  ''' </summary>
  Private Sub maxclass()
    Dim cln, ia, neu, alt, m, i, k As Integer
    Dim y As String
    Dim x As String
    ReDim clanzahl(clges)
    ReDim clmaxindex(paramsges)
    k = 0
    For ia = 1 To paramsges
      If clnum(ia) > 0 Then
        For i = 1 To clnum(ia)
          k = k + 1
          x = clnames(clindex(ia) + i)
          cln = 0
          For m = 1 To datages
            y = a(m, ia)
            If y = x Then
              cln = cln + 1
            End If
          Next m
          clanzahl(clindex(ia) + i) = cln
        Next
        neu = clindex(ia)
        clmaxindex(ia) = clindex(ia) + 1
        alt = clanzahl(clindex(ia) + 1)
        For i = 2 To clnum(ia)
          neu = clindex(ia) + i
          cln = clanzahl(neu)
          ' The comparison is strict, so on a tie the class seen first keeps the maximum.
          If cln > alt Then alt = cln : clmaxindex(ia) = neu
        Next
        ' For class columns max no longer holds a value range but the count of the most frequent
        ' class, which the prediction quality properties use.
        max(ia) = clanzahl(clmaxindex(ia))
      End If
    Next
  End Sub

  ''' <summary>
  ''' The argument is a column index; ClassNames and ClassCount below take the global class index
  ''' clindex(column) + i instead.
  ''' </summary>
  Friend ReadOnly Property ClassMaxIndex(ByVal i As Integer) As Integer
    Get
      ClassMaxIndex = clmaxindex(i)
    End Get
  End Property
  Friend ReadOnly Property ClassNames(ByVal i As Integer) As String
    Get
      ClassNames = clnames(i)
    End Get
  End Property
  Friend ReadOnly Property ClassCount(ByVal i As Integer) As Integer
    Get
      ClassCount = clanzahl(i)
    End Get
  End Property

#End Region

#Region "Data Properties"

  ''' <summary>
  ''' Gives every record the weight 1; indexes run from 1 to datages.
  ''' </summary>
  Friend Sub set_datensatzgewichte()
    Dim m As Integer
    ReDim Datensatzgewichte(datages)
    For m = 1 To datages
      Datensatzgewichte(m) = 1
    Next
  End Sub
#End Region

#Region "Trainingsparameterproperties"
  Public Property MinInnerNodes() As Integer
    Get
      MinInnerNodes = mininnere
    End Get
    Set(ByVal Value As Integer)
      mininnere = Value
    End Set
  End Property
  Public Property MaxInnerNodes() As Integer
    Get
      MaxInnerNodes = maxinnere
    End Get
    Set(ByVal Value As Integer)
      maxinnere = Value
    End Set
  End Property

  Public Property MinLernSteps() As Integer
    Get
      MinLernSteps = minlern
    End Get
    Set(ByVal Value As Integer)
      minlern = Value
    End Set
  End Property
  Public Property MaxLernSteps() As Integer
    Get
      MaxLernSteps = maxlern
    End Get
    Set(ByVal Value As Integer)
      maxlern = Value
    End Set
  End Property

  Public Property LernStepSize() As Integer
    Get
      LernStepSize = steplern
    End Get
    Set(ByVal Value As Integer)
      steplern = Value
    End Set
  End Property

  Public Property TestSetShare() As Integer
    Get
      TestSetShare = Testsetanteil
    End Get
    Set(ByVal Value As Integer)
      Testsetanteil = Value
    End Set
  End Property
  Public Property TestSetMode() As Integer
    Get
      TestSetMode = schrittzus
    End Get
    Set(ByVal Value As Integer)
      schrittzus = Value
      ' Mode 2 takes the learn/test split from LernTestEinteilung, which needs the matrix: all
      ' usable records start as learn records.
      If Value = 2 Then set_lt_matrix()
    End Set
  End Property

  ''' <summary>
  ''' The value is stored negated, and Lernen sets weights to 1 before training, so afterwards the
  ''' getter reads -1.
  ''' </summary>
  Public Property InitialWeightsMode() As Integer
    Get
      InitialWeightsMode = -weights
    End Get
    Set(ByVal Value As Integer)
      weights = -Value
    End Set
  End Property
  Public Property ErrNodeW() As Double
    Get
      ErrNodeW = errornodew
    End Get
    Set(ByVal Value As Double)
      errornodew = Value
    End Set
  End Property

  Public Property NNCrossvalMode() As Integer
    Get
      NNCrossvalMode = crossval_modus
    End Get
    Set(ByVal value As Integer)
      crossval_modus = value
      ' Mode 1 forces test set 0; NNCrossvalTestset repeats the check, so the order in which both
      ' are set does not matter.
      If crossval_modus = 1 Then crossval_testset = 0
    End Set
  End Property
  Public Property NNCrossvalNfach() As Integer
    Get
      NNCrossvalNfach = crossval_nfach
    End Get
    Set(ByVal value As Integer)
      crossval_nfach = value
    End Set
  End Property
  Public Property NNCrossvalAnteil() As Double
    Get
      NNCrossvalAnteil = crossval_anteil
    End Get
    Set(ByVal value As Double)
      crossval_anteil = value
    End Set
  End Property
  Public Property NNCrossvalTestset() As Integer
    Get
      NNCrossvalTestset = crossval_testset
    End Get
    Set(ByVal value As Integer)
      crossval_testset = value
      If crossval_modus = 1 Then crossval_testset = 0
    End Set
  End Property
#End Region

#Region "Training Result Properties"
  Public ReadOnly Property RelativeError(ByVal i As Integer) As Double
    Get
      RelativeError = relerr(i)
    End Get
  End Property
  Public ReadOnly Property LernSetRelativeError(ByVal i As Integer) As Double
    Get
      LernSetRelativeError = LernSetRelErr(i)
    End Get
  End Property
  ''' <summary>
  ''' Returns 0, 1 or 2. For a numeric output the B coefficient must exceed 0.4 or 0.7. For a class
  ''' output x is the share of the most frequent class, and the correlation must beat x by 30% or
  ''' 50% of the remaining gap; with x = 0.6 the limits are 0.72 and 0.8.
  ''' </summary>
  Public ReadOnly Property LernSetPredictionQuality(ByVal j As Integer) As Integer
    Get
      Dim x As Double
      Dim result As Integer
      result = 0
      If clnum(outzuord(j)) = 0 And LernSetCount(j) > 0 Then
        If LernSetBCoefficient(j) > 0.4 Then result = 1
        If LernSetBCoefficient(j) > 0.7 Then result = 2
      Else
        x = CDbl(clanzahl(clmaxindex(outzuord(j)))) / CDbl(anzahl(outzuord(j)))
        If LernSetCorrelation(j) > x + 0.3 * (1.0 - x) Then result = 1
        If LernSetCorrelation(j) > x + 0.5 * (1.0 - x) Then result = 2
      End If
      LernSetPredictionQuality = result
    End Get
  End Property

  Public ReadOnly Property TestSetPredictionQuality(ByVal j As Integer) As Integer
    Get
      Dim x As Double
      Dim result As Integer
      result = 0
      If clnum(outzuord(j)) = 0 And TestSetCount(j) > 0 Then
        If TestSetBCoefficient(j) > 0.4 Then result = 1
        If TestSetBCoefficient(j) > 0.7 Then result = 2
      Else
        x = CDbl(clanzahl(clmaxindex(outzuord(j)))) / CDbl(anzahl(outzuord(j)))
        If TestSetCorrelation(j) > x + 0.3 * (1.0 - x) Then result = 1
        If TestSetCorrelation(j) > x + 0.5 * (1.0 - x) Then result = 2
      End If
      TestSetPredictionQuality = result
    End Get
  End Property

  Public ReadOnly Property TestSetRelativeError(ByVal i As Integer) As Double
    Get
      TestSetRelativeError = TestSetRelErr(i)
    End Get
  End Property
  Public ReadOnly Property LernSetAbsoluteError(ByVal i As Integer) As Double
    Get
      ' The relative error is a percentage of the output's range: 5 with min 10 and max 30 gives 5
      ' * 20 / 100 = 1.0.
      LernSetAbsoluteError = LernSetRelErr(i) * (max(outzuord(i)) - min(outzuord(i))) / 100.0
    End Get
  End Property

  Public ReadOnly Property TestSetAbsoluteError(ByVal i As Integer) As Double
    Get
      TestSetAbsoluteError = TestSetRelErr(i) * (max(outzuord(i)) - min(outzuord(i))) / 100.0
    End Get
  End Property

  Public ReadOnly Property LernSetCorrelation(ByVal i As Integer) As Double
    Get
      LernSetCorrelation = LernSetKorr(i)
    End Get
  End Property

  Public ReadOnly Property TestSetCorrelation(ByVal i As Integer) As Double
    Get
      TestSetCorrelation = TestSetKorr(i)
    End Get
  End Property
  Public ReadOnly Property LernSetACoefficient(ByVal i As Integer) As Double
    Get
      LernSetACoefficient = LernSetAKoeff(i)
    End Get
  End Property
  Public ReadOnly Property LernSetBCoefficient(ByVal i As Integer) As Double
    Get
      LernSetBCoefficient = LernSetBKoeff(i)
    End Get
  End Property
  Public ReadOnly Property TestSetACoefficient(ByVal i As Integer) As Double
    Get
      TestSetACoefficient = TestSetAKoeff(i)
    End Get
  End Property
  Public ReadOnly Property TestSetBCoefficient(ByVal i As Integer) As Double
    Get
      TestSetBCoefficient = TestSetBKoeff(i)
    End Get
  End Property
  Public ReadOnly Property LernSetCounts(ByVal i As Integer) As Integer
    Get
      LernSetCounts = LernSetCount(i)
    End Get
  End Property
  Public ReadOnly Property TestSetCounts(ByVal i As Integer) As Integer
    Get
      TestSetCounts = TestSetCount(i)
    End Get
  End Property

  Public ReadOnly Property NNErrorMessage() As String
    Get
      NNErrorMessage = errmes
    End Get
  End Property

  Public ReadOnly Property OutputCount() As Integer
    Get
      OutputCount = outanz
    End Get
  End Property

  Public ReadOnly Property OutputNames(ByVal i As Integer) As String
    Get
      OutputNames = namen(outzuord(i))
    End Get
  End Property

  Public ReadOnly Property OutputParentIndex(ByVal i As Integer) As Integer
    Get
      OutputParentIndex = outzuord(i)
    End Get
  End Property

  Public ReadOnly Property OutputMin(ByVal i As Integer) As Single
    Get
      Dim j As Integer
      j = outzuord(i)
      OutputMin = min(j)
    End Get
  End Property

  Public ReadOnly Property OutputMax(ByVal i As Integer) As Single
    Get
      Dim j As Integer
      j = outzuord(i)
      OutputMax = max(j)
    End Get
  End Property

  Public ReadOnly Property OutputMittel(ByVal i As Integer) As Single
    Get
      Dim j As Integer
      j = outzuord(i)
      OutputMittel = mittel(j)
    End Get
  End Property

  Public ReadOnly Property OutputClassCount(ByVal i As Integer) As Integer
    Get
      OutputClassCount = clnum(outzuord(i))
    End Get
  End Property

  Public ReadOnly Property OutputNodeCount() As Integer
    Get
      OutputNodeCount = l
    End Get
  End Property

  Public ReadOnly Property InputNodeCount() As Integer
    Get
      InputNodeCount = m
    End Get
  End Property

  ''' <summary>
  ''' Output nodes are numbered across outputs in order. A numeric output takes one node, and a
  ''' class output takes one node per class. With a numeric "Temp" and a class column "Colour" of 3
  ''' classes, node 1 is "Temp" and nodes 2 to 4 are "Class   Colour     &lt;class&gt;"; numbers
  ''' past the end return "unknown".
  ''' </summary>
  Public ReadOnly Property OutputNodeNames(ByVal i As Integer) As String
    Get
      Dim j, k, c As Integer
      Dim result As String
      c = 0
      result = "unknown"
      For j = 1 To outanz
        k = outzuord(j)
        If clnum(k) = 0 Then
          c = c + 1
          Dim n As String = namen(outzuord(j))
          If c = i Then
            result = n
            Exit For
          End If
        Else
          For i1 As Integer = 1 To clnum(k)
            c = c + 1
            Dim n As String = "Class   " & namen(k) & "     " & clnames(clindex(k) + i1)
            If c = i Then
              result = n
              Return result
            End If
          Next i1
        End If
      Next
      OutputNodeNames = result
    End Get
  End Property

  Public ReadOnly Property OutputClNum(ByVal i As Integer) As Integer
    Get
      Dim j As Integer
      j = outzuord(i)
      OutputClNum = clnum(j)
    End Get
  End Property

  ''' <summary>
  ''' Uses the same node numbering as OutputNodeNames, returning "" for numeric nodes and for
  ''' numbers past the end.
  ''' </summary>
  Public ReadOnly Property OutputNodeClassText(ByVal i As Integer) As String
    Get
      Dim j, k, c As Integer
      Dim result As String
      c = 0
      result = ""
      For j = 1 To outanz
        k = outzuord(j)
        If clnum(k) = 0 Then
          c = c + 1
          If c = i Then
            result = ""
            Exit For
          End If
        Else
          For i1 As Integer = 1 To clnum(k)
            c = c + 1
            If c = i Then
              result = clnames(clindex(k) + i1)
              Return result
            End If
          Next i1
        End If
      Next
      OutputNodeClassText = result
    End Get
  End Property

  ''' <summary>
  ''' Same numbering; returns the 1-based class number within its output, or 0 for numeric nodes and
  ''' numbers past the end.
  ''' </summary>
  Public ReadOnly Property OutputNodeClassNumber(ByVal i As Integer) As Integer
    Get
      Dim j, k, c As Integer
      Dim result As Integer
      c = 0
      For j = 1 To outanz
        k = outzuord(j)
        If clnum(k) = 0 Then
          c = c + 1
          If c = i Then
            result = 0
            Exit For
          End If
        Else
          For i1 As Integer = 1 To clnum(k)
            c = c + 1
            If c = i Then
              result = i1
              Return result
            End If
          Next i1
        End If
      Next
      OutputNodeClassNumber = result
    End Get
  End Property

  ''' <summary>
  ''' Numbers input nodes the same way as OutputNodeNames numbers output nodes, walking inpzuord
  ''' instead of outzuord.
  ''' </summary>
  Public ReadOnly Property InputNodeNames(ByVal i As Integer) As String
    Get
      Dim j, k, c As Integer
      Dim result As String

      c = 0 : result = "unknown"
      For j = 1 To inpanz
        k = inpzuord(j)
        If clnum(k) = 0 Then
          c = c + 1
          Dim n As String = namen(inpzuord(j))
          If c = i Then
            result = n
            Exit For
          End If
        Else
          For i1 As Integer = 1 To clnum(k)
            c = c + 1
            Dim n As String = "Class   " & namen(k) & "     " & clnames(clindex(k) + i1)
            If c = i Then
              result = n
              Return result
            End If
          Next i1
        End If
      Next
      InputNodeNames = result
    End Get
  End Property

  Public ReadOnly Property OutputNodeLernSetCount(ByVal i As Integer) As Long
    Get
      OutputNodeLernSetCount = lsanz(i)
    End Get
  End Property

  Public ReadOnly Property OutputNodeTestSetCount(ByVal i As Integer) As Long
    Get
      OutputNodeTestSetCount = tsanz(i)
    End Get
  End Property

  Public ReadOnly Property OutputNodeInnerNodes(ByVal i As Integer) As Integer
    Get
      OutputNodeInnerNodes = nbest(i)
    End Get
  End Property

  Public ReadOnly Property OutputNodeIterations(ByVal i As Integer) As Integer
    Get
      OutputNodeIterations = iterbest(i)
    End Get
  End Property

  Public ReadOnly Property OutputNodeCorrelation(ByVal i As Integer) As String
    Get
      OutputNodeCorrelation = korrbest(i)
      ' In TestSetMode 3 the stored correlation is replaced by the text "Crossval".
      If schrittzus = 3 Then OutputNodeCorrelation = "Crossval"
    End Get
  End Property

  Public ReadOnly Property OutputNodeRelError(ByVal i As Integer) As Double
    Get
      OutputNodeRelError = errbest(i)
    End Get
  End Property

  ''' <summary>
  ''' Returns False without training when VersionType is above 1. TaskFileName must be set before
  ''' Lernen, because Lernen passes it to nnrun.exe on the command line.
  ''' </summary>
  Public Function LernenF() As Boolean
    If VersionType <= 1 Then
      CorrectExe = False
      TaskFileName = path & "\" & applicationname & ".tsk"
      Lernen()
      LernenF = CorrectExe
      Net1 = Me
    Else
      errmes = "Function not available in current lib version!"
    End If
  End Function
  ''' <summary>
  ''' Adds to the counts passed in, so the caller must start them at 0. A record is counted once per
  ''' output for which it is a learn (1) or test (2) record.
  ''' </summary>
  Private Sub CheckData(ByRef verfuegbar_count As Integer, ByRef lerndaten_count As Integer, ByRef testdaten_count As Integer)
    Dim j, lt, i As Integer
    For i = 1 To outanz
      For j = 1 To datages
        lt = LernTestEinteilung(j, i)
        If lt = 1 Then verfuegbar_count += 1 : lerndaten_count += 1
        If lt = 2 Then verfuegbar_count += 1 : testdaten_count += 1
      Next
    Next
  End Sub

#End Region

#Region "Training Methods"
  Private Sub Lernen()
    Dim ltf, testdaten, lerndaten As Integer
    Dim x As String

    ' Any runtime error from here on sets message 172 and CorrectExe = False.
    On Error GoTo Error1
    Bias = 1 : automatik = 1 : n = maxinnere : tscount = 0 : itmax = 1 : itmaxa = 10
    ' Modes other than 2 rebuild the split; mode 2 keeps the existing matrix but needs at least 4
    ' learn and 4 test entries in it.
    If schrittzus <> 2 Then
      set_lt_matrix()
    Else
      CheckData(ltf, lerndaten, testdaten)
      If Not (lerndaten >= 4 And testdaten >= 4) Then
        errmes = All_Labels(3806, language)
        Exit Sub
      End If
    End If
    ReDim nbest(l), iterbest(l), korrbest(l), errbest(l), lsanz(l), tsanz(l)
    If lsdrin = 0 Then Setdata()
    If datages = 0 Or paramsges = 0 Then errmes = All_Labels(162, language) : Exit Sub
    If m = 0 Or l = 0 Then errmes = All_Labels(163, language) : Exit Sub
    If (mininnere < 1 Or maxinnere < 1 Or mininnere > maxinnere) Then errmes = All_Labels(165, language) : Exit Sub
    If (minlern < 1 Or maxlern < 1) Then errmes = All_Labels(165, language) : Exit Sub
    ' A share below 2 falls back to 5, so every 5th usable record becomes a test record.
    If Testsetanteil < 2 Then Testsetanteil = 5
    If (steplern < 1 Or Testsetanteil < 2 Or maxinnere < 1 Or minlern > maxlern) Then
      errmes = All_Labels(165, language) : Exit Sub
    End If
    SammelnautoS()
    ' Modes 0 and 1 need at least four test records: with share 5, completecount must be at least
    ' 20.
    If 4 * Testsetanteil > completecount And schrittzus < 2 Then errmes = All_Labels(168, language) : CorrectExe = False : Exit Sub
    rausschreibenS()
    write_lt_matrix()
    weights = 1
    ChDir(installverz)
    x = "nnrun.exe"
    ' Both paths are quoted so spaces survive, and backslashes are turned into the platform
    ' separator.
    x = Replace(installverz & "\" & x, "\", IO.Path.DirectorySeparatorChar)
    Dim cmdline As String = """" & x & """ " & """" & TaskFileName & """"
    If LernenUnVisible Then
      ' Wait = True blocks until nnrun.exe ends, so Load_net below only runs after training has
      ' finished.
      Shell(cmdline, AppWinStyle.Hide, True)
    Else
      Shell(cmdline, AppWinStyle.NormalFocus, True)
    End If
    ' Reaching this line means Shell returned without raising an error.
    CorrectExe = True
    filename = path & "\" & applicationname & ".dsc"
    Load_net()
    NetzGeladen = True
    Exit Sub
Error1:
    errmes = All_Labels(172, language)
    CorrectExe = False
  End Sub

  ''' <summary>
  ''' Fills lerntestmatrix(record, output) with 0 for unusable, 1 for learn and 2 for test records,
  ''' and counts usable records for each output in verfuegbar.
  ''' </summary>
  Friend Sub set_lt_matrix()
    Dim i, t, e, j, lernanz, p, asig, brauchbar As Integer
    Dim y As String
    ReDim verfuegbar(outanz)
    ReDim lerntestmatrix(datages, outanz)
    ' erster Durchlauf: Verteilung Lerndatan und nicht verwendete Daten
    For j = 1 To outanz
      verfuegbar(j) = 0
    Next
    For i = 1 To datages
      For j = 1 To outanz
        asig = outzuord(j)
        y = a(i, asig)
        brauchbar = 0
        ' A record is usable for output j only if its output cell is filled and every input linked
        ' to j through iozuordnung is filled.
        If y <> "" Then ' Signal vorhanden
          brauchbar = 1
          For e = 1 To inpanz
            If a(i, inpzuord(e)) = "" And iozuordnung(j, e) > 0 Then brauchbar = 0 ' falls ein inputsignal der anlage fehlt ist der datensatz unbrauchbar
          Next
        End If
        lerntestmatrix(i, j) = 0
        If brauchbar = 1 Then
          lerntestmatrix(i, j) = 1
          verfuegbar(j) = verfuegbar(j) + 1
          If schrittzus = 0 Then
            ' A share below 2 is replaced by 5 here already, as Lernen does later, so a share of
            ' 1 does not send every record to the test set.
            If Testsetanteil < 2 Then Testsetanteil = 5
            ' Mode 0 sends every Testsetanteil-th usable record of each output to the test set:
            ' with share 5 these are the 5th, 10th, 15th and so on.
            e = verfuegbar(j) Mod Testsetanteil
            If e = 0 Then lerntestmatrix(i, j) = 2
          End If
        End If
      Next
    Next
    ' Mode 1 sends the last usable records to the test set: 23 usable with share 5 gives p = 4 and
    ' lernanz = 19, so usable records 20 to 23 become test records. In other modes all usable
    ' records stay learn records.
    If schrittzus = 1 Then
      If Testsetanteil < 2 Then Testsetanteil = 5
      For j = 1 To outanz
        p = verfuegbar(j) \ Testsetanteil
        lernanz = verfuegbar(j) - p
        t = 0 ' Testsetzaehler
        For i = 1 To datages
          If lerntestmatrix(i, j) = 1 Then
            t = t + 1
            If t > lernanz Then lerntestmatrix(i, j) = 2
          End If
        Next i
      Next j
    End If
  End Sub
#End Region

End Class
