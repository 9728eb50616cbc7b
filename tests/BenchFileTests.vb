''' <summary>
''' Tests the reading of frame-time files, both through the main window and directly through
''' CBenchFile. The window tests reach its private fields and handlers by name through Field and
''' Call_, so renaming m_file, xFileOpen or frm_DragDrop breaks them. Each window test closes its
''' form in Finally, so a failed assertion leaves no window open. The CBenchFile tests check which
''' files are refused and with what message, how the time scale is applied, and that a Windows
''' shortcut leads to its target.
''' </summary>
Public Class BenchFileTests

    <Fact>
    Public Sub OpeningAFileShowsTheTimeChartAndItsStatistics()
        Dim f As _frm_BenchViewer = OpenForm(200)
        Try
            Dim file As CBenchFile = DirectCast(Field(f, "m_file"), CBenchFile)
            Assert.True(file.initialized)
            ' 200 time stamps give 199 frame times.
            Assert.Equal(199, file.count)
            Assert.Equal("form", file.filename)
            Assert.Equal("form - Frafs Bench Viewer", f.Text)
            Dim cht As CBenchChart = Chart(f)
            Assert.True(cht.initialized)
            Assert.Equal(CBenchChart.eChartTypes.ctTime, cht.chartType)
            Dim stats As CBenchStats = file.GetStats(0, file.count - 1)
            ' 199 frame times, 19 of them 40 ms; the average is the span from the first to the last
            ' time stamp over the 198 frame times it holds
            Assert.Equal((2560.0 - 10.0) / 198, stats.rAvgTime, 6)
            ' The slowest 1% of 199 frames lies among the 19 frames of 40 ms.
            Assert.Equal(40.0, stats.r1PctTime)
            Assert.Equal(19, stats.iCountLong)
        Finally
            f.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ARefusedFileIsToldInAStatusBarThatCanBeRead()
        Dim f As _frm_BenchViewer = NewForm()
        Try
            ' 20 time stamps give 19 frame times, fewer than the 32 that RefusedFileTests shows to
            ' be the minimum.
            Call_(f, "xFileOpen", WriteBench("few frametimes.csv", Steady(20)))
            Assert.Contains("few", f.statusLabel1.Text)
            Using bm As New Bitmap(f.StatusStrip1.Width, f.StatusStrip1.Height)
                f.StatusStrip1.DrawToBitmap(bm, New Rectangle(Point.Empty, bm.Size))
                ' drawn in its panel's colour: left transparent, Mono shows it black
                Assert.Equal(f.StatusStrip1.Parent.BackColor.ToArgb(), bm.GetPixel(bm.Width \ 2, 1).ToArgb())
            End Using
        Finally
            f.Close()
        End Try
    End Sub

End Class

Public Class DropTests

    <Fact>
    Public Sub AFileDroppedOnTheWindowOpens()
        Dim f As _frm_BenchViewer = NewForm()
        Try
            ' A FileDrop data object carries a string array of paths, as a drop from a file
            ' manager does.
            Dim data As New DataObject(DataFormats.FileDrop, New String() {WriteBench("dropped frametimes.csv", Steady(100))})
            Call_(f, "frm_DragDrop", f, New DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
            ' "dropped frametimes.csv" is titled with its name up to " frametimes.csv", followed
            ' by the program name.
            Assert.Equal("dropped - Frafs Bench Viewer", f.Text)
            Assert.True(Chart(f).initialized)
        Finally
            f.Close()
        End Try
    End Sub

End Class

Public Class RefusedFileTests

    ''' <summary>
    ''' xUnit builds a new class instance for each test, so the list holds only the messages of the
    ''' running test; Single relies on that.
    ''' </summary>
    Private m_errors As New List(Of String)

    Private Function Load(ByVal path As String) As CBenchFile
        Dim file As New CBenchFile
        AddHandler file.ErrorMessage, Sub(s) m_errors.Add(s)
        ' The sixth argument, False, makes an invalid line refuse the file; 0 and 1.0 are the
        ' start frame and the time scale, as the parser tests use them.
        file.InitFromFile(path, True, 1, False, False, False, 0, 1.0)
        Return file
    End Function

    <Fact>
    Public Sub TimesThatGoBackwardsAreRefused()
        Dim times As List(Of Double) = Steady(100)
        ' A stamp of 1.0 in the middle lies below the stamp before it.
        times(50) = 1.0
        Dim file As CBenchFile = Load(WriteBench("back frametimes.csv", times))
        Assert.False(file.initialized)
        Assert.Contains("non-ascending", m_errors.Single())
    End Sub

    <Fact>
    Public Sub WrongExtensionEmptyFileAndTooFewFramesAreRefused()
        Dim wrong As String = WriteBench("bench.dat", Steady(100))
        Assert.False(Load(wrong).initialized)
        ' Last, because the list keeps the messages of every Load in this test.
        Assert.Contains("'.csv' or '.txt' files only", m_errors.Last())
        Dim empty As String = IO.Path.Combine(Dir, "empty.csv")
        IO.File.WriteAllText(empty, "")
        Assert.False(Load(empty).initialized)
        Assert.Contains("empty file", m_errors.Last())
        ' 32 frames give 31 frame times: one short of the minimum
        Assert.False(Load(WriteBench("short.csv", Steady(32))).initialized)
        ' 33 stamps give 32 frame times, the fewest accepted.
        Assert.True(Load(WriteBench("enough.csv", Steady(33))).initialized)
    End Sub

End Class

Public Class ParseTests

    <Fact>
    Public Sub TimeScaleTurnsSecondsIntoMilliseconds()
        Dim secs As List(Of Double) = Steady(100).Select(Function(t) t / 1000).ToList()
        Dim file As New CBenchFile
        ' The stamps are written in seconds, and scale 1000 turns them back into milliseconds: 10
        ' ms for the first frame time and 40 ms for the tenth.
        file.InitFromFile(WriteBench("secs.csv", secs), True, 1, False, False, True, 0, 1000)
        Assert.True(file.initialized)
        Assert.Equal(10.0, file(0), 6)
        Assert.Equal(40.0, file(9), 6)
    End Sub

    <Fact>
    Public Sub AShortcutOpensItsTarget()
        Dim target As String = WriteBench("linked frametimes.csv", Steady(100))
        ' a shell link: header with HasLinkInfo, then link information naming the local path
        Dim lnk As New List(Of Byte)(New Byte(&H4B) {})
        lnk.AddRange(BitConverter.GetBytes(0))
        Dim path As Byte() = Text.Encoding.Default.GetBytes(target & ChrW(0))
        Dim info As New List(Of Byte)
        ' The link information fields are: size, header size 0x1C, flags 1 (local base path),
        ' volume ID offset, local base path offset 0x1C, network offset 0, and common path suffix
        ' offset 0x1C + path.Length. The suffix offset points at the single 0 added below, so the
        ' suffix is empty. ShellLinkObject reads the fifth and seventh fields, at offsets 16 and
        ' 24.
        For Each v As Integer In {&H1C + path.Length + 1, &H1C, 1, 0, &H1C, 0, &H1C + path.Length}
            info.AddRange(BitConverter.GetBytes(v))
        Next
        info.AddRange(path)
        info.Add(0)
        Dim data As Byte() = lnk.Take(&H4C).Concat(info).ToArray()
        ' FolderItem.IsLink checks for header size 0x4C at offset 0.
        BitConverter.GetBytes(&H4C).CopyTo(data, 0)
        ' Flags 2 at 0x14 mean link information is present and there is no item ID list, so the
        ' link information starts right at 0x4C.
        BitConverter.GetBytes(2).CopyTo(data, &H14)
        Dim lnkPath As String = IO.Path.Combine(Dir, "bench.lnk")
        IO.File.WriteAllBytes(lnkPath, data)
        Dim file As New CBenchFile
        file.InitFromFile(lnkPath, True, 1, False, False, True, 0, 1.0)
        Assert.True(file.initialized)
        ' The file's path is the target, not the .lnk.
        Assert.Equal(target, file.path)
    End Sub

End Class
