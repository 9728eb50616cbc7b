Option Compare Text
Option Explicit On

''' <summary>
''' Preferences and text-note dialog. It works on its own copy of the preferences, so Cancel
''' leaves the caller's CPrefs as it was.
''' </summary>
Partial Friend Class frmPlotOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The dialog's working copy of the preferences. Init overwrites it from the caller's prefs,
    ''' and CopyPrefsTo fills it from the controls and then copies it out, so nothing reaches the
    ''' caller until CopyPrefsTo is called.
    ''' </summary>
    Private m_prefs As New CPrefs
    ''' <summary>
    ''' Nothing when Init got no file or an uninitialized one; xUpdatePreview then hides picPreview,
    ''' and picPreview_Paint draws nothing.
    ''' </summary>
    Private m_preview As CSimpleChart
    ''' <summary>
    ''' Set by Init and applied in frm_VisibleChanged at each showing, because the same dialog
    ''' instance can be shown again.
    ''' </summary>
    Private m_initialTab As Integer

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' translate language items
        With Me
            .Text = sT_("Preferences")
            .tabPrefs.Text = sT_("Preferences")
            .tabNote.Text = sT_("Text note")
            .lblScheme.Text = sT_("Color scheme:")
            ' Each item's position is taken as the CColorScheme.eColorSchemes value (Init,
            ' CopyPrefsTo and xUpdatePreview cast between the two), so this order has to follow
            ' the enum's.
            .cboScheme.Items.AddRange(New Object() {sT_("Tan"), sT_("Red"), sT_("Green"), sT_("Blue"), sT_("Gray")})
            .chkAutoOpenFolder.Text = sT_("Open benchmark folder at start")
            .chkXFrames.Text = sT_("Frame numbers on the x axis")
            .chkShowFileName.Text = sT_("Show file name")
            .chkShowFileStats.Text = sT_("Show statistics")
            .chkLimitFileStats.Text = sT_("Limit statistics")
            .lblReferenceFps.Text = sT_("Reference FPS lines:")
            .chkParseHeaderRow.Text = sT_("File has a header row")
            .chkParseIgnoreErrors.Text = sT_("Ignore invalid lines")
            .lblParseTimeColumn.Text = sT_("Time column (0 = first):")
            .lblParseTimeScale.Text = sT_("Time scale (x ms):")
            .lblParseStartEvent.Text = sT_("Start at frame:")
            .chkShowFileNote.Text = sT_("Show the note on the chart")
            .btnOK.Text = sT_("OK")
            .btnCancel.Text = sT_("Cancel")
        End With
    End Sub

    ''' <summary>
    ''' Shows a copy of prefs in the controls; InitialTab 0 is the preferences, 1 the text note.
    ''' </summary>
    Public Sub Init(ByVal file As CBenchFile, ByVal prefs As CPrefs, ByVal InitialTab As Integer)
        ' Copied first, so each Init throws away edits that an earlier cancelled showing left in
        ' the controls, and the controls below read the caller's values.
        prefs.CopyTo(m_prefs)

        m_preview = Nothing
        If file IsNot Nothing AndAlso file.initialized Then
            ' The preview gets its own list of the file's frame times, file(0) to file(count - 1),
            ' sized to count up front.
            Dim data As New List(Of Double)(file.count)
            For i As Integer = 0 To file.count - 1
                data.Add(file(i))
            Next
            m_preview = New CSimpleChart(data)
        End If

        With m_prefs
            ' Setting the index raises SelectedIndexChanged and so xUpdatePreview, which is why
            ' m_preview is built above. When the index stays the same the event is not raised, and
            ' the call at the end covers that case.
            cboScheme.SelectedIndex = CInt(.scheme.Scheme)
            chkAutoOpenFolder.Checked = .AutoOpenFolder
            chkXFrames.Checked = .XFrames
            chkShowFileName.Checked = .ShowFileName
            chkShowFileStats.Checked = .ShowFileStats
            chkLimitFileStats.Checked = .LimitFileStats
            ' NumericUpDown values are Decimal; a value outside the control's Minimum to Maximum
            ' range throws here.
            numReferenceFps1.Value = CDec(.ReferenceFps1)
            numReferenceFps2.Value = CDec(.ReferenceFps2)
            chkParseHeaderRow.Checked = .ParseHeaderRow
            chkParseIgnoreErrors.Checked = .ParseIgnoreErrors
            numParseTimeColumn.Value = .ParseTimeColumn
            ' Shown as text and parsed back with SafeDouble in CopyPrefsTo.
            txtParseTimeScale.Text = CStr(.ParseTimeScale)
            numParseStartEvent.Value = .ParseStartEvent
            chkShowFileNote.Checked = .ShowFileNote
            txtFileNote.Text = .FileNote
        End With
        ' Not applied here: frm_VisibleChanged selects the tab once the dialog is on screen.
        m_initialTab = InitialTab
        xUpdatePreview()
    End Sub

    ' The tab is chosen once the dialog is visible: chosen while it is hidden, Mono leaves the
    ' page of the earlier showing on top.
    Private Sub frm_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.VisibleChanged
        If Visible Then tabOptions.SelectedIndex = m_initialTab
    End Sub

    ''' <summary>
    ''' Takes the controls' values into the dialog's preferences and copies them to prefs.
    ''' </summary>
    Public Sub CopyPrefsTo(ByVal prefs As CPrefs)
        With m_prefs
            .scheme.Scheme = CType(cboScheme.SelectedIndex, CColorScheme.eColorSchemes)
            .AutoOpenFolder = chkAutoOpenFolder.Checked
            .XFrames = chkXFrames.Checked
            .ShowFileName = chkShowFileName.Checked
            .ShowFileStats = chkShowFileStats.Checked
            .LimitFileStats = chkLimitFileStats.Checked
            .ReferenceFps1 = CSng(numReferenceFps1.Value)
            .ReferenceFps2 = CSng(numReferenceFps2.Value)
            .ParseHeaderRow = chkParseHeaderRow.Checked
            .ParseIgnoreErrors = chkParseIgnoreErrors.Checked
            .ParseTimeColumn = CInt(numParseTimeColumn.Value)
            .ParseTimeScale = SafeDouble(txtParseTimeScale.Text, .ParseTimeScale)
            .ParseStartEvent = CInt(numParseStartEvent.Value)
            .ShowFileNote = chkShowFileNote.Checked
            .FileNote = txtFileNote.Text
        End With
        ' The caller's CPrefs changes only here, after m_prefs has been brought up to date from
        ' every control.
        m_prefs.CopyTo(prefs)
    End Sub

    Private Sub cboScheme_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboScheme.SelectedIndexChanged
        xUpdatePreview()
    End Sub

    Private Sub picPreview_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles picPreview.Paint
        ' Painting is handed to the preview chart, which draws on the box's Graphics; with no
        ' preview nothing is drawn.
        If m_preview IsNot Nothing Then m_preview.Paint(e.Graphics)
    End Sub

    Private Sub xUpdatePreview()
        picPreview.Visible = m_preview IsNot Nothing
        ' SelectedIndex is -1 while no scheme is chosen, as it is right after the constructor
        ' fills the list, so there is no colour to apply.
        If m_preview Is Nothing OrElse cboScheme.SelectedIndex < 0 Then Return
        m_preview.colorScheme = CType(cboScheme.SelectedIndex, CColorScheme.eColorSchemes)
        ' Invalidate makes the box repaint through picPreview_Paint in the new scheme.
        picPreview.Invalidate()
    End Sub

End Class
