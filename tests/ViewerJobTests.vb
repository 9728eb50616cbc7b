''' <summary>
''' Exercises the viewer form's job handlers: chart switching, zoom with undo, panning keys, the
''' scale boxes, clipboard copy and PNG save, chart resizing, saved window position, the
''' recent-folder menu and UI language files. Private handlers and fields are reached through the
''' TestUtil reflection helpers, and charts are read via m_chts and m_pCht. The undo history is
''' measured by UndoCount, which sums two private lists. Several tests start the form a second time
''' to check what the first run saved, so the order of Close and NewForm matters.
''' </summary>
Public Class ViewerJobTests

    ''' <summary>
    ''' Sums the entries of both undo lists, so a test can tell whether an action recorded a new
    ''' step.
    ''' </summary>
    Private Shared Function UndoCount(ByVal c As CBenchChart) As Integer
        Return DirectCast(Field(c, "m_undoListX"), ICollection).Count + DirectCast(Field(c, "m_undoListY"), ICollection).Count
    End Function

    <Fact>
    Public Sub F5F6F7AndTheToolbarSwitchCharts()
        Dim f As _frm_BenchViewer = NewForm()
        Try
            ' F6 before a file is open leaves the chart buttons to the first load
            Key(f, Keys.F6)
            Call_(f, "xFileOpen", WriteBench("form frametimes.csv", Steady(200)))
            Assert.True(f.tbTime.Enabled AndAlso f.tbFPS.Enabled AndAlso f.tbRank.Enabled)
            ' each chart button shows its word: some pixel inside it has the text colour
            Using bm As New Bitmap(f.ToolStrip1.Width, f.ToolStrip1.Height)
                f.ToolStrip1.DrawToBitmap(bm, New Rectangle(Point.Empty, bm.Size))
                For Each b As ToolStripButton In {f.tbTime, f.tbFPS, f.tbRank}
                    Dim r As Rectangle = b.Bounds
                    ' Scans every pixel in the button's bounds for an exact ARGB match with its
                    ' ForeColor, and uses the button name as the failure message.
                    Assert.True(Enumerable.Range(r.Left, r.Width).Any(Function(x) Enumerable.Range(r.Top, r.Height).Any(Function(y) bm.GetPixel(x, y).ToArgb() = b.ForeColor.ToArgb())), b.Name)
                Next
            End Using
            Key(f, Keys.F6)
            Assert.Equal(CBenchChart.eChartTypes.ctFPS, Chart(f).chartType)
            Assert.True(f.tbFPS.Checked)
            Key(f, Keys.F7)
            Assert.Equal(CBenchChart.eChartTypes.ctRank, Chart(f).chartType)
            ' The rank chart hides the standard horizontal scale item that the time chart shows.
            Assert.False(f.ctxItemStdH.Available)
            Click(f, "tbTime_Click", f.tbTime)
            Assert.Equal(CBenchChart.eChartTypes.ctTime, Chart(f).chartType)
            Assert.True(f.tbTime.Checked AndAlso Not f.tbRank.Checked)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ZoomInOutAndUndo()
        Dim f As _frm_BenchViewer = OpenForm(2000)
        Try
            Dim c As CBenchChart = Chart(f)
            Dim full As Integer = c.visibleFrameMax - c.visibleFrameMin
            Key(f, Keys.Add)
            Key(f, Keys.Add)
            Dim zoomed As Integer = c.visibleFrameMax - c.visibleFrameMin
            Assert.True(zoomed < full)
            ' the window's end read as a fraction of the file and set again stays where it is
            Dim zoomedMax As Integer = c.visibleFrameMax
            ' Assigning the property to itself converts the window's end into a time and back, and
            ' the frame must not move.
            c.visibleTimeMax = c.visibleTimeMax
            Assert.Equal(zoomedMax, c.visibleFrameMax)
            Key(f, Keys.Subtract)
            Assert.True(c.visibleFrameMax - c.visibleFrameMin > zoomed)
            Key(f, Keys.Control Or Keys.Z)
            Assert.Equal(zoomed, c.visibleFrameMax - c.visibleFrameMin)
            ' the statistics follow the restored window
            Dim stat As CBenchStats = DirectCast(Field(c, "m_stat"), CBenchStats)
            ' The statistics object's frame range must match the restored window, not the
            ' zoomed-out one.
            Assert.Equal(c.visibleFrameMin, stat.iFrMin)
            Assert.Equal(c.visibleFrameMax, stat.iFrMax)
            Key(f, Keys.Control Or Keys.Z)
            Key(f, Keys.Control Or Keys.Z)
            ' The two remaining undos reverse the two zoom-ins, which empties the history and
            ' disables tbbUndo.
            Assert.Equal(full, c.visibleFrameMax - c.visibleFrameMin)
            Assert.False(f.tbbUndo.Enabled)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AnotherFileStartsWithNothingToUndo()
        Dim f As _frm_BenchViewer = OpenForm(3000)
        Try
            Key(f, Keys.Add)
            Key(f, Keys.End)
            Key(f, Keys.Add)
            Call_(f, "xFileOpen", WriteBench("other frametimes.csv", Steady(400)))
            ' Loading another file must drop the three steps recorded on the first file.
            Assert.False(Chart(f).canUndo)
            Key(f, Keys.Control Or Keys.Z)
            ' Ctrl+Z with nothing to undo must leave the new file's first window, whose end the
            ' test pins at frame 398.
            Assert.Equal(398, Chart(f).visibleFrameMax)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub TheFpsChartFollowsTheTimeChartsWindow()
        Dim f As _frm_BenchViewer = OpenForm(3000)
        Try
            ' Index 1 is read directly, not through m_pCht, so this chart stays the FPS chart
            ' while the time chart is active.
            Dim fps As CBenchChart = DirectCast(Field(f, "m_chts"), CBenchChart())(1)
            Key(f, Keys.Add)
            Key(f, Keys.Subtract)
            Assert.Equal(0, fps.visibleFrameMin)
            ' After one zoom in and one zoom out, the FPS chart covers the whole file again.
            Assert.Equal(fps.file.count - 1, fps.visibleFrameMax)
            Key(f, Keys.H)
            f.grpHScaleTxt1.Text = "500"
            ' The text is set directly, and then the KeyPress handler is called with a digit, as
            ' if one had been typed.
            Call_(f, "grpHScaleTxt1_KeyPress", f.grpHScaleTxt1, New KeyPressEventArgs("0"c))
            Click(f, "grpHScaleBtnOK_Click", f.grpHScaleBtnOK)
            Assert.Equal(500, fps.visibleFrameMin)
            ' Setting the time chart's start frame to 500 moves the FPS chart's start to the same
            ' frame, and its end matches the time chart's end.
            Assert.Equal(Chart(f).visibleFrameMax, fps.visibleFrameMax)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub TypedArrowKeysPageKeysHomeAndEndPanAZoomedChart()
        Dim f As _frm_BenchViewer = OpenForm(2000)
        Try
            Dim c As CBenchChart = Chart(f)
            ' Four zoom steps make the window narrow enough that Home, End and the page keys move
            ' it.
            For i As Integer = 1 To 4
                Key(f, Keys.Add)
            Next
            Key(f, Keys.Home)
            Assert.Equal(0, c.visibleFrameMin)
            ' Sent through btnEnter, the arrow goes through pre-processing and WndProc as a typed
            ' key would, not straight into the KeyDown handler.
            TypeKey(f.btnEnter, Keys.Right)
            Dim right As Integer = c.visibleFrameMin
            Assert.True(right > 0)
            Key(f, Keys.PageDown)
            Assert.True(c.visibleFrameMin > right)
            Key(f, Keys.End)
            Assert.Equal(c.file.count - 1, c.visibleFrameMax)
            Dim atEnd As Integer = c.visibleFrameMin
            Key(f, Keys.PageUp)
            Assert.True(c.visibleFrameMin < atEnd)
            Dim back As Integer = c.visibleFrameMin
            TypeKey(f.btnEnter, Keys.Left)
            Assert.True(c.visibleFrameMin < back)
            ' with the scroll bar focused, one key is one zoom step
            Dim undos As Integer = UndoCount(c)
            TypeKey(f.HScrollCht, Keys.Add)
            ' One key typed on the scroll bar must add exactly one undo entry.
            Assert.Equal(undos + 1, UndoCount(c))
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ScaleBoxesApplyTypedValuesAndEscapeClosesThem()
        Dim f As _frm_BenchViewer = OpenForm(500)
        Try
            Dim c As CBenchChart = Chart(f)
            Key(f, Keys.H)
            Assert.True(f.grpHScale.Visible)
            f.grpHScaleTxt1.Text = "100"
            Call_(f, "grpHScaleTxt1_KeyPress", f.grpHScaleTxt1, New KeyPressEventArgs("0"c))
            Click(f, "grpHScaleBtnOK_Click", f.grpHScaleBtnOK)
            Assert.Equal(100, c.visibleFrameMin)
            ' The scroll bar value follows the new start frame.
            Assert.Equal(100, f.HScrollCht.Value)
            Assert.False(f.grpHScale.Visible)
            ' the same value again leaves no undo entry
            Dim undos As Integer = UndoCount(c)
            Key(f, Keys.H)
            f.grpHScaleTxt1.Text = "100"
            Call_(f, "grpHScaleTxt1_KeyPress", f.grpHScaleTxt1, New KeyPressEventArgs("0"c))
            Click(f, "grpHScaleBtnOK_Click", f.grpHScaleBtnOK)
            ' No undo entry is added when the start frame applied equals the current one.
            Assert.Equal(undos, UndoCount(c))

            Key(f, Keys.V)
            ' Opening the vertical box hides the horizontal one.
            Assert.True(f.grpVScale.Visible AndAlso Not f.grpHScale.Visible)
            f.grpVScaleTxt2.Text = "20"
            Call_(f, "grpVScaleTxt2_KeyPress", f.grpVScaleTxt2, New KeyPressEventArgs("0"c))
            Click(f, "grpVScaleBtnOK_Click", f.grpVScaleBtnOK)
            ' A 20 fps floor gives a frame-time top of 1000 / 20 = 50 ms.
            Assert.Equal(50.0, c.visibleDiffTimeMax, 3)

            Key(f, Keys.H)
            ' Escape closes an open scale box without applying it.
            Key(f, Keys.Escape)
            Assert.False(f.grpHScale.Visible)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub CopiesTheChartToTheClipboardAndSavesItAsPng()
        Dim f As _frm_BenchViewer = OpenForm(200)
        Try
            Clipboard.Clear()
            Key(f, Keys.Control Or Keys.C)
            Assert.True(Clipboard.ContainsImage())

            Dim png As String = IO.Path.Combine(Dir, "chart.png")
            IO.File.Delete(png)
            ' answer the save dialog once it is up: type the name and press Save
            Dim t As New Timer With {.Interval = 300}
            AddHandler t.Tick, Sub(s, e)
                                   ' The dialog is modal and the timer ticks on the UI thread
                                   ' while it runs, so it is found by its type name in the open
                                   ' forms.
                                   Dim dlg As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.GetType().Name = "DialogForm")
                                   If dlg Is Nothing Then Return
                                   ' The timer is stopped before the dialog is driven, so a later
                                   ' tick cannot drive it a second time.
                                   t.Stop()
                                   Dim all As New List(Of Control)
                                   ' The walk recurses into child controls because the name box
                                   ' and the Save button sit inside containers.
                                   Dim walk As Action(Of Control) = Sub(p)
                                                                        For Each ch As Control In p.Controls
                                                                            all.Add(ch)
                                                                            walk(ch)
                                                                        Next
                                                                    End Sub
                                   walk(dlg)
                                   ' The name box is found by the name the dialog proposes and is
                                   ' given the full path.
                                   all.OfType(Of ComboBox)().First(Function(x) x.Text = "form-Time.png").Text = png
                                   all.OfType(Of Button)().First(Function(x) x.Text = "Save").PerformClick()
                               End Sub
            t.Start()
            ' S shows the modal dialog, so Key returns only after the timer has pressed Save.
            Key(f, Keys.S)
            t.Dispose()
            Using img As Image = Image.FromFile(png)
                ' The saved width is picTime's width rounded down to a multiple of 4, for example
                ' 850 gives 848.
                Assert.Equal(f.picTime.Width - f.picTime.Width Mod 4, img.Width)
            End Using
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub StatusBarSizeMenuResizesTheChart()
        Dim f As _frm_BenchViewer = OpenForm(100)
        Try
            Click(f, "statusMenuSizer_Click", f.statusMenuSmall)
            ' Each size item sets picTime to a fixed size.
            Assert.Equal(New Size(640, 270), f.picTime.Size)
            Click(f, "statusMenuSizer_Click", f.statusMenuLarge)
            Assert.Equal(New Size(848, 384), f.picTime.Size)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub WindowPositionIsSavedOnCloseAndRestoredAtStart()
        Dim f As _frm_BenchViewer = NewForm()
        f.Location = New Point(40, 30)
        f.Size = New Size(700, 420)
        ' Closing the form saves its bounds, and the next NewForm restores them.
        f.Close()
        f = NewForm()
        Try
            Assert.Equal(New Point(40, 30), f.Location)
            ' The restored width may be up to 4 px smaller than the width that was set.
            Assert.InRange(f.Width, 696, 700)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub RecentFoldersJoinTheMenuOpenAgainAndDropWhenGone()
        Dim log As String = BenchFolderTests.FakeExplorer()
        Dim f As _frm_BenchViewer = NewForm()
        Try
            Dim a As String = IO.Path.Combine(Dir, "recentA"), b As String = IO.Path.Combine(Dir, "recentB")
            IO.Directory.CreateDirectory(a)
            IO.Directory.CreateDirectory(b)
            Call_(f, "xExploreRecent", b)
            Call_(f, "xExploreRecent", a)
            ' The newest folder comes first, so a, opened last, is entry 1 and b is entry 2.
            Assert.Equal(a, CStr(f.tbbExploreRecent1.Tag))
            Assert.Equal(b, CStr(f.tbbExploreRecent2.Tag))
            BenchFolderTests.Opened(log)
            ' The first Opened waits for the first log line, and the extra sleep lets the second
            ' launch write before the log is cleared.
            Threading.Thread.Sleep(500) ' both runs of the file manager have written
            IO.File.Delete(log)
            Click(f, "tbbExploreRecent_Click", f.tbbExploreRecent2)
            Assert.Equal(b, BenchFolderTests.Opened(log))
            ' opened again, b leads the list
            Assert.Equal(b, CStr(f.tbbExploreRecent1.Tag))
            ' A folder that no longer exists is dropped from the list when the form starts again.
            IO.Directory.Delete(a)
            f.Close()
            f = NewForm()
            Assert.Equal(b, CStr(f.tbbExploreRecent1.Tag))
            Assert.NotEqual(a, CStr(f.tbbExploreRecent2.Tag))
            ' clearing the list leaves nothing to come back
            Dim menus As List(Of ToolStripMenuItem) = DirectCast(Field(f, "m_recent"), List(Of ToolStripMenuItem))
            ' The flags are passed positionally. The test requires only that this call returns
            ' True and that, after the next call, the first entry holds RECENT_NULLFILE.
            Assert.True(UpdateRecentFiles("", f.tbbExploreSep1, menus, "", "", True, True, 42))
            UpdateRecentFiles("", f.tbbExploreSep1, menus, "", "", False, True, 42)
            Assert.Equal(RECENT_NULLFILE, CStr(f.tbbExploreRecent1.Tag))
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub UiTextsComeFromTheLangFolderBesideTheProgram()
        ' Language files are looked for in a Lang folder next to the program's assembly.
        Dim lang As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(_frm_BenchViewer).Assembly.Location), "Lang")
        IO.Directory.CreateDirectory(lang)
        IO.File.WriteAllText(IO.Path.Combine(lang, "language.ini"), "language=zz" & vbLf)
        ' One message id is translated, so the untranslated label checked below must keep its
        ' English text.
        IO.File.WriteAllText(IO.Path.Combine(lang, "zz-po.txt"), "msgid ""Set Vertical Scale:""" & vbLf & "msgstr ""Escala vertical:""" & vbLf)
        Dim f As _frm_BenchViewer = Nothing
        Try
            f = NewForm()
            Assert.Equal("Escala vertical:", f.grpVScale.Text)
            Assert.Equal("Start Frame:", f.grpHScaleLbl1.Text)
        Finally
            If f IsNot Nothing Then f.Close()
            IO.Directory.Delete(lang, True)
            ' The folder is removed and sT_Init runs again, so later tests see the default texts.
            modNetText.sT_Init()
        End Try
    End Sub

End Class
