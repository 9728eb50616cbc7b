' Event handlers for the benchmark chart form: keyboard shortcuts, the chart picture box's mouse
' input, the horizontal scroll bar, the two scale-editor groups, and the toolbar and menu items.
' Every handler works on the visible chart `m_chts(m_pCht)`, and most of them return early while
' `m_closing` is set or while that chart is not initialized. Typing in a scale textbox records it
' in `m_lastTextbox`, and the matching OK handler applies only that box. A press fills
' `m_bufMouse` and sets `m_InMouseDownX`/`m_InMouseDownY`; moves use the buffer's average, and the
' release clears the flags. After any change to the visible frame range, `HScrollCht.LargeChange`
' and `Value` are set from `visibleFrameMax`/`visibleFrameMin` before the picture box is redrawn.
Option Compare Text

Partial Class _frm_BenchViewer
    Inherits System.Windows.Forms.Form

    ' Left and Right on the focused control are input keys, so they reach frm_KeyDown through
    ' KeyPreview instead of moving the focus (Mono).
    Private Sub ctl_PreviewKeyDown(ByVal sender As Object, ByVal e As PreviewKeyDownEventArgs) Handles btnEnter.PreviewKeyDown, HScrollCht.PreviewKeyDown
        If e.KeyCode = Keys.Left OrElse e.KeyCode = Keys.Right Then e.IsInputKey = True
    End Sub

    ''' <summary>
    ''' Maps keys to actions. Plain key codes are tested before Shift and Control, so Ctrl+S or
    ''' Shift+H still take the S or H branch. Only C and Z reach the Control branch, and
    ''' Ctrl+Shift+C does nothing because the Shift branch catches it first. Branches that act set
    ''' SuppressKeyPress so the focused control does not also get the key; the F5–F7, Add/Subtract
    ''' and Ctrl shortcuts leave it unset.
    ''' </summary>
    Private Sub frm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If m_closing Then Return

        With e
            If .KeyCode = Keys.Escape Then
                ' Escape first dismisses an open scale editor and sets `m_cancel` only when no
                ' editor is showing, so one press never does both.
                If grpHScale.Visible OrElse grpVScale.Visible Then
                    grpHScale.Visible = False
                    xShowScaleForm(TriState.False, TriState.False)
                    .SuppressKeyPress = True
                Else
                    m_cancel = True
                End If
            ElseIf .KeyCode = Keys.H Then
                ' H and V act only on an initialized chart, because the editor values are read
                ' from the chart's visible range.
                If m_chts(m_pCht).initialized Then
                    .SuppressKeyPress = True
                    xShowScaleForm(TriState.True, TriState.False)
                    xUpdateScaleFormValuesH()
                End If
            ElseIf .KeyCode = Keys.B Then
                .SuppressKeyPress = True
                xExploreBench(False, False, False, "")
            ElseIf .KeyCode = Keys.Left Then
                xPan(False, False)
                .SuppressKeyPress = True
            ElseIf .KeyCode = Keys.Right Then
                xPan(False, True)
                .SuppressKeyPress = True
            ElseIf .KeyCode = Keys.PageUp Then
                xPan(True, False)
                .SuppressKeyPress = True
            ElseIf .KeyCode = Keys.PageDown Then
                xPan(True, True)
                .SuppressKeyPress = True
            ' Home/End move the scroll bar to its Minimum or Maximum, then translate the chart by
            ' the difference from its current first visible frame. For example, with
            ' `visibleFrameMin` at 500 and Minimum 0, Home translates by -500.
            ElseIf .KeyCode = Keys.Home OrElse .KeyCode = Keys.End Then
                With HScrollCht
                    .Value = CInt(IIf(e.KeyCode = Keys.Home, .Minimum, .Maximum))
                End With
                With m_chts(m_pCht)
                    .SetTranslateX(HScrollCht.Value - .visibleFrameMin, False)
                    ' The bar is set back from the chart's resulting `visibleFrameMin`, so it
                    ' matches wherever the translation actually stopped.
                    HScrollCht.Value = .visibleFrameMin
                    xRefreshPicturebox(.pictureBoxCtl)
                End With
                .SuppressKeyPress = True
            ElseIf .KeyCode = Keys.P Then
                .SuppressKeyPress = True
                xOptionsDialog(0)
            ElseIf .KeyCode = Keys.S Then
                ' The copy-image button's Enabled state gates saving, so S does nothing while
                ' copying is unavailable.
                If tbbCopyImage.Enabled Then
                    .SuppressKeyPress = True
                    xSaveChartImageAs()
                End If
            ElseIf .KeyCode = Keys.T Then
                .SuppressKeyPress = True
                xOptionsDialog(1)
            ElseIf .KeyCode = Keys.V Then
                If m_chts(m_pCht).initialized Then
                    .SuppressKeyPress = True
                    xShowScaleForm(TriState.False, TriState.True)
                    xUpdateScaleFormValuesV()
                End If
            ElseIf .KeyCode = Keys.F5 Then
                xSelectChart(eCharts.ecTime)
            ElseIf .KeyCode = Keys.F6 Then
                xSelectChart(eCharts.ecFPS)
            ElseIf .KeyCode = Keys.F7 Then
                xSelectChart(eCharts.ecRank)
            ElseIf .KeyCode = Keys.Add Then
                xZoom(True)
            ElseIf .KeyCode = Keys.Subtract Then
                xZoom(False)
            ' With Shift held, the main-keyboard Oemplus and OemMinus keys zoom like the numeric
            ' keypad's Add and Subtract.
            ElseIf .Shift Then
                If .KeyCode = Keys.Oemplus Then
                    xZoom(True)
                ElseIf .KeyCode = Keys.OemMinus Then
                    xZoom(False)
                End If
            ElseIf .Control Then
                If .KeyCode = Keys.C Then
                    If tbbCopyImage.Enabled Then
                        xCopyChartImage()
                    End If
                ElseIf .KeyCode = Keys.Z Then
                    xUndo()
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Position restore and size trimming run only on a working area larger than 600×300.
    ''' </summary>
    Private Sub frm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim rect As Rectangle = My.Computer.Screen.WorkingArea
        If rect.Width > 600 AndAlso rect.Height > 300 Then
            ' load last position (if it exists)
            RegLoadFormPosition(Me, True, "")

            ' resize to make certain that it's a multiple of 4
            SetFormLocation(Me, Int32.MinValue, Int32.MinValue, Width - (picTime.Width Mod 4), Height - (picTime.Height Mod 4))
        End If

        ' Preferences are loaded before `xSetPrefs` applies them, and the form is reset before the
        ' mouse rectangles are computed from the chart geometry.
        m_prefs.RegLoad("", "")
        xSetPrefs()

        xResetForm()
        xSetMouseRects()

        ' Only the first command-line argument is opened. The Return leaves Load at once, so the
        ' auto-open folder step below is skipped whenever a file was given.
        For Each arg As String In My.Application.CommandLineArgs
            xFileOpen(arg)
            Return
        Next

        ' The folder exploration is not run inside Load. The timer action is set with a due time
        ' `TIMEOUT_EXPLORE` milliseconds past the stopwatch's current reading.
        If m_prefs.AutoOpenFolder Then
            m_pAction = eTimerActions.etExploreBench
            m_stopwatch_due = m_stopwatch.ElapsedMilliseconds + TIMEOUT_EXPLORE
        End If
    End Sub

    Private Sub frm_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        If m_closing Then Return
        xSetMouseRects()
    End Sub

    ' The mouse rectangles follow the visible chart's geometry: the plot above the x axis, the
    ' left margin beside it, and the strip under the x axis split into its left and right halves.
    Private Sub xSetMouseRects()
        Dim c As CBenchChart = m_chts(m_pCht)
        If c Is Nothing Then Return
        ' Example: a picture box 400 high with `plotMarginY` 20 gives `axisY` = 360 and a strip 40
        ' high; a `plotWidth` of 600 gives halves of 300. `minH` then starts at `plotMarginX1`,
        ' and `maxH` starts 300 to its right.
        Dim axisY As Single = c.pictureBoxCtl.Height - 2 * c.plotMarginY
        Dim half As Single = 0.5F * c.plotWidth
        Dim stripH As Single = c.pictureBoxCtl.Height - axisY
        m_rects(eMouseRects.main) = New RectangleF(c.plotMarginX1, 0, c.plotWidth, axisY)
        m_rects(eMouseRects.maxV) = New RectangleF(0, 0, c.plotMarginX1, axisY)
        m_rects(eMouseRects.minH) = New RectangleF(c.plotMarginX1, axisY, half, stripH)
        m_rects(eMouseRects.maxH) = New RectangleF(c.plotMarginX1 + half, axisY, half, stripH)
    End Sub

    ''' <summary>
    ''' Applies the one horizontal-scale textbox the user last typed into.
    ''' </summary>
    Private Sub grpHScaleBtnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles grpHScaleBtnOK.MouseClick, grpHScaleBtnOK.Click
        If m_closing Then Return

        With Me
            Dim chart As CBenchChart = m_chts(.m_pCht)
            Dim modified As Boolean = False

            If .m_pCht = eCharts.ecTime OrElse .m_pCht = eCharts.ecFPS Then
                If .m_lastTextbox Is .grpHScaleTxt1 Then
                    Dim min As Integer = chart.visibleFrameMin
                    chart.AddUndo(True)
                    ' Frame numbers are stored as fractions of the last frame index. With 1001
                    ' frames, typing 250 gives `trimXMin` = 250 / 1000 = 0.25. Text that cannot be
                    ' parsed falls back to the current first visible frame.
                    chart.trimXMin = SafeInt(.grpHScaleTxt1.Text, chart.visibleFrameMin) / (m_file.count - 1)
                    ' An undo snapshot is taken first. If the visible frame did not move, `Undo`
                    ' takes that step back, so an unchanged value leaves no undo entry and no
                    ' redraw.
                    If chart.visibleFrameMin = min Then
                        chart.Undo()
                    Else
                        modified = True
                    End If
                ElseIf .m_lastTextbox Is .grpHScaleTxt2 Then
                    Dim max As Integer = chart.visibleFrameMax
                    chart.AddUndo(True)
                    chart.trimXMax = SafeInt(.grpHScaleTxt2.Text, chart.visibleFrameMax) / (m_file.count - 1)
                    If chart.visibleFrameMax = max Then
                        chart.Undo()
                    Else
                        modified = True
                    End If
                ElseIf .m_lastTextbox Is .grpHScaleTxt3 Then
                    ' Computed once for the form through Static, from the same fallback date
                    ' passed below. When the typed text yields that same value, it counts as
                    ' unparsed, and the handler returns with the editor still open.
                    Static notime As Double = SafeDate("x", "1-Jan-1900 00:01:00").ToOADate

                    Dim min As Integer = chart.visibleFrameMin
                    Dim oldtime As Double = m_file.frameTime(min)
                    Dim newtime As Double = SafeDate(.grpHScaleTxt3.Text, "1-Jan-1900 00:01:00").ToOADate
                    If newtime = notime Then
                        Return
                    End If
                    chart.AddUndo(True)
                    ' The typed time is turned into a frame by `FrameFromTime`, and that frame is
                    ' scaled to a fraction the same way as the frame boxes.
                    chart.trimXMin = m_file.FrameFromTime(newtime, -1, -1) / (m_file.count - 1)
                    If chart.visibleFrameMin = min Then
                        chart.Undo()
                    Else
                        modified = True
                    End If
                Else
                    ' When no horizontal textbox was typed into, the editor is closed with nothing
                    ' applied.
                    xShowScaleForm(TriState.False, TriState.False)
                    Return
                End If
            Else
                ' Only the time and FPS charts have a horizontal editor, so the rank chart lands
                ' here.
                DebugAssert(False, "not reached")
                xShowScaleForm(TriState.False, TriState.False)
                Return
            End If

            ' must be after using .grpHScaleTxt1.Text etc otherwise they will have been cleared
            xShowScaleForm(TriState.False, TriState.False)

            ' `LargeChange` is the visible span and `Value` is the first visible frame, so the
            ' scroll thumb matches the new trim.
            If modified Then
                .HScrollCht.LargeChange = chart.visibleFrameMax - chart.visibleFrameMin
                .HScrollCht.Value = chart.visibleFrameMin
                .xRefreshPicturebox(chart.pictureBoxCtl)
            End If
        End With
    End Sub

    Private Sub grpHScaleTxt1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles grpHScaleTxt1.KeyPress
        m_lastTextbox = grpHScaleTxt1
    End Sub

    Private Sub grpHScaleTxt2_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles grpHScaleTxt2.KeyPress
        m_lastTextbox = grpHScaleTxt2
    End Sub

    Private Sub grpHScaleTxt1_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles grpHScaleTxt1.TextChanged
        ' The time of the typed frame, kept inside the file.
        Dim frame As Integer = Math.Min(Math.Max(0, SafeInt(grpHScaleTxt1.Text, m_chts(m_pCht).visibleFrameMin)), m_file.count - 1)
        grpHScaleTxt3.Text = FormatTimeInterval2(m_file.frameTime(frame), 2, True, True)
    End Sub

    Private Sub grpHScaleTxt2_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles grpHScaleTxt2.TextChanged
        ' Mirrors the handler above for the maximum frame, writing the time into `grpHScaleTxt4`.
        Dim frame As Integer = Math.Min(Math.Max(0, SafeInt(grpHScaleTxt2.Text, m_chts(m_pCht).visibleFrameMax)), m_file.count - 1)
        grpHScaleTxt4.Text = FormatTimeInterval2(m_file.frameTime(frame), 2, True, True)
    End Sub

    ''' <summary>
    ''' Applies the vertical-scale textbox last typed into. The time and rank charts keep their
    ''' maximum as a time (`visibleDiffTimeMax`), and the FPS chart keeps it as a rate
    ''' (`visibleFPSMax`). The second textbox holds the other unit and is converted with `Fps2Time`
    ''' or `Time2Fps`.
    ''' </summary>
    Private Sub grpVScaleBtnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles grpVScaleBtnOK.MouseClick, grpVScaleBtnOK.Click
        If m_closing Then Return

        With Me
            Dim chart As CBenchChart = m_chts(.m_pCht)
            Dim modified As Boolean = False

            If .m_pCht = eCharts.ecTime OrElse .m_pCht = eCharts.ecRank Then
                Dim newval As Double
                If .m_lastTextbox Is .grpVScaleTxt1 Then
                    newval = SafeDouble(.grpVScaleTxt1.Text, chart.visibleDiffTimeMax)
                ElseIf .m_lastTextbox Is .grpVScaleTxt2 Then
                    newval = Fps2Time(SafeSingle(.grpVScaleTxt2.Text, Time2Fps(chart.visibleDiffTimeMax)))
                Else
                    xShowScaleForm(TriState.False, TriState.False)
                    Return
                End If
                chart.AddUndo(False)
                Dim oldval As Double = chart.visibleDiffTimeMax
                chart.visibleDiffTimeMax = newval
                ' Changes below 0.0001 in time are treated as no change and undone, so rounding
                ' from the unit conversion does not create an undo step.
                If Math.Abs(chart.visibleDiffTimeMax - oldval) < 0.0001 Then
                    chart.Undo()
                Else
                    modified = True
                End If
            ElseIf .m_pCht = eCharts.ecFPS Then
                Dim newval As Double
                If .m_lastTextbox Is .grpVScaleTxt1 Then
                    newval = SafeDouble(.grpVScaleTxt1.Text, chart.visibleFPSMax)
                ElseIf .m_lastTextbox Is .grpVScaleTxt2 Then
                    newval = Time2Fps(SafeDouble(.grpVScaleTxt2.Text, Fps2Time(chart.visibleFPSMax)))
                Else
                    xShowScaleForm(TriState.False, TriState.False)
                    Return
                End If
                chart.AddUndo(False)
                Dim oldval As Double = chart.visibleFPSMax
                chart.visibleFPSMax = CSng(newval)
                ' The FPS tolerance is 0.1, which also absorbs the Single rounding from `CSng`.
                ' With a maximum of 60, typing 60.05 is undone and nothing is redrawn.
                If Math.Abs(chart.visibleFPSMax - oldval) < 0.1 Then
                    chart.Undo()
                Else
                    modified = True
                End If
            Else
                DebugAssert(False, "not reached")
                xShowScaleForm(TriState.False, TriState.False)
                Return
            End If

            ' must be after using .grpVScaleTxt1.Text etc otherwise they will have been cleared
            xShowScaleForm(TriState.False, TriState.False)

            If modified Then
                .xRefreshPicturebox(chart.pictureBoxCtl)
            End If
        End With
    End Sub

    Private Sub HScrollCht_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles HScrollCht.GotFocus
    End Sub

    ''' <summary>
    ''' Moves the chart by the scroll bar's offset from the first visible frame. A Value of 340 with
    ''' `visibleFrameMin` 300 translates by +40. The picture box is then repainted at once with
    ''' Refresh.
    ''' </summary>
    Private Sub HScroll_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles HScrollCht.Scroll
        If m_closing Then Return

        Dim chart As CBenchChart = m_chts(m_pCht)
        If chart IsNot Nothing Then
            If Not chart.initialized Then Return
            With HScrollCht
                If .Value <> chart.visibleFrameMin Then
                    ' scroll by a certain delta
                    chart.SetTranslateX(.Value - chart.visibleFrameMin, False)
                    chart.pictureBoxCtl.Refresh()
                End If
            End With
        End If
    End Sub

    Private Sub grpVScaleTxt1_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles grpVScaleTxt1.KeyPress
        m_lastTextbox = grpVScaleTxt1
    End Sub

    Private Sub grpVScaleTxt2_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles grpVScaleTxt2.KeyPress
        m_lastTextbox = grpVScaleTxt2
    End Sub

    Private Sub pic_Click(ByVal sender As Object, ByVal e As EventArgs) Handles picTime.Click
        ' A click from the mouse carries MouseEventArgs. Only non-left buttons close the editors
        ' here; left presses are handled in `pic_MouseDown`.
        If DirectCast(e, MouseEventArgs).Button <> Windows.Forms.MouseButtons.Left Then
            xShowScaleForm(TriState.False, TriState.False)
        End If
    End Sub

    Private Sub pic_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles picTime.DoubleClick
        ' Double-click toggles the maximized state only in the default mouse mode, so
        ' double-clicks made while trimming or panning do not resize the window.
        If m_mouseMode = eMouseModes._default Then
            xToggleMaximized()
        End If
    End Sub

    Private Sub pic_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picTime.MouseDown
        If m_closing Then Return

        If Not m_chts(m_pCht).initialized Then
            Return
        End If

        If e.Button <> Windows.Forms.MouseButtons.Left Then
            Return
        End If

        ' The buffer is reset to the single press point, so later averages start from the press
        ' and not from earlier movement. The press point is classified raw, without averaging.
        m_bufMouse.Clear()
        m_bufMouse.Append(New CFrRingbuf_MouseEvents.TMouseEvents(e.X, e.Y, m_stopwatch.ElapsedMilliseconds, True))
        m_pRect = xMouseRect(e.X, e.Y)
        Select Case m_pRect
            Case eMouseRects.main
                ' A press in the plot closes whichever scale editor it falls outside of.
                ' `TriState.UseDefault` is passed for the other group.
                If grpHScale.Visible Then
                    Dim loc As Point = grpHScale.Location
                    Dim sz As Size = grpHScale.Size
                    Dim rect As New Rectangle(loc.X, loc.Y, sz.Width, sz.Height)
                    If Not rect.Contains(e.X, e.Y) Then
                        xShowScaleForm(TriState.False, TriState.UseDefault)
                    End If
                End If
                If grpVScale.Visible Then
                    Dim loc As Point = grpVScale.Location
                    Dim sz As Size = grpVScale.Size
                    Dim rect As New Rectangle(loc.X, loc.Y, sz.Width, sz.Height)
                    If Not rect.Contains(e.X, e.Y) Then
                        xShowScaleForm(TriState.UseDefault, TriState.False)
                    End If
                End If
                m_InMouseDownX = True
            ' A press in a margin opens the matching editor and pushes a trim mode. `pic_MouseUp`
            ' pops that mode when it clears the flag.
            Case eMouseRects.minH, eMouseRects.maxH
                ' show the X scale form as the user is now trimming the x axis
                xShowScaleForm(TriState.True, TriState.False)
                xMouseModePush(eMouseModes.trimX)
                m_InMouseDownX = True
            Case eMouseRects.maxV
                ' show the Y scale form as the user is now trimming the y axis
                xShowScaleForm(TriState.False, TriState.True)
                xMouseModePush(eMouseModes.trimY)
                m_InMouseDownY = True
        End Select
    End Sub

    ''' <summary>
    ''' Also handled for the form itself. Leaving clears the hover rectangle, hides the tooltip and
    ''' resets the mouse mode, and redraws only when highlighted margins were showing.
    ''' </summary>
    Private Sub pic_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles picTime.MouseLeave, Me.MouseLeave
        If m_closing Then Return

        With m_chts(m_pCht)
            If Not .initialized Then Return

            m_pRect = eMouseRects._none
            m_tip.Active = False

            xMouseModeReset()

            If m_showMouseRects Then
                m_showMouseRects = False
                xRefreshPicturebox(.pictureBoxCtl)
            End If
        End With
    End Sub

    Private Sub pic_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picTime.MouseMove
        If m_closing Then Return

        Dim chart As CBenchChart = m_chts(m_pCht)
        With chart
            If Not .initialized Then Exit Sub

            ' The first move handled by this form is only buffered, through the Static flag, so
            ' the averaging below always has at least the press point or a prior move.
            m_bufMouse.AppendOver(New CFrRingbuf_MouseEvents.TMouseEvents(e.X, e.Y, m_stopwatch.ElapsedMilliseconds, m_InMouseDownX Or m_InMouseDownY))
            Static valid As Boolean = False
            If Not valid Then
                valid = True
                Return
            End If
            Dim average As CFrRingbuf_MouseEvents.TMouseEvents = m_bufMouse.Average()

            ' Classifying the buffer average instead of the raw point keeps small jitter from
            ' flipping between rectangles.
            m_pRect = xMouseRect(average.X, average.Y)
            xUpdateTooltip()
            Dim doRefresh As Boolean = False
            ' Highlighting uses two samples: a margin is drawn or cleared only when both the
            ' average and the first buffered event agree. This stops the highlight flickering at
            ' rectangle edges.
            If m_showMouseRects Then
                ' If no longer over rect remove rect
                If m_pRect = eMouseRects.main OrElse m_pRect = eMouseRects._none Then
                    Select Case xMouseRect(m_bufMouse.PeekFirst().X, m_bufMouse.PeekFirst().Y)
                        Case eMouseRects.main, eMouseRects._none
                            m_showMouseRects = False
                            doRefresh = True
                    End Select
                End If
            Else
                ' Status hints appear only while no highlight is shown. The rank chart gets no
                ' horizontal-trim hint, and the horizontal highlight below is limited to the time
                ' and FPS charts.
                If m_pRect = eMouseRects.maxV Then
                    xSetStatus(sT_("Click or drag in shaded margin to trim vertical scale"), -1.0F, False)
                ElseIf m_pCht <> eCharts.ecRank AndAlso (m_pRect = eMouseRects.minH OrElse m_pRect = eMouseRects.maxH) Then
                    xSetStatus(sT_("Click or drag in shaded margin to trim horizontal scale"), -1.0F, False)
                ElseIf grpHScale.Visible OrElse grpVScale.Visible Then
                    xSetStatus(sT_("Click or hit Escape key to hide scale editor"), -1.0F, False)
                End If
                Select Case m_pCht
                    Case eCharts.ecTime, eCharts.ecFPS
                        If m_pRect = eMouseRects.minH OrElse m_pRect = eMouseRects.maxH Then
                            Select Case xMouseRect(m_bufMouse.PeekFirst().X, m_bufMouse.PeekFirst().Y)
                                ' If now over rect draw rect
                                Case eMouseRects.minH, eMouseRects.maxH
                                    m_showMouseRects = True
                                    doRefresh = True
                            End Select
                        End If
                End Select
                If m_pRect = eMouseRects.maxV Then
                    Select Case xMouseRect(m_bufMouse.PeekFirst().X, m_bufMouse.PeekFirst().Y)
                        ' If now over rect draw rect
                        Case eMouseRects.maxV
                            m_showMouseRects = True
                            doRefresh = True
                    End Select
                End If
            End If

            ' Drags use the raw event coordinate, not the average, so trimming and panning follow
            ' the pointer exactly. One `doRefresh` redraw at the end covers both a highlight
            ' change and a drag step.
            If m_InMouseDownX Then
                xMouseDownProcX(chart, e.X, doRefresh)
            ElseIf m_InMouseDownY Then
                xMouseDownProcY(chart, e.Y, doRefresh)
            End If

            ' Pan mode is popped once the first buffered event is outside the plot, unless the
            ' pointer is still over the plot with a drag in progress.
            If m_mouseMode = eMouseModes.pan Then
                If m_pRect <> eMouseRects.main OrElse Not m_InMouseDownX Then
                    Select Case xMouseRect(m_bufMouse.PeekFirst().X, m_bufMouse.PeekFirst().Y)
                        Case eMouseRects.main
                        Case Else
                            xMouseModePop()
                    End Select
                End If
            End If

            If doRefresh Then
                HScrollCht.LargeChange = .visibleFrameMax - .visibleFrameMin
                HScrollCht.Value = .visibleFrameMin
                xRefreshPicturebox(.pictureBoxCtl)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Also handled on the form, so a release outside the picture box still finishes the drag and
    ''' pops the mode pushed at the press.
    ''' </summary>
    Private Sub pic_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles picTime.MouseUp, Me.MouseUp
        If m_closing Then Return

        Dim chart As CBenchChart = m_chts(m_pCht)
        With chart
            If Not .initialized Then Exit Sub
            ' The release point enters the buffer first, so the last move is not applied again.
            m_bufMouse.AppendOver(New CFrRingbuf_MouseEvents.TMouseEvents(e.X, e.Y, m_stopwatch.ElapsedMilliseconds, m_InMouseDownX Or m_InMouseDownY))
            Dim doRefresh As Boolean = False
            If m_InMouseDownX Then
                xMouseDownProcX(chart, e.X, doRefresh)
                m_InMouseDownX = False
                xMouseModePop()
            ElseIf m_InMouseDownY Then
                xMouseDownProcY(chart, e.Y, doRefresh)
                m_InMouseDownY = False
                xMouseModePop()
            End If
            If doRefresh Then
                HScrollCht.LargeChange = .visibleFrameMax - .visibleFrameMin
                HScrollCht.Value = .visibleFrameMin
                xRefreshPicturebox(.pictureBoxCtl)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Wheel zoom is ignored during a drag, on the rank chart, and over the trim margins. Elsewhere
    ''' it zooms about the frame under the last buffered X.
    ''' </summary>
    Private Sub pic_MouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseWheel
        If m_closing Then Return

        With m_chts(m_pCht)
            If Not .initialized Then Exit Sub
            Dim delta As Integer = e.Delta

            If m_InMouseDownX OrElse m_InMouseDownY Then
            ElseIf .chartType = CBenchChart.eChartTypes.ctRank Then
            ElseIf m_pRect = eMouseRects.minH OrElse m_pRect = eMouseRects.maxH OrElse m_pRect = eMouseRects.maxV Then
            Else
                Dim atpos As Single = .FrameFromPoint(m_bufMouse.PeekLast().X)

                Dim pRectChanged As Boolean = False
                ' Each 120 units of delta, one standard notch, is one zoom step with its own undo
                ' entry. A delta of 360 zooms in three times unless `canZoomInX` turns false
                ' first. A leftover under 120, such as 60 from a fine-grained wheel, is dropped.
                While delta >= 120
                    If Not .canZoomInX Then
                        Exit While
                    End If
                    .AddUndo(True)
                    .SetZoomX(atpos, True)
                    delta -= 120
                    pRectChanged = True
                End While
                While delta <= -120
                    If Not .canZoomOutX Then
                        Exit While
                    End If
                    .AddUndo(True)
                    .SetZoomX(atpos, False)
                    delta += 120
                    pRectChanged = True
                End While

                ' After zooming, the buffer is reset to the current point, and DoEvents lets the
                ' pending repaint and input run before the next wheel event.
                If pRectChanged Then
                    ' Force the mouse position to reset to avoid confusion with different zoom levels
                    m_bufMouse.Clear()
                    m_bufMouse.Append(New CFrRingbuf_MouseEvents.TMouseEvents(e.X, e.Y, m_stopwatch.ElapsedMilliseconds, True))
                    m_pRect = xMouseRect(e.X, e.Y)
                    HScrollCht.LargeChange = .visibleFrameMax - .visibleFrameMin
                    HScrollCht.Value = .visibleFrameMin
                    xRefreshPicturebox(.pictureBoxCtl)
                    My.Application.DoEvents()
                End If
            End If
        End With
    End Sub

    Private Sub pic_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles picTime.Paint
        If m_closing Then Return

        ' called when a window has been resized, or a window is exposed (either by this window being moved, or the overlapping window moved/destroyed)
        xPaintHandler(DirectCast(sender, PictureBox), e.Graphics)
    End Sub

    ''' <summary>
    ''' Small and Large resize the form by the difference between the standard and current picture
    ''' box sizes. A form 900 wide with `picTime` 820 and a standard width of 640 becomes 720 wide.
    ''' Any other sender, the Restore item, just returns to the normal state.
    ''' </summary>
    Private Sub statusMenuSizer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles statusMenuSmall.Click, statusMenuLarge.Click, statusMenuMaximize.Click, statusMenuRestore.Click
        With Me
            If sender Is .statusMenuSmall Then
                .WindowState = FormWindowState.Normal
                SetFormLocation(Me, Int32.MinValue, Int32.MinValue, .Size.Width + stdSizeSmall_Width - .picTime.Size.Width, .Size.Height + stdSizeSmall_Height - .picTime.Size.Height)
            ElseIf sender Is .statusMenuLarge Then
                .WindowState = FormWindowState.Normal
                SetFormLocation(Me, Int32.MinValue, Int32.MinValue, .Size.Width + stdSizeLarge_Width - .picTime.Size.Width, .Size.Height + stdSizeLarge_Height - .picTime.Size.Height)
            ElseIf sender Is .statusMenuMaximize Then
                .WindowState = FormWindowState.Maximized
            Else
                .WindowState = FormWindowState.Normal
            End If
        End With
    End Sub

    Private Sub tbTime_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tbTime.Click
        xSelectChart(eCharts.ecTime)
    End Sub

    Private Sub tbFPS_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tbFPS.Click
        xSelectChart(eCharts.ecFPS)
    End Sub

    Private Sub tbRank_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tbRank.Click
        xSelectChart(eCharts.ecRank)
    End Sub

    Private Sub tbbAbout_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tbbAbout.Click
        xSetStatus("", -1.0F, False)

        With AboutBox1
            .colorScheme = m_prefs.scheme.Scheme
            .Left = Me.Left + 120
            .Top = Me.Top + 60
            .Show(Me)
        End With
    End Sub

    Private Sub tbbCopyImage_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tbbCopyImage.Click, ctxItemCopyChart.Click
        xCopyChartImage()
    End Sub

    Private Sub tbbCopyText_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tbbCopyText.Click
    End Sub

    Private Sub tbbEdit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tbbOptions.Click, ctxItemOptions.Click
        xOptionsDialog(0)
    End Sub

    Private Sub tbbExploreBench2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tbbExploreBench2.Click
        tbbExploreBench2.ShowDropDown()
    End Sub

    ''' <summary>
    ''' Hides placeholder entries tagged `RECENT_NULLFILE` and shows the separator only when at
    ''' least one real folder remains. Under Option Compare Text the tag test ignores case. Items
    ''' are never made visible again here.
    ''' </summary>
    Private Sub tbbExploreBench2_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles tbbExploreBench2.DropDownOpening
        Dim visible As Boolean = False
        For Each item As ToolStripMenuItem In m_recent
            If RECENT_NULLFILE = CStr(item.Tag) Then
                item.Visible = False
            Else
                visible = True
            End If
        Next
        tbbExploreSep1.Visible = visible
    End Sub

    Private Sub tbbExploreItem1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tbbExploreItem1.Click
        xExploreBench(False, False, False, "")
    End Sub

    Private Sub tbbExploreItem2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tbbExploreItem2.Click
        ' The returned folder is added to the recent list only when it exists as a directory.
        Dim folder As String = xExploreBench(True, False, False, "")
        If My.Computer.FileSystem.DirectoryExists(folder) Then
            UpdateRecentFiles(folder, tbbExploreSep1, m_recent, "", "", False, True, 42)
        End If
    End Sub

    ''' <summary>
    ''' Placeholder entries are hidden when the menu opens, so reaching one trips the debug
    ''' assertion. A folder deleted since it was listed produces a message with its path substituted
    ''' for %1.
    ''' </summary>
    Private Sub tbbExploreRecent_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tbbExploreRecent1.Click, tbbExploreRecent2.Click, tbbExploreRecent3.Click, tbbExploreRecent4.Click
        Dim path As String = CStr(DirectCast(sender, ToolStripMenuItem).Tag)
        If path = RECENT_NULLFILE Then
            DebugAssert(False, "")
        ElseIf Not My.Computer.FileSystem.DirectoryExists(path) Then
            MsgBox(sT_("Folder '%1' not found", path), MsgBoxStyle.Exclamation)
        Else
            xExploreRecent(path)
        End If
    End Sub

    ''' <summary>
    ''' Same action as the H key, with the added `m_closing` guard.
    ''' </summary>
    Private Sub tbbHScale_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tbbHScale.Click
        If m_closing Then Return

        If Not m_chts(m_pCht).initialized Then Return

        xShowScaleForm(TriState.True, TriState.False)
        xUpdateScaleFormValuesH()
    End Sub

    Private Sub tbbSaveImage_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tbbSaveImage.Click, ctxItemSaveChart.Click
        xSaveChartImageAs()
    End Sub

    Private Sub tbbTextNote_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tbbTextNote.Click, ctxItemTextNote.Click
        xOptionsDialog(1)
    End Sub

    Private Sub tbbUndo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tbbUndo.Click
        xUndo()
    End Sub

    ''' <summary>
    ''' Same action as the V key, with the added `m_closing` guard.
    ''' </summary>
    Private Sub tbbVScale_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tbbVScale.Click
        If m_closing Then Return

        If Not m_chts(m_pCht).initialized Then Return

        xShowScaleForm(TriState.False, TriState.True)
        xUpdateScaleFormValuesV()
    End Sub

End Class
