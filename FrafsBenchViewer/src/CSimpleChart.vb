' Draws a list of numbers as a vertical-line chart over a diagonal gradient, either in the given
' order or sorted ascending. The constructor copies the data. Paint then does three things: it
' recomputes the plot geometry from the clip bounds, scales each value between the data's minimum
' and maximum, and records each drawn point's position in two index-keyed dictionaries.
' ItemFromPoint and ItemToPoint read that stored geometry, so their answers reflect the most
' recent Paint. Drawing failures are reported through the ErrorMessage event instead of being
' thrown.
Option Strict On
Option Explicit On

Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.TextRenderer

Friend Class CSimpleChart
	Public Event ErrorMessage(ByVal s As String)

	Private m_message As String
	Private m_data() As Double
	Private m_ranked() As Double
	Private ReadOnly m_scheme As New CColorScheme
	Private m_drawRanked As Boolean
	Private m_lineWidth As Single

	Private m_plotMarginX As Single
	Private m_plotMarginY As Single

	Private m_dropShadow As Integer = 1
	Private m_textMargin As Integer = 3

	'------------------------
	Private m_originBottom As Single
	Private m_plotLeft As Single
	Private m_plotWidth As Single
	Private m_barHgt As Single
	Private m_minValue As Double
	Private m_maxValue As Double
	Private m_valRange As Double

	''' <summary>
	''' Plot positions keyed by item index, filled by Paint. In ranked mode the key is the position
	''' in sorted order, not the original index. When hstep exceeds 1, only every hstep-th key is
	''' present.
	''' </summary>
	Private ReadOnly m_plotX As New Dictionary(Of Integer, Single)
	Private ReadOnly m_plotY As New Dictionary(Of Integer, Single)
	'------------------------

	Public Sub New(data As List(Of Double),
					Optional message As String = "",
					Optional drawRanked As Boolean = False,
					Optional lineWidth As Single = 1.0F,
					Optional plotMarginX As Single = 4.0F,
					Optional plotMarginY As Single = 4.0F)

		ReDim m_data(data.Count - 1)
		' Copies the values so later changes to the caller's list do not affect the chart; an
		' empty list gives an empty array.
		data.CopyTo(m_data)
		m_message = message
		m_drawRanked = drawRanked
		m_lineWidth = lineWidth
		m_plotMarginX = plotMarginX
		m_plotMarginY = plotMarginY
	End Sub

	Public Function ItemFromPoint(pointX As Single) As Integer
		' Inverts the X scaling by rounding the fraction of plot width to the nearest index; e.g.
		' plotLeft 4, width 392 and 99 items put X 200 at (196/392)*98 = 49.
		Dim n As Integer = CInt((pointX - m_plotLeft)/m_plotWidth*(m_data.Length - 1))
		If n < 0 OrElse n >= m_data.Length Then Return -1
		Return n
	End Function

	Public Function ItemToPoint(itemNo As Integer) As PointF
		If itemNo < 0 OrElse itemNo >= m_data.Length Then
			Return Nothing
		End If
		' A missing dictionary key, as for items skipped by hstep, lands in the Catch and returns
		' an empty point, the same as an out-of-range index.
		Try
			Return New PointF(m_plotX(itemNo), m_plotY(itemNo))
		Catch ex As Exception
			Return Nothing
		End Try
	End Function

	Public Sub Paint(ByRef g As Graphics)
		Dim bounds As RectangleF = g.ClipBounds

		'Paint Background
		Dim bBrush As Brush = Nothing
		Try
			Dim gradientRect As New RectangleF(0, 0, bounds.Width, bounds.Height)
			bBrush = New LinearGradientBrush(gradientRect,
												m_scheme.colorBgGradStart,
												m_scheme.colorBgGradEnd,
												LinearGradientMode.ForwardDiagonal)
			g.FillRectangle(bBrush, gradientRect)
		Catch ex As Exception
			RaiseEvent ErrorMessage("unexpected error (1) in CDrawData:Paint:DrawBG: " &
									 ex.Message)
		Finally
			SafeDispose(bBrush)
		End Try


		Dim dBrush As Brush = Nothing
		Dim dPen As Pen = Nothing
		Try
			'------------------------
			m_originBottom = bounds.Height - 2*m_plotMarginY
			m_plotLeft = m_plotMarginX
			m_plotWidth = bounds.Width - 2*m_plotMarginX
			m_barHgt = bounds.Height - 3*m_plotMarginY

			Dim hstart As Integer = 0
			Dim hstop As Integer = m_data.Length - 1
			Dim seriesLen As Integer = m_data.Length
			Dim hstep As Integer = 1
			Dim pointWidth As Single
			pointWidth = Math.Min(Math.Max(1, Int(m_plotWidth/(hstop - hstart))), 10)
			Dim pntRadius As Single = m_lineWidth*0.5F*CSng(Math.Sqrt(bounds.Height/288.0)) + 0.25F
			'------------------------


			'draw dots/bars
			dBrush = New SolidBrush(m_scheme.colorData)
			If m_drawRanked Then
				dPen = New Pen(colorTransparent(8, m_scheme.colorData))
			Else
				dPen = New Pen(colorTransparent(64, m_scheme.colorData))
			End If
			dPen.Width = Math.Min(0.8F*pointWidth, 4)

			m_plotX.Clear()
			m_plotY.Clear()
			m_minValue = [Double].MaxValue
			m_maxValue = [Double].MinValue

			ReDim m_ranked(m_data.Length - 1)

			Dim index As Integer = 0
			For Each dValue In m_data
				If dValue > m_maxValue Then m_maxValue = dValue
				If dValue < m_minValue Then m_minValue = dValue
				m_ranked(index) = dValue
				index += 1
			Next dValue
			m_valRange = m_maxValue - m_minValue
			' Equal values are all the minimum and get no height; a range of 1 keeps 0/0 out.
			If m_valRange = 0 Then m_valRange = 1

			If m_drawRanked Then
				With dPen
					.Width *= 3
				End With
				pointWidth *= 2

				Array.Sort(m_ranked)

				' Ranked mode thins the points when there are more than about two per pixel; 2000
				' values over 392 pixels give CInt(2.55) = 3, so every third sorted value is
				' drawn.
				hstep = Math.Max(CInt(0.5*(m_data.Length/m_plotWidth)), 1)
				For hpos As Integer = hstart To hstop Step hstep
					Dim xPos As Single = m_plotLeft + (m_plotWidth*(hpos - hstart)/seriesLen)
					' Height is the value's share of the min-max range times m_barHgt; with min
					' 10, max 30 and m_barHgt 100, a value of 20 reaches 50.
					Dim barHgt As Single = Math.Min(m_barHgt, (m_barHgt*
									CSng(Math.Max((m_ranked(hpos) - m_minValue), 0.0#)/m_valRange)))
					g.DrawLine(dPen, xPos + 0.5F*pointWidth, m_originBottom - 1,
										xPos + 0.5F*pointWidth, m_originBottom - CInt(barHgt) + 0.5F*pointWidth)

					m_plotX.Add(hpos, xPos - 0.25F*pointWidth)
					m_plotY.Add(hpos, m_originBottom - barHgt)
				Next hpos
			Else
				Dim lastHgt As Single = m_barHgt*
					CSng(Math.Max((m_data(hstart) - m_minValue), 0.0#)/m_valRange)
				For hpos As Integer = hstart To hstop Step hstep
					Dim xPos As Single = m_plotLeft + (m_plotWidth*(hpos - hstart)/seriesLen)
					Dim barHgt As Single = Math.Min(m_barHgt, (m_barHgt*
									 CSng(Math.Max((m_data(hpos) - m_minValue), 0.0#)/m_valRange)))
					' Each segment rises from the previous point's height to the current one. When
					' the value falls, the start moves to 2 pixels below the current point, so
					' only a short stub is drawn.
					If lastHgt > barHgt Then
						lastHgt = barHgt - 2
					End If
					g.DrawLine(dPen, xPos + 0.5F*pointWidth, m_originBottom - CInt(lastHgt),
										xPos + 0.5F*pointWidth, m_originBottom - CInt(barHgt) + 0.5F*pointWidth)

					m_plotX.Add(hpos, xPos - 0.25F*pointWidth)
					m_plotY.Add(hpos, m_originBottom - barHgt)
					lastHgt = barHgt
				Next hpos
			End If

			'Draw dot on data point
			With m_data
				' x1 and y1 are negative, so subtracting them places each square right of and
				' below the stored point; with pointWidth 10 and radius 0.75, x1 = -4.5, y1 =
				' -2.625 and the side is 5.25.
				Dim x1 As Single = (-0.5F*pointWidth - 1)*pntRadius
				Dim y1 As Single = (-0.25F*pointWidth - 1)*pntRadius
				Dim x2 As Single = (0.5F*pointWidth + 2)*pntRadius
				Dim y2 As Single = (0.5F*pointWidth + 2)*pntRadius
				' Uses the same hstep as the drawing loop, so every key read here was added above.
				For hpos As Integer = hstart To hstop Step hstep
					Dim xPos As Single = m_plotX(hpos)
					Dim yPos As Single = m_plotY(hpos)
					Dim gp As New RectangleF(xPos - x1, yPos - y1, x2, y2)
					g.FillRectangle(dBrush, gp)
				Next hpos
			End With


			'draw message at upper left corner
			If m_message.Length > 0 Then
				Dim cFont As Font = New Font("Tahoma", 8.25!, FontStyle.Bold)
				Dim mBrush As Brush = New SolidBrush(m_scheme.colorTextMain)
				Dim sBrush As Brush = New SolidBrush(m_scheme.colorDropshadow)
				Dim xPos As Single = m_plotMarginX
				Dim yPos As Single = m_textMargin
				Try
					Dim textSize As Size = MeasureText(m_message, cFont)
					Dim mRect As RectangleF = New RectangleF(xPos, yPos, 1.2F*textSize.Width, 1.2F*textSize.Height)
					drawStringWithOutline(m_message, m_dropShadow, cFont, mBrush, sBrush, mRect, g, 4)
				Catch ex As Exception
					RaiseEvent ErrorMessage("unexpected error(8) in CDrawData:Paint:DrawMessage: " &
											 ex.Message)
				Finally
					SafeDispose(mBrush)
					SafeDispose(sBrush)
					SafeDispose(cFont)
				End Try
			End If

		Catch ex As Exception
			RaiseEvent ErrorMessage("unexpected error in CDrawData:Paint: " &
									 ex.Message)
		Finally
			SafeDispose(dPen)
			SafeDispose(dBrush)
		End Try

	End Sub

	''' <summary>
	''' Passes the scheme choice to the owned CColorScheme, whose colors the next Paint uses.
	''' </summary>
	Public Property colorScheme() As CColorScheme.eColorSchemes
		Get
			Return m_scheme.Scheme
		End Get
		Set
			m_scheme.Scheme = value
		End Set
	End Property

End Class
