' Draws one benchmark chart (per-frame FPS, per-frame time, or a rank view fed from the statistics
' object) into a PictureBox, and keeps the state that chart needs for zoom, pan, trim and undo.
' The visible window lives in m_dat: a frame range plus a y-axis maximum. Zoom, pan and trim
' members change m_dat, clamp it, refresh m_stat through xGetStats and copy the new frame range to
' any sister charts. The expected order is: the full constructor, then InitFromFile, then the
' Draw* methods on a Graphics. DrawData fills m_plotX/m_plotY, which FrameToPoint then reads.
' Errors inside drawing are reported through the ErrorMessage event instead of being thrown.
Option Explicit On

Public Class CBenchChart

  'member
  Private m_pType As eChartTypes = eChartTypes.ctInvalid
  ''' <summary>
  ''' Current view: visible frame range, time and fps axis limits, and a serial number. Because TDat
  ''' is a structure, each undo snapshot pushed from this field is an independent copy.
  ''' </summary>
  Private m_dat As TDat
  ''' <summary>
  ''' Charts whose horizontal range follows this one. Pan, zoom, trim and X undo are repeated on
  ''' each of them. The link is one-way, since AddSister only appends to this list.
  ''' </summary>
  Private m_sisters As New LinkedList(Of CBenchChart)
  'child controls:
  Private m_pic As PictureBox = Nothing

  'data representation:
  Private m_file As CBenchFile = Nothing
  ''' <summary>
  ''' Keyed by frame number and refilled by every DrawData call. The lists are cleared first because
  ''' Dictionary.Add throws on a key that is already present. Only frames plotted in the last draw
  ''' have entries.
  ''' </summary>
  Private m_plotX As New Dictionary(Of Integer, Single) 'X coordinate of datapoint
  Private m_plotY As New Dictionary(Of Integer, Single) 'Y coordinate of datapoint
  ''' <summary>
  ''' Fixed at construction; exposed read-only through Caption.
  ''' </summary>
  Private m_caption As String
  ''' <summary>
  ''' Frame count captured by InitFromFile. The rank X axis uses it for percentages, and
  ''' visibleTimeMax uses it as an upper clamp.
  ''' </summary>
  Private m_count As Integer = 0

  ''' <summary>
  ''' Undo stacks with the newest snapshot first. X holds frame-range changes and Y holds
  ''' vertical-scale changes. AddUndo drops the oldest entry once UNDO_MAX is exceeded.
  ''' </summary>
  Private m_undoListX As New LinkedList(Of TDat)
  Private m_undoListY As New LinkedList(Of TDat)

  ''' <summary>
  ''' Upper bound on the entries kept in each of the two undo lists, enforced after every push.
  ''' </summary>
  Private Const UNDO_MAX As Integer = 16383

  '0=no dropshadows
  '1=desaturated dropshadow
  Private m_dropShadow As Integer = 1

  'margin between text and left picture border
  Private m_textMargin As Integer = 3
  ''' <summary>
  ''' Left and right plot margins in pixels. Together with twice m_textMargin they are subtracted
  ''' from the picture width to get plotWidth.
  ''' </summary>
  Private m_plotMarginX1 As Integer = 42
  Private m_plotMarginX2 As Integer = 42
  ''' <summary>
  ''' Vertical margin. The baseline is picture height minus two of these, and the tallest bar is
  ''' picture height minus three.
  ''' </summary>
  Private m_plotMarginY As Integer = 8
  ''' <summary>
  ''' Statistics for either the visible range or the whole file, depending on m_statsLimited.
  ''' xGetStats replaces it after range changes; DrawStats and trimY* read it.
  ''' </summary>
  Private m_stat As CBenchStats = Nothing

  ''' <summary>
  ''' When set, DrawScaleY draws an average line and DrawStats prints the statistics block.
  ''' </summary>
  Private m_statsEnabled As Boolean = False
  ''' <summary>
  ''' Chooses whether statistics cover only the visible frames or the entire file. It is read by
  ''' xGetStats and DrawScaleY.
  ''' </summary>
  Private m_statsLimited As Boolean = False
  ''' <summary>
  ''' Reference frame rates drawn as dotted lines by DrawScaleY. A value of zero or less suppresses
  ''' the line.
  ''' </summary>
  Private m_statsRefFps1 As Single = 30
  Private m_statsRefFps2 As Single = 60
  ''' <summary>
  ''' Switches X-axis labels of the time and FPS charts from formatted frame times to raw frame
  ''' numbers.
  ''' </summary>
  Private m_XFrames As Boolean = False

  Private m_showProductName As Boolean = True
  Private m_showFileName As Boolean = True
  Private m_showMessage As Boolean = True
  Private m_message As String = ""
  ''' <summary>
  ''' Maximum length kept by the message setter; longer notes are cut to this many characters.
  ''' </summary>
  Private Const MESSAGE_MAX As Integer = 512
  Private m_scheme As New CColorScheme

  ''' <summary>
  ''' Label and unit suffixes used on the Y scale. Only the full constructor assigns them; with the
  ''' parameterless one they stay Nothing.
  ''' </summary>
  Private Structure TStrings
    Dim avg As String
    Dim xms As String
    Dim xfps As String
  End Structure
  ''' <summary>
  ''' Label and unit-suffix texts for the Y scale, held as a TStrings value.
  ''' </summary>
  Private m_strs As TStrings
  ''' <summary>
  ''' Set only at the end of InitFromFile. Until then every Draw* method and the zoom queries return
  ''' early.
  ''' </summary>
  Private m_initialized As Boolean = False

  ''' <summary>
  ''' The FPS axis maximum is clamped to this range, and the time axis maximum to the times derived
  ''' from it.
  ''' </summary>
  Private Const YSCALE_FPS_MIN As Integer = 1
  Private Const YSCALE_FPS_MAX As Integer = 3000
  ''' <summary>
  ''' Largest visible span in frames. InitFromFile shows at most this many frames, and the
  ''' frame-range setters pull the other end in when a span would exceed it.
  ''' </summary>
  Private Const MAX_VIS_FRMS As Integer = 360000

  ''' <summary>
  ''' Largest allowed zoom factors. canZoomInX refuses when zoomFactorX reaches MAX_ZOOM_X, and
  ''' SetZoomX caps to it.
  ''' </summary>
  Private Const MAX_ZOOM_X As Single = 1.0E+09!
  Private Const MAX_ZOOM_Y As Single = 1.0E+06!

  ''' <summary>
  ''' Smallest fractions accepted by the trim and visibleTime setters, which keeps a window from
  ''' collapsing to zero.
  ''' </summary>
  Private Const MIN_PERCENT_X As Single = 1.0E-09!
  Private Const MIN_PERCENT_Y As Single = 0.000001!

  ''' <summary>
  ''' canZoomInX stops once a frame covers at least 8 pixels, that is, once frames per pixel drops
  ''' to this value or below.
  ''' </summary>
  Private Const MIN_FRAMESPERPIXEL As Single = 0.125!

  ''' <summary>
  ''' Leaves the chart type ctInvalid and no picture box assigned; the label strings are not set.
  ''' </summary>
  Sub New()
    MyBase.New()
    Reset()
  End Sub

  ''' <summary>
  ''' Stores the picture box reference used for every size calculation and the type that selects the
  ''' drawing branch. Reset runs first, so the view starts empty.
  ''' </summary>
  Sub New(ByVal ct As CBenchChart.eChartTypes, ByRef pic As PictureBox, ByVal Caption As String)
    MyBase.New()

    Reset()
    m_strs.avg = sT_("Avg.")
    m_strs.xms = sT_(" ms")
    m_strs.xfps = sT_(" fps")

    m_pType = ct
    m_pic = pic
    m_caption = Caption
  End Sub

  ''' <summary>
  ''' One view snapshot. Frames run iFrMin to iFrMax inclusive; rTm* bound the time axis and rFp*
  ''' the FPS axis. iSerial orders snapshots across the two undo lists.
  ''' </summary>
  Private Structure TDat
    Dim iFrMin As Integer
    Dim iFrMax As Integer
    Dim rTmMin As Double
    Dim rTmMax As Double
    Dim rFpMin As Single
    Dim rFpMax As Single
    Dim iSerial As Integer
  End Structure

  ''' <summary>
  ''' Selects the drawing and scaling branch. ctInvalid makes xFramePos and the trimY setter throw.
  ''' </summary>
  Enum eChartTypes
    ctInvalid = -1
    ctFPS = 0
    ctTime = 1
    ctRank = 2
  End Enum

  ''' <summary>
  ''' Registers a chart that will follow this chart's X range. Nothing is added to the other chart's
  ''' list.
  ''' </summary>
  Public Sub AddSister(ByRef cht As CBenchChart)
    m_sisters.AddLast(cht)
  End Sub

  ''' <summary>
  ''' Pushes a copy of m_dat onto the X or Y list, trims the oldest entry past UNDO_MAX, then
  ''' increments the live serial. The next snapshot therefore carries a higher number than every
  ''' stored one. The Boolean second parameter only selects this overload; its value is not read.
  ''' </summary>
  Protected Sub AddUndo(ByVal IsX As Boolean, ByVal dummy As Boolean)
    If IsX Then
      m_undoListX.AddFirst(m_dat)

      If m_undoListX.Count > UNDO_MAX Then
        m_undoListX.RemoveLast()
      End If
    Else
      m_undoListY.AddFirst(m_dat)

      If m_undoListY.Count > UNDO_MAX Then
        m_undoListY.RemoveLast()
      End If
    End If

    ' Example: an X snapshot stored with serial 5 and a later Y snapshot stored with serial 6;
    ' Undo compares list heads, sees 6 > 5 and restores the Y snapshot first.
    m_dat.iSerial += 1
  End Sub
  ''' <summary>
  ''' Call before changing the view. An X snapshot is pushed here and on every sister, so a later X
  ''' undo can pop a matching entry on each sister. A Y snapshot stays local because each chart has
  ''' its own vertical scale.
  ''' </summary>
  Public Sub AddUndo(ByVal IsX As Boolean)
    If IsX Then
      AddUndo(True, True)
      For Each sister In m_sisters
        sister.AddUndo(True, True)
      Next
    Else
      AddUndo(False, True)
    End If
  End Sub

  ''' <summary>
  ''' True while either undo list holds at least one snapshot.
  ''' </summary>
  Public ReadOnly Property canUndo() As Boolean
    Get
      If m_undoListX.Count <= 0 AndAlso m_undoListY.Count <= 0 Then
        Return False
      End If
      Return True
    End Get
  End Property

  ''' <summary>
  ''' Zooming in is refused before initialization, when one frame already spans 8 pixels or more,
  ''' when the zoom factor hit its cap, or when 64 or fewer frames remain. Example: plotWidth 500
  ''' and 60 visible frames give 0.12 frames per pixel, which is below 0.125, so the answer is
  ''' False.
  ''' </summary>
  Public ReadOnly Property canZoomInX() As Boolean
    Get
      If m_initialized = False Then
        Return False
      End If

      If framesPerPixel <= MIN_FRAMESPERPIXEL OrElse _
      zoomFactorX >= MAX_ZOOM_X OrElse _
      m_dat.iFrMax - m_dat.iFrMin <= 64 Then
        Return False
      End If

      Return True
    End Get
  End Property

  ''' <summary>
  ''' Zooming out is refused once the visible range covers 99% of the file. It is also refused when
  ''' growing the span by 4/3 would reach MAX_VIS_FRMS. Example: 300000 visible frames times 4/3 is
  ''' 400000, which is at least 360000, so the answer is False.
  ''' </summary>
  Public ReadOnly Property canZoomOutX() As Boolean
    Get
      If Not m_initialized Then Return False

      If (xFramePos(frameno:=m_dat.iFrMax) - xFramePos(frameno:=m_dat.iFrMin)) >= 0.99! OrElse _
      (m_dat.iFrMax - m_dat.iFrMin) * 4.0! / 3.0! >= MAX_VIS_FRMS Then
        Return False
      End If

      Return True
    End Get
  End Property

  Public ReadOnly Property Caption() As String
    Get
      Return m_caption
    End Get
  End Property

  Public ReadOnly Property chartType() As eChartTypes
    Get
      Return m_pType
    End Get
  End Property

  Public Property colorScheme() As CColorScheme.eColorSchemes
    Get
      Return m_scheme.Scheme
    End Get
    Set(ByVal nuScheme As CColorScheme.eColorSchemes)
      m_scheme.Scheme = nuScheme
    End Set
  End Property

  ''' <summary>
  ''' Fills the whole picture box with a diagonal gradient from the scheme colours. The brush is
  ''' disposed in Finally even when filling fails.
  ''' </summary>
  Public Sub DrawBG(ByRef g As Graphics)
    Dim bbg As Brush = Nothing
    Try

      Dim rc As New RectangleF(0, 0, m_pic.Width, m_pic.Height)

      bbg = New Drawing2D.LinearGradientBrush(rc, m_scheme.colorBgGradStart, m_scheme.colorBgGradEnd, Drawing2D.LinearGradientMode.ForwardDiagonal)

      g.FillRectangle(bbg, rc)

    Catch ex As Exception
      RaiseEvent ErrorMessage("unexpected error in DrawBG: " & ex.Message)
    Finally
      SafeDispose(bbg)

    End Try
  End Sub

  Public Event ErrorMessage(ByVal s As String)
  ''' <summary>
  ''' Draws one bar or segment per plotted frame, then a small square dot on each, and records every
  ''' dot position in m_plotX/m_plotY for FrameToPoint. Pixel y grows downward, so bars are drawn
  ''' upward from the plotHeight baseline.
  ''' </summary>
  Public Sub DrawData(ByRef g As Graphics)
    If m_initialized = False Then
      Return
    End If
    ' A view end beyond the file would make m_file(i) run past the data, so it is pulled back to
    ' the last frame.
    If m_dat.iFrMax >= m_file.count Then
      DebugAssert(False, "")
      m_dat.iFrMax = m_file.count - 1
    End If

    Dim bd As Brush = Nothing
    Dim pd As Pen = Nothing

    Try

      Dim plotHeight As Single
      Dim plotStartX As Single
      Dim plotWidth As Single
      ' Baseline y for bars, placed 4 pixels above the X axis line that DrawScaleX draws at
      ' picture height minus two margins.
      plotHeight = m_pic.Height - 2 * m_plotMarginY - 4
      plotStartX = m_plotMarginX1
      plotWidth = m_pic.Width - (m_plotMarginX1 + m_plotMarginX2 + 2 * m_textMargin)

      Dim plotHeightMax As Single
      plotHeightMax = m_pic.Height - 3 * m_plotMarginY

      Dim iFrMin As Integer = m_dat.iFrMin
      Dim iFrMax As Integer = m_dat.iFrMax
      Dim iFrDif As Integer = iFrMax - iFrMin
      Dim stepFrames As Integer = 1

      Dim minWidthPerStep As Single
      ' Whole pixels per visible frame, clamped to 1..10. Example: plotWidth 500 over 100 frames
      ' gives Int(5) = 5, and the pen width becomes min(0.8*5, 4) = 4.
      minWidthPerStep = Math.Min(Math.Max(1, Int(plotWidth / (iFrMax - iFrMin))), 10)

      ' Dot size grows with the square root of the picture height. A height of 288 gives 0.5*1 +
      ' 0.25 = 0.75.
      Dim graphSize As Single = 0.5F * CSng(Math.Sqrt(m_pic.Height / 288)) + 0.25!
      bd = New SolidBrush(m_scheme.colorData)
      ' The rank chart passes 8 instead of 64 to colorTransparent for its bar pen.
      If m_pType = eChartTypes.ctRank Then
        pd = New Pen(colorTransparent(8, m_scheme.colorData))
      Else
        pd = New Pen(colorTransparent(64, m_scheme.colorData))
      End If

      pd.Width = Math.Min(0.8F * minWidthPerStep, 4.0F)

      m_plotX.Clear()
      m_plotY.Clear()

      ' Time chart: bar height is plotHeightMax*(value-TmMin)/tmDif, clamped to 0..plotHeightMax.
      ' Example: plotHeightMax 100, TmMin 0, tmDif 50 and a 20 ms value give H = 40.
      If m_pType = eChartTypes.ctTime Then
        Dim TmMax As Single
        Dim TmMin As Single
        Dim tmDif As Single
        TmMin = m_dat.rTmMin
        TmMax = m_dat.rTmMax

        tmDif = TmMax - TmMin

        Dim L As Single
        With m_file
          ' L starts as the first frame's height, so the first segment has no rise from a previous
          ' frame.
          L = plotHeightMax * CSng(Math.Max(m_file(iFrMin) - TmMin, 0) / tmDif)

          Dim X As Single
          Dim i As Integer
          Dim H As Single

          For i = iFrMin To iFrMax Step stepFrames
            X = plotStartX + plotWidth * (i - iFrMin) / iFrDif

            H = Math.Min(plotHeightMax, plotHeightMax * CSng(Math.Max(m_file(i) - TmMin, 0) / tmDif))

            ' Each segment runs from the previous frame's height to this one, joining neighbours
            ' into a trace. When the previous frame was higher, only a 2-pixel stub is drawn below
            ' the new height.
            If L > H Then L = H - 2.0F
            g.DrawLine(pd, X + 0.5F * minWidthPerStep, plotHeight - CInt(L), X + 0.5F * minWidthPerStep, plotHeight - CInt(H) + 0.5F * minWidthPerStep)
            ' Stored X sits a quarter step left of the segment; stored Y is the top of this
            ' frame's bar. Both are keyed by frame number.
            m_plotX.Add(i, X - 0.25F * minWidthPerStep)
            m_plotY.Add(i, plotHeight - H)

            L = H
          Next i        'plot all frames, regardless of other parameters

        End With 'm_file (increased readability)

      ElseIf m_pType = eChartTypes.ctFPS Then
        ' FPS chart: same trace as the time chart, but on Time2Fps of each frame value, scaled by
        ' the FPS axis limits.
        Dim FpMax As Single
        Dim FpMin As Single
        Dim fpDif As Single
        FpMin = m_dat.rFpMin
        FpMax = m_dat.rFpMax

        fpDif = FpMax - FpMin

        Dim L As Single
        With m_file
          L = plotHeightMax * CSng(Math.Max(Time2Fps(m_file(iFrMin)) - FpMin, 0) / fpDif)

          Dim X As Single
          Dim i As Integer
          Dim H As Single

          For i = iFrMin To iFrMax Step stepFrames
            X = plotStartX + plotWidth * (i - iFrMin) / iFrDif

            H = Math.Min(plotHeightMax, plotHeightMax * CSng(Math.Max(Time2Fps(m_file(i)) - FpMin, 0) / fpDif))

            If L > H Then L = H - 2.0F
            g.DrawLine(pd, X + 0.5F * minWidthPerStep, plotHeight - CInt(L), X + 0.5F * minWidthPerStep, plotHeight - CInt(H) + 0.5F * minWidthPerStep)
            m_plotX.Add(i, X - 0.25F * minWidthPerStep)
            m_plotY.Add(i, plotHeight - H)

            L = H
          Next i        'plot all frames, regardless of other parameters

        End With 'm_file (increased readability)

      Else
        ' Rank chart: values come from m_stat indexed by frame number, not from the file. Bars
        ' rise from one pixel above the baseline and are not joined to their neighbours.
        Dim TmMax As Single
        Dim TmMin As Single
        Dim tmDif As Single

        TmMin = CSng(m_dat.rTmMin)
        TmMax = CSng(m_dat.rTmMax)

        tmDif = TmMax - TmMin

        ' Bars here are three times wider and spaced as if a frame took twice the pixels.
        pd.Width *= 3.0F
        minWidthPerStep *= 2.0F

        With m_file
          ' Samples about two frames per pixel. Example: 10000 frames over 500 pixels gives 20
          ' frames per pixel, so every 10th frame is drawn and stored. FrameToPoint then finds
          ' entries only for those sampled frames.
          stepFrames = Math.Max(1, CInt(0.5 * framesPerPixel))

          Dim X As Single
          Dim i As Integer
          Dim H As Single

          For i = iFrMin To iFrMax Step stepFrames
            X = plotStartX + plotWidth * (i - iFrMin) / iFrDif
            H = Math.Min(plotHeightMax, plotHeightMax * CSng(Math.Max(m_stat(i) - TmMin, 0) / tmDif))

            g.DrawLine(pd, X + 0.5F * minWidthPerStep, plotHeight - 1.0!, X + 0.5F * minWidthPerStep, plotHeight - CInt(H) + 0.5F * minWidthPerStep)
            m_plotX.Add(i, X - 0.25F * minWidthPerStep)
            m_plotY.Add(i, plotHeight - H)
          Next i

        End With 'm_file (increased readability)

      End If 'decision y data>

      ' Dot pass: the loop uses the same range and step as the bar pass, so every m_plotX/m_plotY
      ' lookup hits a key stored above. A missing key would throw KeyNotFoundException and end the
      ' draw through the Catch.
      With m_file
        Dim xxStart As Single = (-0.5F * minWidthPerStep - 1.0F) * graphSize
        Dim xyStart As Single = (-0.25F * minWidthPerStep - 1.0F) * graphSize
        Dim xxWidth As Single = ((0.5F * minWidthPerStep) + 2.0F) * graphSize
        Dim xyWidth As Single = ((0.5F * minWidthPerStep) + 2.0F) * graphSize

        Dim j As Integer
        Dim pX As Single
        Dim pY As Single

        For j = iFrMin To iFrMax Step stepFrames
          pX = m_plotX(j)
          pY = m_plotY(j)

          Dim rc As New RectangleF(pX - xxStart, pY - xyStart, xxWidth, xyWidth)
          g.FillRectangle(bd, rc)

        Next j        'plot frame datapoint (small dot)

      End With 'm_file (increased readability)

    Catch ex As Exception
      RaiseEvent ErrorMessage("unexpected error in DrawData: " & ex.Message)

    Finally
      SafeDispose(pd)
      SafeDispose(bd)

    End Try
  End Sub

  ''' <summary>
  ''' Draws the X axis line, tick marks and labels below the plot. Time and FPS charts use
  ''' frame-based tick spacing; the rank chart labels positions as a percentage of the file.
  ''' </summary>
  Public Sub DrawScaleX(ByRef g As Graphics)
    If m_initialized = False Then
      Return
    End If
    If m_dat.iFrMax >= m_file.count Then
      DebugAssert(False, "")
      m_dat.iFrMax = m_file.count - 1
    End If

    Dim tb As Brush
    Dim ft As Font = Nothing
    tb = Nothing

    Try


      Dim plotHeight As Single
      Dim plotStartX As Single
      Dim plotWidth As Single

      plotStartX = m_plotMarginX1
      ' The X axis sits at picture height minus two margins, 4 pixels below the bar baseline used
      ' by DrawData.
      plotHeight = m_pic.Height - 2 * m_plotMarginY
      plotWidth = m_pic.Width - (m_plotMarginX1 + m_plotMarginX2 + 2 * m_textMargin)

      Dim iFrMin As Integer = m_dat.iFrMin
      Dim iFrMax As Integer = m_dat.iFrMax
      Dim iFrDif As Integer

      iFrDif = iFrMax - iFrMin

      g.DrawLine(Pens.Black, plotStartX, plotHeight, plotStartX + plotWidth, plotHeight)

      ft = New Font("Small Fonts", 6.75!, FontStyle.Regular)
      tb = New SolidBrush(m_scheme.colorTextMain)

      ' Example with 10000 visible frames: 10000/30 = 333 is not above 480. Doubling dt
      ' 30→60→120→240→480→960 brings the tick count to 10, which is at most 12. Since 960 > 100,
      ' labels use full time and dt becomes 1920.
      If m_pType = eChartTypes.ctTime Or m_pType = eChartTypes.ctFPS Then
        'This loop selects some x-spacing value and grows it until a display that is legible
        Dim dt As Integer = 30

        While CInt(iFrDif / dt) > 480
          dt *= 60
        End While

        While CInt(iFrDif / dt) > 12
          dt *= 2
        End While

        While (dt > 15) And CInt(iFrDif / dt) < 5
          dt = CInt(0.5 * dt)
        End While

        With m_file
          Dim fulltime As Boolean = (dt > 100)
          If fulltime Then
            dt *= 2 '"00:00" instead of "0" or "00"
          End If

          Dim i As Integer
          Dim xpos As Single
          Dim labelX As Single
          Dim Str As String
          Dim strSz As Size
          ' Ticks sit on absolute frame numbers divisible by dt, so they keep their frame
          ' positions while the view is panned.
          For i = iFrMin To iFrMax
            If (i Mod dt) = 0 Then
              xpos = CSng(plotStartX + (plotWidth * ((i - iFrMin) / iFrDif)))
              g.DrawLine(Pens.Black, xpos, plotHeight, xpos, plotHeight + 2)

              If m_XFrames Then
                Str = i
              Else
                Str = FormatTimeInterval2(.frameTime(i), 1, fulltime, False)
              End If

              strSz = TextRenderer.MeasureText(Str, ft)
              labelX = xpos - CInt(0.5 * strSz.Width)
              g.DrawString(Str, ft, tb, labelX, plotHeight)

            End If

          Next i
        End With 'm_file (increased readability)


      Else
        ' Rank spacing starts at a tenth of the file. It is doubled while more than 20 ticks would
        ' show, and halved while dt > 10 and fewer than 5 would show. Ticks start at iFrMin.
        Dim dt As Integer = CInt(m_count / 10)

        While CInt(iFrDif / dt) > 20
          dt *= 2
        End While

        While (dt > 10) And CInt(iFrDif / dt) < 5
          dt = CInt(0.5 * dt)
        End While

        Dim i As Integer
        Dim xpos As Single
        Dim labelX As Single
        Dim Str As String
        Dim strSz As Size
        For i = iFrMin To iFrMax Step dt
          xpos = CSng(plotStartX + (plotWidth * ((i - iFrMin) / iFrDif)))
          g.DrawLine(Pens.Black, xpos, plotHeight, xpos, plotHeight + 2)

          ' The label is the tick's position as a percentage of the frame count. Example: frame
          ' 2500 of 10000 gives "25%".
          Str = Format(100 * (i / m_count), "0") & "%"
          strSz = TextRenderer.MeasureText(Str, ft)
          labelX = xpos - CInt(0.5 * strSz.Width)
          g.DrawString(Str, ft, tb, labelX, plotHeight)
        Next i

      End If

    Catch ex As Exception
      RaiseEvent ErrorMessage("unexpected error in DrawScaleX: " & ex.Message)

    Finally
      SafeDispose(tb)
      SafeDispose(ft)

    End Try

  End Sub

  ''' <summary>
  ''' Draws the Y labels plus reference and average lines for the active axis. A line or label is
  ''' drawn only when its y lies strictly between lineHeight and plotHeightMax, which keeps it off
  ''' the top edge.
  ''' </summary>
  Public Sub DrawScaleY(ByRef g As Graphics)
    If m_initialized = False Then
      Return
    End If

    Dim pb As Pen
    Dim tb As Brush
    Dim ft As Font = Nothing
    tb = Nothing
    pb = Nothing

    Try

      Dim plotHeight As Single
      Dim plotStartX As Single
      Dim plotWidth As Single

      plotStartX = m_plotMarginX1
      plotHeight = m_pic.Height - 2 * m_plotMarginY
      plotWidth = m_pic.Width - (m_plotMarginX1 + m_plotMarginX2 + 2 * m_textMargin)

      Dim plotHeightMax As Single

      plotHeightMax = m_pic.Height - 3 * m_plotMarginY

      Dim capSz As Size

      ft = New Font("Small Fonts", 6.75!, FontStyle.Regular)
      tb = New SolidBrush(m_scheme.colorTextMain)
      pb = New Pen(m_scheme.colorTextMain, 1.0F)
      pb.DashStyle = Drawing2D.DashStyle.Dot

      'Typical line height
      capSz = TextRenderer.MeasureText("33.3 ms", ft)
      Dim lineHeight As Single
      ' Half a measured text line. Labels are drawn this far above their line so the text is
      ' centred on it.
      lineHeight = 0.5 * capSz.Height

      Dim iFrMin As Integer
      Dim iFrMax As Integer
      iFrMin = CInt(IIf(m_statsLimited, m_dat.iFrMin, 0))
      iFrMax = CInt(IIf(m_statsLimited, m_dat.iFrMax, m_file.count - 1))

      'Only needed for statistics:
      '(a) display ref-fps lines
      '(b) display average
      Dim stat As CBenchStats = Nothing
      ' Statistics are fetched fresh here for the same range rule as xGetStats. stat is only
      ' dereferenced under m_statsEnabled, so it can stay Nothing otherwise.
      If m_statsEnabled Then
        If m_statsLimited Then
          stat = m_file.GetStats(m_dat.iFrMin, m_dat.iFrMax)
        Else
          stat = m_file.GetStats(0, m_file.count - 1)
        End If
      End If

      If m_pType = eChartTypes.ctTime Or m_pType = eChartTypes.ctRank Then
        Dim TmMin As Single = CSng(m_dat.rTmMin)
        Dim TmMax As Single = CSng(m_dat.rTmMax)
        Dim tmDif As Single = TmMax - TmMin
        Dim Lx As Single
        Dim tHeight As Single

        If m_statsRefFps1 > 0 Then
          ' The reference FPS becomes milliseconds as 1000/fps. Example: 60 fps is 16.67 ms; with
          ' TmMin 0, tmDif 50 and plotHeightMax 100, the line sits 33 pixels above the baseline.
          Lx = plotHeightMax * CSng(Math.Max(1000 / m_statsRefFps1 - TmMin, 0) / tmDif)
          tHeight = plotHeight - CInt(Lx)

          If tHeight < plotHeightMax AndAlso tHeight > lineHeight Then
            g.DrawLine(pb, plotStartX, plotHeight - CInt(Lx), plotStartX + plotWidth, tHeight)
            g.DrawString(DiffTimeFmt(Fps2Time(m_statsRefFps1)) & m_strs.xms, ft, tb, CSng(m_pic.Width - capSz.Width - 2), tHeight - lineHeight)
          End If
        End If

        If m_statsRefFps2 > 0 Then
          Lx = plotHeightMax * CSng(Math.Max(1000 / m_statsRefFps2 - TmMin, 0) / tmDif)
          tHeight = plotHeight - CInt(Lx)

          If tHeight < plotHeightMax AndAlso tHeight > lineHeight Then
            g.DrawLine(pb, plotStartX, plotHeight - CInt(Lx), plotStartX + plotWidth, tHeight)
            g.DrawString(DiffTimeFmt(Fps2Time(m_statsRefFps2)) & m_strs.xms, ft, tb, CSng(m_pic.Width - capSz.Width - 2), tHeight - lineHeight)
          End If
        End If

        If m_statsEnabled Then
          Lx = plotHeightMax * CSng(Math.Max(stat.avgTime - TmMin, 0) / tmDif)
          tHeight = plotHeight - CInt(Lx)

          If tHeight < plotHeightMax AndAlso tHeight > lineHeight Then
            ' The dash style changes only after both reference lines are drawn. They stay dotted,
            ' and the average line uses a 9-on, 5-off dash.
            pb.DashStyle = Drawing2D.DashStyle.Dash
            pb.DashPattern = New Single() {9.0F, 5.0F}
            g.DrawLine(pb, plotStartX, plotHeight - CInt(Lx), plotStartX + plotWidth, tHeight)
            g.DrawString(m_strs.avg, ft, tb, CSng(m_textMargin), tHeight - lineHeight)
          End If
        End If

        Dim L1 As Single
        ' The label value is a quarter of tmDif minus TmMin, clamped to TmMin..TmMax. The label
        ' sits at a quarter of plotHeightMax. With TmMin 0 and tmDif 40, the four labels read 10,
        ' 20, 30 and 40.
        L1 = Math.Min(Math.Max(TmMin, 0.25F * tmDif - TmMin), TmMax)
        tHeight = plotHeight - CInt(0.25F * plotHeightMax) - lineHeight
        If tHeight < plotHeightMax AndAlso tHeight > lineHeight Then
          g.DrawString(Time2Label(L1) & m_strs.xms, ft, tb, CSng(m_textMargin), tHeight)
        End If

        L1 = Math.Min(Math.Max(TmMin, 0.5F * tmDif - TmMin), TmMax)
        tHeight = plotHeight - CInt(0.5F * plotHeightMax) - lineHeight
        If tHeight < plotHeightMax AndAlso tHeight > lineHeight Then
          g.DrawString(Time2Label(L1) & m_strs.xms, ft, tb, CSng(m_textMargin), tHeight)
        End If

        L1 = Math.Min(Math.Max(TmMin, 0.75F * tmDif - TmMin), TmMax)
        tHeight = plotHeight - CInt(0.75F * plotHeightMax) - lineHeight
        If tHeight < plotHeightMax AndAlso tHeight > lineHeight Then
          g.DrawString(Time2Label(L1) & m_strs.xms, ft, tb, CSng(m_textMargin), tHeight)
        End If

        L1 = Math.Min(Math.Max(TmMin, tmDif - TmMin), TmMax)
        ' The top label is not raised by lineHeight, unlike the three below it.
        tHeight = plotHeight - CInt(plotHeightMax)
        If tHeight < plotHeightMax AndAlso tHeight > lineHeight Then
          g.DrawString(Time2Label(L1) & m_strs.xms, ft, tb, CSng(m_textMargin), tHeight)
        End If


      Else
        ' FPS axis: reference rates are used directly, without conversion. The label values follow
        ' the same quarter scheme as the time axis, formatted with Time2Label and an fps suffix.
        Dim FpMin As Single = m_dat.rFpMin
        Dim FpMax As Single = m_dat.rFpMax
        Dim fpDif As Single = FpMax - FpMin
        Dim Lx As Single
        Dim tHeight As Single

        If m_statsRefFps1 > 0 Then
          Lx = plotHeightMax * CSng(Math.Max(m_statsRefFps1 - FpMin, 0) / fpDif)
          tHeight = plotHeight - CInt(Lx)

          If tHeight < plotHeightMax AndAlso tHeight > lineHeight Then
            g.DrawLine(pb, plotStartX, plotHeight - CInt(Lx), plotStartX + plotWidth, tHeight)
            g.DrawString(FpsFmt(m_statsRefFps1) & m_strs.xfps, ft, tb, CSng(m_pic.Width - capSz.Width - 2), tHeight - lineHeight)
          End If
        End If

        If m_statsRefFps2 > 0 Then
          Lx = plotHeightMax * CSng(Math.Max(m_statsRefFps2 - FpMin, 0) / fpDif)
          tHeight = plotHeight - CInt(Lx)

          If tHeight < plotHeightMax AndAlso tHeight > lineHeight Then
            g.DrawLine(pb, plotStartX, plotHeight - CInt(Lx), plotStartX + plotWidth, tHeight)
            g.DrawString(FpsFmt(m_statsRefFps2) & m_strs.xfps, ft, tb, CSng(m_pic.Width - capSz.Width - 2), tHeight - lineHeight)
          End If
        End If

        If m_statsEnabled Then
          ' The average line converts the average frame time to FPS before scaling it against the
          ' FPS limits.
          Lx = plotHeightMax * CSng(Math.Max(Time2Fps(stat.avgTime) - FpMin, 0) / fpDif)
          tHeight = plotHeight - CInt(Lx)

          If tHeight < plotHeightMax AndAlso tHeight > lineHeight Then
            pb.DashStyle = Drawing2D.DashStyle.Dash
            pb.DashPattern = New Single() {9.0F, 5.0F}
            g.DrawLine(pb, plotStartX, plotHeight - CInt(Lx), plotStartX + plotWidth, tHeight)
            g.DrawString(m_strs.avg, ft, tb, CSng(m_textMargin), tHeight - lineHeight)
          End If
        End If

        Dim L1 As Single
        L1 = Math.Min(Math.Max(FpMin, 0.25F * fpDif - FpMin), FpMax)
        tHeight = plotHeight - CInt(0.25F * plotHeightMax) - lineHeight
        If tHeight < plotHeightMax AndAlso tHeight > lineHeight Then
          g.DrawString(Time2Label(L1) & m_strs.xfps, ft, tb, CSng(m_textMargin), tHeight)
        End If

        L1 = Math.Min(Math.Max(FpMin, 0.5F * fpDif - FpMin), FpMax)
        tHeight = plotHeight - CInt(0.5F * plotHeightMax) - lineHeight
        If tHeight < plotHeightMax AndAlso tHeight > lineHeight Then
          g.DrawString(Time2Label(L1) & m_strs.xfps, ft, tb, CSng(m_textMargin), tHeight)
        End If

        L1 = Math.Min(Math.Max(FpMin, 0.75F * fpDif - FpMin), FpMax)
        tHeight = plotHeight - CInt(0.75F * plotHeightMax) - lineHeight
        If tHeight < plotHeightMax AndAlso tHeight > lineHeight Then
          g.DrawString(Time2Label(L1) & m_strs.xfps, ft, tb, CSng(m_textMargin), tHeight)
        End If

        L1 = Math.Min(Math.Max(FpMin, fpDif - FpMin), FpMax)
        tHeight = plotHeight - CInt(plotHeightMax)
        If tHeight < plotHeightMax AndAlso tHeight > lineHeight Then
          g.DrawString(Time2Label(L1) & m_strs.xfps, ft, tb, CSng(m_textMargin), tHeight)
        End If

      End If

    Catch ex As Exception
      RaiseEvent ErrorMessage("unexpected error in DrawScaleY: " & ex.Message)

    Finally
      SafeDispose(pb)
      SafeDispose(tb)
      SafeDispose(ft)

    End Try
  End Sub

  ''' <summary>
  ''' Writes an outlined text block at the top left and, to its right, a notes block. Each block has
  ''' its own Try, so a failure in the statistics text still lets the notes draw.
  ''' </summary>
  Public Sub DrawStats(ByRef g As Graphics)
    If m_initialized = False Then
      Return
    End If
    Dim ft As Font = New Font("Tahoma", 8.25!, FontStyle.Bold)
    Dim tb As Brush = New SolidBrush(m_scheme.colorTextMain)
    Dim bb As Brush = New SolidBrush(m_scheme.colorDropshadow)

    Dim x1 As Single
    Dim y1 As Single

    ' The block starts past the left margin plus the width of "0000", leaving room for the Y
    ' labels.
    x1 = m_plotMarginX1 + TextRenderer.MeasureText("0000", ft).Width
    y1 = m_textMargin

    Dim r1 As RectangleF
    Dim s1 As String = ""

    Try
      ' The text block is as wide as 33 measured "M" characters and 220 pixels tall.
      r1 = New RectangleF(x1, y1, TextRenderer.MeasureText("MMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMMM", ft).Width, 220.0F)

      If m_showProductName Then
        s1 = My.Application.Info.ProductName & vbCrLf & vbCrLf
      End If

      If m_showFileName Then
        s1 &= m_file.filename & vbCrLf & vbCrLf
      End If

      If m_statsEnabled Then
        ' The statistics come from m_stat, which xGetStats keeps matched to the statsLimited
        ' setting. Frame numbers and times are reported for m_stat's own range.
        With m_stat
          s1 &= CStr(IIf(m_statsLimited, sT_("Statistics (displayed events)"), sT_("Statistics (entire file)"))) & vbCrLf & _
          sT_("Avg. time:  %t%1%t(%2 FPS)%z//DrawStats", _
            LSet(DiffTimeFmt(.rAvgTime), 12), FpsFmt(Time2Fps(.rAvgTime))) & vbCrLf & _
          sT_("1%% time:   %t%1%t(%2 FPS)%z//DrawStats", _
            LSet(DiffTimeFmt(.r1PctTime), 12), FpsFmt(Time2Fps(.r1PctTime))) & vbCrLf & _
          sT_("0.1%% time: %t%1%t(%2 FPS)%z//DrawStats", _
            LSet(DiffTimeFmt(.r1PmilTime), 12), FpsFmt(Time2Fps(.r1PmilTime))) & vbCrLf & _
          sT_("%1 frames:  %t(%2 - %3)%z//DrawStats", _
              FormatByteSize(.iFrMax - .iFrMin, 1), .iFrMin, .iFrMax) & vbCrLf & _
          sT_("timespan:   %t%1", _
              FormatTimeInterval(m_file.totalTime(.iFrMin, .iFrMax), 8, 1, True)) & vbCrLf & _
          sT_("time range: %t(%1 - %2)%z//DrawStats", _
              FormatTimeInterval2(m_file.frameTime(.iFrMin), 1, True, False), _
              FormatTimeInterval2(m_file.frameTime(.iFrMax), 1, True, False))
        End With
      End If

      If s1.Length > 0 Then
        ' The first text block is only drawn when product name, file name or statistics produced
        ' any text.
        drawStringWithOutline(s1, m_dropShadow, ft, tb, bb, r1, g, 6)
      End If
    Catch ex As Exception
      RaiseEvent ErrorMessage("unexpected error(1) in DrawStats: " & ex.Message)
    End Try

    ' If the first block failed before r1 was assigned, r1 is an empty rectangle and the notes
    ' start 12 pixels past x1.
    x1 = x1 + r1.Width + 12
    s1 = ""
    Try
      If m_message.Length > 0 AndAlso m_showMessage Then
        s1 = sT_("Notes:") & vbCrLf & vbCrLf & m_message
      End If

      If s1.Length > 0 Then
        ' The notes box is 280 pixels wide and runs down to the bottom text margin.
        r1 = New RectangleF(x1, y1, 280, m_pic.Height - y1 - 2 * m_textMargin)
        drawStringWithOutline(s1, m_dropShadow, ft, tb, bb, r1, g, 4)
      End If
    Catch ex As Exception
      RaiseEvent ErrorMessage("unexpected error(2) in DrawStats: " & ex.Message)
    Finally
      ' The font and brushes are created before either Try and disposed only here, after both
      ' blocks.
      SafeDispose(tb)
      SafeDispose(bb)
      SafeDispose(ft)
    End Try
  End Sub

  Public ReadOnly Property initialized() As Boolean
    Get
      Return m_initialized
    End Get
  End Property

  Public ReadOnly Property file() As CBenchFile
    Get
      Return m_file
    End Get
  End Property

  ''' <summary>
  ''' Inverse of DrawData's X mapping. Example: margin 42, plotWidth 500 and visible frames
  ''' 1000..2000 put pointX 292 at 1000 + 250/500*1000 = frame 1500. Only frames outside the file
  ''' give -1; points left or right of the plot can still map to real frames.
  ''' </summary>
  Public Function FrameFromPoint(ByVal pointX As Single) As Integer
    Dim f As Integer

    f = m_dat.iFrMin + CInt((pointX - Me.plotMarginX1) / plotWidth * (m_dat.iFrMax - m_dat.iFrMin))

    If f < 0 OrElse m_file.count <= f Then
      'out of bounds
      Return -1
    End If
    Return f
  End Function

  ''' <summary>
  ''' Visible span divided by plotWidth. Example: 1000 frames over 500 pixels is 2 frames per pixel.
  ''' canZoomInX compares it with MIN_FRAMESPERPIXEL, and the rank chart derives its sampling step
  ''' from it.
  ''' </summary>
  Public ReadOnly Property framesPerPixel() As Single
    Get
      Dim perPixel As Single
      Try
        perPixel = CSng(m_dat.iFrMax - m_dat.iFrMin) / plotWidth
      Catch ex As Exception
        DebugAssert(False, "step")
        perPixel = 0.0F
      End Try
      Return perPixel
    End Get
  End Property

  ''' <summary>
  ''' Returns the dot position stored by the last DrawData. A zero point comes back before
  ''' initialization, outside the visible range, or when that frame was not stored, as with sampled
  ''' rank frames.
  ''' </summary>
  Public Function FrameToPoint(ByVal frameNo As Integer) As PointF
    Dim r1 As New PointF

    If Not m_initialized Then
      Return r1
    End If

    If frameNo < m_dat.iFrMin OrElse frameNo > m_dat.iFrMax Then
      Return r1
    End If

    If m_dat.iFrMax >= m_file.count Then
      DebugAssert(False, "")
      m_dat.iFrMax = m_file.count - 1
    End If

    Try
      Return New PointF(m_plotX(frameNo), m_plotY(frameNo))
    Catch ex As Exception
      r1 = New PointF
    End Try

    Return r1
  End Function

  ''' <summary>
  ''' Reset zeroes the range, so the view opens at frame 0. It ends at the last frame or at frame
  ''' 359999, whichever comes first. Stats must be fetched before the Y maxima, which are taken from
  ''' them. Undo history of a previous file is dropped.
  ''' </summary>
  Public Sub InitFromFile(ByVal file As CBenchFile)
    Reset()
    ' A newly opened file starts with nothing to undo.
    m_undoListX.Clear()
    m_undoListY.Clear()

    m_file = file
    m_count = m_file.count

    '#1 whole file visible
    If m_count < MAX_VIS_FRMS Then
      m_dat.iFrMax = m_count - 1
    Else
      '#2 first 360k frames visible
      m_dat.iFrMax = MAX_VIS_FRMS - 1
    End If

    xGetStats()
    ' The time axis opens at the largest frame time and the FPS axis at rFpsMax from the stats.
    ' Both minima stay at Reset's zero.
    m_dat.rTmMax = m_stat.rDiffMax
    m_dat.rFpMax = CSng(m_stat.rFpsMax)

    m_initialized = True
  End Sub

  ''' <summary>
  ''' Free text drawn as notes by DrawStats. Setting Nothing stores an empty string, and text longer
  ''' than MESSAGE_MAX keeps only its first 512 characters.
  ''' </summary>
  Public Property message() As String
    Get
      Return m_message
    End Get

    Set(ByVal nuMessage As String)
      If nuMessage Is Nothing Then
        m_message = ""
      Else
        m_message = nuMessage.Substring( _
          0, _
          Math.Min(nuMessage.Length, MESSAGE_MAX))
      End If
    End Set
  End Property

  Public ReadOnly Property pictureBoxCtl() As PictureBox
    Get
      Return m_pic
    End Get
  End Property

  Public ReadOnly Property plotMarginX1() As Single
    Get
      Return m_plotMarginX1
    End Get
  End Property

  Public ReadOnly Property plotMarginX2() As Integer
    Get
      Return m_plotMarginX2
    End Get
  End Property

  Public ReadOnly Property plotMarginY() As Integer
    Get
      Return m_plotMarginY
    End Get
  End Property

  ''' <summary>
  ''' Same formula as the Draw* methods. Example: a 600-pixel picture gives 600 - (42 + 42 + 2*3) =
  ''' 510.
  ''' </summary>
  Public ReadOnly Property plotWidth() As Single
    Get
      Return m_pic.Width - (m_plotMarginX1 + m_plotMarginX2 + 2 * m_textMargin)
    End Get
  End Property

  ''' <summary>
  ''' Clears only the view range, axis limits, count and plot positions. Undo lists, file, type,
  ''' settings and the initialized flag are left as they are.
  ''' </summary>
  Public Sub Reset()
    m_count = 0
    m_dat.iFrMin = 0
    m_dat.iFrMax = 0
    m_dat.rTmMin = 0.0R
    m_dat.rTmMax = 0.0R
    m_dat.rFpMin = 0.0F
    m_dat.rFpMax = 0.0F
    m_plotX.Clear()
    m_plotY.Clear()
  End Sub

  Public Property showFileName() As Boolean
    Get
      Return m_showFileName
    End Get
    Set(ByVal onOrOff As Boolean)
      m_showFileName = onOrOff
    End Set
  End Property

  Public Property showFrameNumbers() As Boolean
    Get
      Return m_XFrames
    End Get
    Set(ByVal onOrOff As Boolean)
      m_XFrames = onOrOff
    End Set
  End Property

  Public Property showMessage() As Boolean
    Get
      Return m_showMessage
    End Get
    Set(ByVal onOrOff As Boolean)
      m_showMessage = onOrOff
    End Set
  End Property

  Public Property showProductName() As Boolean
    Get
      Return m_showProductName
    End Get
    Set(ByVal onOrOff As Boolean)
      m_showProductName = onOrOff
    End Set
  End Property

  Public Property statsEnabled() As Boolean
    Get
      Return m_statsEnabled
    End Get
    Set(ByVal nuEN As Boolean)
      m_statsEnabled = nuEN
    End Set
  End Property

  ''' <summary>
  ''' m_stat depends on this flag, so the setter recomputes statistics at once; statsEnabled does
  ''' not.
  ''' </summary>
  Public Property statsLimited() As Boolean
    Get
      Return m_statsLimited
    End Get
    Set(ByVal nuLM As Boolean)
      m_statsLimited = nuLM
      Me.xGetStats()
    End Set
  End Property

  Public Property statsRefFps1() As Single
    Get
      Return m_statsRefFps1
    End Get
    Set(ByVal nuFp As Single)
      m_statsRefFps1 = nuFp
    End Set
  End Property

  Public Property statsRefFps2() As Single
    Get
      Return m_statsRefFps2
    End Get
    Set(ByVal nuFp As Single)
      m_statsRefFps2 = nuFp
    End Set
  End Property

  Public ReadOnly Property textMargin() As Integer
    Get
      Return m_textMargin
    End Get
  End Property

  ''' <summary>
  ''' Shifts the visible range by DeltaX frames while keeping its width. With percentage set, DeltaX
  ''' is a fraction of the span, so 0.1 over 500 frames moves 50. A window that would pass either
  ''' file end is pushed back inside. If it is wider than the file, the method returns 0 and nothing
  ''' changes.
  ''' </summary>
  Public Function SetTranslateX(ByVal DeltaX As Single, Optional ByVal percentage As Boolean = False) As Single
    If percentage Then
      DebugAssert(False, "SetTranslateX: untested 1")
      DeltaX *= (m_dat.iFrMax - m_dat.iFrMin)
    End If

    'Definition: delta is negative if moving left, positive if moving right
    Dim frMax As Integer = m_file.count - 1
    Dim newMin As Integer = m_dat.iFrMin + CInt(DeltaX)
    Dim newMax As Integer = m_dat.iFrMax + CInt(DeltaX)

    If newMin < 0 Then
      newMax += (0 - newMin)

      If newMax > frMax Then
        DebugAssert(False, "SetTranslateX: untested 2")
        Return 0.0F
      End If

      newMin = 0

    ElseIf newMax > frMax Then
      ' Example: 1000 frames, view 900..999 and DeltaX 50 give newMax 1049. That is 50 past 999,
      ' so newMin drops back from 950 to 900 and the view stays put.
      newMin -= (newMax - frMax)

      If newMin < 0 Then
        DebugAssert(False, "SetTranslateX: untested 3")
        Return 0.0F
      End If

      newMax = frMax
    End If

    m_dat.iFrMax = Math.Min(Math.Max(0, newMax), m_file.count - 1)
    m_dat.iFrMin = Math.Min(Math.Max(0, newMin), m_file.count - 1)
    Me.xGetStats()
    ' Sisters receive the new end before the new start. Their setters then apply their own span
    ' limits and stats refresh.
    For Each sister In m_sisters
      sister.visibleFrameMax = m_dat.iFrMax
      sister.visibleFrameMin = m_dat.iFrMin
    Next

    If Not percentage Then
      Return newMax - m_dat.iFrMax
    End If

    Return CSng(newMax - m_dat.iFrMax) / (m_dat.iFrMax - m_dat.iFrMin)

  End Function

  ''' <summary>
  ''' Only valid on the FPS chart; other types throw ArgumentException. The setter clamps to 1..3000
  ''' fps.
  ''' </summary>
  Friend Property visibleFPSMax() As Single
    Get
      If m_pType <> eChartTypes.ctFPS Then
        Throw New ArgumentException
      End If

      Return m_dat.rFpMax
    End Get
    Set(ByVal fpsMax As Single)
      If m_pType <> eChartTypes.ctFPS Then
        Throw New ArgumentException
      End If

      m_dat.rFpMax = Math.Min(Math.Max(YSCALE_FPS_MIN, fpsMax), YSCALE_FPS_MAX)
    End Set
  End Property

  ''' <summary>
  ''' Only valid on time and rank charts. The setter clamps between Fps2Time(YSCALE_FPS_MAX) and
  ''' Fps2Time(YSCALE_FPS_MIN).
  ''' </summary>
  Friend Property visibleDiffTimeMax() As Double
    Get
      If m_pType <> eChartTypes.ctTime AndAlso m_pType <> eChartTypes.ctRank Then
        Throw New ArgumentException
      End If

      Return m_dat.rTmMax
    End Get
    Set(ByVal timeMax As Double)
      If m_pType <> eChartTypes.ctTime AndAlso m_pType <> eChartTypes.ctRank Then
        Throw New ArgumentException
      End If

      m_dat.rTmMax = _
      Math.Min(Math.Max(Fps2Time(YSCALE_FPS_MAX), timeMax), Fps2Time(YSCALE_FPS_MIN))
    End Set
  End Property

  ''' <summary>
  ''' The zoom factor is (count-1)/span. Zooming in multiplies it by 4/3 and zooming out by 3/4, and
  ''' the new span is count/zoom centred on fFrCtr. Example: 10001 frames fully shown, zoomed in
  ''' around frame 5000, gives span 7500.75 and frames 1250..8750. Refused requests return the
  ''' current factor unchanged.
  ''' </summary>
  Public Function SetZoomX(ByVal fFrCtr As Single, ByVal zoomIn As Boolean) As Single
    Dim zoom As Single = zoomFactorX

    If zoomIn Then


      If Not canZoomInX Then
        Return zoomFactorX
      End If
      zoom = zoom * 4.0F / 3.0F

    Else

      If Not canZoomOutX Then
        Return zoomFactorX
      End If
      zoom = zoom * 3.0F / 4.0F

    End If

    ' A factor below 1 would show more than the file, so the trim setters show the whole file
    ' instead and 1 is returned.
    If zoom > MAX_ZOOM_X Then
      zoom = MAX_ZOOM_X

    ElseIf zoom < 1.0F Then
      ' The whole file, on the sisters too.
      trimXMax = 1.0F
      trimXMin = 0.0F
      Return 1.0!

    End If

    Dim fFrCount As Single = m_file.count
    ' The centre is kept at least 1.5 frames inside the end of the file.
    If fFrCtr < 0.5F Then
      fFrCtr = 0.0F
    ElseIf fFrCtr > fFrCount - 1.5F Then
      fFrCtr = fFrCount - 1.5F
    End If

    Dim fFrDif As Single
    fFrDif = fFrCount / zoom
    'Stop at not less than barely 1:32
    If fFrDif < 32.0F Then
      zoom *= (32.0! / fFrDif)
    End If

    Dim fofs1, fofs2 As Single
    Dim frMax As Integer = m_file.count - 1
    fofs1 = fFrCtr - (0.5F * fFrDif)
    fofs2 = fFrCtr + (0.5F * fFrDif)

    ' A window sticking out on one side is slid inward by the overshoot and then clipped at the
    ' file bounds.
    If fofs1 < 0.0F Then
      fofs2 += -fofs1
      fofs1 = 0.0F

      If fofs2 > frMax Then fofs2 = frMax

    ElseIf fofs2 > frMax Then
      fofs1 -= (fofs2 - frMax)
      fofs2 = frMax

      If fofs1 < 0.0F Then fofs1 = 0.0F

    ElseIf fofs2 <= fofs1 Then
      DebugAssert(False, "error")
      Return 0.0F

    End If

    ' The end is set before the start because the visibleFrameMin setter clamps against the
    ' current iFrMax, which must already be the new one.
    visibleFrameMax = Math.Min(Math.Max(0, CInt(fofs2)), frMax)

    visibleFrameMin = Math.Min(Math.Max(0, CInt(fofs1)), frMax)

    For Each sister In m_sisters
      sister.visibleFrameMax = m_dat.iFrMax
      sister.visibleFrameMin = m_dat.iFrMin
    Next

    ' Returns the file length over the span actually chosen, before the frame setters round or
    ' clamp it.
    Return fFrCount / (fofs2 - fofs1)

  End Function

  ''' <summary>
  ''' Position of the last visible frame as a fraction of the file, with 0 at the first frame and 1
  ''' at the last. The setter turns a fraction into a frame. Example: 1001 frames and 0.5 give frame
  ''' 500. Sisters get the value after this chart's own clamps.
  ''' </summary>
  Public Property trimXMax() As Single
    Get
      Return xFramePos(frameno:=m_dat.iFrMax)
    End Get
    Set(ByVal percent As Single)
      percent = Math.Min(Math.Max(MIN_PERCENT_X, percent), 1.0F)
      Me.visibleFrameMax = CInt(percent * (m_file.count - 1))
      For Each sister In m_sisters
        sister.visibleFrameMax = Me.visibleFrameMax
      Next
    End Set
  End Property

  ''' <summary>
  ''' Same as trimXMax for the first visible frame. Sisters copy the resulting start frame.
  ''' </summary>
  Public Property trimXMin() As Single
    Get
      Return xFramePos(frameno:=m_dat.iFrMin)
    End Get
    Set(ByVal percent As Single)
      percent = Math.Min(Math.Max(MIN_PERCENT_X, percent), 1.0F)
      Me.visibleFrameMin = CInt(percent * (m_file.count - 1))
      For Each sister In m_sisters
        sister.visibleFrameMin = Me.visibleFrameMin
      Next
    End Set
  End Property

  ''' <summary>
  ''' Current axis maximum relative to the stats. For time and rank it is rTmMax over the largest
  ''' frame time; for FPS it is rFpMax over the FPS of the shortest frame. Because m_stat follows
  ''' statsLimited, the ratio can change when that setting or the range changes.
  ''' </summary>
  Public Property trimYMax() As Single
    Get
      If m_pType = eChartTypes.ctTime OrElse m_pType = eChartTypes.ctRank Then
        Return CSng(m_dat.rTmMax / m_stat.rDiffMax)

      ElseIf m_pType = eChartTypes.ctFPS Then
        Return m_dat.rFpMax / Time2Fps(m_stat.rDiffMin)

      ElseIf m_pType = eChartTypes.ctInvalid Then
        Return 1.0F

      End If
    End Get

    Set(ByVal percent As Single)
      ' Example on a time chart: rDiffMax 50 and percent 0.5 set rTmMax to 25. It is never set
      ' below rTmMin plus a millionth of rDiffMax, so the axis keeps a positive height.
      percent = Math.Min(Math.Max(MIN_PERCENT_Y, percent), 1000.0F)
      Dim usTime1, usTime2 As Single

      If m_pType = eChartTypes.ctTime OrElse m_pType = eChartTypes.ctRank Then
        usTime1 = CSng(Math.Max(m_dat.rTmMin + (MIN_PERCENT_Y * m_stat.rDiffMax), 0.0!))
        usTime2 = CSng(Math.Max(percent * m_stat.rDiffMax, usTime1))
        m_dat.rTmMax = usTime2

      ElseIf m_pType = eChartTypes.ctFPS Then
        usTime1 = Time2Fps(m_stat.rDiffMin)
        usTime2 = Math.Max(m_dat.rFpMin + (MIN_PERCENT_Y * usTime1), 0.0F)
        usTime2 = Math.Max(percent * usTime1, usTime2)
        m_dat.rFpMax = usTime2

      ElseIf m_pType = eChartTypes.ctInvalid Then
        Throw New ArgumentException()

      End If
    End Set
  End Property

  ''' <summary>
  ''' Axis minimum as a fraction of the same references that trimYMax uses.
  ''' </summary>
  Public ReadOnly Property trimYMin() As Single
    Get
      If m_pType = eChartTypes.ctTime OrElse m_pType = eChartTypes.ctRank Then
        Return CSng(m_dat.rTmMin / m_stat.rDiffMax)

      ElseIf m_pType = eChartTypes.ctFPS Then
        Return m_dat.rFpMin / Time2Fps(m_stat.rDiffMin)

      ElseIf m_pType = eChartTypes.ctInvalid Then
        Return 0.0F

      End If
    End Get
  End Property

  ''' <summary>
  ''' Used when another chart undoes an X change. It pops only the newest X snapshot and does not
  ''' pass the call on, so undo cannot bounce back between sisters.
  ''' </summary>
  Protected Sub Undo(ByVal dummy As Boolean)
    If m_undoListX.Count < 1 Then
      RaiseEvent ErrorMessage("can't undo")

    Else
      m_dat = m_undoListX.First.Value
      m_undoListX.RemoveFirst()

      xGetStats()
    End If
  End Sub

  ''' <summary>
  ''' The new end is clamped to 32..last frame. The start is then moved so the span stays between 32
  ''' and MAX_VIS_FRMS frames. Example: start 100 and a new end of 110 give a span of 10, so the
  ''' start becomes 78. Stats are refreshed for the new range.
  ''' </summary>
  Public Property visibleFrameMax() As Integer
    Get
      Return m_dat.iFrMax
    End Get
    Set(ByVal fr1 As Integer)
      m_dat.iFrMax = Math.Min(Math.Max(32, fr1), m_file.count - 1)

      If m_dat.iFrMax - m_dat.iFrMin > MAX_VIS_FRMS Then
        m_dat.iFrMin = Math.Max(0, m_dat.iFrMax - MAX_VIS_FRMS)

      ElseIf m_dat.iFrMax - m_dat.iFrMin < 32 Then
        m_dat.iFrMin = Math.Max(0, m_dat.iFrMax - 32)

      End If

      xGetStats()
    End Set
  End Property

  Public Property visibleFrameMin() As Integer
    Get
      Return m_dat.iFrMin
    End Get
    Set(ByVal fr1 As Integer)
      ' The start is held at least 33 frames below the current end. Example: end 1000 and a
      ' requested start of 990 give 967.
      m_dat.iFrMin = Math.Min(Math.Max(0, fr1), m_dat.iFrMax - 33)

      If m_dat.iFrMax - m_dat.iFrMin > MAX_VIS_FRMS Then
        m_dat.iFrMax = Math.Min(m_dat.iFrMin + MAX_VIS_FRMS, m_file.count - 1)

      ElseIf m_dat.iFrMax - m_dat.iFrMin < 32 Then
        m_dat.iFrMax = Math.Min(m_dat.iFrMin + 32, m_file.count - 1)

      End If

      xGetStats()
    End Set
  End Property

  ''' <summary>
  ''' Position of the last visible frame as a fraction of the file, not a time. The setter converts
  ''' the fraction to a frame no earlier than the current start, applies it through visibleFrameMax,
  ''' and copies the result to sisters.
  ''' </summary>
  Public Property visibleTimeMax() As Double
    Get
      Return xFramePos(frameno:=m_dat.iFrMax)
    End Get
    Set(ByVal Time As Double)
      Time = Math.Min(Math.Max(MIN_PERCENT_X, Time), 1.0!)

      Dim fr1, fr2 As Integer
      fr1 = Math.Max(m_dat.iFrMin + CInt(MIN_PERCENT_X * (m_file.count - 1)), 0)
      fr2 = Math.Max(CInt(Time * (m_file.count - 1)), fr1)

      visibleFrameMax = Math.Min(fr2, m_count - 1)

      For Each sister In m_sisters
        sister.visibleFrameMax = m_dat.iFrMax
      Next
    End Set
  End Property

  ''' <summary>
  ''' Fractional counterpart for the first visible frame. The setter caps the new start at the
  ''' current end and passes the result to sisters.
  ''' </summary>
  Public Property visibleTimeMin() As Double
    Get
      Return xFramePos(frameno:=m_dat.iFrMin)
    End Get
    Set(ByVal Time As Double)
      Time = Math.Min(Math.Max(MIN_PERCENT_X, Time), 1.0!)

      Dim fr1, fr2 As Integer
      fr1 = m_dat.iFrMax - CInt(MIN_PERCENT_X * (m_file.count - 1))
      fr2 = Math.Min(CInt(Time * (m_file.count - 1)), fr1)

      visibleFrameMin = Math.Max(fr2, 0)

      For Each sister In m_sisters
        sister.visibleFrameMin = m_dat.iFrMin
      Next
    End Set
  End Property

  ''' <summary>
  ''' Restores the newest snapshot across both lists, picked by the higher iSerial at the heads.
  ''' When only one list has entries, that list is used. An X undo also pops the matching snapshot
  ''' on each sister that AddUndo(True) pushed, so sister charts roll back together.
  ''' </summary>
  Public Sub Undo()
    If m_undoListX.Count < 1 AndAlso m_undoListY.Count < 1 Then
      RaiseEvent ErrorMessage("can't undo")

    Else
      Dim undoLastM As Boolean

      If m_undoListY.Count < 1 Then
        undoLastM = True
      ElseIf m_undoListX.Count < 1 Then
        undoLastM = False
      Else
        If m_undoListX.First.Value.iSerial > m_undoListY.First.Value.iSerial Then
          undoLastM = True
        Else
          undoLastM = False
        End If
      End If

      If undoLastM Then
        m_dat = m_undoListX.First.Value
        m_undoListX.RemoveFirst()

        For Each sister In m_sisters
          sister.Undo(True)
        Next
      Else
        m_dat = m_undoListY.First.Value
        m_undoListY.RemoveFirst()
      End If
      ' Statistics are recomputed for whichever range the restored snapshot holds.
      xGetStats()

    End If

  End Sub

  ''' <summary>
  ''' File length over visible span. Example: 10001 frames with 2500 visible gives 4. The value is 1
  ''' when the whole file is shown.
  ''' </summary>
  Public ReadOnly Property zoomFactorX() As Single
    Get
      Return CSng(m_file.count - 1) / CSng(m_dat.iFrMax - m_dat.iFrMin)
    End Get
  End Property

  ''' <summary>
  ''' Maps a frame to a 0..1 fraction of the file, with 0 at the first frame and 1 at the last. It
  ''' throws for ctInvalid charts.
  ''' </summary>
  Private Function xFramePos(ByVal frameno As Integer) As Single
    If m_pType = eChartTypes.ctInvalid Then
      Throw New ArgumentException()
    End If
    Return CSng(frameno) / CSng(m_file.count - 1)
  End Function

  ''' <summary>
  ''' Refreshes m_stat for the visible frames or for the whole file, as statsLimited selects. It
  ''' does nothing before a file is loaded. The frame-range setters, SetTranslateX and both Undo
  ''' methods call it after changing the range.
  ''' </summary>
  Private Sub xGetStats()
    If m_file Is Nothing Then Exit Sub

    If m_file.initialized = False Then
      DebugAssert(False, "")
    End If

    If statsLimited Then
      m_stat = m_file.GetStats(m_dat.iFrMin, m_dat.iFrMax)
    Else
      m_stat = m_file.GetStats(0, m_file.count - 1)
    End If

  End Sub

End Class
