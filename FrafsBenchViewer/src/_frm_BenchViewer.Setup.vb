'
' _frm_BenchViewer
'
' Chart viewer for Fraps temporal benchmark files.
'
' indenting: 4 spaces, 100+ columns
' tab conversion: spaces, abs(4)
'
' use ChartType to set scale types for the specific chart type, since the Scale objects below 
'   contain ranges for both the horizontal and vertical scales.
' if m_pCht holds the chart type currently being displayed, then 
'   use m_chts(m_pCht) for a pointer to the currently visible chart.
'
' on form open & resize:
'   Stage 1: loads and displays the chart as a high-speed, low-quality GDI1 image.
'   Stage 2: if default chart is not currently showing, re-draws in high quality GDI+ 
'     The purpose of this is to avoid needless redraws of the chart.
'
' User options are saved/loaded by the CPrefs class.
'
'
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports Shell32

Partial Friend Class _frm_BenchViewer
    Inherits System.Windows.Forms.Form

    ' ===========================================================================================
    ' controls
    ' ===========================================================================================

    ' ===========================================================================================
    ' member data
    ' ===========================================================================================

    ' current bench file

    ' charts display our data for us
    ' *after charts have been initialized, m_chts can be used to access them
    ''' <summary>
    ''' The declared bound is the last index, so this holds three charts at 0 to 2. Because m_pCht
    ''' is used directly as the index, the slot order filled in the constructor must agree with the
    ''' eCharts values.
    ''' </summary>
    Private m_chts(2) As CBenchChart           ' avail chart types & msg indices
    Private m_pCht As eCharts = eCharts.ecTime ' currently visible chart,  as an index into m_chts()

    ' timer actions
    Private m_pAction As eTimerActions = eTimerActions.etNone

    ' current textbox focus, for copy/paste

    ' flags
    Private m_closing As Boolean = False
    Private m_cancel As Boolean = False
    Private m_running As Boolean = False

    ' tooltips, etc
    Private m_tip As New ToolTip

    ' mouse input modes
    Private m_mouseMode As eMouseModes = eMouseModes._default
    ''' <summary>
    ''' This is used as a stack, so earlier modes can be restored in reverse order.
    ''' </summary>
    Private m_modestack As New LinkedList(Of eMouseModes)    ' <- stack of previous m_mouseMode settings

    ' active rectangle
    Private m_pRect As eMouseRects = eMouseRects._none
    ''' <summary>
    ''' The declared bound is the last index, so this holds four rectangles at 0 to 3.
    ''' </summary>
    Private m_rects(3) As RectangleF

    ' toolbar mouse-move mode
    Private m_showMouseRects As Boolean = False
    Private m_InMouseDownX As Boolean = False
    Private m_InMouseDownY As Boolean = False

    ' recently opened files
    Private m_recent As New List(Of ToolStripMenuItem)(4)

    ' in-memory copy of preferences
    Private m_prefs As New CPrefs

    ' ring mouse event buffer
    Private m_bufMouse As New CFrRingbuf_MouseEvents(MOUSELASTCOUNT)
    ''' <summary>
    ''' The stopwatch starts when the fields are initialised, before the constructor body runs.
    ''' </summary>
    Private m_stopwatch As Stopwatch = Stopwatch.StartNew()

    ' ===========================================================================================
    ' method: frmViewer      constructor
    ' ===========================================================================================

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Initialize NetText
        sT_Init()

        ' create an instance of the bench file object
        m_file = New CBenchFile

        ' ...and the free-floating chart object
        m_chtTime = New CBenchChart
        m_chtRank = New CBenchChart
        m_chtFPS = New CBenchChart

        ' preferences dialog
        m_frmPlotOptions = New frmPlotOptions

        ' This renderer is set on ToolStripManager, so it applies to every ToolStrip in the
        ' program whose RenderMode is ManagerRenderMode, not just this form's.
        ToolStripManager.Renderer = New ToolStripProfessionalRenderer(New CToolbarColors1)

        ' init chart objects - okay to put this here since InitializeComponent has been called
        m_chtTime = New CBenchChart(CBenchChart.eChartTypes.ctTime, picTime, sT_("Time"))
        ' All three charts are given picTime, so they share one picture box. m_pCht decides which
        ' of them is the one in view.
        m_chtFPS = New CBenchChart(CBenchChart.eChartTypes.ctFPS, picTime, sT_("FPS"))
        m_chtRank = New CBenchChart(CBenchChart.eChartTypes.ctRank, picTime, sT_("Rank"))

        ' keep track of all charts, chart types
        m_chts(eCharts.ecTime) = m_chtTime
        m_chts(eCharts.ecFPS) = m_chtFPS
        m_chts(eCharts.ecRank) = m_chtRank

        ' set startup chart
        m_pCht = eCharts.ecTime

        ' link charts together
        m_chtTime.AddSister(m_chtFPS)
        m_chtFPS.AddSister(m_chtTime)

        ' translate language items
        ' ------------------------------------------
        With Me
            .Text = My.Application.Info.ProductName
            .grpVScale.Text = sT_("Set Vertical Scale:")                 ' Set the Vertical Scale:
            .grpVScaleBtnOK.Text = sT_("OK")
            .grpVScaleLbl0.Text = sT_("Drag mouse in left margin %nor type in boxes") ' Drag mouse in left margin %nor type in boxes 
            .grpHScale.Text = sT_("Set Horizontal Scale:")
            .grpHScaleBtnOK.Text = sT_("OK")
            .grpHScaleLbl0.Text = sT_("Drag mouse in lower margin %nor type in boxes") ' Drag mouse in lower margin %nor type in boxes 
            .grpHScaleLbl1.Text = sT_("Start Frame:")
            .grpHScaleLbl2.Text = sT_("Stop Frame:")
            .grpHScaleLbl3.Text = sT_("Start Time:")
            .grpHScaleLbl4.Text = sT_("Stop Time:")
            .tbTime.Text = sT_("Time")                                      ' Time
            .tbTime.ToolTipText = sT_("Show frame render times [F5]")      ' Show frame render times [F5]
            .tbFPS.Text = sT_("FPS")                                        ' FPS
            .tbFPS.ToolTipText = sT_("Show virtual frames per second [F6]") ' Show virtual frames per second [F6]
            .tbRank.Text = sT_("Rank")                                      ' Rank
            .tbRank.ToolTipText = sT_("Show frames sorted from fastest to slowest [F7]") ' Show frames sorted from fastest to slowest [F7]
            .tbbExploreBench2.ToolTipText = sT_("Open the Fraps benchmark folder [B]") ' Open the Fraps benchmark folder [B]
            .tbbExploreItem1.Text = sT_("Open Fraps benchmark folder...")  ' Open Fraps benchmark folder...
            .tbbExploreItem2.Text = sT_("Browse for a folder...")        ' Browse for a folder...

            ' update recent file lists
            ' -----------------------------------------------
            .tbbExploreRecent1.Tag = RECENT_NULLFILE                     ' tag the menu items
            .tbbExploreRecent2.Tag = RECENT_NULLFILE
            .tbbExploreRecent3.Tag = RECENT_NULLFILE
            .tbbExploreRecent4.Tag = RECENT_NULLFILE
            ' The order in which items are added to m_recent is the order of the recent-file slots
            ' in the menu.
            m_recent.Add(.tbbExploreRecent1)                             ' <- keep in our member variable for later
            m_recent.Add(.tbbExploreRecent2)
            m_recent.Add(.tbbExploreRecent3)
            m_recent.Add(.tbbExploreRecent4)
            UpdateRecentFiles("", .tbbExploreSep1, m_recent, "", "", False, True, 42)
            ' -----------------------------------------------

            .ctxItemSaveChart.Text = sT_("Save chart as...")
            .ctxItemCopyChart.Text = sT_("Copy Chart")
            .ctxItemOptions.Text = sT_("Preferences...")
            .tbbSaveImage.ToolTipText = sT_("Save chart as image to disk [S]") ' Save chart as image to disk [S]
            .tbbCopyImage.ToolTipText = sT_("Copy chart as image to clipboard [Ctl+C]") ' Copy chart as image to clipboard [Ctl+C]
            .tbbCopyText.ToolTipText = sT_("Copy chart text to clipboard [Ctl+R]") ' Copy chart text to clipboard [Ctl+R]
            .tbbUndo.ToolTipText = sT_("Previous zoom or trim [Ctl+Z]")  ' Previous zoom or trim [Ctl+Z]
            .tbbHScale.ToolTipText = sT_("Set Horizontal Scale [H]")     ' Set Horizontal Scale [H]
            .tbbVScale.ToolTipText = sT_("Set Vertical Scale [V]")       ' Set Vertical Scale [V]
            .tbbOptions.ToolTipText = sT_("Preferences [P]")             ' Preferences [P]
            .tbbTextNote.ToolTipText = sT_("Text notes [T]")             ' Text notes [T]
            .tbbAbout.ToolTipText = sT_("About %1...", My.Application.Info.ProductName) ' About %1...
            .statusMenuSmall.Text = sT_("Small (%1x%2)", stdSizeSmall_Width, stdSizeSmall_Height) ' Small (XXXxXXX)
            .statusMenuLarge.Text = sT_("Large (%1x%2)", stdSizeLarge_Width, stdSizeLarge_Height) ' Large (XXXxXXX)
            .statusMenuMaximize.Text = sT_("Maximize")                   ' Maximize
            .statusMenuRestore.Text = sT_("Restore")                     ' Restore
            .statusMenuMaximize.Visible = False                          ' maxRestore is set at open, but for now lets hide the item
            .statusMenuRestore.Visible = False

            ' saftey first
            .btnEnter.Left = -100
            .btnEnter.Anchor = AnchorStyles.Top Or AnchorStyles.Left
            ' At 16 ms the timer ticks at most about 62 times a second (1000 / 16 = 62.5). Ticks
            ' are not handled until the form's message loop runs, so nothing fires during
            ' construction.
            .Timer1.Interval = 16
            .Timer1.Enabled = True
        End With
        ' ------------------------------------------

    End Sub

    ' ===========================================================================================
    ' method: colorScheme
    ' ===========================================================================================

    Public Property colorScheme() As CColorScheme.eColorSchemes
        Get
            Return m_prefs.scheme.Scheme
        End Get
        Set(ByVal value As CColorScheme.eColorSchemes)
            ' Scheme is assigned before any colour is read, so the group boxes pick up the new
            ' scheme's colours rather than the old ones.
            With m_prefs.scheme
                ' set color scheme
                .Scheme = value

                ' update forms
                grpHScale.BackColor = .colorBgGradEnd
                grpVScale.BackColor = .colorBgGradEnd
            End With
        End Set
    End Property

    ' ===========================================================================================
    ' method: btnEnter_Click
    '
    '   Goal: toggle form maximize
    '
    ' ===========================================================================================

    Private Sub btnEnter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEnter.Click
        ' The shutdown guard returns once FormClosing has started, so no control is touched while
        ' the form is going away.
        If m_closing Then Exit Sub

        ' An open scale box takes Enter as its OK. Otherwise Enter toggles the maximized state.
        If grpVScale.Visible Then
            grpVScaleBtnOK.PerformClick()
        ElseIf grpHScale.Visible Then
            grpHScaleBtnOK.PerformClick()
        Else
            xToggleMaximized()
        End If
    End Sub

    ' ===========================================================================================
    ' method: ContextMenuStrip1_Opening
    '
    '   Goal: disable the context menu options if the current format is not a chart.
    '
    ' ===========================================================================================

    Private Sub ContextMenuStrip1_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) _
                                                                                        Handles ContextMenuStrip1.Opening
        With Me
            ' AndAlso makes sure initialized is only read when m_file exists. With no file loaded,
            ' both save and copy are disabled.
            Dim b As Boolean = Not m_file Is Nothing AndAlso m_file.initialized

            .ctxItemSaveChart.Enabled = b
            .ctxItemCopyChart.Enabled = b
        End With
    End Sub

    ' ===========================================================================================
    ' method: ctxMenu_DropDownOpening
    '
    '   Goal: scroll to the selected scale setting
    '
    ' ===========================================================================================

    Private Sub ctxMenu_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) _
                                                    Handles ctxItemStdH.DropDownOpening, ctxItemStdV.DropDownOpening
        If m_closing Then Exit Sub

        xShowScaleForm(TriState.[False], TriState.[False])
    End Sub

    ' ===========================================================================================
    ' method: ctxItemHScale_Click
    '
    '   Goal: resize the horizontal scale based on context menu selection
    '
    ' ===========================================================================================

    Private Sub ctxItemHScale_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
                                                    Handles ctxItemStdH_Long.Click, ctxItemStdH_Med.Click, ctxItemStdH_Short.Click
        If m_closing Then Exit Sub

        ' invalid option?
        If Not m_chts(m_pCht).initialized Then Exit Sub

        ' set the new scale!
        Dim duration As Double ' ms of file time from the first visible frame
        With Me
            If sender Is .ctxItemStdH_Long Then
                ' Long: 10 minutes
                duration = 600000
            ElseIf sender Is .ctxItemStdH_Med Then
                ' Medium: 1 minute
                duration = 60000
            ElseIf sender Is .ctxItemStdH_Short Then
                ' Short: 10 seconds
                duration = 10000
            Else
                DebugAssert(False, "ctxItemHScale_Click: invalid option")
                Exit Sub
            End If
        End With
        Dim chart As CBenchChart = m_chts(m_pCht)
        chart.AddUndo(True)
        chart.trimXMax = m_file.FrameFromTime(m_file.frameTime(chart.visibleFrameMin) + duration) / (m_file.count - 1)
        HScrollCht.LargeChange = chart.visibleFrameMax - chart.visibleFrameMin
        HScrollCht.Value = chart.visibleFrameMin
        xRefreshPicturebox(chart.pictureBoxCtl)
    End Sub

    ' ===========================================================================================
    ' method: ctxItemVScale_Click
    '
    '   Goal: resize the vertical scale
    '
    ' ===========================================================================================

    Private Sub ctxItemVScale_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
                                                    Handles ctxItemStdV_Max480.Click, ctxItemStdV_Max120.Click, _
                                                    ctxItemStdV_Min30.Click, ctxItemStdV_Min10.Click
        If m_closing Then Exit Sub

        ' invalid option?
        If Not m_chts(m_pCht).initialized Then Exit Sub

        ' set the new scale!
        Dim chart As CBenchChart = m_chts(m_pCht)
        chart.AddUndo(False)
        With Me
            If sender Is .ctxItemStdV_Max480 Then
                ' 480 max
                chart.visibleFPSMax = 480
            ElseIf sender Is .ctxItemStdV_Max120 Then
                ' 120 max
                chart.visibleFPSMax = 120
            ElseIf sender Is .ctxItemStdV_Min30 Then
                ' max time is that of 30 FPS
                chart.visibleDiffTimeMax = Fps2Time(30)
            ElseIf sender Is .ctxItemStdV_Min10 Then
                ' max time is that of 10 FPS
                chart.visibleDiffTimeMax = Fps2Time(10)
            Else
                DebugAssert(False, "ctxItemVScale_Click: invalid option")
            End If
        End With
        xRefreshPicturebox(chart.pictureBoxCtl)
    End Sub

    ' ===========================================================================================
    ' method: evtErrorMessage
    '
    ' ===========================================================================================

    Private Sub evtErrorMessage(ByVal s As String) Handles m_chtTime.ErrorMessage, m_chtRank.ErrorMessage, _
                                                           m_chtFPS.ErrorMessage, m_file.ErrorMessage
        ' In debug runs, every error from the charts or the file stops at this assert. The message
        ' still reaches the status bar afterwards.
        DebugAssert(False, "evtErrorMessage: " & s)
        xSetStatus(s, -1, False)
    End Sub

    ' ===========================================================================================
    ' method: evtStatusMessage
    '
    ' ===========================================================================================

    Private Sub evtStatusMessage(ByVal s As String, ByVal progress As Single, ByRef Cancel As Boolean) _
                                                                            Handles m_file.StatusMessage
        ' Cancel is ByRef and is only ever set to True here, never cleared. A cancel the raiser
        ' already asked for is left alone, and once the form starts closing every status callback
        ' asks the load to stop.
        If m_cancel Then
            Cancel = True
        End If
        xSetStatus(s, progress, False)
    End Sub

    ' ===========================================================================================
    ' method: frm_Activated
    '
    '   Goal: update the graph if the user has changed plots
    '
    ' ===========================================================================================

    Private Sub frm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If m_closing Then Exit Sub

        ' The visible chart is redrawn each time the form regains focus.
        xRefreshPicturebox(m_chts(m_pCht).pictureBoxCtl)
    End Sub

    ' ===========================================================================================
    ' Opens files drag-n-dropped into the client area.
    ' ===========================================================================================

    Private Sub frm_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        If m_closing Then Exit Sub

        ' Only file drops show the copy cursor. The status line is cleared so an old message does
        ' not sit beside a new drop.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
            xSetStatus("", -1, False)
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub frm_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        If m_closing Then Exit Sub

        ' bring our form to the top
        Activate()

        ' hmm, msdn claims e.Data.GetData(...) may be an array of files , so just pick the first one for now...
        For Each pathname As String In e.Data.GetData(DataFormats.FileDrop)
            xFileOpen(pathname)
            Exit For
        Next
    End Sub

    ' ===========================================================================================
    ' member method: frm_FormClosing
    '
    '   Goal: on closing, stop the timer and save the form position
    '
    ' ===========================================================================================

    Private Sub frm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' If an earlier handler already cancelled the close, nothing is torn down or saved, so the
        ' form stays fully usable.
        If e.Cancel Then Exit Sub

        ' These flags are set before the timer stops. Handlers that check m_closing bail out from
        ' here on, and m_cancel makes evtStatusMessage ask a running file load to stop.
        m_closing = True
        m_cancel = True

        ' stop the timer
        Timer1.Enabled = False

        ' save our current form position 
        ' ------------------------------------------
        RegSaveFormPosition(Me, True, "")
        ' ------------------------------------------
    End Sub


End Class
