' Draws one or more series of Y values against a shared 1-based point index as a line chart in
' PictureBox1, with axes, ticks, optional grid lines, a title and a legend. Callers set LinesCount
' and PointsCount first and then fill YValues, LineNames and DataSetIndex. Paint and
' GenerateBitmap repeat the same range computation, which sets XU/XO/YU/YO, von/bis and
' Xhelp/yhelp; XTrafo, YTrafo and their inverses read these, so the mouse handlers convert pixels
' using whatever the last drawing left. Releasing the left button shows values at the nearest
' point, dragging with the right button zooms, and the middle button resets; the scroll bar and
' the two text boxes also set the zoom bounds.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Friend Class VerlaufsPlotForm

    Private Gr, Gr2 As Graphics
    Private Bm As Bitmap

    'Ränder des darzustellenden Bildschirmausschnitts:
    Private ORand As Integer = 60
    Private URand As Integer = 50
    Private SRand As Integer = 55
    ''' <summary>
    ''' LRand and ORand are the pixel offsets of the plot area's left and top edges in XTrafo and
    ''' YTrafo; the plot width is the control width minus LRand and RRand. RRand is wide because the
    ''' legend is drawn to the right of XO.
    ''' </summary>
    Private LRand As Integer = 70
    Private RRand As Integer = 150

    Private XP() As Single
    ''' <summary>
    ''' Indexed (line, point). Each ReDim of size n yields indices 0 to n, and every loop here
    ''' starts at 1, so row and column 0 stay unused.
    ''' </summary>
    Private YP(,) As Single
    ''' <summary>
    ''' One integer per point, shown in the info text for the point nearest a left click.
    ''' </summary>
    Private DataSetPointer() As Integer
    Private iPointsCount As Integer
    Private iLinesCount As Integer
    Private iLineNames() As String

    ''' <summary>
    ''' Visible data range used as the denominators of the coordinate mappings. After a range
    ''' computation, XU equals von, XO equals bis, and YU/YO are the bounds rounded by
    ''' optimum_plotrange.
    ''' </summary>
    Private XU, XO, YU, YO As Single
    ''' <summary>
    ''' First and last point indices drawn, clamped to 1..iPointsCount.
    ''' </summary>
    Private von, bis As Integer
    Private XUopt, XOopt, YUopt, YOopt As Single
    ''' <summary>
    ''' Xhelp and yhelp (next line) are the plot area's width and height in pixels.
    ''' </summary>
    Private XoptTicks, YoptTicks As Integer
    Private Xhelp, yhelp As Integer
    Private XAxisY As Single 'x-Axis is horizontal through yaxis position
    Private YAxisX As Single 'y-Axis is vertical through xaxis position
    Public DiagramTitle As String
    Public Parametername As String
    Public A0Coeff As Single
    Public A1Coeff As Single
    ''' <summary>
    ''' Shown in the title with four digits through Sformat.
    ''' </summary>
    Public RCoeff As Single

    Private fnt As New Font("arial", 10) 'fuer die axisbeschriftung
    Private Titlefnt As New Font("arial", 15) 'fuer die ueberschrift

    ''' <summary>
    ''' Data coordinates of the last left-button release; they position the info text and select the
    ''' nearest point.
    ''' </summary>
    Private MouseX, MouseY As Single
    Private MouseButton As Integer
    Private XNext, YNext, Distance, NewDistance As Single
    Private iXNextU, iXNextO, DataSetNextIndex As Integer
    ''' <summary>
    ''' Zoom corners in data coordinates. X0Zoom and X1Zoom are also written by the scroll bar and
    ''' the text boxes; the *Move fields hold the moving corner while dragging.
    ''' </summary>
    Private X0Zoom, Y0Zoom As Single
    Private X1Zoom, Y1Zoom As Single
    Private X0ZoomMove, Y0ZoomMove As Single
    Private X1ZoomMove, Y1ZoomMove As Single
    Private InfoOption As Boolean
    Private ZoomOption As Boolean
    Private MouseMoveOption As Boolean
    Private HScrollBarMoveOption As Boolean
    Private ZoomW, ZoomH, X0, X1, Y0, Y1 As Single
    Private MouseLeftClickCount As Integer
    Private countest As Integer


    ''' <summary>
    ''' The setter reallocates YP and iLineNames without Preserve, so stored values are lost. For
    ''' example, LinesCount = 2 and then PointsCount = 100 gives YP(2, 100); fill values only after
    ''' both are set.
    ''' </summary>
    Public Property LinesCount() As Integer
        Get
            LinesCount = iLinesCount
        End Get
        Set(ByVal Value As Integer)
            iLinesCount = Value
            ReDim YP(iLinesCount, iPointsCount)
            ReDim iLineNames(iLinesCount)
       End Set
    End Property

    ''' <summary>
    ''' Like LinesCount, this setter clears YP and also reallocates DataSetPointer to one slot per
    ''' point.
    ''' </summary>
    Public Property PointsCount() As Integer
        Get
            pointsCount = iPointsCount
        End Get
        Set(ByVal Value As Integer)
            iPointsCount = Value
            ReDim YP(iLinesCount, iPointsCount)
            ReDim DataSetPointer(iPointsCount)
        End Set
    End Property

    ''' <summary>
    ''' As the default property, form(i, j) reads or writes YP directly, with i the line
    ''' (1..LinesCount) and j the point (1..PointsCount).
    ''' </summary>
    Default Property YValues(ByVal i As Integer, ByVal j As Integer) As Single
        Get
            YValues = YP(i, j)
        End Get
        Set(ByVal Value As Single)
            YP(i, j) = Value
       End Set
    End Property

    Property LineNames(ByVal i As Integer) As String
        Get
            LineNames = iLineNames(i)
        End Get
        Set(ByVal Value As String)
            iLineNames(i) = Value
        End Set
    End Property
    Property DataSetIndex(ByVal i As Integer) As Integer
        Get
            DataSetIndex = DataSetPointer(i)
        End Get
        Set(ByVal Value As Integer)
            DataSetPointer(i) = Value
        End Set
    End Property


    ''' <summary>
    ''' Bm starts at the picture box size; GenerateBitmap disposes it and replaces it with a
    ''' fixed-size bitmap.
    ''' </summary>
    Private Sub VerlaufsPlotForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Bm = New Bitmap(PictureBox1.ClientSize.Width, PictureBox1.ClientSize.Height)

    End Sub

    ''' <summary>
    ''' A right-button press stores the first zoom corner in data coordinates. The inverse mappings
    ''' use the range left by the last paint.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        If e.Button = MouseButtons.Right Then
            Dim X, Y As Single
            X = e.X
            Y = e.Y
            X0Zoom = XReTrafo(X)
            Y0Zoom = YReTrafo(Y)
            X0ZoomMove = X0Zoom
            X1ZoomMove = X1Zoom
        End If
    End Sub

    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        ' Any runtime error skips the rest of the drawing but still runs the flag resets at L0,
        ' e.g. when fewer than two points are visible.
        On Error GoTo L0
        Gr = e.Graphics
        Dim lpen As New Pen(Color.FromArgb(Linienfarbe(1)), 1.3)
        Dim forder_pen As New Pen(Color.FromArgb(AxisFarbe), 1.5)
        Dim dash_pen As New Pen(Color.DarkGreen, 1)
        Dim titelzeile As String
        Dim IntPunkte(), Posit(), Posit2(4) As PointF

        Dim i, j As Integer

        Gr.Clear(Color.FromArgb(ChartBackFarbe))

        'min- & maxwerte bestimmen
        If Not MouseMoveOption Then
            XU = 1
            XO = iPointsCount
            ' Seeding with YP(1, 1) requires at least one line and one point.
            YU = YP(1, 1)
            YO = YP(1, 1)
            For i = 1 To iLinesCount
                For j = 1 To iPointsCount
                    If YP(i, j) < YU Then YU = YP(i, j)
                    If YP(i, j) > YO Then YO = YP(i, j)
                Next
            Next
            ' The order of the corners does not matter: XU takes the smaller and XO the larger.
            If ZoomOption = True Then
                XU = X0Zoom
                If X1Zoom < XU Then XU = X1Zoom
                XO = X1Zoom
                If X0Zoom > XO Then XO = X0Zoom
            End If
            ' The Y range always spans all values of all lines, not only those inside the zoom
            ' window, and is then widened to round tick steps.
            optimum_plotrange(YU, YO, YUopt, YOopt, YoptTicks)
            YU = YUopt
            YO = YOopt
            ' Int floors and Math.Ceiling rounds up, so whole points bound the view. For example,
            ' corners 12.7 and 40.2 give von = 12 and bis = 41.
            von = Int(XU)
            If von < 1 Then von = 1
            XU = von
            bis = Math.Ceiling(XO)
            If bis > iPointsCount Then bis = iPointsCount
            XO = bis
            ' The scroll bar works on a 0..1000 scale. For example, 200 points with von = 51 and
            ' bis = 100 give Value = 1000*50/200 = 250 and LargeChange = 1000*50/200 = 250.
            ' LargeChange is kept during a scroll so the thumb does not resize while it is
            ' dragged.
            HScrollBar1.Value = CInt(1000 * (von - 1) / iPointsCount)
            If Not HScrollBarMoveOption Then HScrollBar1.LargeChange = CInt(1000 * (bis + 1 - von) / iPointsCount)
        End If

        Xhelp = PictureBox1.Width - LRand - RRand
        yhelp = PictureBox1.Height - ORand - URand

        ReDim IntPunkte(bis - von)
        ' Writing these boxes fires their TextChanged handlers whenever the text changes. Those
        ' handlers copy von and bis into X0Zoom/X1Zoom and set ZoomOption, so the displayed range
        ' carries over to later paints.
        TextBox1.Text = von
        TextBox2.Text = bis

        'Datenlinien einzeichnen:
        For i = 1 To iLinesCount
            ' IntPunkte holds bis - von + 1 points, with point j stored at index j - von.
            For j = von To bis
                IntPunkte(j - von).X = XTrafo(j)
                IntPunkte(j - von).Y = YTrafo(YP(i, j))

            Next
            lpen.Color = Color.FromArgb(Linienfarbe(i))
            Gr.DrawLines(lpen, IntPunkte)
        Next

        'Koordinatensystem einzeichnen:
        ReDim Posit(1)
        ' The x-axis runs along the bottom edge YU unless the Y range spans zero, in which case it
        ' is drawn at Y = 0.
        XAxisY = YU
        If YU < 0 And YO > 0 Then XAxisY = 0
        Posit(0).X = XTrafo(XU)
        Posit(0).Y = YTrafo(XAxisY)
        Posit(1).X = XTrafo(XO)
        Posit(1).Y = YTrafo(XAxisY)
        Gr.DrawLines(forder_pen, Posit)

        'Ticks und Zahlen in x-Richtung eintragen:
        Dim Xn, Yn As Single
        Dim XSpacing As Integer
        Dim NP As Integer
        ' Short ticks are drawn every XSpacing indices, and longer labelled ticks every
        ' 5*XSpacing. For example, NP = 80 gives XSpacing 5, so labels fall on multiples of 25.
        NP = bis - von
        XSpacing = 1
        If NP > 50 And NP <= 100 Then XSpacing = 5
        If NP > 100 And NP <= 500 Then XSpacing = 10
        If NP > 500 And NP <= 2000 Then XSpacing = 20
        If NP > 2000 Then XSpacing = 100
        For j = 0 To NP

            ' XO - XU equals NP here, so Xn steps through consecutive whole indices from XU to XO.
            Xn = XU + j * (XO - XU) / NP
            If Xn Mod XSpacing = 0 Then
                Posit(0).X = XTrafo(Xn)
                Posit(0).Y = YTrafo(XAxisY)
                Posit(1).X = XTrafo(Xn)
                Posit(1).Y = YTrafo(XAxisY) + 5
                Gr.DrawLines(forder_pen, Posit)
                If Xn Mod (XSpacing * 5) = 0 Then
                    Posit(0).X = XTrafo(Xn)
                    Posit(0).Y = YTrafo(XAxisY)
                    Posit(1).X = XTrafo(Xn)
                    Posit(1).Y = YTrafo(XAxisY) + 10
                    ' With the vertical grid option checked, the long tick is replaced by a line
                    ' spanning the full plot height.
                    If CheckBoxVertikal.Checked = True Then
                        Posit(0).X = XTrafo(Xn)
                        Posit(0).Y = YTrafo(YU)
                        Posit(1).X = XTrafo(Xn)
                        Posit(1).Y = YTrafo(YO)
                    End If
                    Gr.DrawLines(forder_pen, Posit)
                    Gr.DrawString(Xn, fnt, Brushes.Black, XTrafo(Xn), YTrafo(XAxisY))
                End If
            End If
        Next

        Xn = XTrafo((XO + XU) / 2) - 40
        Yn = YTrafo(XAxisY) + 20
        Gr.DrawString(All_Labels(1075, language), fnt, Brushes.Black, Xn, Yn)

        'Ticks und Zahlen am linken Rand eintragen:
        YAxisX = XU
        ' XU is clamped to at least 1 by the range computation, so the y-axis sits at the left
        ' edge of the plot.
        If XU < 0 And XO > 0 Then YAxisX = 0
        Posit(0).X = XTrafo(YAxisX)
        Posit(0).Y = YTrafo(YU)
        Posit(1).X = XTrafo(YAxisX)
        Posit(1).Y = YTrafo(YO)
        Gr.DrawLines(forder_pen, Posit)
        ' YoptTicks intervals give YoptTicks + 1 labels. A value within 0.0001 of the span from
        ' zero is snapped to exactly 0, so rounding residue is not printed as a tiny number.
        For j = 0 To YoptTicks
            Yn = YU + j * (YO - YU) / YoptTicks
            If Math.Abs(Yn) < 0.0001 * (YO - YU) Then Yn = 0
            Posit(0).X = XTrafo(YAxisX)
            Posit(0).Y = YTrafo(Yn)
            Posit(1).X = XTrafo(YAxisX) - 5
            Posit(1).Y = YTrafo(Yn)
            ' With the horizontal grid option checked, the short tick is replaced by a line across
            ' the whole plot width.
            If CheckBoxHorizontal.Checked = True Then
                Posit(0).X = XTrafo(XU)
                Posit(0).Y = YTrafo(Yn)
                Posit(1).X = XTrafo(XO)
                Posit(1).Y = YTrafo(Yn)
            End If
            Gr.DrawLines(forder_pen, Posit)
            Gr.DrawString(Yn, fnt, Brushes.Black, XTrafo(YAxisX) - 60, YTrafo(Yn) - 5)
        Next


        ' DiagramTitle is rebuilt on every paint, so a value assigned by a caller is overwritten
        ' with Parametername and the R coefficient.
        titelzeile = Parametername
        titelzeile &= ", R = " & Sformat(RCoeff, 4)
        DiagramTitle = titelzeile

        Xn = XTrafo(XU)
        Yn = 5
        Gr.DrawString(DiagramTitle, Titlefnt, Brushes.Black, Xn - 20, Yn)

        'LinienTexte
        For i = 1 To iLinesCount
            Xn = XTrafo(XO) + 10
            Yn = ORand + (i - 1) * 40
            Posit(0).X = Xn
            Posit(0).Y = Yn
            Posit(1).X = Xn + 10
            Posit(1).Y = Yn
            lpen.Color = Color.FromArgb(Linienfarbe(i))
            lpen.Width = 2
            Gr.DrawLines(lpen, Posit)
            Dim sb As New SolidBrush(lpen.Color)
            Gr.DrawString(iLineNames(i), fnt, sb, Xn + 20, Yn - 10)
            sb.Dispose()
        Next i



        'Mouse Info
        If InfoOption = True Then
            Dim s As String
            iXNextU = Int(MouseX)
            iXNextO = iXNextU + 1
            DataSetNextIndex = iXNextU
            If Math.Abs(MouseX - iXNextO) < Math.Abs(MouseX - iXNextU) Then DataSetNextIndex = iXNextO

            s = All_Labels(1078, language) & Sformat(YP(1, DataSetNextIndex), 3)
            Gr.DrawString(s, fnt, Brushes.Black, XTrafo(MouseX), YTrafo(MouseY))
            If iLinesCount > 1 Then
                s = All_Labels(1077, language) & Sformat(YP(2, DataSetNextIndex), 3)
                Gr.DrawString(s, fnt, Brushes.Black, XTrafo(MouseX), YTrafo(MouseY) + 20)
            End If
            s = All_Labels(1076, language) & DataSetPointer(DataSetNextIndex)
            Gr.DrawString(s, fnt, Brushes.Black, XTrafo(MouseX), YTrafo(MouseY) + 40)

        End If

        'Zoom drawing
        If MouseMoveOption Then
            X0 = XTrafo(X0Zoom)
            Y0 = YTrafo(Y0Zoom)
            X1 = XTrafo(X1ZoomMove)
            Y1 = YTrafo(Y1ZoomMove)
            Posit2(0).X = X0
            Posit2(0).Y = Y0
            Posit2(1).X = X1
            Posit2(1).Y = Y0
            Posit2(2).X = X1
            Posit2(2).Y = Y1
            Posit2(3).X = X0
            Posit2(3).Y = Y1
            Posit2(4).X = X0
            Posit2(4).Y = Y0
            Gr.DrawLines(Pens.Red, Posit2)
        End If
L0:

        ' HScrollBarMoveOption is cleared so the next paint not caused by scrolling recomputes
        ' LargeChange.
        lpen.Dispose() : forder_pen.Dispose() : dash_pen.Dispose()
        MouseButton = 0
        HScrollBarMoveOption = False
        countest += 1
    End Sub

    ''' <summary>
    ''' Linear map from XU..XO to LRand..LRand+Xhelp. For example, LRand 70, Xhelp 400, XU 1 and XO
    ''' 101 map X = 51 to 70 + 400*50/100 = 270.
    ''' </summary>
    Private Function XTrafo(ByVal X As Single) As Single
        XTrafo = LRand + Xhelp * (X - XU) / (XO - XU)
    End Function
    ''' <summary>
    ''' Screen Y grows downward, so YU maps to the bottom edge ORand+yhelp and YO maps to ORand.
    ''' </summary>
    Private Function YTrafo(ByVal Y As Single) As Single
        YTrafo = ORand + yhelp - yhelp * (Y - YU) / (YO - YU)
    End Function
    ''' <summary>
    ''' XReTrafo and YReTrafo invert XTrafo and YTrafo exactly, using the same stored range and plot
    ''' size.
    ''' </summary>
    Private Function XReTrafo(ByVal XScale As Single) As Single
        XReTrafo = XU + (XScale - LRand) * (XO - XU) / Xhelp
    End Function
    Private Function YReTrafo(ByVal YScale As Single) As Single
        YReTrafo = YU - (YScale - ORand - yhelp) * (YO - YU) / yhelp
    End Function

    Public Sub New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' SetLabels must follow InitializeComponent because it writes to controls created there.
        SetLabels()
        countest = 0
        'Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub VerlaufsPlotForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Repaints so the plot area is recomputed from the new PictureBox1 size.
        PictureBox1.Refresh()
    End Sub

    ''' <summary>
    ''' Example: xu = 3, xo = 47 gives z = 44 and divisor 10, so the range becomes 0..50 with 5
    ''' ticks. A span of 15 gives divisor 5, and a span of 12 gives divisor 2. A zero span, whose
    ''' Log10 could not be stored in pot, is first widened upward as the scatter plot does: 5 gives
    ''' 5 to 6, -5 gives -5 to -4 and 0 gives 0 to 1.
    ''' </summary>
    Sub optimum_plotrange(ByVal xu As Single, ByVal xo As Single, ByRef xuopt As Single, ByRef xoopt As Single, ByRef optticks As Integer)
        Dim pot As Integer
        Dim dbpot As Double
        Dim z As Single
        Dim divisor As Double
        If xo = xu Then
            If xu = 0 Then xo = 1
            If xu > 0 Then xo = 1.2 * xu
            If xu < 0 Then xo = 0.8 * xu
        End If
        z = xo - xu
        ' Math.Floor of Log10 gives the power of ten at or below the span; for a span of 44, pot
        ' is 1 and dbpot is 10.
        pot = Math.Floor(Math.Log10(z))
        dbpot = 10 ^ pot
        divisor = dbpot

        ' The step starts at that power of ten. It is halved if that exceeds half the span, and
        ' divided by five if it exceeds 0.7 of the span, which keeps enough ticks on narrow
        ' ranges.
        If dbpot > 0.5 * z Then divisor = dbpot / 2
        If dbpot > 0.7 * z Then divisor = dbpot / 5
        xuopt = Math.Floor(xu / divisor) * divisor
        ' The upper bound is the next multiple strictly above xo, even when xo is already a
        ' multiple: xo = 50 with divisor 10 gives 60.
        xoopt = Math.Floor(xo / divisor + 1) * divisor
        If xu = 0 Then xuopt = 0
        ' An endpoint at zero is kept exactly at zero. For example, xu = -47, xo = 0 gives divisor
        ' 10 and xuopt = -50; xoopt would be 10 but is set to 0, giving 5 ticks.
        If xo = 0 Then xoopt = 0
        ' These two checks ensure the rounded range is never narrower than the input.
        If xuopt > xu Then xuopt = xu
        If xoopt < xo Then xoopt = xo
        ' The tick count is the number of divisor-sized intervals in the rounded range.
        optticks = CInt(Math.Truncate((xoopt - xuopt) / divisor))

    End Sub


    Private Sub picturebox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        Dim X, Y As Single
        ' On release, the left button turns on the info text at that point, the middle button
        ' resets the view, and the right button completes the zoom.
        If e.Button = MouseButtons.Left Then
            X = e.X
            Y = e.Y
            MouseX = XReTrafo(X)
            MouseY = YReTrafo(Y)
            MouseButton = 1
            InfoOption = True
            MouseLeftClickCount += 1
        End If
        If e.Button = MouseButtons.Middle Then
            GrafikReset()
        End If
        If e.Button = MouseButtons.Right Then
            X = e.X
            Y = e.Y
            X1Zoom = XReTrafo(X)
            Y1Zoom = YReTrafo(Y)
            X1ZoomMove = X1Zoom
            Y1ZoomMove = Y1Zoom
            MouseButton = 3
            ' Clearing MouseMoveOption lets the next paint recompute the range from the two zoom
            ' corners.
            ZoomOption = True
            MouseMoveOption = False
        End If
        PictureBox1.Refresh()
    End Sub

    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        ' If the visible X span has collapsed (relative width below 0.0001, or absolute below
        ' 0.000001 near zero), the zoom is dropped and the full range is redrawn. For example, von
        ' = bis = 5 gives a span of 0.
        Dim ma As Single = Math.Abs(XO)
        If Math.Abs(XU) > ma Then ma = Math.Abs(XU)
        If ma > 0.000001 Then
            If Math.Abs(XO - XU) / ma < 0.0001 Then
                ZoomOption = False
                PictureBox1.Refresh()
                Exit Sub
            End If
        Else
            If Math.Abs(XO - XU) < 0.000001 Then
                ZoomOption = False
                PictureBox1.Refresh()
                Exit Sub
            End If
        End If

        ' A right-button drag updates the moving corner and marks dragging, which freezes the
        ' range while the rectangle is drawn.
        If e.Button = MouseButtons.Right Then
            Dim X, Y As Single
            X = e.X
            Y = e.Y
            X1ZoomMove = XReTrafo(X)
            Y1ZoomMove = YReTrafo(Y)
            MouseMoveOption = True
        End If
        PictureBox1.Refresh()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Regenerates the chart into Bm before placing it on the clipboard.
        GenerateBitmap()
        Clipboard.SetDataObject(Bm)
    End Sub

    ''' <summary>
    ''' Repeats Paint's range computation and drawing into a 600 by 300 bitmap, without the info
    ''' text or zoom rectangle. There is no error handler here, so drawing exceptions reach the
    ''' caller.
    ''' </summary>
    Public Function GenerateBitmap() As Bitmap
        Dim lpen As Pen
        Dim i, j As Integer

        Dim Xout As Integer = 600
        Dim Yout As Integer = 300
        ' The form owns the returned bitmap and disposes it on the next call, so callers must copy
        ' it if they need it longer.
        If Bm IsNot Nothing Then Bm.Dispose()
        Bm = New Bitmap(Xout, Yout)
        Dim Gr2 As Graphics = Graphics.FromImage(Bm)

        lpen = New Pen(Color.FromArgb(Linienfarbe(1)), 1.3)
        Dim forder_pen As New Pen(Color.FromArgb(AxisFarbe), 1.5)
        Dim dash_pen As New Pen(Color.DarkGreen, 1)
        Dim titelzeile As String
        Dim IntPunkte(), Posit(), Posit2(4) As PointF

        Gr2.Clear(Color.FromArgb(ChartBackFarbe))

        'min- & maxwerte bestimmen
        If Not MouseMoveOption Then
            XU = 1
            XO = iPointsCount
            YU = YP(1, 1)
            YO = YP(1, 1)
            For i = 1 To iLinesCount
                For j = 1 To iPointsCount
                    If YP(i, j) < YU Then YU = YP(i, j)
                    If YP(i, j) > YO Then YO = YP(i, j)
                Next
            Next
            If ZoomOption = True Then
                XU = X0Zoom
                If X1Zoom < XU Then XU = X1Zoom
                XO = X1Zoom
                If X0Zoom > XO Then XO = X0Zoom
            End If
            optimum_plotrange(YU, YO, YUopt, YOopt, YoptTicks)
            YU = YUopt
            YO = YOopt
            von = Int(XU)
            If von < 1 Then von = 1
            XU = von
            bis = Math.Ceiling(XO)
            If bis > iPointsCount Then bis = iPointsCount
            XO = bis
            HScrollBar1.Value = CInt(1000 * (von - 1) / iPointsCount)
            If Not HScrollBarMoveOption Then HScrollBar1.LargeChange = CInt(1000 * (bis + 1 - von) / iPointsCount)
        End If

        ' Xhelp and yhelp now hold the bitmap's plot area; the next Paint resets them from
        ' PictureBox1.
        Xhelp = Xout - LRand - RRand
        yhelp = Yout - ORand - URand

        ReDim IntPunkte(bis - von)
        TextBox1.Text = von
        TextBox2.Text = bis

        'Datenlinien einzeichnen:
        For i = 1 To iLinesCount
            For j = von To bis
                IntPunkte(j - von).X = XTrafo(j)
                IntPunkte(j - von).Y = YTrafo(YP(i, j))

            Next
            lpen.Color = Color.FromArgb(Linienfarbe(i))
            Gr2.DrawLines(lpen, IntPunkte)
        Next

        'Koordinatensystem einzeichnen:
        ReDim Posit(1)
        XAxisY = YU
        If YU < 0 And YO > 0 Then XAxisY = 0
        Posit(0).X = XTrafo(XU)
        Posit(0).Y = YTrafo(XAxisY)
        Posit(1).X = XTrafo(XO)
        Posit(1).Y = YTrafo(XAxisY)
        Gr2.DrawLines(forder_pen, Posit)

        'Ticks und Zahlen in x-Richtung eintragen:
        Dim Xn, Yn As Single
        Dim XSpacing As Integer
        Dim NP As Integer
        NP = bis - von
        XSpacing = 1
        If NP > 50 And NP <= 100 Then XSpacing = 5
        If NP > 100 And NP <= 500 Then XSpacing = 10
        If NP > 500 And NP <= 2000 Then XSpacing = 20
        If NP > 2000 Then XSpacing = 100
        For j = 0 To NP

            Xn = XU + j * (XO - XU) / NP
            If Xn Mod XSpacing = 0 Then
                Posit(0).X = XTrafo(Xn)
                Posit(0).Y = YTrafo(XAxisY)
                Posit(1).X = XTrafo(Xn)
                Posit(1).Y = YTrafo(XAxisY) + 5
                Gr2.DrawLines(forder_pen, Posit)
                If Xn Mod (XSpacing * 5) = 0 Then
                    Posit(0).X = XTrafo(Xn)
                    Posit(0).Y = YTrafo(XAxisY)
                    Posit(1).X = XTrafo(Xn)
                    Posit(1).Y = YTrafo(XAxisY) + 10
                    If CheckBoxVertikal.Checked = True Then
                        Posit(0).X = XTrafo(Xn)
                        Posit(0).Y = YTrafo(YU)
                        Posit(1).X = XTrafo(Xn)
                        Posit(1).Y = YTrafo(YO)
                    End If
                    Gr2.DrawLines(forder_pen, Posit)
                    Gr2.DrawString(Xn, fnt, Brushes.Black, XTrafo(Xn), YTrafo(XAxisY))
                End If
            End If
        Next

        Xn = XTrafo((XO + XU) / 2) - 40
        Yn = YTrafo(XAxisY) + 20
        Gr2.DrawString(All_Labels(1075, language), fnt, Brushes.Black, Xn, Yn)

        'Ticks und Zahlen am linken Rand eintragen:
        YAxisX = XU
        If XU < 0 And XO > 0 Then YAxisX = 0
        Posit(0).X = XTrafo(YAxisX)
        Posit(0).Y = YTrafo(YU)
        Posit(1).X = XTrafo(YAxisX)
        Posit(1).Y = YTrafo(YO)
        Gr2.DrawLines(forder_pen, Posit)
        For j = 0 To YoptTicks
            Yn = YU + j * (YO - YU) / YoptTicks
            If Math.Abs(Yn) < 0.0001 * (YO - YU) Then Yn = 0
            Posit(0).X = XTrafo(YAxisX)
            Posit(0).Y = YTrafo(Yn)
            Posit(1).X = XTrafo(YAxisX) - 5
            Posit(1).Y = YTrafo(Yn)
            If CheckBoxHorizontal.Checked = True Then
                Posit(0).X = XTrafo(XU)
                Posit(0).Y = YTrafo(Yn)
                Posit(1).X = XTrafo(XO)
                Posit(1).Y = YTrafo(Yn)
            End If
            Gr2.DrawLines(forder_pen, Posit)
            Gr2.DrawString(Yn, fnt, Brushes.Black, XTrafo(YAxisX) - 60, YTrafo(Yn) - 5)
        Next


        titelzeile = Parametername
        titelzeile = titelzeile & ", R = " & Sformat(RCoeff, 4)
        DiagramTitle = titelzeile

        Xn = XTrafo(XU)
        Yn = 5
        Gr2.DrawString(DiagramTitle, Titlefnt, Brushes.Black, Xn - 20, Yn)

        'LinienTexte
        For i = 1 To iLinesCount
            Xn = XTrafo(XO) + 10
            Yn = ORand + (i - 1) * 40
            Posit(0).X = Xn
            Posit(0).Y = Yn
            Posit(1).X = Xn + 10
            Posit(1).Y = Yn
            lpen.Color = Color.FromArgb(Linienfarbe(i))
            lpen.Width = 2
            Gr2.DrawLines(lpen, Posit)
            Dim sb As New SolidBrush(lpen.Color)
            Gr2.DrawString(iLineNames(i), fnt, sb, Xn + 20, Yn - 10)
            sb.Dispose()
        Next i
        Gr2.Dispose() : lpen.Dispose() : forder_pen.Dispose() : dash_pen.Dispose()

        GenerateBitmap = Bm

    End Function

    Private Sub CheckBoxHorizontal_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxHorizontal.CheckedChanged
        PictureBox1.Refresh()
    End Sub

    Private Sub CheckBoxVertikal_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxVertikal.CheckedChanged
        PictureBox1.Refresh()
    End Sub

    Private Sub HScrollBar1_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrollBar1.Scroll
        ' Inverts the mapping in Paint. For example, with 200 points, Value 250 and LargeChange
        ' 250 give X0Zoom = 51 and X1Zoom = 50 + 51 - 1 = 100.
        X0Zoom = HScrollBar1.Value * iPointsCount / 1000 + 1
        X1Zoom = HScrollBar1.LargeChange * iPointsCount / 1000 + X0Zoom - 1
        ' The flag stops Paint from recomputing LargeChange during this scroll; Paint clears it
        ' afterwards.
        HScrollBarMoveOption = True
        PictureBox1.Refresh()
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        X0Zoom = 1
        ' Text that is not numeric falls back to 1, and smaller values are clamped to 1.
        If IsNumeric(TextBox1.Text) Then X0Zoom = CSng(TextBox1.Text)
        If X0Zoom < 1 Then X0Zoom = 1
        ZoomOption = True
    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged
        X1Zoom = iPointsCount
        ' Text that is not numeric falls back to the last point, and larger values are clamped to
        ' PointsCount.
        If IsNumeric(TextBox2.Text) Then X1Zoom = CSng(TextBox2.Text)
        If X1Zoom > iPointsCount Then X1Zoom = iPointsCount
        ZoomOption = True

    End Sub

    Private Sub GrafikReset()
        ' Clearing all three flags makes the next paint hide the info text and recompute the full
        ' range.
        InfoOption = False
        ZoomOption = False
        MouseMoveOption = False
        MouseLeftClickCount = 0
        PictureBox1.Refresh()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        GrafikReset()
    End Sub

    Public Sub SetLabels()
        ' Captions are looked up by number in All_Labels for the current language.
        GroupBox1.Text = All_Labels(1052, language)
        GroupBox2.Text = All_Labels(1057, language)
        Label1.Text = All_Labels(1059, language)
        Label2.Text = All_Labels(1058, language)
        CheckBoxVertikal.Text = All_Labels(1053, language)
    End Sub
End Class
