''' <summary>
''' Draws a scatter plot of paired X/Y values in PictureBox1, with axes, tick labels, optional grid
''' lines and a title showing R, and in square mode the diagonal and the fitted line Y = A0Coeff +
''' A1Coeff * X. The caller sets PointsCount first, which reallocates the 1-based point arrays, and
''' then fills the values through the indexed properties and the public coefficient and label
''' fields. Each paint rebuilds the data range, rounds it with optimum_plotrange and maps the points
''' through XTrafo and YTrafo. The mouse handlers convert pixels back with XReTrafo and YReTrafo: a
''' left click opens a nearest-point info box, a right drag draws a zoom box and a middle click
''' resets the view. GenerateBitmap repeats the drawing into a fixed 600 by 400 bitmap for the
''' clipboard, and CheckBox1 switches the points between their original values and a log or logistic
''' rescaling, using the snapshot that TrafoOption takes.
''' </summary>
Friend Class ScatterPlotForm

    ''' <summary>
    ''' Set to the Graphics of the current Paint event, so it can only be used during that event.
    ''' </summary>
    Private Gr As Graphics
    Private Gr2 As Graphics
    ''' <summary>
    ''' Replaced by each GenerateBitmap call, which disposes the previous bitmap first.
    ''' </summary>
    Private Bm As Bitmap
    ''' <summary>
    ''' Pixel margins around the plot area: ORand above, URand below, and SRand on both the left and
    ''' the right, as used by XTrafo, YTrafo and the Xhelp/yhelp computation.
    ''' </summary>
    Private ORand As Integer = 80
    Private URand As Integer = 50
    Private SRand As Integer = 70
    ''' <summary>
    ''' Point coordinates in data units, read from index 1 to iPointsCount; index 0 is allocated but
    ''' the drawing code never reads it.
    ''' </summary>
    Private XP() As Single
    Private YP() As Single
    ''' <summary>
    ''' Per-point number shown in the info box for the point nearest a left click.
    ''' </summary>
    Private DataSetPointer() As Integer
    Private iPointsCount As Integer
    ''' <summary>
    ''' Pixel positions of each point, filled by Paint and GenerateBitmap just before the circles
    ''' are drawn.
    ''' </summary>
    Private XPScale() As Single
    Private YPScale() As Single
    ''' <summary>
    ''' Current plot range in data units (XU to XO, YU to YO). Every XTrafo, YTrafo, XReTrafo and
    ''' YReTrafo call depends on it, and both drawing routines rewrite it unless a zoom box is being
    ''' dragged.
    ''' </summary>
    Private XU As Single
    Private XO As Single
    Private YU As Single
    Private YO As Single
    ''' <summary>
    ''' Rounded range written by optimum_plotrange before it is copied into XU, XO, YU and YO.
    ''' </summary>
    Private XUopt As Single
    Private XOopt As Single
    Private YUopt As Single
    Private YOopt As Single
    Private optticks As Integer
    ''' <summary>
    ''' Number of tick intervals on each axis, produced by optimum_plotrange.
    ''' </summary>
    Private XoptTicks As Integer
    Private YoptTicks As Integer
    ''' <summary>
    ''' Width and height of the plot area in pixels: the control or bitmap size minus the margins.
    ''' Paint and GenerateBitmap each overwrite them for their own surface.
    ''' </summary>
    Private Xhelp As Integer
    Private yhelp As Integer
    ''' <summary>
    ''' Data-space position of the x axis (a Y value) and of the y axis (an X value). Each is zero
    ''' when the range spans zero and the lower edge otherwise.
    ''' </summary>
    Private XAxisY As Single
    Private YAxisX As Single
    Public DiagramTitle As String
    Public Parametername As String
    ''' <summary>
    ''' Intercept and slope of the regression line, and the correlation shown in the title.
    ''' CheckBox1 recomputes them on rescaled data and restores them from the saved copies.
    ''' </summary>
    Public A0Coeff As Single
    Public A1Coeff As Single
    Public RCoeff As Single
    Public XAxisString As String
    Public YAxisString As String
    Public XAxisInfo As String
    Public YAxisInfo As String
    Public SquarePlot As Boolean
    ''' <summary>
    ''' A value of 1 selects the logarithmic rescaling and 2 the logistic one in
    ''' CheckBox1_CheckedChanged; it is set through TrafoOption.
    ''' </summary>
    Private TrafoPlotType As Integer
    ''' <summary>
    ''' Parameters of the rescaling: TrafoMin and TrafoMax bound the log mapping, while TrafoMittel
    ''' and TrafoStdAbw centre and scale the logistic mapping.
    ''' </summary>
    Public TrafoMin As Single
    Public TrafoMax As Single
    Public TrafoMittel As Single
    Public TrafoStdAbw As Single
    Public TrafoKorr As Single
    Public TrafoA0 As Single
    Public TrafoA1 As Single
    ''' <summary>
    ''' Snapshot of the points and coefficients taken by TrafoOption and restored when CheckBox1 is
    ''' cleared.
    ''' </summary>
    Private XPSave() As Single
    Private YPSave() As Single
    Private A0CoeffSave As Single
    Private A1CoeffSave As Single
    Private RCoeffSave As Single
    Private fnt As New Font("arial", 10)
    Private Mediumfnt As New Font("arial", 12)
    Private Titlefnt As New Font("arial", 15)
    Private TitlefntS As New Font("arial", 13)
    ''' <summary>
    ''' Position of the last left click in data units, used as the anchor of the info box.
    ''' </summary>
    Private MouseX As Single
    Private MouseY As Single
    Private MouseButton As Integer
    ''' <summary>
    ''' Nearest data point to the last left click, found during Paint.
    ''' </summary>
    Private XNext As Single
    Private YNext As Single
    Private Distance As Single
    Private NewDistance As Single
    Private DataSetNextIndex As Integer
    ''' <summary>
    ''' First zoom corner in data units, set on right mouse down.
    ''' </summary>
    Private X0Zoom As Single
    Private Y0Zoom As Single
    ''' <summary>
    ''' Second zoom corner, set on right mouse up; together with the first corner it defines the
    ''' zoomed range.
    ''' </summary>
    Private X1Zoom As Single
    Private Y1Zoom As Single
    ''' <summary>
    ''' Corner positions followed while the right button is dragged; of these, only X1ZoomMove and
    ''' Y1ZoomMove drive the rubber band.
    ''' </summary>
    Private X0ZoomMove As Single
    Private Y0ZoomMove As Single
    Private X1ZoomMove As Single
    Private Y1ZoomMove As Single
    ''' <summary>
    ''' InfoOption shows the info box, and ZoomOption replaces the data range with the zoom box.
    ''' MouseMoveOption freezes the current range while a zoom box is being dragged.
    ''' </summary>
    Private InfoOption As Boolean
    Private ZoomOption As Boolean
    Private MouseMoveOption As Boolean
    Private ZoomW As Single
    Private ZoomH As Single
    ''' <summary>
    ''' Pixel corners of the rubber-band rectangle, computed in Paint.
    ''' </summary>
    Private X0 As Single
    Private X1 As Single
    Private Y0 As Single
    Private Y1 As Single
    Private MouseLeftClickCount As Integer

    Private countest As Integer

    '**************************************************************************
    '*                                                                        *
    '*      Property Procedure XValues                                        *
    '*                                                                        *
    '**************************************************************************
    Default Public Property XValues(ByVal i As Integer) As Single
        Get
            ' Default property, so the form can be indexed directly for X values; i runs from 1 to
            ' PointsCount.
            XValues = XP(i)
        End Get
        Set(ByVal Value As Single)
            XP(i) = Value
        End Set
    End Property

    '**************************************************************************
    '*                                                                        *
    '*      Property Procedure YValues                                        *
    '*                                                                        *
    '**************************************************************************
    Public Property YValues(ByVal i As Integer) As Single
        Get
            ' Y value of point i, paired with XValues by the same index.
            YValues = YP(i)
        End Get
        Set(ByVal Value As Single)
            YP(i) = Value
        End Set
    End Property

    '**************************************************************************
    '*                                                                        *
    '*      Property Procedure DatasetIndex                                   *
    '*                                                                        *
    '**************************************************************************
    Public Property DataSetIndex(ByVal i As Integer) As Integer
        Get
            ' Number shown for point i in the info box.
            DataSetIndex = DataSetPointer(i)
        End Get
        Set(ByVal Value As Integer)
            DataSetPointer(i) = Value
        End Set
    End Property

    '**************************************************************************
    '*                                                                        *
    '*      Property Procedure PointsCount                                    *
    '*                                                                        *
    '**************************************************************************
    Public Property PointsCount() As Integer
        Get
            ' Number of points currently allocated.
            PointsCount = iPointsCount
        End Get
        Set(ByVal Value As Integer)
            ' Setting the count reallocates all five per-point arrays with indices from 0 to the
            ' count, which clears every stored value. It must therefore come before the values,
            ' the indices and TrafoOption are set.
            iPointsCount = Value
            ReDim XP(iPointsCount)
            ReDim YP(iPointsCount)
            ReDim XPScale(iPointsCount)
            ReDim YPScale(iPointsCount)
            ReDim DataSetPointer(iPointsCount)
        End Set
    End Property

    '**************************************************************************
    '*                                                                        *
    '*      Procedure ScatterPlotForm_Load                                    *
    '*                                                                        *
    '**************************************************************************
    Private Sub ScatterPlotForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '(0,0)-PictureBox1.ClientSize.Height
        '_______________________________________
        '.     |
        '.     |
        '      |
        '.     |
        '.     |
        '______|________________________________
        '.     |
        '.     |
        '      |
        '.     |
        '.     |
        '      |(max,max)        
        'Wegen (0,0)-PictureBox1.ClientSize.Height ist eine
        'Koordinatentransformation notwendig
        Bm = New Bitmap(PictureBox1.ClientSize.Width, PictureBox1.ClientSize.Height)
    End Sub

    '**************************************************************************
    '*                                                                        *
    '*      Procedure PictureBox1_MouseDown                                   *
    '*                                                                        *
    '**************************************************************************
    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        ' A right mouse down records the first zoom corner in data units, converted with the range
        ' of the last drawn frame.
        Dim XM, YM As Single
        'Diagrammposition im Bildkoordinaten
        If e.Button = Windows.Forms.MouseButtons.Right Then
            XM = e.X
            YM = e.Y
            X0Zoom = XReTrafo(XM)
            Y0Zoom = YReTrafo(YM)
            X0ZoomMove = X0Zoom
            X1ZoomMove = X1Zoom
            TextBox1.Text = CStr(X0Zoom) & "   " & CStr(Y0Zoom)
        End If
    End Sub


    '**************************************************************************
    '*                                                                        *
    '*      HUPTPROGRAMM                                                      *
    '*                                                                        *
    '**************************************************************************
    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        ' The Graphics belongs to the paint event and is not disposed here, unlike the three pens
        ' created below.
        Gr = e.Graphics

        Dim Pn, PnAxis As Pen
        ' Point circles use the colour from Linienfarbe(1); axes, ticks and grid lines use
        ' AxisFarbe.
        Pn = New Pen(Color.FromArgb(Linienfarbe(1)), 1.3)
        PnAxis = New Pen(Color.FromArgb(AxisFarbe), 1)

        Dim i, j1 As Integer
        Dim XM, YM As Single
        Dim WMeasure As Single
        Dim Hilfsstring1 As String
        Dim PIn2(1) As PointF
        Dim PIn5() As PointF
        Dim PIn As Pen
        Dim StrMeasure As SizeF
        PIn = New Pen(Color.DarkGreen, 1)

        ReDim PIn2(1)
        ReDim PIn5(4)

        Gr.Clear(Color.FromArgb(ChartBackFarbe))

        ' While a zoom box is being dragged, the range from the previous frame is kept so that the
        ' points and the rubber band do not shift under the mouse. Otherwise the range is rebuilt
        ' from scratch.
        If MouseMoveOption = False Then

            ' Minimum and maximum start from point 1, so PointsCount must be at least 1 and the
            ' arrays must be allocated.
            XU = XP(1)
            XO = XP(1)
            YU = YP(1)
            YO = YP(1)

            For j1 = 2 To iPointsCount
                If XP(j1) < XU Then XU = XP(j1)
                If XP(j1) > XO Then XO = XP(j1)
                If YP(j1) < YU Then YU = YP(j1)
                If YP(j1) > YO Then YO = YP(j1)
            Next j1

            ' A zero-width range would make XTrafo divide by zero, so it is widened. For example,
            ' all X equal to 5 gives 5 to 6, all equal to -5 gives -5 to -4, and all zero gives 0
            ' to 1.
            If XU = XO Then
                If XU = 0 Then XO = 1
                If XU > 0 Then XO = 1.2 * XU
                If XU < 0 Then XO = 0.8 * XU
            End If

            If YU = YO Then
                If YU = 0 Then YO = 1
                If YU > 0 Then YO = 1.2 * YU
                If YU < 0 Then YO = 0.8 * YU
            End If


            ' A zoom box replaces the data range entirely, with the two corners sorted so that XU
            ' is at most XO and YU at most YO.
            If ZoomOption = True Then

                XU = X0Zoom
                If X1Zoom < XU Then XU = X1Zoom

                XO = X1Zoom
                If X0Zoom > XO Then XO = X0Zoom

                YU = Y0Zoom
                If Y1Zoom < YU Then YU = Y1Zoom

                YO = Y1Zoom
                If Y0Zoom > YO Then YO = Y0Zoom

            End If

            ' In square mode both axes take the union of the two ranges, the smaller lower bound
            ' and the larger upper bound, and one rounding serves both. Example: X from 2 to 10
            ' and Y from 3 to 17 give 2 to 17, which rounds with step 5 to 0 to 20 with 4 ticks.
            If SquarePlot = True Then
                If XU > YU Then XU = YU
                If YU > XU Then YU = XU
                If XO < YO Then XO = YO
                If YO < XO Then YO = XO
                optimum_plotrange(XU, XO, XUopt, XOopt, XoptTicks)
                XU = XUopt
                XO = XOopt
                YU = XU
                YO = XO
                YoptTicks = XoptTicks
            Else
                ' Otherwise each axis is rounded on its own, with its own tick count.
                optimum_plotrange(XU, XO, XUopt, XOopt, XoptTicks)
                XU = XUopt
                XO = XOopt
                optimum_plotrange(YU, YO, YUopt, YOopt, YoptTicks)
                YU = YUopt
                YO = YOopt
            End If
        End If

        'Hilfszuordnungen
        Xhelp = PictureBox1.Width - 2 * SRand
        ' The plot area size is taken from the current picture box on every paint, which undoes
        ' the 600 by 400 values that GenerateBitmap leaves behind.
        yhelp = PictureBox1.Height - ORand - URand

        'Skalierung der Diagrammwerten
        For i = 1 To iPointsCount
            ' Pixel positions are computed only after the range is final, because XTrafo and
            ' YTrafo read XU, XO, YU, YO, Xhelp and yhelp.
            XPScale(i) = XTrafo(XP(i))
        Next i

        For i = 1 To iPointsCount
            YPScale(i) = YTrafo(YP(i))
        Next i

        'Kreise zeichnen
        For i = 1 To iPointsCount
            ' Each point is an 8 by 8 pixel circle centred on its position.
            Gr.DrawEllipse(Pn, XPScale(i) - 4, YPScale(i) - 4, 8, 8)
        Next i

        ' The x axis is drawn at Y = 0 when the range spans zero, and otherwise along the bottom
        ' edge YU.
        XAxisY = YU
        If YU < 0 And YO > 0 Then XAxisY = 0

        PIn2(0).X = XTrafo(XU)
        PIn2(0).Y = YTrafo(XAxisY)
        PIn2(1).X = XTrafo(XO)
        PIn2(1).Y = YTrafo(XAxisY)
        Gr.DrawLines(PnAxis, PIn2)

        ' Ticks are spaced evenly between XU and XO, so XoptTicks intervals give XoptTicks + 1
        ' marks including both ends.
        For i = 0 To XoptTicks
            WMeasure = XU + i * (XO - XU) / XoptTicks
            ' Values that are tiny relative to the range are snapped to exactly 0, so a tick meant
            ' for zero is labelled 0 rather than with a residue of the floating-point sum. For a
            ' range of -1 to 1 the threshold is 0.0002.
            If Math.Abs(WMeasure) < 0.0001 * (XO - XU) Then WMeasure = 0
            PIn2(0).X = XTrafo(WMeasure)
            PIn2(0).Y = YTrafo(XAxisY)
            PIn2(1).X = XTrafo(WMeasure)
            PIn2(1).Y = YTrafo(XAxisY) + 5
            ' With CheckBoxVertikal checked, the short tick mark is replaced by a full-height grid
            ' line.
            If CheckBoxVertikal.Checked = True Then
                PIn2(0).X = XTrafo(WMeasure)
                PIn2(0).Y = YTrafo(YU)
                PIn2(1).X = XTrafo(WMeasure)
                PIn2(1).Y = YTrafo(YO)
            End If
            Gr.DrawLines(PnAxis, PIn2)
            Gr.DrawString(Sformat(WMeasure, 2), fnt, Brushes.Black, XTrafo(WMeasure), YTrafo(XAxisY))
        Next i
        ' The x axis caption is placed 40 pixels left of the range centre and 20 pixels below the
        ' axis.
        XM = XTrafo((XO + XU) / 2) - 40
        YM = YTrafo(XAxisY) + 20

        Gr.DrawString(XAxisString, Mediumfnt, Brushes.Black, XM, YM)

        ' The y axis is drawn at X = 0 when the x range spans zero, and otherwise along the left
        ' edge XU.
        YAxisX = XU
        If XU < 0 And XO > 0 Then YAxisX = 0
        PIn2(0).X = XTrafo(YAxisX)
        PIn2(0).Y = YTrafo(YU)
        PIn2(1).X = XTrafo(YAxisX)
        PIn2(1).Y = YTrafo(YO)
        Gr.DrawLines(PnAxis, PIn2)

        For i = 0 To YoptTicks
            YM = YU + i * (YO - YU) / YoptTicks
            If Math.Abs(YM) < 0.0001 * (YO - YU) Then YM = 0
            PIn2(0).X = XTrafo(YAxisX)
            PIn2(0).Y = YTrafo(YM)
            PIn2(1).X = XTrafo(YAxisX) - 5
            PIn2(1).Y = YTrafo(YM)
            ' With CheckBoxHorizontal checked, the tick becomes a full-width grid line.
            If CheckBoxHorizontal.Checked = True Then
                PIn2(0).X = XTrafo(XU)
                PIn2(0).Y = YTrafo(YM)
                PIn2(1).X = XTrafo(XO)
                PIn2(1).Y = YTrafo(YM)
            End If
            Gr.DrawLines(PnAxis, PIn2)
            ' The 0 label is left out where the y axis lies inside the plot, since that is where
            ' the two axes cross. When the y axis is at the left edge, every label is drawn.
            If YM <> 0 Or XU = YAxisX Then
                Hilfsstring1 = Sformat(YM, 2)
                StrMeasure = Gr.MeasureString(Hilfsstring1, fnt)
                ' Labels are right-aligned 5 pixels left of the axis using the measured text
                ' width, and raised 10 pixels so they sit level with the tick.
                Gr.DrawString(Hilfsstring1, fnt, Brushes.Black, XTrafo(YAxisX) - StrMeasure.Width - 5, YTrafo(YM) - 10)
            End If
        Next i

        StrMeasure = Gr.MeasureString(YAxisString, Mediumfnt)
        XM = XTrafo(YAxisX) - StrMeasure.Width / 2
        ' The caption is kept at least 5 pixels from the left edge.
        If XM < 5 Then XM = 5
        YM = YTrafo(YO) - 30
        Gr.DrawString(YAxisString, Mediumfnt, Brushes.Black, XM, YM)

        ' In square mode both axes share one range, so the line from (XU, YU) to (XO, YO) is the
        ' diagonal Y = X. It is drawn in dark green next to the red fitted line.
        If SquarePlot = True Then
            PIn2(0).X = XTrafo(XU)
            PIn2(0).Y = YTrafo(YU)
            PIn2(1).X = XTrafo(XO)
            PIn2(1).Y = YTrafo(YO)
            Gr.DrawLines(PIn, PIn2)

            PIn2(0).X = XTrafo(XU)
            ' The fitted line is evaluated at the two ends of the x range, so it can reach past
            ' the plot area when its values leave the range YU to YO.
            PIn2(0).Y = YTrafo(A0Coeff + A1Coeff * XU)
            PIn2(1).X = XTrafo(XO)
            PIn2(1).Y = YTrafo(A0Coeff + A1Coeff * XO)
            Gr.DrawLines(Pens.Red, PIn2)
        End If


        Hilfsstring1 = Parametername
        ' The title is built from Parametername, an extra label while the rescaled view is on, and
        ' the correlation, plus the regression equation in square mode.
        If CheckBox1.Checked = True Then Hilfsstring1 = Parametername & All_Labels(990, language)
        Hilfsstring1 = Hilfsstring1 & ", R = " & Sformat(RCoeff, 4)

        If SquarePlot = True Then
            Hilfsstring1 = Hilfsstring1 & ", Y = " & Sformat(A0Coeff, 4)
            Hilfsstring1 = Hilfsstring1 & " + " & Sformat(A1Coeff, 4) & " * X "
        End If
        DiagramTitle = Hilfsstring1

        ' GrafikModus 0 puts the larger title font at the left edge of the plot area; any other
        ' value uses the smaller font at a fixed 10 pixels.
        If GrafikModus = 0 Then
            XM = XTrafo(XU)
            YM = 5
            Gr.DrawString(DiagramTitle, Titlefnt, Brushes.Black, XM - 20, YM)
        Else
            XM = 30
            YM = 5
            Gr.DrawString(DiagramTitle, TitlefntS, Brushes.Black, XM - 20, YM)
        End If

        If InfoOption = True Then

            ' The nearest-point search runs in data units, so X and Y differences count equally
            ' whatever the axis scales. On a tie the lower index wins, because only a strictly
            ' smaller distance replaces the current one.
            DataSetNextIndex = 1
            Distance = Math.Sqrt((XP(1) - MouseX) ^ 2 + (YP(1) - MouseY) ^ 2)
            For j1 = 2 To iPointsCount
                NewDistance = Math.Sqrt((XP(j1) - MouseX) ^ 2 + (YP(j1) - MouseY) ^ 2)
                If NewDistance < Distance Then
                    Distance = NewDistance
                    DataSetNextIndex = j1
                End If
            Next j1

            XNext = XP(DataSetNextIndex)
            YNext = YP(DataSetNextIndex)
            ' The point counts as hit only if it lies within 6 pixels of the click on screen in
            ' both directions. In that case the box shows its coordinates and DataSetPointer
            ' number; otherwise it shows the clicked position itself.
            If Math.Abs(XTrafo(XNext) - XTrafo(MouseX)) < 6 And Math.Abs(YTrafo(YNext) - YTrafo(MouseY)) < 6 Then
                ' The top-left corner of the box sits at the click position, recomputed from
                ' MouseX and MouseY under the current range.
                Gr.FillRectangle(Brushes.White, XTrafo(MouseX), YTrafo(MouseY), 120, 60)
                Hilfsstring1 = XAxisInfo & "  " & Sformat(XNext, 3)
                Gr.DrawString(Hilfsstring1, fnt, Brushes.Black, XTrafo(MouseX), YTrafo(MouseY))
                Hilfsstring1 = YAxisInfo & "  " & Sformat(YNext, 3)
                Gr.DrawString(Hilfsstring1, fnt, Brushes.Black, XTrafo(MouseX), YTrafo(MouseY) + 20)
                Hilfsstring1 = All_Labels(995, language) & CStr(DataSetPointer(DataSetNextIndex))
                Gr.DrawString(Hilfsstring1, fnt, Brushes.Black, XTrafo(MouseX), YTrafo(MouseY) + 40)
                Gr.DrawRectangle(Pens.Red, XTrafo(MouseX), YTrafo(MouseY), 120, 60)
            Else
                Gr.FillRectangle(Brushes.White, XTrafo(MouseX), YTrafo(MouseY), 120, 40)
                Hilfsstring1 = XAxisInfo & "  " & Sformat(MouseX, 3)
                Gr.DrawString(Hilfsstring1, fnt, Brushes.Black, XTrafo(MouseX), YTrafo(MouseY))
                Hilfsstring1 = YAxisInfo & "  " & Sformat(MouseY, 3)
                Gr.DrawString(Hilfsstring1, fnt, Brushes.Black, XTrafo(MouseX), YTrafo(MouseY) + 20)
                Gr.DrawRectangle(Pens.Red, XTrafo(MouseX), YTrafo(MouseY), 120, 40)
            End If
        End If

        ' During a right drag, the rubber band is drawn as a closed five-point polyline from the
        ' fixed corner X0Zoom, Y0Zoom to the moving corner.
        If MouseMoveOption = True Then
            X0 = XTrafo(X0Zoom)
            Y0 = YTrafo(Y0Zoom)
            X1 = XTrafo(X1ZoomMove)
            Y1 = YTrafo(Y1ZoomMove)

            PIn5(0).X = X0
            PIn5(0).Y = Y0
            PIn5(1).X = X1
            PIn5(1).Y = Y0
            PIn5(2).X = X1
            PIn5(2).Y = Y1
            PIn5(3).X = X0
            PIn5(3).Y = Y1
            PIn5(4).X = X0
            PIn5(4).Y = Y0
            Gr.DrawLines(Pens.Red, PIn5)
        End If

        MouseButton = 0
        ' The pens are released here; Gr is not, because it belongs to the paint event.
        Pn.Dispose() : PnAxis.Dispose() : PIn.Dispose()

        countest = countest + 1

    End Sub

    '**************************************************************************
    '*                                                                        *
    '*      Function XTrafo                                                   *
    '*                                                                        *
    '**************************************************************************
    Private Function XTrafo(ByVal X As Single) As Single

        ' Maps an X value linearly onto the plot area, with XU going to SRand and XO to SRand +
        ' Xhelp. Example: with XU 0, XO 20, Xhelp 500 and SRand 70, X = 10 gives 70 + 500 * 0.5 =
        ' 320.
        XTrafo = SRand + Xhelp * (X - XU) / (XO - XU)

    End Function

    '**************************************************************************
    '*                                                                        *
    '*      Function YTrafo                                                   *
    '*                                                                        *
    '**************************************************************************
    Private Function YTrafo(ByVal Y As Single) As Single

        ' Maps a Y value with the direction flipped, because pixel rows grow downwards. YU goes to
        ' ORand + yhelp, the bottom of the plot area, and YO goes to ORand, the top.
        YTrafo = ORand + yhelp - yhelp * (Y - YU) / (YO - YU)

    End Function

    '**************************************************************************
    '*                                                                        *
    '*      Function XReTrafo                                                 *
    '*                                                                        *
    '**************************************************************************
    Private Function XReTrafo(ByVal XScale As Single) As Single

        ' Inverse of XTrafo: with the same example, pixel 320 returns 0 + 250 * 20 / 500 = 10. It
        ' uses whichever Xhelp and range were set last.
        XReTrafo = XU + (XScale - SRand) * (XO - XU) / Xhelp

    End Function

    '**************************************************************************
    '*                                                                        *
    '*      Function YReTrafo                                                 *
    '*                                                                        *
    '**************************************************************************
    Private Function YReTrafo(ByVal YScale As Single) As Single

        ' Inverse of YTrafo: pixel ORand gives YU + (YO - YU) = YO, and pixel ORand + yhelp gives
        ' YU.
        YReTrafo = YU - (YScale - ORand - yhelp) * (YO - YU) / yhelp

    End Function

    '**************************************************************************
    '*                                                                        *
    '*      Procedure Class_Initialize                                        *
    '*                                                                        *
    '**************************************************************************
    Public Sub New()
        InitializeComponent()
        ' Captions are set after InitializeComponent, because the controls they fill are created
        ' there.
        SetLabels()
        countest = 0
        ' Square mode is on by default, so both axes share one range and the diagonal and fitted
        ' line are drawn.
        SquarePlot = True
        XAxisString = All_Labels(977, language)
        YAxisString = All_Labels(979, language)
        XAxisInfo = All_Labels(966, language)
        YAxisInfo = All_Labels(965, language)

        ' GrafikModus 1 sets the form to 570 pixels high and 480 wide.
        If GrafikModus = 1 Then
            Me.Height = 570
            Me.Width = Me.Height - 90
        End If

    End Sub

    '***************************************************************************
    '*                                                                        *
    '*      Procedure  ScatterPlotForm_MouseUp                                *
    '*                                                                        *
    '**************************************************************************
    Private Sub ScatterPlotForm_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp

    End Sub

    '**************************************************************************
    '*                                                                        *
    '*      Procedure ScatterPlotForm_Resize                                  *
    '*                                                                        *
    '**************************************************************************
    Private Sub ScatterPlotForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Repainting on resize lets Paint recompute Xhelp and yhelp from the new picture box size.
        PictureBox1.Refresh()
    End Sub

    '**************************************************************************
    '*                                                                        *
    '*      Procedure optimum_plotrange                                       *
    '*                                                                        *
    '**************************************************************************
    Public Sub optimum_plotrange(ByVal xu As Single, ByVal xo As Single, ByRef xuopt As Single, ByRef xoopt As Single, ByRef optticks As Integer)

        ' Rounds the range xu to xo outward to multiples of a step of 1, 2 or 5 times a power of
        ' ten, and returns the bounds and the number of steps. Callers pass xu below xo.
        Dim faktor, Ticksbereich As Double
        Dim bereich As Single
        Dim exponent As Integer

        If xo <> xu Then
            bereich = xo - xu
            ' Ticksbereich is the largest power of ten not above the range width; for example, a
            ' width of 14 gives exponent 1 and 10.
            exponent = System.Math.Floor((System.Math.Log10(bereich)))
            Ticksbereich = 10 ^ exponent
            faktor = Ticksbereich
            ' The step shrinks so the axis gets enough ticks. Widths from 10 up to about 14.3
            ' (times a power of ten) use a step of 2, widths up to 20 a step of 5, and widths from
            ' 20 to 100 a step of 10. Example: 3 to 17 has width 14, and 10 exceeds 9.8, so the
            ' step is 2.
            If Ticksbereich > 0.5 * bereich Then faktor = Ticksbereich / 2
            If Ticksbereich > 0.7 * bereich Then faktor = Ticksbereich / 5

            ' The lower bound rounds down to a step multiple, and the upper bound rounds up with
            ' one extra step. With step 2, the range 3 to 17 becomes 2 to 18, and an upper bound
            ' that is already a multiple, such as 16, also moves up to 18.
            xuopt = (System.Math.Floor((xu / faktor))) * faktor
            xoopt = (System.Math.Floor((xo / faktor + 1))) * faktor
            ' An upper bound of zero would otherwise be pushed one step up, so zero bounds are
            ' kept as they are.
            If xu = 0 Then xuopt = 0
            If xo = 0 Then xoopt = 0

            ' Keeps the rounded range covering the input even if a floating-point division rounds
            ' the wrong way.
            If xuopt > xu Then xuopt = xu
            If xoopt < xo Then xoopt = xo
            ' Number of step intervals: (18 - 2) / 2 = 8 for the example.
            optticks = (System.Math.Truncate((xoopt - xuopt) / faktor))
        Else
            ' When the range is empty, the bounds are returned unchanged with 2 intervals.
            xoopt = xo
            xuopt = xu
            optticks = 2
        End If

    End Sub

    '**************************************************************************
    '*                                                                        *
    '*      Procedure picturebox1_MouseUp                                     *
    '*                                                                        *
    '**************************************************************************
    Private Sub picturebox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        Dim XM, YM As Single

        ' A left release stores the clicked point in data units and turns on the info box, which
        ' Paint fills in on the refresh below.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            XM = e.X
            YM = e.Y
            MouseX = XReTrafo(XM)
            MouseY = YReTrafo(YM)
            MouseButton = 1
            InfoOption = True
            TextBox1.Text = CStr(MouseX)
            TextBox2.Text = CStr(MouseY)
            MouseLeftClickCount = MouseLeftClickCount + 1
        End If

        ' A middle release clears the info box, the zoom and the drag state.
        If e.Button = Windows.Forms.MouseButtons.Middle Then
            GrafikReset()
        End If

        If e.Button = Windows.Forms.MouseButtons.Right Then
            XM = e.X
            YM = e.Y
            ' A right button release stores the second corner. ZoomOption takes effect on the next
            ' paint, and clearing MouseMoveOption lets that paint recompute the range from both
            ' corners. A box without width or height would give a zero range, so it turns the zoom
            ' off instead.
            X1Zoom = XReTrafo(XM)
            Y1Zoom = YReTrafo(YM)
            X1ZoomMove = X1Zoom
            Y1ZoomMove = Y1Zoom
            MouseButton = 3
            ZoomOption = X1Zoom <> X0Zoom And Y1Zoom <> Y0Zoom
            TextBox2.Text = CStr(X1Zoom) & "   " & CStr(Y1Zoom)
            MouseMoveOption = False
        End If
        PictureBox1.Refresh()

    End Sub

    '**************************************************************************
    '*                                                                        *
    '*      Procedure PictureBox1_MouseMove                                   *
    '*                                                                        *
    '**************************************************************************
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        Dim XM, YM As Single
        Dim Xlargest1, Xlargest2 As Single
        ' Before anything else, the x range is checked for having shrunk too far: its width must
        ' exceed 0.0001 of the larger magnitude of XU and XO, or 0.000001 when both are near zero.
        ' Example: 1000 to 1000.05 is 0.00005 relative, so the zoom is switched off and the view
        ' repainted.
        Xlargest1 = System.Math.Abs(XO)
        Xlargest2 = System.Math.Abs(XU)

        If Xlargest2 > Xlargest1 Then Xlargest1 = Xlargest2
        If Xlargest1 > 0.000001 Then
            If (System.Math.Abs(XO - XU) / Xlargest1 < 0.0001) Then
                TextBox1.Text = "rel. Klein"
                ZoomOption = False
                PictureBox1.Refresh()
                Return
            End If
        Else
            If System.Math.Abs(XO - XU) < 0.000001 Then
                TextBox1.Text = "abs. Klein"
                ZoomOption = False
                PictureBox1.Refresh()
                Return
            End If
        End If

        ' While the right button is held, the moving corner follows the pointer, and
        ' MouseMoveOption stops Paint from changing the range until the button is released.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            XM = e.X
            YM = e.Y
            X1ZoomMove = XReTrafo(XM)
            Y1ZoomMove = YReTrafo(YM)
            MouseMoveOption = True
            TextBox2.Text = CStr(X1ZoomMove) & "   " & CStr(Y1ZoomMove)
        End If

        ' Every movement repaints, even with no button held.
        PictureBox1.Refresh()

    End Sub

    '**************************************************************************
    '*                                                                        *
    '*      Procedure Button1_Click                                           *
    '*                                                                        *
    '**************************************************************************
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Copies a freshly rendered 600 by 400 image of the chart, whatever the window size.
        Clipboard.SetDataObject(GenerateBitmap())

    End Sub

    '**************************************************************************
    '*                                                                        *
    '*      Procedure GenerateBitmap                                          *
    '*                                                                        *
    '**************************************************************************
    Function GenerateBitmap() As Bitmap
        Dim Pn, PnAxis As Pen
        Dim i, j1 As Integer
        Dim BildbreiteNeu, BildHoeheNeu As Integer
        Dim XM, YM As Single
        Dim WMeasure As Single

        ' Fixed export size. Xhelp and yhelp are switched to it and stay that way until Paint runs
        ' again, so XReTrafo and YReTrafo use these values in the meantime.
        BildbreiteNeu = 600
        BildHoeheNeu = 400
        ' The previous export bitmap is released before a new one replaces it.
        If Bm IsNot Nothing Then Bm.Dispose()
        Bm = New Bitmap(BildbreiteNeu, BildHoeheNeu)
        Xhelp = BildbreiteNeu - 2 * SRand
        yhelp = BildHoeheNeu - ORand - URand

        ' This local hides the field of the same name and is disposed at the end.
        Dim Gr2 As Graphics

        Gr2 = Graphics.FromImage(Bm)
        Pn = New Pen(Color.FromArgb(Linienfarbe(1)), 1.3)
        PnAxis = New Pen(Color.FromArgb(AxisFarbe), 1)

        Dim Hilfsstring1 As String
        Dim PIn2(1) As PointF
        Dim PIn As Pen
        Dim StrMeasure As SizeF
        PIn = New Pen(Color.DarkGreen, 1)

        ReDim PIn2(1)

        Gr2.Clear(Color.FromArgb(ChartBackFarbe))

        ' Follows the same range rules as Paint: data minimum and maximum, widening of an empty
        ' range, replacement by the zoom box, merging in square mode, then rounding.
        If MouseMoveOption = False Then

            XU = XP(1)
            XO = XP(1)
            YU = YP(1)
            YO = YP(1)

            For j1 = 2 To iPointsCount
                If XP(j1) < XU Then XU = XP(j1)
                If XP(j1) > XO Then XO = XP(j1)
                If YP(j1) < YU Then YU = YP(j1)
                If YP(j1) > YO Then YO = YP(j1)
            Next j1

            ' Widened as in Paint, so that XTrafo and YTrafo do not divide by zero.
            If XU = XO Then
                If XU = 0 Then XO = 1
                If XU > 0 Then XO = 1.2 * XU
                If XU < 0 Then XO = 0.8 * XU
            End If

            If YU = YO Then
                If YU = 0 Then YO = 1
                If YU > 0 Then YO = 1.2 * YU
                If YU < 0 Then YO = 0.8 * YU
            End If

            If ZoomOption = True Then

                XU = X0Zoom
                If X1Zoom < XU Then XU = X1Zoom

                XO = X1Zoom
                If X0Zoom > XO Then XO = X0Zoom

                YU = Y0Zoom
                If Y1Zoom < YU Then YU = Y1Zoom

                YO = Y1Zoom
                If Y0Zoom > YO Then YO = Y0Zoom

            End If

            If SquarePlot = True Then
                If XU > YU Then XU = YU
                If YU > XU Then YU = XU
                If XO < YO Then XO = YO
                If YO < XO Then YO = XO
                optimum_plotrange(XU, XO, XUopt, XOopt, XoptTicks)
                XU = XUopt
                XO = XOopt
                YU = XU
                YO = XO
                YoptTicks = XoptTicks
            Else
                optimum_plotrange(XU, XO, XUopt, XOopt, XoptTicks)
                XU = XUopt
                XO = XOopt
                optimum_plotrange(YU, YO, YUopt, YOopt, YoptTicks)
                YU = YUopt
                YO = YOopt
            End If
        End If


        'Skalierung der Diagrammwerten

        For i = 1 To iPointsCount
            XPScale(i) = XTrafo(XP(i))
        Next i

        For i = 1 To iPointsCount
            YPScale(i) = YTrafo(YP(i))
        Next i

        For i = 1 To iPointsCount
            Gr2.DrawEllipse(Pn, XPScale(i) - 4, YPScale(i) - 4, 8, 8)
        Next i

        XAxisY = YU
        If YU < 0 And YO > 0 Then XAxisY = 0

        PIn2(0).X = XTrafo(XU)
        PIn2(0).Y = YTrafo(XAxisY)
        PIn2(1).X = XTrafo(XO)
        PIn2(1).Y = YTrafo(XAxisY)
        Gr2.DrawLines(PnAxis, PIn2)

        ' Unlike Paint, this ignores the grid check boxes, so ticks are always short marks.
        For i = 0 To XoptTicks
            WMeasure = XU + i * (XO - XU) / XoptTicks
            If Math.Abs(WMeasure) < 0.0001 * (XO - XU) Then WMeasure = 0
            PIn2(0).X = XTrafo(WMeasure)
            PIn2(0).Y = YTrafo(XAxisY)
            PIn2(1).X = XTrafo(WMeasure)
            PIn2(1).Y = YTrafo(XAxisY) + 5
            Gr2.DrawLines(PnAxis, PIn2)
            Gr2.DrawString(Sformat(WMeasure, 2), fnt, Brushes.Black, XTrafo(WMeasure), YTrafo(XAxisY))
        Next i
        XM = XTrafo((XO + XU) / 2) - 40
        YM = YTrafo(XAxisY) + 20

        Gr2.DrawString(XAxisString, Mediumfnt, Brushes.Black, XM, YM)

        YAxisX = XU
        If XU < 0 And XO > 0 Then YAxisX = 0
        PIn2(0).X = XTrafo(YAxisX)
        PIn2(0).Y = YTrafo(YU)
        PIn2(1).X = XTrafo(YAxisX)
        PIn2(1).Y = YTrafo(YO)
        Gr2.DrawLines(PnAxis, PIn2)

        For i = 0 To YoptTicks
            YM = YU + i * (YO - YU) / YoptTicks
            If Math.Abs(YM) < 0.0001 * (YO - YU) Then YM = 0
            PIn2(0).X = XTrafo(YAxisX)
            PIn2(0).Y = YTrafo(YM)
            PIn2(1).X = XTrafo(YAxisX) - 5
            PIn2(1).Y = YTrafo(YM)
            Gr2.DrawLines(PnAxis, PIn2)
            If YM <> 0 Or XU = YAxisX Then
                Hilfsstring1 = Sformat(YM, 2)
                StrMeasure = Gr2.MeasureString(Hilfsstring1, fnt)
                Gr2.DrawString(Hilfsstring1, fnt, Brushes.Black, XTrafo(YAxisX) - StrMeasure.Width - 5, YTrafo(YM) - 10)
            End If
        Next i

        StrMeasure = Gr2.MeasureString(YAxisString, Mediumfnt)
        XM = XTrafo(YAxisX) - StrMeasure.Width / 2
        If XM < 5 Then XM = 5
        YM = YTrafo(YO) - 30
        Gr2.DrawString(YAxisString, Mediumfnt, Brushes.Black, XM, YM)

        If SquarePlot = True Then
            PIn2(0).X = XTrafo(XU)
            PIn2(0).Y = YTrafo(YU)
            PIn2(1).X = XTrafo(XO)
            PIn2(1).Y = YTrafo(YO)
            Gr2.DrawLines(PIn, PIn2)

            PIn2(0).X = XTrafo(XU)
            PIn2(0).Y = YTrafo(A0Coeff + A1Coeff * XU)
            PIn2(1).X = XTrafo(XO)
            PIn2(1).Y = YTrafo(A0Coeff + A1Coeff * XO)
            Gr2.DrawLines(Pens.Red, PIn2)
        End If

        Hilfsstring1 = Parametername
        If CheckBox1.Checked = True Then Hilfsstring1 = Parametername & All_Labels(990, language)
        Hilfsstring1 = Hilfsstring1 & ", R = " & Sformat(RCoeff, 4)
        If SquarePlot = True Then
            Hilfsstring1 = Hilfsstring1 & ", Y = " & Sformat(A0Coeff, 4)
            Hilfsstring1 = Hilfsstring1 & " + " & Sformat(A1Coeff, 4) & " * X "
        End If
        DiagramTitle = Hilfsstring1

        ' The title always uses the larger font at the left edge of the plot area, whatever
        ' GrafikModus is.
        XM = XTrafo(XU)
        YM = 5
        Gr2.DrawString(DiagramTitle, Titlefnt, Brushes.Black, XM - 20, YM)
        Gr2.Dispose() : Pn.Dispose() : PnAxis.Dispose() : PIn.Dispose()

        ' Returns the field Bm itself, which the form keeps and the next call disposes.
        GenerateBitmap = Bm
    End Function

    '**************************************************************************
    '*                                                                        *
    '*      Procedure CheckBoxHorizontal_CheckedChanged                       *
    '*                                                                        *
    '**************************************************************************
    Private Sub CheckBoxHorizontal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxHorizontal.CheckedChanged
        ' Grid option changes only need a repaint, because Paint reads the check box state each
        ' time.
        PictureBox1.Refresh()
    End Sub

    '**************************************************************************
    '*                                                                        *
    '*      Procedure CheckBoxVertikal_CheckedChanged                         *
    '*                                                                        *
    '**************************************************************************
    Private Sub CheckBoxVertikal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxVertikal.CheckedChanged
        PictureBox1.Refresh()
    End Sub


    '**************************************************************************
    '*                                                                        *
    '*      Procedure Button2_Click                                           *
    '*                                                                        *
    '**************************************************************************
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Performs the same reset as a middle click.
        GrafikReset()
    End Sub

    '**************************************************************************
    '*                                                                        *
    '*      Property TrafoOption                                              *
    '*                                                                        *
    '**************************************************************************
    Public Property TrafoOption() As Integer
        Get
            TrafoOption = TrafoPlotType
        End Get
        Set(ByVal Value As Integer)
            Dim i As Integer
            ' A value above 0 shows GroupBox2 with the caption for that type and takes a snapshot
            ' of the current points and coefficients; 0 or less only stores the type.
            TrafoPlotType = Value

            If TrafoPlotType > 0 Then
                If TrafoPlotType = 1 Then GroupBox2.Text = All_Labels(993, language)
                If TrafoPlotType = 2 Then GroupBox2.Text = All_Labels(994, language)
                GroupBox2.Visible = True
                ' Because the snapshot is taken now, the points and coefficients must already be
                ' filled when this is set. CheckBox1 depends on it both to rescale and to restore.
                ReDim XPSave(iPointsCount)
                ReDim YPSave(iPointsCount)
                For i = 1 To iPointsCount
                    XPSave(i) = XP(i)
                    YPSave(i) = YP(i)
                Next i
                A0CoeffSave = A0Coeff
                A1CoeffSave = A1Coeff
                RCoeffSave = RCoeff
            End If

        End Set
    End Property

    '**************************************************************************
    '*                                                                        *
    '*      Procedure GrafikReset                                             *
    '*                                                                        *
    '**************************************************************************
    Private Sub GrafikReset()
        ' Clearing the three flags makes the next paint rebuild the range from the data, without
        ' zoom or info box; the click counter starts over.
        InfoOption = False
        ZoomOption = False
        MouseMoveOption = False
        MouseLeftClickCount = 0
        PictureBox1.Refresh()
    End Sub

    '**************************************************************************
    '*                                                                        *
    '*      Procedure CheckBox1_CheckedChanged                                *
    '*                                                                        *
    '**************************************************************************
    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged

        Dim i As Integer

        If CheckBox1.Checked = True Then

            ' Log rescaling maps TrafoMin to 0.1 and TrafoMax to 0.9, linearly in the logarithm.
            ' Example: with min 1 and max 100, the value 10 gives 0.8 * 0.5 + 0.1 = 0.5. The saved
            ' values and both bounds must be positive for Math.Log.
            If TrafoPlotType = 1 Then
                For i = 1 To iPointsCount
                    XP(i) = 0.8 * (Math.Log(XPSave(i)) - Math.Log(TrafoMin)) / (Math.Log(TrafoMax) - Math.Log(TrafoMin)) + 0.1
                    YP(i) = 0.8 * (Math.Log(YPSave(i)) - Math.Log(TrafoMin)) / (Math.Log(TrafoMax) - Math.Log(TrafoMin)) + 0.1
                Next
            End If

            ' Logistic rescaling centred on TrafoMittel maps the mean to 0.5, with values far
            ' above approaching 0.9 and values far below approaching 0.1. Example: the mean plus
            ' one TrafoStdAbw gives xx = -1.6 and 0.8 / 1.2019 + 0.1, about 0.766.
            If TrafoPlotType = 2 Then
                Dim xx As Single
                Dim ff As Single
                ff = 1.6 / TrafoStdAbw
                For i = 1 To iPointsCount
                    xx = -ff * (XPSave(i) - TrafoMittel)
                    ' When |xx| is over 100, the limits are used directly instead of evaluating
                    ' Math.Exp.
                    If xx > 100 Then
                        XP(i) = 0.1
                    ElseIf xx < -100 Then
                        XP(i) = 0.9
                    Else
                        XP(i) = 0.8 / (1 + Math.Exp(xx)) + 0.1
                    End If
                    xx = -ff * (YPSave(i) - TrafoMittel)
                    If xx > 100 Then
                        YP(i) = 0.1
                    ElseIf xx < -100 Then
                        YP(i) = 0.9
                    Else
                        YP(i) = 0.8 / (1 + Math.Exp(xx)) + 0.1
                    End If
                Next
            End If

            ' R and the fitted line are recomputed on the rescaled values, so the title and red
            ' line describe what is shown. GrafikReset drops any zoom made in the old units.
            korrel(iPointsCount, XP, YP, RCoeff)
            ausgleichsgerade(iPointsCount, XP, YP, A0Coeff, A1Coeff)
            GrafikReset()
            PictureBox1.Refresh()
        Else
            ' Clearing the box restores the snapshot taken by TrafoOption, including the original
            ' coefficients.
            For i = 1 To iPointsCount
                XP(i) = XPSave(i)
                YP(i) = YPSave(i)
            Next i
            A0Coeff = A0CoeffSave
            A1Coeff = A1CoeffSave
            RCoeff = RCoeffSave
            GrafikReset()
            PictureBox1.Refresh()
        End If

    End Sub

    '*******************************************************************
    '*                                                                 *
    '*      Procedure korrel                                           *
    '*                                                                 *
    '*******************************************************************
    Private Sub korrel(ByVal n As Integer, ByVal x() As Single, ByVal Y() As Single, ByRef korr As Single)

        ' Pearson correlation of x(1..n) and Y(1..n), computed from centred sums of squares and
        ' cross products as Qxy / sqrt(Qxx * Qyy). Example: (1,2), (2,4), (3,6) give means 2 and
        ' 4, Qxx 2, Qyy 8, Qxy 4 and R = 4 / 4 = 1.
        Dim i As Integer
        Dim sx, sy As Double
        Dim xn As Double
        Dim Qxx, Qyy, Qxy As Double
        Dim xm, ym As Double
        ' Mittelwerte
        If n < 3 Then
            ' Fewer than three points give a correlation of 0.
            korr = 0
            Exit Sub
        End If
        sx = 0
        sy = 0

        For i = 1 To n
            sx = sx + x(i)
            sy = sy + Y(i)
        Next i
        xm = sx / n
        ym = sy / n
        ' Korrelationskoeffizient
        Qxx = 0
        Qyy = 0
        Qxy = 0
        For i = 1 To n
            Qxx = Qxx + (x(i) - xm) * (x(i) - xm)
            Qyy = Qyy + (Y(i) - ym) * (Y(i) - ym)
            Qxy = Qxy + (x(i) - xm) * (Y(i) - ym)
        Next i

        korr = 0
        xn = Math.Sqrt(Qxx * Qyy)
        ' If either variable has no spread the product is 0, and R stays 0 instead of dividing by
        ' zero.
        If xn > 0 Then korr = Qxy / Math.Sqrt(Qxx * Qyy)

    End Sub

    '*******************************************************************
    '*                                                                   *
    '*      Procedure ausgleichsgerade                                   *
    '*                                                                   *
    '*******************************************************************
    Private Sub ausgleichsgerade(ByVal n As Integer, ByVal x() As Single, ByVal Y() As Single, ByRef a0 As Single, ByRef a1 As Single)

        ' Least-squares line y = a0 + a1 * x from raw sums; here Qxx is the sum of x squared and
        ' Qxy the sum of x * y, not centred. Example: (1,2), (2,4), (3,6) give sx 6, sy 12, Qxx
        ' 14, Qxy 28 and Qnn 3 * 14 - 36 = 6, so a0 = (168 - 168) / 6 = 0 and a1 = (84 - 72) / 6 =
        ' 2.
        Dim i As Integer
        Dim sx, sy As Double
        Dim Qxx, Qxy As Double
        Dim Qnn As Double
        ' Mittelwerte
        If n < 3 Then
            ' Fewer than three points give a0 = a1 = 0.
            a0 = 0
            a1 = 0
            Exit Sub

        End If
        sx = 0
        sy = 0
        Qxx = 0
        Qxy = 0

        For i = 1 To n
            sx = sx + x(i)
            sy = sy + Y(i)
            Qxx = Qxx + x(i) ^ 2
            Qxy = Qxy + x(i) * Y(i)
        Next i
        Qnn = n * Qxx - sx ^ 2

        a0 = 0
        a1 = 0

        ' Qnn is 0 when all x are equal; then both coefficients stay 0.
        If Qnn <> 0 Then
            a0 = (Qxx * sy - sx * Qxy) / Qnn
            a1 = (n * Qxy - sx * sy) / Qnn
        End If

    End Sub

    '***************************************************************
    '*                                                                       *
    '*      Procedure SetLabels                                                                              *
    '*                                                                       *
    '***************************************************************
    Public Sub SetLabels()
        ' Captions come from All_Labels for the current language; TrafoOption later replaces the
        ' caption of GroupBox2 with the one for the chosen rescaling.
        GroupBox1.Text = All_Labels(952, language)
        GroupBox2.Text = All_Labels(988, language)
        CheckBox1.Text = All_Labels(989, language)
        CheckBoxHorizontal.Text = All_Labels(953, language)
        CheckBoxVertikal.Text = All_Labels(954, language)
    End Sub

End Class
