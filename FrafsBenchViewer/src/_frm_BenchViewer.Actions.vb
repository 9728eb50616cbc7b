Imports FrafsBenchViewer.modNetText
Imports System.Drawing.Drawing2D
Imports System.IO
Imports FrafsBenchViewer.modDebug
Imports System.Runtime.InteropServices
Imports FrafsBenchViewer.modSafe

Partial Friend Class _frm_BenchViewer
    '--- Form variables
    Inherits Form

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        If m_closing Then Return

        With Me
            Select Case m_pAction
                Case eTimerActions.etNone
                Case eTimerActions.etExploreBench
                    Dim elapsed As Long = m_stopwatch.ElapsedMilliseconds
                    If elapsed >= m_stopwatch_due Then
                        .Timer1.Enabled = False
                        xExploreBench(False, True)
                        m_pAction = eTimerActions.etUpdateUI
                        .Timer1.Enabled = True
                        ' From here on the tick throttles UI updates: with elapsed at 100 ms and
                        ' TIMEOUT_UPDATE at 32, the next update runs no earlier than 132 ms.
                        m_stopwatch_due = elapsed + TIMEOUT_UPDATE
                    End If
                Case eTimerActions.etUpdateUI
                    Dim elapsed As Long = m_stopwatch.ElapsedMilliseconds
                    If elapsed >= m_stopwatch_due Then
                        If Me.grpHScale.Visible AndAlso m_mouseMode = eMouseModes.trimX Then
                            xUpdateScaleFormValuesH()
                        End If
                        m_stopwatch_due = elapsed + TIMEOUT_UPDATE
                    End If
                Case Else
                    .Timer1.Enabled = False
                    DebugAssert(False, "Timer1_Tick: bad arg " & m_pAction)
            End Select
        End With
    End Sub

    Private Sub xCopyChartImage()
        If m_closing Then Return

        xMouseModePush(eMouseModes.wait)
        Dim bm As Bitmap = Nothing
        Dim g As Graphics = Nothing
        Try
            Dim pic As PictureBox = m_chts(m_pCht).pictureBoxCtl
            With pic

                g = .CreateGraphics
                ' Both sides are rounded down to a multiple of 4. A 803 x 410 box gives an 800 x
                ' 408 bitmap, so up to 3 pixels on the right and bottom edges are left out.
                bm = New Bitmap(.Width - .Width Mod 4, .Height - .Height Mod 4, g)

                'note that this erases the background of the bitmap (or color it white?)
                .DrawToBitmap(bm, New Rectangle(0, 0, bm.Width, bm.Height))
                ' The clipboard may read the image after this returns (Mono does), so it gets a
                ' copy that the Finally block does not dispose.
                Clipboard.SetImage(CType(bm.Clone(), Image))
                xSetStatus(sT_("chart image is on the clipboard"), -1, False)
            End With
        Catch ex As Exception
            xSetStatus("unexpected error in CopyChart: " & ex.Message, -1, False)
        Finally
            SafeDispose(g)
            SafeDispose(bm)
            bm = Nothing
        End Try
        ' The exception is caught above, so the wait cursor is always popped.
        xMouseModePop()
    End Sub
    Private Sub xDrawMouseRects(ByRef g As Graphics, ByVal rect As eMouseRects)
        If m_closing Then Return
        If Not m_file.initialized Then Return

        Select Case rect
            ' Only the three resize handles get a hatch. Other areas draw nothing.
            Case eMouseRects.minH, eMouseRects.maxH, eMouseRects.maxV
                Dim myBrush As Brush = Nothing
                Try
                    myBrush = New HatchBrush(HatchStyle.LightUpwardDiagonal, Color.Transparent, colorTransparent(128, m_prefs.scheme.colorHatch))

                    Dim r As Rectangle
                    Select Case rect
                        Case eMouseRects.minH
                            With m_rects(eMouseRects.minH)
                                ' The single values are converted to whole pixels.
                                r = New Rectangle(.Left, .Top, .Width, .Height)
                            End With
                        Case eMouseRects.maxH
                            With m_rects(eMouseRects.maxH)
                                r = New Rectangle(.Left, .Top, .Width, .Height)
                            End With
                        Case eMouseRects.maxV
                            With m_rects(eMouseRects.maxV)
                                r = New Rectangle(.Left, .Top, .Width, .Height)
                            End With
                    End Select
                    g.FillRectangle(myBrush, r)
                Catch ex As Exception
                    DebugAssert(False, "unexpected error in xDrawMouseRects: " & ex.Message)
                Finally
                    SafeDispose(myBrush)
                End Try
        End Select
    End Sub


    Private Sub xDrawWelcomeMsg(ByRef g As Graphics, ByVal WelcomeMessage As String, ByVal FootnoteMessage As String)
        Dim cht As CBenchChart = m_chts(m_pCht)
        With cht.pictureBoxCtl
            Dim font As Font = Nothing
            Dim brush As Brush = Nothing
            Try
                Dim c1 As Color = m_prefs.scheme.colorTextMain
                Dim c2 As Color = m_prefs.scheme.colorTextLight
                Dim msgsz As Size 'pixel dimensions of message
                font = New Font("Arial", 12, FontStyle.Bold)
                brush = New SolidBrush(c2)
                Dim s As String = WelcomeMessage
                msgsz = TextRenderer.MeasureText(s, font)
                ' The message is centred horizontally. A width of 600 with 200-pixel text gives x
                ' = 200. Its bottom edge sits at the vertical centre.
                Dim x As Single = 0.5 * (.Width) - 0.5 * msgsz.Width
                Dim y As Single = 0.5 * (.Height) - msgsz.Height
                g.DrawString(s, font, brush, x, y)
                ' The first font is disposed here because the variable is reused. The Finally
                ' block disposes only the second one.
                font.Dispose()

                font = New Font("Arial", 9, FontStyle.Regular)
                s = FootnoteMessage
                msgsz = TextRenderer.MeasureText(s, font)
                ' The footnote is anchored to the lower-right corner, inside the plot margins.
                g.DrawString(s, font, brush, .Width - cht.plotMarginX1 - msgsz.Width, .Height - cht.plotMarginY - msgsz.Height)

            Catch ex As Exception
                xSetStatus("unexpected error in xDrawWelcomeMsg: " & ex.Message, -1, False)
            Finally
                SafeDispose(brush)
                SafeDispose(font)
            End Try
        End With
    End Sub
    Private Sub xOptionsDialog(ByVal InitialTab As Integer)
        If m_closing Then Return
        xSetStatus("", -1, False) 'remove any lingering status message
        xShowScaleForm(TriState.False, TriState.False) 'Hide the zoom window if its showing

        Dim timerwasenabled As Boolean = Timer1.Enabled
        Timer1.Enabled = False
        Try
            Dim cht As CBenchChart = m_chts(m_pCht)
            m_frmPlotOptions.Init(m_file, m_prefs, InitialTab)
            SetFormLocation(CType(m_frmPlotOptions, Form), Me.Location.X + 120, Me.Location.Y + 60, Integer.MinValue, Integer.MinValue)

            'need to force a refresh because of opaq transparency problem with drawing group panels in window
            xRefreshPicturebox(cht.pictureBoxCtl)

            m_frmPlotOptions.ShowDialog(Me)
            ' The Finally block still restores the timer on this early Return.
            If m_closing Then Return
            ' Cancel only repaints. OK copies the preferences, stores them and applies them before
            ' repainting.
            If m_frmPlotOptions.DialogResult = Windows.Forms.DialogResult.Cancel Then
                xRefreshPicturebox(cht.pictureBoxCtl)
            Else
                m_frmPlotOptions.CopyPrefsTo(m_prefs)

                'save to registry
                m_prefs.RegSave("", "")

                'resetting these values causes a chain reaction to update fields
                xSetPrefs()

                xRefreshPicturebox(cht.pictureBoxCtl)
            End If
        Catch ex As Exception
            DebugAssert(False, "unexpected error in xOptionsDialog: " & ex.Message)
        Finally
            Timer1.Enabled = timerwasenabled

        End Try
    End Sub
    Private Function xExploreBench(ByVal forceDialog As Boolean, Optional ByVal silentFail As Boolean = False, Optional ByVal saveAsDefault As Boolean = False, Optional ByVal Prompt As String = "") As String
        If m_closing Then Return ""
        xSetStatus("", -1, False) 'remove any lingering status message
        xShowScaleForm(TriState.False, TriState.False) 'Hide the zoom window if its showing

        Dim timerwasenabled As Boolean = Timer1.Enabled
        Timer1.Enabled = False

        Try
            ' The folder is looked up in order: the saved setting, then the capture tool's
            ' registry value (its fallback applies only when the value is missing), then the
            ' dialog. With silentFail, no dialog is shown.
            Dim path As String = GetSetting(My.Application.Info.ProductName, "\", "benchmarkfolder", "")
            If path Is Nothing OrElse Not My.Computer.FileSystem.DirectoryExists(path) Then
                path = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Fraps3", "Benchmark Directory", "C:\Fraps\benchmarks")
                If path Is Nothing OrElse Not My.Computer.FileSystem.DirectoryExists(path) Then
                    If silentFail Then Return ""
                    forceDialog = True
                End If
            End If

            If Prompt Is Nothing OrElse Prompt.Length = 0 Then Prompt = sT_("Browse for benchmark folder")
            If forceDialog Then 'always display a dialog if no path has been set
                Dim newpath As String = BrowseForFolders(Me, Prompt, BrowseConstants.BROWSE_DESKTOP, "", False)
                If newpath Is Nothing OrElse newpath.Length = 0 Then
                    ' Cancelling with saveAsDefault clears the saved folder, so later calls do not
                    ' reuse it.
                    If saveAsDefault Then SaveSetting(My.Application.Info.ProductName, "\", "benchmarkfolder", "")
                    Return ""
                End If
                path = newpath
            End If

            'NOTE: Developer's Collective say under WinVista, explorer.exe returns 0 even if it launched successfully
            If 0 = Shell("explorer """ & path & """", AppWinStyle.NormalFocus) Then
                Return ""
            End If
            If saveAsDefault Then
                SaveSetting(My.Application.Info.ProductName, "\", "benchmarkfolder", path)
            End If
            Return path

        Catch ex As Exception
            MsgBox("unexpected error: " & ex.Message)
            Return ""

        Finally
            ' This runs on every Return inside the Try, so the timer state is always put back.
            Timer1.Enabled = timerwasenabled

        End Try
    End Function
    Private Sub xExploreRecent(ByVal Path As String)
        ' A path is added to the recent list only when Shell returned a nonzero process ID.
        If 0 = Shell("explorer """ & Path & """", AppWinStyle.NormalFocus) Then
            'NOTE: Developer's Collective say under WinVista, explorer.exe returns 0 even if it launched successfully
            Return
        End If
        UpdateRecentFiles(Path, tbbExploreSep1, m_recent, "", "", False, True, 42)
    End Sub
    Private Sub xFileOpen(ByVal Path As String)
        If m_closing Then Return

        'suspend the timer and the timer-invoked events
        Dim timerwasenabled As Boolean = Timer1.Enabled
        ' The timer stays off while the file is parsed so that tick handlers do not run against a
        ' half-loaded file.
        Timer1.Enabled = False

        xMouseModePush(eMouseModes.wait)
        xResetForm()
        m_running = True

        m_file.InitFromFile(Path, m_prefs.ParseHeaderRow, m_prefs.ParseTimeColumn, False, False, m_prefs.ParseIgnoreErrors, m_prefs.ParseStartEvent, m_prefs.ParseTimeScale)
        m_running = False
        xMouseModePop()

        'restore the timer
        Timer1.Enabled = timerwasenabled

        ' With custom time enabled the offset is zeroed. Otherwise it starts at the file's first
        ' timestamp.
        If m_prefs.XCustomTimeEnable Then
            'something is wrong; we want to use their custom time setting IF the time is enabled, else just set it to zero
            'in order to maintain parity between frames
            m_prefs.XCustomTime = TimeSpan.FromMilliseconds(0)
        Else
            m_prefs.XCustomTime = TimeSpan.FromMilliseconds(m_file.StartTime)
        End If
        'make sure the start time is defined
        If m_file.initialized Then
            ' The start time is set before the charts copy their data from the file.
            m_file.SetStartTime()
            For Each c As CBenchChart In m_chts
                c.InitFromFile(m_file)
            Next


            'Put this info in the form
            With m_chts(m_pCht)
                Me.Text = m_file.filename & " - " & My.Application.Info.ProductName
                Try
                    'autosize the chart to the current data
                    xRefreshPicturebox(.pictureBoxCtl)

                    With Me
                        .btnEnter.Enabled = True
                        .tbbOptions.Enabled = True
                        .tbbTextNote.Enabled = True
                        .tbbCopyText.Enabled = True
                        .tbbCopyImage.Enabled = True
                        .tbbSaveImage.Enabled = True

                        ' Chart buttons are enabled and Time is checked only on the first
                        ' successful load. A later load keeps the user's chart choice.
                        If Not .tbTime.Checked AndAlso Not .tbFPS.Checked AndAlso Not .tbRank.Checked Then
                            .tbTime.Enabled = True
                            .tbFPS.Enabled = True
                            .tbRank.Enabled = True

                            .tbTime.Checked = True
                        End If

                        With Me.HScrollCht
                            .Minimum = 0
                            ' Frames are indexed from 0 to count - 1. WinForms lets the user
                            ' scroll only up to Maximum - LargeChange + 1.
                            .Maximum = m_file.count - 1
                            ' LargeChange is the visible span. Frames 100 to 400 give 300, and
                            ' Value starts at 100.
                            .LargeChange = m_chts(m_pCht).visibleFrameMax - m_chts(m_pCht).visibleFrameMin
                            .Value = m_chts(m_pCht).visibleFrameMin
                        End With
                        xSelectChart(eCharts.ecTime)
                        xSetStatus("", -1, False)
                    End With


                Catch ex As Exception
                    Dim msg As String = "unexpected error (5) in FileOpen: " & ex.Message
                    DebugAssert(False, msg)
                    xSetStatus(msg, -1, False)
                End Try
            End With
        End If
    End Sub
    Private Function xGetCursorFromImage(ByRef img As Image) As Cursor
        Dim bm As Bitmap = Nothing
        Try

            bm = New Bitmap(img)

            ' The bitmap can be disposed once the icon handle exists.
            Return New Cursor(bm.GetHicon())
        Catch ex As Exception
            DebugAssert(False, "Error in GetCursorFromImage: " & ex.Message)
            ' Callers always get a usable cursor, even on failure.
            Return Cursors.Default
        Finally
            SafeDispose(bm)
        End Try
    End Function
    Private Sub xMouseDownProcX(ByRef cht As CBenchChart, ByVal eX As Single, ByRef bRefresh As Boolean)
        If Not m_InMouseDownX Then Return
        ' The rank chart has no pan or horizontal trim.
        If m_pCht = eCharts.ecRank Then Return

        'check for pan
        '   NOTE: changing the chart's translation may induce aliasing effects on the waveform

        Dim eXvirtual As Single = m_bufMouse.PeekPrev.X
        If eX = eXvirtual Then Return

        'try when we translate the actual pixel to the frame value
        '-the first time through this function, when inmousedown set, it was set when the mouse was pressed
        '-if we move the mouse by more than one pixel, then m_InMouseDownLast is set to the previous location
        '-then, when the mouse moves back into this function, we need to calculate the previoius pixel location,
        'which is the same location we calculated when InMouseDown was set
        Dim f1 As Integer = cht.FrameFromPoint(eXvirtual)
        Dim f2 As Integer = cht.FrameFromPoint(eX)
        ' Pixels that map to the same frame give no pan or trim, so sub-frame mouse moves do
        ' nothing.
        If f2 = f1 Then Return

        Select Case m_pRect
            Case eMouseRects.main
                'do the pan
                '   record the old translation value so we know when it has changed
                If cht.zoomFactorX > 1.01 Then
                    ' f1 - f2 is negative when the mouse moves right. For example, f1 = 500 and f2
                    ' = 510 translate by -10 frames.
                    cht.SetTranslateX(f1 - f2, False)
                    ' The pan mode is pushed only once per drag, so the stack holds a single entry
                    ' to pop.
                    If m_mouseMode <> eMouseModes.pan Then
                        xMouseModePush(eMouseModes.pan)
                    End If
                    bRefresh = True
                End If

            Case eMouseRects.minH
                'calculate the new data location of the mouse
                If f2 = f1 Then Return
                Dim offs1 As Integer = cht.visibleFrameMin
                '-save for undo
                cht.AddUndo(True)
                ' Moving from frame 500 to frame 510 lowers the visible minimum by 10 frames. The
                ' chart may clamp the result, and the next line checks for that.
                cht.trimXMin = (offs1 + f1 - f2) / (cht.file.count - 1)
                ' An undo entry is pushed before every attempt, so an attempt that leaves the
                ' value unchanged must be undone here. Otherwise empty steps would build up in the
                ' undo list.
                If cht.visibleFrameMin = offs1 Then
                    'it didn't change; don't add an undo event
                    cht.Undo()
                Else
                    bRefresh = True
                End If

            Case eMouseRects.maxH
                'calculate the new data location of the mouse
                If f2 = f1 Then Return
                Dim offs2 As Integer = cht.visibleFrameMax
                '-save for undo
                cht.AddUndo(True)
                cht.trimXMax = (offs2 + f1 - f2) / (cht.file.count - 1)
                If cht.visibleFrameMax = offs2 Then
                    'it didn't change; don't add an undo event
                    cht.Undo()
                Else
                    bRefresh = True
                End If

        End Select
    End Sub
    Private Sub xMouseDownProcY(ByRef cht As CBenchChart, ByVal eY As Single, ByRef bRefresh As Boolean)
        If Not m_InMouseDownY Then Return


        Dim eYvirtual As Single = m_bufMouse.PeekPrev.Y
        If eY = eYvirtual Then Return

        Dim deltaY As Single
        Select Case m_pRect
            Case eMouseRects.maxV
                ' The drag is scaled to twice the rectangle height. With a height of 200 and a
                ' move of 10 pixels, deltaY = 0.1 and trimYMax grows by 10%.
                deltaY = 2 * (eY - eYvirtual) / (m_rects(eMouseRects.maxV).Height)

                ' Moves under 0.25% are ignored so that tiny jitters add no undo entries.
                If Math.Abs(deltaY) < 0.0025 Then Return

                Dim val1 As Single = cht.trimYMax
                cht.AddUndo(False)
                cht.trimYMax *= (1 + deltaY)
                ' A change below 1e-5 counts as no change, for example when the chart clamps the
                ' value. The entry just added is then removed.
                If Math.Abs(cht.trimYMax - val1) < 1E-05 Then
                    'nothing has changed, don't add an undo event
                    cht.Undo()
                Else
                    bRefresh = True
                End If

        End Select
    End Sub
    Private Sub xMouseModeSet(ByVal c As eMouseModes)
        If m_closing Then Return
        Dim pic As PictureBox = m_chts(m_pCht).pictureBoxCtl
        Select Case c
            Case eMouseModes.trimX
                pic.Cursor = xGetCursorFromImage(ImageList1.Images(4))
                xShowScaleForm(TriState.UseDefault, TriState.False)
            Case eMouseModes.trimY
                pic.Cursor = xGetCursorFromImage(ImageList1.Images(3))
                xShowScaleForm(TriState.False, TriState.UseDefault)
            Case eMouseModes.pan 'panning
                pic.Cursor = Cursors.NoMoveHoriz
                xShowScaleForm(TriState.False, TriState.False)
            Case eMouseModes.crosshairs
                pic.Cursor = Cursors.Cross
                xShowScaleForm(TriState.False, TriState.False)
            ' The wait mode leaves the scale boxes as they are. Every other mode sets their
            ' visibility.
            Case eMouseModes.wait
                pic.Cursor = Cursors.WaitCursor
            Case Else
                pic.Cursor = Cursors.Default
        End Select
        m_mouseMode = c
    End Sub
    Private Sub xMouseModePop()
        If m_closing Then Return

        ' An empty stack falls back to the default mode instead of failing.
        If m_modestack.Count = 0 Then
            xMouseModeSet(eMouseModes._default)
        Else
            xMouseModeSet(m_modestack.First.Value)
            m_modestack.RemoveFirst()
        End If
    End Sub
    Private Sub xMouseModePush(ByVal c As eMouseModes)
        ' When c is already current nothing is pushed, so the next Pop restores whatever mode was
        ' saved before.
        If c.Equals(m_mouseMode) Then Return
        m_modestack.AddFirst(m_mouseMode)
        xMouseModeSet(c)
    End Sub
    Private Sub xMouseModeReset()
        If m_closing Then Return
        m_modestack.Clear()
        xMouseModeSet(eMouseModes._default)
    End Sub
    Private Function xMouseRect(ByVal nX As Single, ByVal nY As Single) As eMouseRects
        ' Only the first four rectangles are tested, and the first match wins where they overlap.
        For i As Integer = eMouseRects._rect_first To eMouseRects._rect_last
            If m_rects(i).Contains(nX, nY) Then
                Return i
            End If
        Next

        ' A point outside all rectangles returns _none.
        Return eMouseRects._none
    End Function
    Private Sub xPaintHandler(ByRef pic As PictureBox, ByRef g As Graphics)
        If m_closing Then Return

        'draw the chart
        With m_chts(m_pCht)
            If Not m_file.initialized Then
                .DrawBG(g)
                xDrawWelcomeMsg(g, sT_("Drop a Fraps 'frametimes.csv' file on me to begin! %n"), sT_("(use ""Explore Fraps benchmark folder"" button)"))
            Else
                If Not .initialized Then
                    DebugAssert(False, "xPaintHandler: not initialized")
                Else
                    xRenderChart(m_chts(m_pCht), g)
                End If
            End If
        End With
    End Sub
    Private Sub xPan(ByVal LargeChange As Boolean, ByVal PanRight As Boolean)
        Dim c As CBenchChart = m_chts(m_pCht)
        'don't allow a pan if the waveform doesn't have anywhere to go
        If c.zoomFactorX < 1.01 Then Return
        If c.chartType = CBenchChart.eChartTypes.ctRank Then Return

        With Me.HScrollCht
            'change the scrollbar value
            If PanRight Then
                ' The result is clamped to the scrollbar range, so panning past either end stops
                ' at the edge.
                .Value = Math.Min(.Maximum, .Value + CInt(IIf(LargeChange, .LargeChange, .SmallChange)))
            Else
                .Value = Math.Max(.Minimum, .Value - CInt(IIf(LargeChange, .LargeChange, .SmallChange)))
            End If
        End With

        'update the chart
        c.SetTranslateX(HScrollCht.Value - c.visibleFrameMin, False)
        HScrollCht.Value = c.visibleFrameMin
        xRefreshPicturebox(c.pictureBoxCtl)
    End Sub
    Private Sub xRefreshPicturebox(ByRef pic As PictureBox)
        If m_closing Then Return

        ' A minimized window can have a zero-sized picture box, and a Bitmap with zero width
        ' throws.
        If Me.WindowState = FormWindowState.Minimized Then Return 'don't do any processing

        Dim c As CBenchChart = m_chts(m_pCht)

        If m_file Is Nothing OrElse Not m_file.initialized Then
            pic.Refresh()
            Return
        ElseIf c Is Nothing OrElse Not c.initialized Then
            pic.Refresh()
            Return
        End If
        '2. plot 'em
        Dim g As Graphics = Nothing
        ' The chart is drawn off-screen first. m_picBitmap is replaced only if rendering succeeds,
        ' so a failed render keeps the previous image.
        Dim bm As New Bitmap(pic.Width, pic.Height, Imaging.PixelFormat.Format32bppArgb)

        g = Graphics.FromImage(bm)

        With c
            Try
                xRenderChart(c, g) 'draws into the image

                'replace the image with the new one
                SafeDispose(m_picBitmap)
                m_picBitmap = bm

            Catch ex As Exception
                bm.Dispose()
                xSetStatus("unexpected error in RefreshPicturebox: " & ex.Message, -1, False)
            Finally
                g.Dispose()
            End Try

            '4. now that it's saved, refresh the display by invoking the OnPaint method
            pic.Refresh()    'invokes Paint event
            '5. the menus must be updated separately; take a guess at it
            Me.tbbUndo.Enabled = .canUndo
            '6. Update tooltips; is such -- wrong place for this
            xUpdateTooltip()
        End With
    End Sub
    Private Sub xRenderChart(ByRef cht As CBenchChart, ByRef g As Graphics)
        cht.DrawBG(g)

        ' The wait cursor is shown only for dense data (more than 100 frames per pixel) and never
        ' during a drag. The pop below uses the same test so the push and pop stay paired.
        If Not m_InMouseDownX AndAlso Not m_InMouseDownY AndAlso cht.framesPerPixel > 100 Then
            xMouseModePush(eMouseModes.wait)
        End If

        '1. mouse rects
        If m_showMouseRects Then
            xDrawMouseRects(g, m_pRect)
            Select Case m_pRect
                Case eMouseRects.minH, eMouseRects.maxH
                    ' Resizing handles get their scale box opened and updated while the mouse is
                    ' over them.
                    If Not Me.grpHScale.Visible Then xShowScaleForm(TriState.UseDefault, TriState.UseDefault)
                    xUpdateScaleFormValuesH()
                Case eMouseRects.maxV
                    If Not Me.grpVScale.Visible Then xShowScaleForm(TriState.UseDefault, TriState.UseDefault)
                    xUpdateScaleFormValuesV()
            End Select
        End If

        'draw the rest of the chart
        cht.DrawScaleX(g)
        cht.DrawData(g)
        cht.DrawScaleY(g)
        cht.DrawStats(g)

        If Not m_InMouseDownX AndAlso Not m_InMouseDownY AndAlso cht.framesPerPixel > 100 Then
            xMouseModePop()
        End If
    End Sub
    ''' <summary>
    ''' Clears the program to its natural state
    ''' </summary>
    Private Sub xResetForm()
        If m_closing Then Return

        m_file.Reset()

        'Clear the message
        xSetStatus("", -1, False)

        'Hide the zoom window if its showing
        xShowScaleForm(TriState.False, TriState.False)

        With Me
            .Text = My.Application.Info.ProductName
            ' Show makes sure the form is visible before the buttons are disabled and pending
            ' messages are handled.
            .Show()

            '1. Disable buttons and files options
            .btnEnter.Enabled = False
            '--ChartButtons
            '   Copy Text 
            .tbbCopyText.Enabled = False
            '   Copy Image 
            .tbbCopyImage.Enabled = False
            '   Save Image 
            .tbbSaveImage.Enabled = False
        End With
        m_cancel = False
        m_running = False
        ' Lets pending paint and input messages run so the cleared state is drawn before the long
        ' load.
        My.Application.DoEvents()

    End Sub
    Private Sub xSaveChartImageAs()
        If m_closing Then Return
        xMouseModePush(eMouseModes.wait)
        xShowScaleForm(TriState.False, TriState.False)

        Dim bm As Bitmap
        Dim cht As CBenchChart = m_chts(m_pCht)

        Dim pic As PictureBox = cht.pictureBoxCtl
        Dim g As Graphics = Nothing
        bm = Nothing
        Try
            With pic
                g = .CreateGraphics
                ' Same rounding as the clipboard copy: a 1001-pixel width becomes 1000.
                bm = New Bitmap(.Width - .Width Mod 4, .Height - .Height Mod 4, g)
                'note that this erases the background of the bitmap (or color it white?)
                .DrawToBitmap(bm, New Rectangle(0, 0, bm.Width, bm.Height))
            End With
        Catch ex As Exception
            xSetStatus("unexpected error in CopyChart: " & ex.Message, -1, False)
        Finally
            SafeDispose(g)
        End Try

        ' The wait cursor is removed before the save dialog opens.
        xMouseModePop()

        Dim dlg As New SaveFileDialog
        With dlg
            ' NOTE: If more than one file extension appears in this list, the first extension in the type list is used by default 

            dlg.Filter = sT_("PNG Image %1", "(*.png)|*.png")
            dlg.Title = sT_("Save Chart")
            ' The suggested name is the data file name, a dash, the chart caption and ".png".
            dlg.FileName = m_file.filename & "-" & cht.Caption & ".png"
            'Opening dialog is the prompting, so we don't prompt here
            If dlg.ShowDialog <> Windows.Forms.DialogResult.OK Then
                ' A cancelled dialog still has to dispose the captured bitmap.
                SafeDispose(bm)
                Return
            End If

            If m_closing Then Return
            Dim fileStream As FileStream = Nothing
            Try
                fileStream = dlg.OpenFile()

                bm.Save(fileStream, Imaging.ImageFormat.Png)
                xSetStatus(sT_("image saved to disk"), -1, False)

            Catch ex As Exception
                xSetStatus(sT_("Error saving to file: %1", ex.Message), -1, False)

            Finally
                ' The stream is closed whether or not the save succeeded.
                If fileStream IsNot Nothing Then fileStream.Close()
                SafeDispose(bm)
            End Try
        End With
    End Sub

End Class
