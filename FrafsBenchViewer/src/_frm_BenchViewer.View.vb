Option Compare Text
Option Strict On

Imports FrafsBenchViewer.modNetText

Partial Friend Class _frm_BenchViewer
    Inherits System.Windows.Forms.Form

    ' note that these need to be synced with CBenchChart
    Private Enum eCharts
        ecTime = 0
        ecFPS = 1
        ecRank = 2
    End Enum

    Private Enum eTimerActions
        etNone = 0
        etExploreBench
        etUpdateUI
    End Enum


    ''' <summary>
    ''' This indexes m_rects. _rect_first and _rect_last span the valid indices 0..3, and _none (-1)
    ''' is never a valid index.
    ''' </summary>
    Friend Enum eMouseRects
        _none = -1
        _rect_first = 0
        minH = 0
        maxH = 1
        maxV = 2
        main = 3
        _rect_last = 3
    End Enum
    Friend Enum eMouseModes
        _default = 0
        trimX = 1
        trimY = 2
        pan = 3
        crosshairs
        wait
    End Enum

    ' @FN@ xSelectChart (ByVal Index As Integer)
    Private Sub xSelectChart(ByVal Index As Int32)

        ' Before a file is open there is no chart to choose, and the chart buttons stay unchecked.
        If m_closing OrElse Not m_file.initialized Then return

        ' Reselecting the current chart does nothing. The dialogs stay open and the status is
        ' kept. The scale items of the context menu start hidden, so the first selection after a
        ' load still shows the time chart's items.
        If (Index = m_pCht) AndAlso (Me.ctxItemStdH.Visible OrElse m_pCht = eCharts.ecRank) Then
            Exit Sub
        End If

        ' make sure the user cancels any dialogs
        xShowScaleForm(TriState.False, TriState.False)

        With Me
            Select Case Index
                Case eCharts.ecTime
                    m_pCht = eCharts.ecTime
                    .ctxItemStdV.Visible = True
                    .ctxItemStdH.Visible = True

                    .ctxItemStdV_Max480.Visible = False
                    .ctxItemStdV_Max120.Visible = False

                    .ctxItemStdV_Min30.Visible = True
                    .ctxItemStdV_Min10.Visible = True
                    .ctxItemStdH_Long.Visible = True
                    .ctxItemStdH_Med.Visible = True
                    .ctxItemStdH_Short.Visible = True

                Case eCharts.ecFPS
                    m_pCht = eCharts.ecFPS
                    .ctxItemStdV.Visible = True
                    .ctxItemStdH.Visible = True

                    .ctxItemStdV_Max480.Visible = True
                    .ctxItemStdV_Max120.Visible = True

                    .ctxItemStdV_Min30.Visible = False
                    .ctxItemStdV_Min10.Visible = False
                    .ctxItemStdH_Long.Visible = True
                    .ctxItemStdH_Med.Visible = True
                    .ctxItemStdH_Short.Visible = True

                ' The parent menus are hidden, so their sub-items are left as they were.
                Case eCharts.ecRank
                    m_pCht = eCharts.ecRank
                    .ctxItemStdV.Visible = False
                    .ctxItemStdH.Visible = False

                Case Else
                    ' On a bad index m_pCht is unchanged, and the code below refreshes the current
                    ' chart.
                    DebugAssert(False, "xSelectChart: bad argument: " & Index)

            End Select
        End With

        Me.tbTime.Checked = (m_pCht = eCharts.ecTime)
        Me.tbFPS.Checked = (m_pCht = eCharts.ecFPS)
        Me.tbRank.Checked = (m_pCht = eCharts.ecRank)

        With m_chts(m_pCht)
            ' LargeChange is set before Value so the thumb width equals the visible span. A view
            ' of frames 100..600 gives LargeChange 500 and Value 100.
            Me.HScrollCht.LargeChange = .visibleFrameMax - .visibleFrameMin
            Me.HScrollCht.Value = .visibleFrameMin
            ' Each chart keeps its own undo history, so the button follows the selected chart.
            Me.tbbUndo.Enabled = .canUndo
            Me.xRefreshPicturebox(.pictureBoxCtl)
        End With
        xSetStatus("")

    End Sub

    Private Sub xSetPrefs()
        Try
            With Me.m_prefs
                colorScheme = .scheme.Scheme
                Dim pCht As CBenchChart
                For Each pCht In Me.m_chts
                    pCht.colorScheme = .scheme.Scheme
                    pCht.statsEnabled = .ShowFileStats
                    ' Rank charts keep their own statsLimited setting.
                    If Not pCht.chartType = CBenchChart.eChartTypes.ctRank Then
                        pCht.statsLimited = .LimitFileStats
                    End If
                    ' IIf returns Object and evaluates both branches, so CSng is required under
                    ' Option Strict. The reference FPS values are zeroed whenever stats are off.
                    pCht.statsRefFps1 = CSng(IIf(.ShowFileStats, .ReferenceFps1, 0.0F))
                    pCht.statsRefFps2 = CSng(IIf(.ShowFileStats, .ReferenceFps2, 0.0F))
                    pCht.showFrameNumbers = .XFrames
                    pCht.showProductName = True
                    pCht.showFileName = .ShowFileName
                    pCht.showMessage = .ShowFileNote
                    pCht.message = .FileNote
                Next pCht
            End With
        Catch ex As Exception
            ' Any exception stops the loop, so charts earlier in m_chts may already hold the new
            ' prefs while later ones do not.
            DebugAssert(False, "")
        End Try
    End Sub

    ' @FN@ xSetStatus (ByVal status As String, [ByVal progress As Single = -1], [ByVal MinimumTime As Boolean = False])
    Private Sub xSetStatus(ByVal s As String, _
                           Optional ByVal progress As Single = -1, _
                           Optional ByVal MinimumTime As Boolean = False)
        ' !!! use STATUS_NOCHANGE to prevent text from being overwritten

        If m_closing Then Exit Sub

        ' STATUS_NOCHANGE keeps the current text but still updates the progress bar.
        If (s <> STATUS_NOCHANGE) Then
            If (Me.statusLabel1.Text <> s) Then
                Me.statusLabel1.Text = s
            End If
        End If

        With Me.statusProgressBar1
            ' A negative progress, including the default of -1, hides the bar. A plain
            ' xSetStatus("text") therefore also hides any progress.
            If (progress < 0) Then
                If .Visible Then
                    .Visible = False
                End If
            Else
                If Not .Visible Then
                    .Visible = True
                End If
                ' Progress is a fraction from 0 to 1, scaled to Maximum and clamped to
                ' Minimum..Maximum. With Maximum 100, 0.456 gives 46 and 1.5 is clamped to 100.
                .Value = Math.Min(Math.Max(.Minimum, CInt(.Maximum * progress)), _
                                       .Maximum)
            End If
        End With

    End Sub

#Region "Scale Form"
    ' @FN@ xShowScaleForm (ShowH, ShowV)
    Private Sub xShowScaleForm(Optional ByVal ShowH As TriState = TriState.UseDefault, _
            Optional ByVal ShowV As TriState = TriState.UseDefault)

        If m_closing Then Exit Sub

        With Me
            ' if ShowH or ShowV are unspecified, don't change their state
            If ShowH = TriState.True AndAlso _
                ShowV = TriState.True Then
                ' several operations depend on only one being displayed at a
                ' time, so if requesting both be shown, simply hide both
                DebugAssert(False, "should not occur")
                ShowH = TriState.False
                ShowV = TriState.False
            End If

            ' The visibility before any change is kept so that closing a dialog can be detected at
            ' the end.
            Dim hWasVisible As Boolean = .grpHScale.Visible
            Dim vWasVisible As Boolean = .grpVScale.Visible

            '------------------
            ' don't change either if unspecified
            If ShowH = TriState.True Then
                Dim pb As PictureBox
                With .grpHScale
                    pb = Me.m_chts(Me.m_pCht).pictureBoxCtl
                    Dim leftX As Int32 = CInt(0.5F * (pb.Left + pb.Width) - 0.5F * .Width)
                    ' The dialog sits 20 px above the minH strip at the bottom of the picture box.
                    ' With a box height of 400, a dialog height of 100 and a strip height of 30, Y
                    ' is 250.
                    .Location = New Point(leftX, pb.Height - .Height - CInt(Me.m_rects(eMouseRects.minH).Height) - 20)
                End With

                ' H is hidden before V is shown, and V before H, so at most one scale dialog is
                ' visible.
                .grpVScale.Hide()
                .grpHScale.Show()

                ' set focus to one of the textboxes
                If Me.m_pRect = eMouseRects.maxH Then
                    .grpHScaleTxt2.Focus()
                    .grpHScaleTxt2.SelectAll()
                Else
                    .grpHScaleTxt1.Focus()
                    .grpHScaleTxt1.SelectAll()
                End If

                .AcceptButton = Me.grpHScaleBtnOK

            ElseIf ShowH = TriState.False Then
                Me.grpHScale.Hide()
            End If

            If ShowV = TriState.True Then
                With Me
                    With .grpHScale
                        .Hide()
                    End With
                    With .grpVScale
                        .Show()
                    End With
                    .xUpdateScaleFormLabelsV()

                    .grpVScaleTxt1.Focus()
                    .grpVScaleTxt1.SelectAll()

                    .AcceptButton = Me.grpVScaleBtnOK
                End With

            ElseIf ShowV = TriState.False Then
                Me.grpVScale.Hide()
            End If

            If Not Me.grpHScale.Visible AndAlso _
                    Not Me.grpVScale.Visible Then

                ' With no dialog open, Enter falls back to btnEnter.
                m_lastTextbox = Nothing
                .AcceptButton = Me.btnEnter
                ' The status is cleared only when a dialog was actually closed, so other status
                ' text survives calls that change nothing.
                If hWasVisible OrElse vWasVisible Then
                    xSetStatus("")
                End If
            End If

            ' bug fix if maximizing, restoring down, then cancelling scale
            ' the show scale box get erased, and it doesn't get redrawn; seems
            ' to happen only when H scale dialog is visible; probably because
            ' H doesn't immediately pop up, because the timer is still counting,
            ' so the window isn't permanently popped? other effects of the
            ' scale stuff work, so not a disabled timer

            If (hWasVisible AndAlso Not Me.grpHScale.Visible) OrElse _
                (vWasVisible AndAlso Not Me.grpVScale.Visible) Then
                Me.m_chts(Me.m_pCht).pictureBoxCtl.Refresh()
            End If

        End With
    End Sub
#End Region ' scaleform

    ' @FN@ xToggleMaximized
    Private Sub xToggleMaximized()

        If m_closing Then Exit Sub

        ' Any state other than Normal, including Minimized, goes back to Normal.
        If (Me.WindowState = FormWindowState.Normal) Then
            Me.WindowState = FormWindowState.Maximized
        Else
            Me.WindowState = FormWindowState.Normal
        End If

    End Sub

    ' @FN@ xUndo
    Private Sub xUndo()

        If m_closing Then Exit Sub

        ' Open scale dialogs are closed first so they cannot keep the range from before the undo.
        xShowScaleForm(TriState.False, TriState.False)
        Dim pCht As CBenchChart = Me.m_chts(Me.m_pCht)
        If pCht.canUndo Then
            pCht.Undo()
            Me.HScrollCht.LargeChange = pCht.visibleFrameMax - pCht.visibleFrameMin
            Me.HScrollCht.Value = pCht.visibleFrameMin
            pCht.pictureBoxCtl.Refresh()
            xSetStatus("")
        End If
        ' The button state is refreshed even when there was nothing to undo.
        Me.tbbUndo.Enabled = pCht.canUndo

    End Sub

    ' @FN@ xUpdateScaleFormValuesH
    Private Sub xUpdateScaleFormValuesH()

        If m_closing Then Exit Sub

        Dim pCht As CBenchChart = Me.m_chts(Me.m_pCht)
        With Me
            .grpHScaleTxt1.Text = CStr(pCht.visibleFrameMin)
            .grpHScaleTxt2.Text = CStr(pCht.visibleFrameMax)
            ' The time boxes show the file times at the two visible frame bounds.
            .grpHScaleTxt3.Text = FormatTimeInterval2(m_file.frameTime(pCht.visibleFrameMin), 2, True, False)
            .grpHScaleTxt4.Text = FormatTimeInterval2(m_file.frameTime(pCht.visibleFrameMax), 2, True, False)
            If Me.m_pRect = eMouseRects.maxH Then
                .grpHScaleTxt2.Focus()
                .grpHScaleTxt2.SelectAll()
            Else
                .grpHScaleTxt1.Focus()
                .grpHScaleTxt1.SelectAll()
            End If
        End With
    End Sub  ' updatescaleformvaluesh

    Private Sub xUpdateTooltip()
        ' change tooltip text; activate; position; etc.

        If m_closing Then Exit Sub

        Dim pCht As CBenchChart = Me.m_chts(Me.m_pCht)
        Dim oPic As PictureBox
        ' Nothing is shown before a chart exists or is initialized.
        If pCht Is Nothing Then Exit Sub
        If Not pCht.initialized Then Exit Sub

        oPic = pCht.pictureBoxCtl

        ' The tooltip appears only over the main rect. The mouse mode is left alone here.
        If Not Me.m_pRect = eMouseRects.main Then
            ' just escape; don't change mouse mode yet, because maybe we're in trim mode
            m_tip.Active = False
            Exit Sub
        End If

        If Me.m_mouseMode = eMouseModes.pan Then
            m_tip.Active = False
            Exit Sub
        End If

        If Not Me.m_InMouseDownX Then
            ' this ignores a shift with the mouse down to pan the pan;
            ' the preferred solution may be to derail it when that happens,
            ' and specifically if the user is panning the main chart; if the
            ' two charts are now interconnected, though, perhaps it won't matter
            If pCht.framesPerPixel > TOOLTIP_MAX_FRAMESPERPIXEL OrElse _
                    pCht.chartType = CBenchChart.eChartTypes.ctRank Then
                m_tip.Active = False
                xMouseModeReset()
                Exit Sub
            End If
        End If

        Dim pt As CFrRingbuf_MouseEvents.TMouseEvents = m_bufMouse.PeekLast
        Dim frame As Int32 = pCht.FrameFromPoint(pt.X)

        ' A negative frame means there is no frame under the mouse X.
        If frame < 0 Then
            m_tip.Active = False
            xMouseModeReset()
            Exit Sub
        End If

        Dim pt2 As New PointF(pt.X, pt.Y)
        Dim ptData As PointF = pCht.FrameToPoint(frame)
        ' The hit box is 24 by 36 pixels, centred on the data point. The mouse must be within 12
        ' px horizontally and 18 px vertically of the frame's point.
        Dim r As New RectangleF(ptData.X - 12, ptData.Y - 18, 24, 36)

        If Not r.Contains(pt2) Then
            m_tip.Active = False
            xMouseModeReset()
            Exit Sub
        End If

        Dim showX As Int32
        ' Every exit above this point calls xMouseModeReset, so crosshairs are pushed only when a
        ' tip is shown.
        xMouseModePush(eMouseModes.crosshairs)
        Const cursorOffsetX As Int32 = 1
        Const cursorOffsetY As Int32 = 1
        Dim cursorSize As Size = oPic.Cursor.Size
        ' There are three lines: the frame number, its time in the file, and its duration in ms.
        Dim s As String = CStr(frame) & vbCrLf & _
            FormatTimeInterval2(pCht.file.frameTime(frame), 1, True, False) & _
            vbCrLf & Format(pCht.file(frame), "0.00 ms")
        ' The text is measured in the form font so it can be kept inside the picture box.
        Dim sz As Size = TextRenderer.MeasureText(s, Me.Font)

        ' The offset is half the cursor size plus one. A 32 by 32 cursor gives 17 px on each axis.
        Dim cursorOffset As Int32 = CInt(cursorSize.Width * 0.5) + cursorOffsetX
        Dim cursorOffsetY2 As Int32 = CInt(cursorSize.Height * 0.5) + cursorOffsetY
        Const tipOffsetX As Int32 = -2
        Const tipOffsetY As Int32 = -2
        showX = CInt(pt.X) + cursorOffset
        ' the tooltip moves the cursor to obscure part of it otherwise
        Dim showY As Int32 = CInt(pt.Y) + cursorOffsetY2
        ' flip position to left of cursor when hitting right side
        ' flip position to above position when hitting bottom
        Dim rightEdge As Int32 = oPic.Left + oPic.Width + tipOffsetX
        Dim botEdge As Int32 = oPic.Top + oPic.Height + tipOffsetY
        ' The tooltip is clamped, not flipped. Left and top are clamped first, so a tooltip larger
        ' than the picture box ends up pinned by the right and bottom edges.
        If showX < oPic.Left + cursorOffset Then
            showX = oPic.Left + cursorOffset
        End If
        If showY < oPic.Top + cursorOffsetY2 Then
            showY = oPic.Top + cursorOffsetY2
        End If
        If showX > rightEdge - sz.Width Then
            showX = rightEdge - sz.Width
        End If
        If showY > botEdge - sz.Height Then
            showY = botEdge - sz.Height
        End If
        m_tip.Show(s, oPic, showX, showY)
        m_tip.Active = True
    End Sub  ' xupdatetooltip

    ' @FN@ xUpdateScaleFormLabelsV
    Private Sub xUpdateScaleFormLabelsV()

        If m_closing Then Exit Sub

        With Me
            ' The rank chart uses the time layout: a time ceiling paired with an FPS floor.
            If (Me.m_pCht = eCharts.ecTime) OrElse _
                    (Me.m_pCht = eCharts.ecRank) Then
                .grpVScaleLbl1.Text = sT_("Max Time:")
                .grpVScaleLbl4.Text = sT_("msec")
                .grpVScaleLbl3.Text = sT_("Min FPS:")
                .grpVScaleLbl5.Text = sT_("FPS")
            Else
                .grpVScaleLbl1.Text = sT_("Max FPS:")
                .grpVScaleLbl4.Text = sT_("FPS")
                .grpVScaleLbl3.Text = sT_("Min Time:")
                .grpVScaleLbl5.Text = sT_("msec")
            End If
        End With

    End Sub  ' updatescaleformlabelsv

    ' @FN@ xUpdateScaleFormValuesV
    Private Sub xUpdateScaleFormValuesV()

        If m_closing Then Exit Sub

        Dim pCht As CBenchChart = Me.m_chts(Me.m_pCht)
        With Me
            If (Me.m_pCht = eCharts.ecTime) OrElse _
                    (Me.m_pCht = eCharts.ecRank) Then
                .grpVScaleTxt1.Text = Format(pCht.visibleDiffTimeMax, "0.0")
                ' The second box shows the same limit converted. For the time and rank charts, the
                ' max time is paired with the min FPS.
                .grpVScaleTxt2.Text = Format(Time2Fps(pCht.visibleDiffTimeMax), "0")
            Else
                ' For the FPS chart, the max FPS is paired with the min time.
                .grpVScaleTxt1.Text = Format(pCht.visibleFPSMax, "0")
                .grpVScaleTxt2.Text = Format(Fps2Time(pCht.visibleFPSMax), "0.0")
            End If
            .grpVScaleTxt1.Focus()
            .grpVScaleTxt1.SelectAll()
        End With
    End Sub  ' updatescaleformvaluesv

    ' @FN@ xYesNo
    Private Function xYesNo(ByVal b As Boolean) As String
        If b Then
            Return sT_("Yes")
        Else
            Return sT_("No")
        End If
    End Function

    ' @FN@ xZoom (ByVal ZoomIn As Boolean)
    Private Sub xZoom(ByVal ZoomIn As Boolean)

        Dim pCht As CBenchChart = Me.m_chts(Me.m_pCht)
        If Not pCht.initialized Then Exit Sub
        ' Rank charts have no horizontal zoom.
        If pCht.chartType = CBenchChart.eChartTypes.ctRank Then Exit Sub
        ' The undo state is recorded before zooming so that Undo returns to the view before this
        ' zoom.
        pCht.AddUndo(True)
        ' The zoom is anchored on the frame under the last recorded mouse X.
        pCht.SetZoomX(pCht.FrameFromPoint(m_bufMouse.PeekLast.X), ZoomIn)
        Me.HScrollCht.LargeChange = pCht.visibleFrameMax - pCht.visibleFrameMin
        Me.HScrollCht.Value = pCht.visibleFrameMin
        Me.xRefreshPicturebox(pCht.pictureBoxCtl)
    End Sub ' zoom

End Class
