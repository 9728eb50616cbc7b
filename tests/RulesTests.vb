''' <summary>
''' Unit tests of the rules under the viewer: frame statistics, the general and fast file parsers,
''' the ring buffer, path shortening, number and time formatting and their parsers, reference-line
''' labels on the charts, and preferences saved to and loaded from the registry. Most tests build
''' their data in code, so each expected number can be traced from the input.
''' </summary>
Public Class RulesTests

    <Fact>
    Public Sub StatisticsOfASmallFile()
        ' 100 frame times: 90 of 10 ms, 9 of 20 ms and one of 100 ms
        Dim times As New List(Of Double) From {0}
        For i As Integer = 1 To 100
            ' Frame i = 50 takes 100 ms, the other 9 multiples of 10 take 20 ms, and the remaining
            ' 90 take 10 ms, so the last stamp is 900 + 180 + 100 = 1180.
            times.Add(times.Last() + If(i = 50, 100.0, If(i Mod 10 = 0, 20.0, 10.0)))
        Next
        Dim file As New CBenchFile
        file.InitFromFile(WriteBench("stats.csv", times), True, 1, False, False, False, 0, 1.0)
        Dim s As CBenchStats = file.GetStats(0, file.count - 1)
        Assert.Equal(100, s.iCount)
        ' the span from the first to the last kept time stamp (1180 - 10) over the 99 frame times in it
        Assert.Equal(1170.0 / 99, s.avgTime, 6)
        ' with 100 frames the 1% and 0.1% times are the slowest frame
        Assert.Equal(100.0, s.r1PctTime)
        Assert.Equal(100.0, s.r1PmilTime)
        ' Frames 0 to 48 stop before the 100 ms frame, so their slowest is a 20 ms one.
        Assert.Equal(20.0, file.GetStats(0, 48).r1PctTime)
        ' The 10 frames over 10 ms count as long, a share of 0.1 of the 100.
        Assert.Equal(10, s.iCountLong)
        Assert.Equal(0.1F, s.fPctLong, 4)
        Assert.Equal(100.0, s.rDiffMax)
        ' Frames 40 to 60 include the 100 ms frame.
        Assert.Equal(100.0, file.GetStats(40, 60).rDiffMax)
    End Sub

    <Fact>
    Public Sub GeneralParserTakesTheTimeColumnSkipsBadLinesAndWaitsForTheStartEvent()
        Dim lines As New Text.StringBuilder()
        For i As Integer = 0 To 59
            ' Lines look like "x;100;400"; column 2 (the third) holds i × 20, so every frame time
            ' is 20 ms.
            lines.AppendLine("x;" & (i * 5).ToString() & ";" & (i * 20).ToString())
            ' After frame 30 come two invalid lines: one with too few fields and one whose time
            ' column is not a number.
            If i = 30 Then lines.AppendLine("bad;line").AppendLine("x;10;oops")
        Next
        Dim path As String = IO.Path.Combine(Dir, "semi.txt")
        IO.File.WriteAllText(path, lines.ToString().Replace(";", ","))
        Dim file As New CBenchFile
        ' No header row, time column 2, invalid lines skipped, start at frame 10.
        file.InitFromFile(path, False, 2, False, False, True, 10, 1.0)
        Assert.True(file.initialized)
        ' frames 10 to 59 kept: 49 frame times of 20 ms
        Assert.Equal(49, file.count)
        Assert.Equal(20.0, file(0))
        Assert.Equal(220.0, file.frameTime(0) - file.StartTime)
        ' without ignoring, the bad line is refused
        Dim strict As New CBenchFile
        strict.InitFromFile(path, False, 2, False, False, False, 0, 1.0)
        Assert.False(strict.initialized)
    End Sub

    <Fact>
    Public Sub FastParserSkipsTheHeaderAndHonoursStartEventAndMinimum()
        Dim file As New CBenchFile
        ' Starting at 50 of 100 stamps leaves 50 stamps, which give 49 frame times.
        file.InitFromFrapsFile(WriteBench("fast frametimes.csv", Steady(100)), 50)
        Assert.True(file.initialized)
        Assert.Equal(49, file.count)
        Assert.Equal("fast", file.filename)
        ' Starting at 68 leaves 32 stamps and 31 frame times, one under the minimum, so the file
        ' is refused.
        file.InitFromFrapsFile(WriteBench("fast frametimes.csv", Steady(100)), 68)
        Assert.False(file.initialized)
    End Sub

    <Fact>
    Public Sub RingBufferWrapsRound()
        Dim rb As New CFrRingbuf(Of Integer)(4)
        For i As Integer = 1 To 3
            Assert.True(rb.Append(i) OrElse i = 4)
        Next
        ' After three appends the buffer refuses another.
        Assert.False(rb.Append(9))
        rb.AppendOver(4)
        ' AppendOver still writes: the contents end as 2, 3, 4, 5, with the oldest value, 1,
        ' overwritten.
        rb.AppendOver(5)
        Assert.Equal(4UI, rb.count)
        Assert.Equal(2, rb.PeekFirst())
        Assert.Equal(5, rb.PeekLast())
        Assert.Equal(4, rb.PeekPrev())
        Dim v As Integer
        Assert.True(rb.PopFirst(v))
        Assert.Equal(2, v)
        rb.Clear()
        Assert.Equal(0UI, rb.count)
    End Sub

    <Fact>
    Public Sub PathEllipsesShortenTheMiddleFolders()
        Assert.Equal("C:\a\b.csv", PathEllipses2("C:\a\b.csv", 40))
        ' The root, the first folder, the last folder and the file stay, and the middle becomes
        ' "..."; the result is 24 characters, within 26.
        Assert.Equal("C:\Games\...\bench\x.csv", PathEllipses2("C:\Games\Fraps\long folder\bench\x.csv", 26))
        ' At 12 characters only the root and the file name fit, which makes exactly 12.
        Assert.Equal("C:\...\x.csv", PathEllipses2("C:\Games\Fraps\long folder\bench\x.csv", 12))
        ' A UNC path keeps its server; the result is 21 characters, within 22.
        Assert.Equal("\\srv\...\bench\x.csv", PathEllipses2("\\srv\share\deep\bench\x.csv", 22))
    End Sub

    <Fact>
    Public Sub StatisticsPanelFormats()
        modNetText.sT_Init() ' as the main window does
        Assert.Equal("5.12", DiffTimeFmt(5.123))
        Assert.Equal("51.2", DiffTimeFmt(51.23))
        Assert.Equal("512", DiffTimeFmt(512.3))
        ' From four digits on, values are written as whole numbers with a group separator.
        Assert.Equal("5,123", DiffTimeFmt(5123))
        ' Larger values use the engineering form with K.
        Assert.Equal(FormatEx(51234, "EngK", 3), DiffTimeFmt(51234))
        Assert.StartsWith("51.2", FormatEx(51234, "EngK", 3))
        ' 90250 ms is 1 minute and 30.25 seconds.
        Assert.Equal("1:30.25", FormatTimeInterval2(90250, 2))
        Assert.Equal("5.5 (sec)", FormatTimeInterval2(5500, 1, False, True))
        ' The hours form puts the fraction after the seconds.
        Assert.Equal("20:31:44.12", FormatTimeInterval2((20 * 3600 + 31 * 60 + 44) * 1000.0 + 120, 2, True, True))
        ' the fraction is cut, not rounded into the next second
        Assert.Equal("00:00:12.9", FormatTimeInterval2(12999.678, 1, True))
        ' the timespan keeps the second that its rounded fraction makes
        Assert.StartsWith("25.0 s", FormatTimeInterval(24983, 8, 1, True))
        Assert.StartsWith("1.0 s", FormatTimeInterval(970, 8, 1, True))
    End Sub

    <Fact>
    Public Sub EngineeringFormatsAndTheirParsers()
        Assert.Equal("1.5 T", FormatByteSize(1.5E+12, 1))
        ' 5E-09 is written as 5E-06 with the prefix m.
        Assert.Equal("5E-06 m", FormatEx(0.000000005, "EngK", 3))
        Assert.EndsWith("E+0", FormatEx(0, "Scientific"))
        ' an infinite time is written, not divided down for ever
        Assert.Contains("Infinity", DiffTimeFmt(Double.PositiveInfinity))
        Assert.Equal(0.000005, UnFormatEng("5 micro"), 12)
        Assert.Equal(0.005, UnFormatEng("5 m"), 12)
        ' Empty or unreadable text gives the default.
        Assert.Equal(7.0, UnFormatEng("", 7))
        Assert.Equal(7.0, UnFormatEng("abc", 7))
        Assert.Equal(500.0F, UnFormatByteSize("500"))
        ' K counts 1024: 200 × 1024 = 204800.
        Assert.Equal(204800.0F, UnFormatByteSize("200 K"))
        Assert.Equal(1024.0F, UnFormatByteSize("1 K"))
    End Sub

    <Fact>
    Public Sub ReferenceLinesAreLabelledWithTheirOwnValues()
        Dim file As New CBenchFile
        file.InitFromFile(WriteBench("ref.csv", Steady(200)), True, 1, False, False, False, 0, 1.0)
        ' The width measured here sets the strip of pixels compared below.
        Dim ft As New Font("Small Fonts", 6.75!)
        Dim cap As Size = TextRenderer.MeasureText("33.3 ms", ft)
        For Each t In {CBenchChart.eChartTypes.ctTime, CBenchChart.eChartTypes.ctFPS}
            Dim pic As New PictureBox With {.Size = New Size(400, 200)}
            Dim c As New CBenchChart(t, pic, "")
            c.InitFromFile(file)
            c.statsRefFps1 = 45
            c.statsRefFps2 = 0
            Dim drawn As New Bitmap(400, 200), wanted As New Bitmap(400, 200)
            Using g As Graphics = Graphics.FromImage(drawn)
                c.DrawScaleY(g)
            End Using
            ' the label sits at the right end of the line drawn for 45 fps (22.2 ms)
            Dim timeChart As Boolean = t = CBenchChart.eChartTypes.ctTime
            Dim top As Single = If(timeChart, CSng(c.visibleDiffTimeMax), c.visibleFPSMax)
            ' The line's height above the base: the 200 - 24 pixels scaled by its value over the
            ' top of the visible scale, that is 1000 / 45 = 22.2 ms on the time chart and 45 on
            ' the FPS chart.
            Dim lx As Single = (200 - 24) * CSng(If(timeChart, 1000 / 45.0F, 45.0F) / top)
            Using g As Graphics = Graphics.FromImage(wanted), b As New SolidBrush(New CColorScheme().colorTextMain)
                ' The expected label is drawn right-aligned 2 pixels from the edge and centred on
                ' the line, measured up from y = 184.
                g.DrawString(If(timeChart, "22.2 ms", "45 fps"), ft, b, CSng(400 - cap.Width - 2), (200 - 16) - CInt(lx) - 0.5F * cap.Height)
            End Using
            ' Only the label strip at the right is compared, so lines drawn elsewhere do not
            ' count.
            For x As Integer = 400 - cap.Width - 2 To 399
                For y As Integer = 0 To 199
                    Assert.Equal(wanted.GetPixel(x, y), drawn.GetPixel(x, y))
                Next
            Next
        Next
    End Sub

    <Fact>
    Public Sub PreferencesComeBackFromTheRegistryColoursIncluded()
        Dim p As New CPrefs
        p.scheme.Scheme = CColorScheme.eColorSchemes.esGreen
        p.scheme.colorHatch = Color.FromArgb(255, 1, 2, 3)
        p.ReferenceFps1 = 45
        p.ReferenceFps2 = 47.5
        p.XCustomTime = TimeSpan.FromMilliseconds(1500)
        p.ParseStartEvent = 20
        p.ParseStartEventEnable = True
        p.ShowFileNote = True
        p.ParseTimeScale = 0.5
        p.ShowFileName = False
        p.FileNote = "note"
        ' Saved under "FbvTests", not the "" that the window tests load.
        p.RegSave("FbvTests", "")
        Dim q As New CPrefs
        q.RegLoad("FbvTests", "")
        Assert.Equal(CColorScheme.eColorSchemes.esGreen, q.scheme.Scheme)
        ' Compared as ARGB values, since Color equality also compares how a colour was made.
        Assert.Equal(Color.FromArgb(255, 1, 2, 3).ToArgb(), q.scheme.colorHatch.ToArgb())
        Assert.Equal(45.0F, q.ReferenceFps1)
        Assert.Equal(47.5F, q.ReferenceFps2)
        Assert.Equal(1500.0, q.XCustomTime.TotalMilliseconds)
        Assert.Equal(20, q.ParseStartEvent)
        Assert.True(q.ParseStartEventEnable)
        Assert.True(q.ShowFileNote)
        Assert.Equal(0.5, q.ParseTimeScale)
        Assert.False(q.ShowFileName)
        Assert.Equal("note", q.FileNote)
    End Sub

End Class
