''' <summary>
''' Tests the options dialog and the About box as the main window opens them. RunOptions shows the
''' dialog through the window's own xOptionsDialog and runs the test's action inside it once it is
''' visible. The action must end with OK or Cancel, or the modal showing never returns. The tests
''' check that Cancel leaves the window's CPrefs as it was, that OK applies the changes to the chart
''' and saves them, that the text note reaches every chart, and that the requested tab is on top at
''' each showing.
''' </summary>
Public Class DialogTests

    ''' <summary>Runs the dialog as the form does, acting in it once it is shown.</summary>
    Private Sub RunOptions(ByVal f As _frm_BenchViewer, ByVal tab As Integer, ByVal act As Action(Of frmPlotOptions))
        ' The window keeps one dialog in a field and shows it again each time, so the handler has
        ' to be removed after the showing.
        Dim dlg As frmPlotOptions = DirectCast(Field(f, "m_frmPlotOptions"), frmPlotOptions)
        ' Shown comes only once in a form's life; VisibleChanged comes at each ShowDialog
        Dim h As EventHandler = Sub(s, e)
                                    ' BeginInvoke queues the action on the UI thread, so it runs
                                    ' from the modal loop after the dialog's own VisibleChanged
                                    ' handler has chosen the tab. The check on Visible skips the
                                    ' event raised when the dialog hides.
                                    If dlg.Visible Then dlg.BeginInvoke(act, dlg)
                                End Sub
        AddHandler dlg.VisibleChanged, h
        ' Returns once the action has closed the dialog, so values set inside the action can be
        ' asserted afterwards.
        Call_(f, "xOptionsDialog", tab)
        RemoveHandler dlg.VisibleChanged, h
    End Sub

    <Fact>
    Public Sub PreferencesOkAppliesAndCancelDropsTheChanges()
        Dim f As _frm_BenchViewer = OpenForm(100)
        Try
            ' frames all of one length: the preview still draws its dots
            Call_(f, "xFileOpen", WriteBench("even frametimes.csv", Enumerable.Range(0, 100).Select(Function(i) i * 10.0)))
            Dim prefs As CPrefs = DirectCast(Field(f, "m_prefs"), CPrefs)
            prefs.ShowFileStats = True
            prefs.scheme.Scheme = CColorScheme.eColorSchemes.esTan
            Dim dots As Boolean
            RunOptions(f, 0, Sub(d)
                                 d.cboScheme.SelectedIndex = CInt(CColorScheme.eColorSchemes.esGreen)
                                 Using bm As New Bitmap(d.picPreview.Width, d.picPreview.Height)
                                     ' DrawToBitmap raises picPreview's Paint, which draws the
                                     ' preview in the scheme just chosen.
                                     d.picPreview.DrawToBitmap(bm, New Rectangle(Point.Empty, bm.Size))
                                     Dim data As Integer = New CColorScheme With {.Scheme = CColorScheme.eColorSchemes.esGreen}.colorData.ToArgb()
                                     ' True if any pixel has exactly the green scheme's data
                                     ' colour.
                                     dots = Enumerable.Range(0, bm.Width).Any(Function(x) Enumerable.Range(0, bm.Height).Any(Function(y) bm.GetPixel(x, y).ToArgb() = data))
                                 End Using
                                 d.chkShowFileStats.Checked = False
                                 d.btnCancel.PerformClick()
                             End Sub)
            Assert.True(dots)
            ' Cancel left the window's prefs as they were set above.
            Assert.Equal(CColorScheme.eColorSchemes.esTan, prefs.scheme.Scheme)
            Assert.True(prefs.ShowFileStats)

            RunOptions(f, 0, Sub(d)
                                 Assert.Equal(0, d.tabOptions.SelectedIndex)
                                 d.cboScheme.SelectedIndex = CInt(CColorScheme.eColorSchemes.esBlue)
                                 d.chkShowFileStats.Checked = False
                                 d.btnOK.PerformClick()
                             End Sub)
            Assert.Equal(CColorScheme.eColorSchemes.esBlue, prefs.scheme.Scheme)
            Assert.False(prefs.ShowFileStats)
            Assert.Equal(CColorScheme.eColorSchemes.esBlue, Chart(f).colorScheme)
            ' statsEnabled follows ShowFileStats.
            Assert.False(Chart(f).statsEnabled)
            ' and they were saved
            Dim saved As New CPrefs
            saved.RegLoad("", "")
            Assert.Equal(CColorScheme.eColorSchemes.esBlue, saved.scheme.Scheme)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub TextNoteReachesTheCharts()
        Dim f As _frm_BenchViewer = OpenForm(100)
        Try
            RunOptions(f, 1, Sub(d)
                                 Assert.Equal(1, d.tabOptions.SelectedIndex)
                                 d.chkShowFileNote.Checked = True
                                 d.txtFileNote.Text = "driver 1.2" & vbCrLf & "low settings"
                                 d.btnOK.PerformClick()
                             End Sub)
            ' Each chart in m_chts gets the note, line break included.
            For Each c As CBenchChart In DirectCast(Field(f, "m_chts"), CBenchChart())
                Assert.True(c.showMessage)
                Assert.Equal("driver 1.2" & vbCrLf & "low settings", c.message)
            Next
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub TheNotePageIsOnTopWhenTheDialogComesBackOnIt()
        Dim f As _frm_BenchViewer = OpenForm(100)
        Try
            ' A first showing on the preferences tab, so that on the next showing the dialog has
            ' to move to the note tab.
            RunOptions(f, 0, Sub(d) d.btnCancel.PerformClick())
            Dim noteShown, prefsShown As Boolean
            RunOptions(f, 1, Sub(d)
                                 ' Only the page on top reports itself visible.
                                 noteShown = d.tabNote.Visible
                                 prefsShown = d.tabPrefs.Visible
                                 d.btnCancel.PerformClick()
                             End Sub)
            Assert.True(noteShown)
            Assert.False(prefsShown)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AboutBoxShowsTheProductInTheSchemeColour()
        Dim f As _frm_BenchViewer = NewForm()
        Try
            DirectCast(Field(f, "m_prefs"), CPrefs).scheme.Scheme = CColorScheme.eColorSchemes.esRed
            Click(f, "tbbAbout_Click", Nothing)
            Dim box As AboutBox1 = Application.OpenForms.OfType(Of AboutBox1)().Single()
            Assert.Equal("Frafs Bench Viewer", box.lblProductName.Text)
            Assert.Contains(GetType(AboutBox1).Assembly.GetName().Version.ToString(), box.lblVersion.Text)
            ' The red scheme shows the product name in OrangeRed.
            Assert.Equal(Color.OrangeRed, box.lblProductName.ForeColor)
            box.btnOK.PerformClick()
            ' OK closes the box.
            Assert.Empty(Application.OpenForms.OfType(Of AboutBox1)())
        Finally
            f.Close()
        End Try
    End Sub

End Class
