''' <summary>
''' Drives the viewer form's standard horizontal and vertical scale handlers and its undo key, then
''' checks the visible window of the active chart, and checks time-to-frame lookup in a file that
''' starts at a time of day. Each form test opens a generated frametimes file with OpenForm, reads
''' the active chart through Chart(f), and closes the form in Finally so the next test starts with a
''' fresh window. Handlers are invoked by name through reflection, not by clicking real menu items.
''' </summary>
Public Class ScaleMenuTests

    <Fact>
    Public Sub StandardHScalesSetTheVisibleDuration()
        ' Steady(3000) spans 299 ten-frame groups of 130 ms plus nine 10 ms steps, 38960 ms in
        ' all, so a 10 s window is a real zoom.
        Dim f As _frm_BenchViewer = OpenForm(3000)
        Try
            Dim c As CBenchChart = Chart(f)
            Dim file As CBenchFile = c.file
            Assert.True(f.ctxItemStdH.Available AndAlso f.ctxItemStdV_Min30.Available)
            Click(f, "ctxItemHScale_Click", f.ctxItemStdH_Short)
            Dim span As Double = file.frameTime(c.visibleFrameMax) - file.frameTime(c.visibleFrameMin)
            ' The window ends on a frame boundary, so its span can miss 10000 ms by up to one gap
            ' between frames, and the longest gap in Steady data is 40 ms.
            Assert.InRange(span, 10000 - 40, 10000 + 40)
            Assert.Equal(c.visibleFrameMin, f.HScrollCht.Value)
            Click(f, "ctxItemHScale_Click", f.ctxItemStdH_Long)
            ' The long span is expected to reach the file's last frame, index count - 1.
            Assert.Equal(file.count - 1, c.visibleFrameMax)
            ' Ctrl+Z undoes the long scale and must bring back the 10 s window that was set before
            ' it.
            Key(f, Keys.Control Or Keys.Z)
            Assert.InRange(file.frameTime(c.visibleFrameMax) - file.frameTime(c.visibleFrameMin), 10000 - 40, 10000 + 40)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub StandardVScalesSetTheTopOfTheTimeAndFpsCharts()
        Dim f As _frm_BenchViewer = OpenForm(300)
        Try
            Dim before As Double = Chart(f).visibleDiffTimeMax
            Click(f, "ctxItemVScale_Click", f.ctxItemStdV_Min30)
            ' A 30 fps floor becomes a frame-time top of 1000 / 30 ≈ 33.333 ms, compared to three
            ' decimals.
            Assert.Equal(1000.0 / 30, Chart(f).visibleDiffTimeMax, 3)
            Key(f, Keys.Control Or Keys.Z)
            Assert.Equal(before, Chart(f).visibleDiffTimeMax)
            ' F6 switches to the FPS chart, and Chart(f) reads m_pCht again on each call, so the
            ' next check is made on that chart.
            Key(f, Keys.F6)
            Click(f, "ctxItemVScale_Click", f.ctxItemStdV_Max120)
            Assert.Equal(120.0F, Chart(f).visibleFPSMax)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub FrameFromTimeFindsTheFrameWhenTheFileStartsAtATimeOfDay()
        Dim file As New CBenchFile
        ' The file name carries a time of day after 20:00, and the InitFromFile arguments are
        ' passed as they stand.
        file.InitFromFile(WriteBench("game 2026-12-15 20-31-44-12 frametimes.csv", Steady(500)), True, 1, False, False, True, 0, 1.0)
        file.SetStartTime()
        ' 20 × 3600000 ms is 20 hours, so the start time must be counted from midnight and not
        ' from zero.
        Assert.True(file.StartTime > 20 * 3600000.0)
        Assert.Equal(250, file.FrameFromTime(file.frameTime(250)))
        ' Frame 0's time plus 1.0E+9 ms lies far past the end of a 500-frame file and must map to
        ' the last frame.
        Assert.Equal(file.count - 1, file.FrameFromTime(file.frameTime(0) + 1.0E+9))
    End Sub

End Class

''' <summary>
''' Checks that the B key, the explore menu item and the auto-open preference each start the file
''' manager on the benchmark folder named in the registry. A shell script named explorer, put first
''' on PATH, stands in for the file manager and appends its argument to a log that the tests read.
''' </summary>
Public Class BenchFolderTests

    ''' <summary>Puts a file manager on PATH that records the folder it is asked to open.</summary>
    Friend Shared Function FakeExplorer() As String
        Dim bin As String = IO.Path.Combine(Dir, "bin")
        IO.Directory.CreateDirectory(bin)
        Dim log As String = IO.Path.Combine(Dir, "explorer.log")
        ' The log is deleted first, so Opened sees only launches made after this call.
        IO.File.Delete(log)
        ' The script appends its first argument as one line per launch. It is a shell script with
        ' an execute bit, so this helper works only on a Unix-like system.
        IO.File.WriteAllText(IO.Path.Combine(bin, "explorer"), "#!/bin/sh" & vbLf & "echo ""$1"" >> '" & log & "'" & vbLf)
        Process.Start("chmod", "+x " & IO.Path.Combine(bin, "explorer")).WaitForExit()
        ' The folder is prepended only once, so repeated calls do not keep growing PATH.
        If Not Environment.GetEnvironmentVariable("PATH").StartsWith(bin) Then
            Environment.SetEnvironmentVariable("PATH", bin & ":" & Environment.GetEnvironmentVariable("PATH"))
        End If
        Return log
    End Function

    Friend Shared Function Opened(ByVal log As String) As String
        For i As Integer = 1 To 50
            ' The file manager runs as a separate process, so the log is polled 50 times at 100
            ' ms, about 5 s. The result is the trimmed log text, or "" if nothing arrives.
            If IO.File.Exists(log) AndAlso IO.File.ReadAllText(log).Length > 0 Then Return IO.File.ReadAllText(log).Trim()
            Threading.Thread.Sleep(100)
        Next
        Return ""
    End Function

    ''' <summary>A benchmark folder named by the capture tool's registry value, none chosen by hand.</summary>
    Private Shared Function CaptureToolFolder() As String
        Dim bench As String = IO.Path.Combine(Dir, "benchmarks")
        IO.Directory.CreateDirectory(bench)
        ' An empty saved benchmarkfolder setting leaves the registry value written next as the
        ' folder the test expects.
        SaveSetting("Frafs Bench Viewer", "\", "benchmarkfolder", "")
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Fraps3", "Benchmark Directory", bench)
        Return bench
    End Function

    <Fact>
    Public Sub BAndTheMenuOpenTheCaptureToolsBenchmarkFolder()
        Dim log As String = FakeExplorer()
        Dim bench As String = CaptureToolFolder()
        Dim f As _frm_BenchViewer = NewForm()
        Try
            Key(f, Keys.B)
            Assert.Equal(bench, Opened(log))
            ' The log is cleared between the two launches so the second Opened sees only the
            ' menu's launch.
            IO.File.Delete(log)
            Click(f, "tbbExploreItem1_Click", f.tbbExploreItem1)
            Assert.Equal(bench, Opened(log))
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub TheBenchmarkFolderOpensAtStartWhenThePreferenceSaysSo()
        Dim log As String = FakeExplorer()
        Dim bench As String = CaptureToolFolder()
        Dim prefs As New CPrefs
        prefs.RegLoad("", "")
        prefs.AutoOpenFolder = True
        ' The preference is loaded, changed and saved before the form is created, so the new form
        ' starts with AutoOpenFolder on.
        prefs.RegSave("", "")
        ' started with no file argument (the test host's own arguments left out)
        GetType(Microsoft.VisualBasic.ApplicationServices.ConsoleApplicationBase).GetProperty("InternalCommandLine", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(
            FrafsBenchViewer.My.MyProject.Application, New ObjectModel.ReadOnlyCollection(Of String)(New String() {}))
        Dim f As _frm_BenchViewer = NewForm()
        Try
            Dim sw As Stopwatch = Stopwatch.StartNew()
            ' Pumps UI messages for 1.5 s so any start-up work the form queued can run before the
            ' log is read.
            While sw.ElapsedMilliseconds < 1500
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            End While
            Assert.Equal(bench, Opened(log))
        Finally
            f.Close()
        End Try
    End Sub

End Class
