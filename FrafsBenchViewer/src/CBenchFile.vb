Option Compare Text
Option Explicit On
Option Strict On


Imports System.IO
Imports FrafsBenchViewer.modDebug
Imports FrafsBenchViewer.modSafe
Imports FrafsBenchViewer.modNetText

Public Class CBenchFile

    ''' <summary>
    ''' Status messages sent with progress -1 are final ones, with no progress to show.
    ''' </summary>
    Public Event StatusMessage(ByVal s As String,
                               ByVal progress As Single,
                               ByRef Cancel As Boolean)
    Public Event ErrorMessage(ByVal s As String)
    Private m_path As String
    Private m_fname As String
    ''' <summary>
    ''' m_rTimes and m_rDiffs are parallel lists. The first kept frame only sets the baseline and is
    ''' never stored, so m_rTimes(0) is the second kept frame. Times are raw file values, without
    ''' m_rStartTime.
    ''' </summary>
    Private m_rTimes As New List(Of Double)
    Private m_rDiffs As New List(Of Double)
    Private m_rStartTime As Double
    Private m_initialized As Boolean = False
    Private m_cancel As Boolean = False


    Private Const T As String = ControlChars.Tab

    ''' <summary>
    ''' Handlers receiving this text should keep their current message and update only the progress.
    ''' </summary>
    Private Const STATUS_NOCHANGE As String = "!!!"
    Private Const MAX_TOT_FRMS As Integer = 8640000
    Private Const MIN_TOT_FRMS As Integer = 32


    Private m_stats As New Generic.Dictionary(Of String, CBenchStats)
    Private m_statList As New Generic.LinkedList(Of CBenchStats)
    Private m_statCacheLimit As Integer = 512


    Public Sub New()
        Reset()
    End Sub

    Public Sub Reset()
        '
        ' Reset the object to a blank state
        ' 
        m_initialized = False
        m_cancel = False
        m_rTimes.Clear()
        m_rDiffs.Clear()
        m_stats.Clear()
        m_statList.Clear()
        m_rStartTime = 0
    End Sub

    ''' <summary>
    ''' Range endpoints are clamped before the key is built, so equivalent requests share one entry.
    ''' With 100 frames, GetStats(-5, -1) uses "rng=0,99".
    ''' </summary>
    Public Function GetStats(ByVal iFrMin As Integer, ByVal iFrMax As Integer) As CBenchStats
        '
        ' iFrMin = first frame to include in the calculation (zero based)
        ' iFrMax = last frame to include, or -1 to use all frames
        '

        If m_initialized = False Then DebugAssert(False, "")

        'force and adjust the range endpoints to reasonable values
        iFrMin = Math.Max(0, iFrMin)
        If iFrMax < 0 Then iFrMax = Me.count - 1
        iFrMax = Math.Min(Math.Max(iFrMin, iFrMax), Me.count - 1)

        '
        ' check the cache for the stats object
        '
        Dim sKey As String = "rng=" + iFrMin.ToString + "," + iFrMax.ToString
        Dim stat As CBenchStats = Nothing
        ' Only an entry that reports initialized counts as a cache hit.
        If m_stats.ContainsKey(sKey) Then stat = m_stats(sKey)
        If Not stat Is Nothing AndAlso stat.initialized Then
            '
            ' cache hit; move the stat to the top of the MRU list
            '
            With m_statList
                ' The list runs from most recently used (First) to least recently used (Last);
                ' eviction takes Last. Remove(T) scans the list, so each hit costs time linear in
                ' the cache size.
                .Remove(stat)
                .AddFirst(stat)
            End With
        Else
            '
            ' cache miss; need to rebuild the cached object
            '
            stat = New CBenchStats(sKey, Me, iFrMin, iFrMax)
            m_stats.Add(sKey, stat)

            '
            ' purge old objects if necessary
            '
            With m_statList
                .AddFirst(stat)
                If .Count > m_statCacheLimit Then

                    Dim n As LinkedListNode(Of CBenchStats)
                    n = .Last
                    .RemoveLast()
                    ' Eviction finds the dictionary entry by Name, so Name must return the key
                    ' given to the CBenchStats constructor. Otherwise the dictionary keeps entries
                    ' the list has dropped.
                    m_stats.Remove(n.Value.Name)
                End If
            End With

        End If

        Return stat

    End Function

    ''' <summary>
    ''' The fast parser is used only when HeaderRow is True, fields are comma-separated without
    ''' quotes, IgnoreInvalidLines is False and TimeScaleFactor is 1.0. TimeColumn is not passed to
    ''' it, so the time is always whatever follows the first comma.
    ''' </summary>
    Public Sub InitFromFile(ByVal Path As String,
            Optional ByVal HeaderRow As Boolean = False,
            Optional ByVal TimeColumn As Integer = 1,
            Optional ByVal TabDelimited As Boolean = False,
            Optional ByVal HasFieldsInQuotes As Boolean = False,
            Optional ByVal IgnoreInvalidLines As Boolean = False,
            Optional ByVal ParseStartEvent As Integer = 0,
            Optional ByVal TimeScaleFactor As Double = 1.0)

        '
        ' if the simplest defaults are specified,
        ' then try the Fraps-optimized parser first
        ' (it's about two times faster, given .NET's TextFieldParser implementation)
        '
        If (HeaderRow = True OrElse IgnoreInvalidLines = True) _
                AndAlso (TabDelimited = False AndAlso HasFieldsInQuotes = False AndAlso IgnoreInvalidLines = False AndAlso TimeScaleFactor = 1.0) Then
            InitFromFrapsFile(Path, ParseStartEvent)
            Return
        End If

        '
        ' force and adjust parameters to reasonable values
        '
        TimeColumn = Math.Min(Math.Max(0, TimeColumn), 255)
        ParseStartEvent = Math.Max(0, ParseStartEvent)
        TimeScaleFactor = Math.Max(0.0001, TimeScaleFactor)

        Dim oFile As FileInfo = Nothing
        Dim oText As Microsoft.VisualBasic.FileIO.TextFieldParser = Nothing

        ' Reset runs inside the Try, so any early Return below leaves the object uninitialized and
        ' earlier data lost. A cancel or error can leave the lists partly filled while
        ' m_initialized stays False.
        Try
            '
            ' reset variables to initial (blank) state
            '
            Reset()

            '
            ' create a file reference
            '
            Path = modShellUtils.ShellGetLinkTarget(Path)
            Try
                oFile = My.Computer.FileSystem.GetFileInfo(Path)
            Catch ex As Exception
                RaiseEvent ErrorMessage(sT_("%1 - InitFromFile Error #1: %2",
                                            Right(Path, 42),
                                            ex.Message))
                Return
            End Try

            Dim nFileSize As Long = oFile.Length
            Select Case oFile.Extension.ToLower()
                Case ".csv", ".txt"
                    'ok
                Case Else
                    RaiseEvent ErrorMessage(sT_("%1 - '.csv' or '.txt' files only accepted; can't process this file", oFile.Name))
                    Return
            End Select

            '
            ' pre-grow those lists
            '
            ' estimated bytes per frame is 18 -- e.g., "15341.658," 
            ' that's quite conservative, since it doesn't include the frames-per-second value in output
            '
            m_rDiffs.Capacity = Math.Min(Math.Max(16, CInt(nFileSize \ 18)), 30000)
            m_rTimes.Capacity = m_rDiffs.Capacity

            '
            ' init the reader object
            '
            Try
                oText = New Microsoft.VisualBasic.FileIO.TextFieldParser(Path)
                If oText.EndOfData Then
                    RaiseEvent ErrorMessage(sT_("%1 - empty file; cannot process", oFile.Name))
                    Return
                End If
            Catch ex As Exception
                RaiseEvent ErrorMessage(sT_("%1 - InitFromFile Error #2: %2",
                                            Right(Path, 42),
                                            ex.Message))
                Return
            End Try

            RaiseEvent StatusMessage(
                    sT_("Processing %1... (hit Escape to cancel)", oFile.Name),
                    0,
                    False)

            '
            ' read each line of the file and parse out the delta between frames
            '
            Dim fields() As String          'the csv fields on this line of the file
            ' -1 marks that no frame has been kept yet.
            Dim lastFrameTime As Double = -1 '  time of previous frame, in ms
            Dim rTime As Double             '  time of this frame, in ms
            Dim rDelta As Double = 0        '  difference in time between this frame and the prev frame
            Dim iFrame As Integer = 0       '  current frame number
            Dim oProv As IFormatProvider = System.Globalization.CultureInfo.InvariantCulture

            Using oText
                With oText

                    '
                    ' set properties of the parser
                    ' 
                    .TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited
                    ' IIf returns Object, so CStr is required under Option Strict.
                    .SetDelimiters(CStr(IIf(TabDelimited, T, ",")))
                    .HasFieldsEnclosedInQuotes = HasFieldsInQuotes

                    '
                    ' read the header line
                    ' 
                    If HeaderRow Then
                        fields = .ReadFields()
                    End If

                    '
                    ' loop as long as there is more data to read
                    '
                    While .EndOfData = False
                        '
                        ' read a line of data
                        '
                        fields = .ReadFields()


                        ' TimeColumn is zero-based, so the default of 1 needs at least two fields.
                        If fields.Length < TimeColumn + 1 Then
                            If IgnoreInvalidLines = True Then
                                Continue While
                            End If
                            RaiseEvent ErrorMessage(sT_("%1 - file error (1) at line %2 (columns < %3)", _
                                    oFile.Name, .LineNumber, (TimeColumn + 1).ToString))
                            Return
                        End If

                        '
                        ' convert it to a usable format
                        '
                        Try
                            ' The invariant culture means "15341.658" parses the same on every
                            ' system locale.
                            rTime = Double.Parse(fields(TimeColumn), oProv) * TimeScaleFactor
                        Catch ex As Exception
                            If IgnoreInvalidLines = True Then Continue While
                            RaiseEvent ErrorMessage(sT_("%1 - file error (2) at line %2 (invalid data '%3')", _
                                    oFile.Name, .LineNumber, fields(TimeColumn)))
                            Return
                        End Try

                        '
                        ' ignore data until the start event occurs
                        '
                        If iFrame >= ParseStartEvent Then

                            '
                            ' Record the info, make sure it's sane, and move on
                            '
                            If lastFrameTime < 0 Then
                                rDelta = 0
                            Else
                                rDelta = rTime - lastFrameTime
                                ' Equal times are accepted as a zero delta. With
                                ' IgnoreInvalidLines, a descending line is dropped and the
                                ' previous time stays as the baseline.
                                If rDelta < 0 Then
                                    If IgnoreInvalidLines = True Then Continue While
                                    RaiseEvent ErrorMessage(sT_("%1 - file error (3) at line %2 (non-ascending value)", oFile.Name, .LineNumber))
                                    Return
                                End If
                                m_rDiffs.Add(rDelta)
                                m_rTimes.Add(rTime)
                            End If
                            lastFrameTime = rTime

                            '
                            ' check to see if user wants to cancel
                            '
                            If iFrame >= MAX_TOT_FRMS Then Exit While
                            If iFrame Mod 16384 = 0 Then
                                My.Application.DoEvents()
                                ' Passing m_cancel ByRef lets a handler set it to True to stop
                                ' loading. DoEvents lets the UI handle Escape first. The progress
                                ' value is a rough fraction: 5,000 deltas in a 180,000-byte file
                                ' give 5,000 * 18 / 180,000 = 0.5. It can exceed 1 when lines are
                                ' shorter than 18 bytes.
                                RaiseEvent StatusMessage(STATUS_NOCHANGE, m_rDiffs.Count * 18.0F / nFileSize, m_cancel)
                                If m_cancel Then
                                    RaiseEvent StatusMessage(sT_("user canceled"), -1, False)
                                    Return
                                End If
                            End If
                        End If    'iFrame >= ParseStartEvent

                        ' iFrame counts every data line that parsed, including those before
                        ' ParseStartEvent. Lines dropped by IgnoreInvalidLines jump past this
                        ' increment, so they do not count toward the start event or the frame cap.
                        iFrame += 1

                    End While

                End With
            End Using

        Catch ex As Exception
            Dim sMsg As String = "unexpected error (8) in InitFromFile: " + ex.Message
            DebugAssert(False, sMsg)
            RaiseEvent ErrorMessage(sMsg)
            Return
        Finally
            ' The Finally block runs on every Return above, including cancel and parse errors.
            SafeClose(oText)
            SafeDispose(oText)
        End Try

        '
        ' tolerate invalid/insufficient data as a normal condition
        ' 
        If m_rDiffs.Count < MIN_TOT_FRMS Then
            ' Fewer than 32 deltas means fewer than 33 kept frames. This is reported as a status
            ' message, not an error, and leaves the object uninitialized.
            RaiseEvent StatusMessage(oFile.Name + " - InitFromFile: insufficient data, invalid file or parse error", -1, False)
            m_initialized = False
            Return
        End If

        '
        ' setup for the caching algorithm that determines how much statistical info can be saved
        '
        m_statCacheLimit = 512
        ' The cache holds at least 512 ranges, or one per 1,024 deltas for big files. 1,000,000
        ' deltas give 976.
        If m_rDiffs.Count \ 1024 > m_statCacheLimit Then m_statCacheLimit = m_rDiffs.Count \ 1024

        '
        ' set the filename appropriately
        '
        Try
            ' InStr is one-based. The suffix is trimmed only when it ends the name, so "Demo
            ' frametimes.csv" gives "Demo"; any other name loses only its extension.
            Dim i As Integer = InStr(oFile.Name, " frametimes.csv", CompareMethod.Text)
            If i > 0 AndAlso i - 1 = oFile.Name.Length - " frametimes.csv".Length Then
                m_fname = Left(oFile.Name, i - 1)
            Else
                m_fname = System.IO.Path.GetFileNameWithoutExtension(Path)
            End If
            If m_rDiffs.Count < MAX_TOT_FRMS Then
                RaiseEvent StatusMessage("", -1, False)
            Else
                RaiseEvent StatusMessage(sT_("done (processing stopped at %1 frames)", MAX_TOT_FRMS), -1, False)
            End If
        Catch ex As Exception
            Dim sMsg As String = "unexpected error (9) in InitFromFile: " + ex.Message
            DebugAssert(False, sMsg)
            RaiseEvent ErrorMessage(sMsg)
            Return
        End Try

        '
        ' note the path so we know where the data came from; and flag as init'd
        '
        m_path = Path
        m_initialized = True
    End Sub

    '
    ' this is an optimized version of InitFromFile for Fraps 'frametimes.csv' files
    ' (1) they always have a header, with a similar format
    ' (2) data is in form of:
    '     process name, time in ms
    ' (3) Process name is always first, and never contains a ',' (I think - fingers crossed)
    ' (4) Fields are never in quotes
    ' (5) Separator is always a comma
    '
    ' this can be called directly in special cases, but using InitFromFile is recommended
    '
    Public Sub InitFromFrapsFile(ByVal Path As String, Optional ByVal ParseStartEvent As Integer = 0)
        Dim oFile As FileInfo = Nothing
        Dim oRdr As StreamReader = Nothing

        Try

            '
            ' force the start event to something reasonable
            '
            ParseStartEvent = Math.Max(0, ParseStartEvent)

            '
            ' reset variables to initial (blank) state
            '
            Reset()

            '
            ' create a file reference
            '
            Path = modShellUtils.ShellGetLinkTarget(Path)
            Try
                oFile = My.Computer.FileSystem.GetFileInfo(Path)
            Catch ex As Exception
                RaiseEvent ErrorMessage(sT_("%1 - InitFromFrapsFile Error #1: %2",
                                           Right(Path, 42),
                                           ex.Message))
                Return
            End Try

            Dim nFileSize As Long = oFile.Length
            Select Case oFile.Extension.ToLower()
                Case ".csv", ".txt"
                    'ok
                Case Else
                    RaiseEvent ErrorMessage(sT_("%1 - '.csv' or '.txt' files only accepted; can't process this file", oFile.Name))
                    Return
            End Select

            '
            ' pre-grow those lists
            '
            ' estimated bytes per frame is 18 -- e.g., "15341.658," 
            ' that's quite conservative, since it doesn't include the frames-per-second value in output
            '
            m_rDiffs.Capacity = Math.Min(Math.Max(16, CInt(nFileSize \ 18)), 30000)
            m_rTimes.Capacity = m_rDiffs.Capacity

            '
            ' init the reader object
            '
            Try
                oRdr = New StreamReader(New FileStream(
                        Path,
                        FileMode.Open,
                        FileAccess.Read,
                        FileShare.Read,
                        32767))
                If oRdr.EndOfStream Then
                    RaiseEvent ErrorMessage(sT_("%1 - empty file; cannot process", oFile.Name))
                    Return
                End If
            Catch ex As Exception
                RaiseEvent ErrorMessage(sT_("%1 - InitFromFrapsFile Error #2: %2",
                                           Right(Path, 42),
                                           ex.Message))
                Return
            End Try

            RaiseEvent StatusMessage(
                    sT_("Processing %1... (hit Escape to cancel)", oFile.Name),
                    0,
                    False)

            Dim sRecord As String       'a data line
            Dim iPos As Integer         'index to a comma
            Dim sTime As String         'milliseconds since start, as a number string
            Dim lastFrameTime As Double = -1 '  time of previous frame, in ms
            Dim rTime As Double         '  time of this frame, in ms
            Dim rDelta As Double = 0    '  difference in time between this frame and the prev frame
            Dim iFrame As Integer = 0   '  current frame number
            Dim iLine As Integer = 0
            Dim oProv As IFormatProvider = System.Globalization.CultureInfo.InvariantCulture

            '
            ' loop over each record in the file
            '
            Using oRdr
                ' The first line is always discarded as the header. iLine counts it, so messages
                ' report one-based file line numbers.
                oRdr.ReadLine()
                iLine += 1
                While oRdr.EndOfStream = False

                    sRecord = oRdr.ReadLine()
                    iLine += 1

                    '
                    ' assume that the time is the 2nd comma-delimited field
                    ' If it's not, then here's a nice crash... guess you'll have to fix a bug
                    ' in your data-gathering app so that your data is in format that can be
                    ' processed without risk of crashing the processing app :-)
                    '
                    iPos = sRecord.IndexOf(",")
                    sTime = sRecord.Substring(iPos + 1)

                    '
                    ' If we're past the 'start event', then parse the time out 
                    ' and do the appropriate calcs
                    '
                    If iFrame >= ParseStartEvent Then
                        rTime = Double.Parse(sTime, oProv)

                        If lastFrameTime < 0 Then
                            rDelta = 0
                        Else
                            rDelta = rTime - lastFrameTime
                            If rDelta < 0 Then
                                RaiseEvent ErrorMessage(sT_("%1 - file error (31) at line %2 (non-ascending value)", oFile.Name, iLine))
                                Return
                            End If
                            m_rDiffs.Add(rDelta)
                            m_rTimes.Add(rTime)
                        End If
                        lastFrameTime = rTime

                        '
                        ' check to see if user wants to cancel
                        '
                        If iFrame >= MAX_TOT_FRMS Then Exit While
                        If iFrame Mod 16384 = 0 Then
                            My.Application.DoEvents()
                            RaiseEvent StatusMessage(STATUS_NOCHANGE, iLine * 18.0F / nFileSize, m_cancel)
                            If m_cancel Then
                                RaiseEvent StatusMessage(sT_("user canceled"), -1, False)
                                Return
                            End If
                        End If
                    End If    'iFrame >= ParseStartEvent


                    iFrame += 1

                End While  'reading in the data

            End Using

        Catch ex As Exception
            Dim sMsg As String = "unexpected error (81) in InitFromFrapsFile: " + ex.Message
            DebugAssert(False, sMsg)
            RaiseEvent ErrorMessage(sMsg)
            Return
        Finally
            SafeClose(oRdr)
            SafeDispose(oRdr)
        End Try

        '
        ' tolerate insufficient data as a normal condition
        ' 
        If m_rDiffs.Count < MIN_TOT_FRMS Then
            RaiseEvent StatusMessage(oFile.Name + " - InitFromFrapsFile: insufficient data, invalid file or parse error", -1, False)
            m_initialized = False
            Return
        End If

        '
        ' setup for the caching algorithm that determines how much statistical info can be saved
        '
        m_statCacheLimit = 512
        If m_rDiffs.Count \ 1024 > m_statCacheLimit Then m_statCacheLimit = m_rDiffs.Count \ 1024

        '
        ' set the filename appropriately
        '
        Try
            Dim i As Integer = InStr(oFile.Name, " frametimes.csv", CompareMethod.Text)
            If i > 0 AndAlso i - 1 = oFile.Name.Length - " frametimes.csv".Length Then
                m_fname = Left(oFile.Name, i - 1)
            Else
                m_fname = System.IO.Path.GetFileNameWithoutExtension(Path)
            End If
            If m_rDiffs.Count < MAX_TOT_FRMS Then
                RaiseEvent StatusMessage("", -1, False)
            Else
                RaiseEvent StatusMessage(sT_("done (processing stopped at %1 frames)", MAX_TOT_FRMS), -1, False)
            End If
        Catch ex As Exception
            Dim sMsg As String = "unexpected error (91) in InitFromFrapsFile: " + ex.Message
            DebugAssert(False, sMsg)
            RaiseEvent ErrorMessage(sMsg)
            Return
        End Try

        '
        ' note the path so we know where the data came from; and flag as init'd
        '
        m_path = Path
        m_initialized = True
    End Sub



    '
    ' member access
    ' 
    Public ReadOnly Property count() As Integer
        Get
            Return m_rDiffs.Count
        End Get
    End Property
    ''' <summary>
    ''' The default property is a zero-based index into the deltas. diff(i) is m_rTimes(i) minus the
    ''' previous kept frame's time.
    ''' </summary>
    Default Public ReadOnly Property diff(ByVal Index As Integer) As Double
        Get
            Return m_rDiffs(Index)
        End Get
    End Property

    Public ReadOnly Property filename() As String
        Get
            Return m_fname
        End Get
    End Property

    Public ReadOnly Property frameTime(ByVal Index As Integer) As Double
        Get
            ' Adds the start offset to the raw time, giving time relative to the estimated capture
            ' start.
            Return m_rStartTime + m_rTimes(Index)
        End Get
    End Property
    Public Function FrameFromTime(ByVal dblTime As Double, Optional ByVal firstFrame As Integer = -1, Optional ByVal lastFrame As Integer = -1) As Integer
        '
        ' Arguments:
        '   dblTime = Time of the frame to find, relative to application start time
        '   firstFrame = first frame of the range to consider (zero based)
        '   lastFrame  = last frame of the range to consider, or -1 to mean through end of file
        ' Return Value = Frame number, or 0 on error
        '
        ' this can be used for random access of frames that correspond to a given time  (e.g., FPS Frame Counter)
        '
        ' Algorithm: Use the Generic.List<Double>.BinarySearch function to find the nearest frame
        '
        ' convert to relative time; force result to be in the range to be searched
        dblTime -= m_rStartTime
        dblTime = Math.Min(Math.Max(0, dblTime), totalTime)

        ' force and adjust range to reasonable values
        firstFrame = Math.Min(Math.Max(0, firstFrame), Me.count - 1)
        If lastFrame < 0 Then lastFrame = Me.count - 1
        lastFrame = Math.Min(Math.Max(firstFrame, lastFrame), Me.count - 1)

        ' use the builtin binary search and make adjustments to the result as needed
        Dim i As Integer = m_rTimes.BinarySearch(firstFrame, lastFrame - firstFrame, dblTime, Nothing)

        ' Not i is the index of the first stored time larger than the target. A target past the
        ' end yields 0. BinarySearch with no comparer requires m_rTimes ascending, which both
        ' loaders keep by rejecting or skipping descending times.
        If i < 0 Then
            '
            ' not an exact match, so find the closest frame
            '
            i = Not i
            If i = m_rTimes.Count Then i = 0
        End If
        Return i
    End Function

    ''' <summary>
    ''' This is the raw time of the last stored frame, without the start offset. An empty list makes
    ''' the index -1 and throws.
    ''' </summary>
    Public Function totalTime() As Double
        Return m_rTimes(m_rTimes.Count - 1)
    End Function

    ''' <summary>
    ''' Reversed bounds collapse to zero length; totalTime(10, 5) returns 0.
    ''' </summary>
    Public Function totalTime(ByVal iFrMin As Integer, ByVal iFrMax As Integer) As Double
        iFrMin = Math.Max(0, iFrMin)
        iFrMax = Math.Min(Math.Max(iFrMin, iFrMax), Me.count - 1)
        Return m_rTimes(iFrMax) - m_rTimes(iFrMin)
    End Function


    Public ReadOnly Property initialized() As Boolean
        Get
            Return m_initialized
        End Get
    End Property
    Public ReadOnly Property maxFrames() As Integer
        Get
            Return CBenchFile.MAX_TOT_FRMS
        End Get
    End Property
    Public ReadOnly Property path() As String
        Get
            Return m_path
        End Get
    End Property

    Public ReadOnly Property StartTime() As Double
        Get
            Return m_rStartTime
        End Get
    End Property
    Public Sub SetStartTime(ByVal d As Double)
        ' Negative start times are stored as 0.
        m_rStartTime = Math.Max(0, d)
    End Sub
    Public Sub SetStartTime(ByVal t As DateTime, Optional ByVal adjusted As Boolean = False)

        Dim d As Double = 0
        If t > #1/1/1970# Then
            ' This keeps only the time of day, in ms since midnight: 01:02:03.004 gives 3,600,000
            ' + 120,000 + 3,000 + 4 = 3,723,004. The largest value, 86,399,999, fits in Integer.
            ' Times on or before the 1970 cutoff give 0.
            d = CDbl(t.Hour * 60 * 60000 + t.Minute * 60000 + t.Second * 1000 + t.Millisecond)
        End If
        ' The given time marks the end of capture, so the start is that time minus the last raw
        ' frame time. A negative result, as when the capture crosses midnight, is clamped to 0.
        If adjusted Then
            d -= m_rTimes(Me.m_rTimes.Count - 1)
        End If
        m_rStartTime = Math.Max(0, d)
    End Sub
    Public Sub SetStartTime()
        '
        ' Called by the UI to estimate a reasonable value for the start time
        '
        Try
            Dim oMatch As System.Text.RegularExpressions.Match
            ' Nothing for a DateTime is DateTime.MinValue.
            Dim t As DateTime = Nothing

            '
            ' try using a Fraps-compatible filename first
            '
            oMatch = System.Text.RegularExpressions.Regex.Match(m_fname,
                        "^.+ (\d\d\d\d)[-_](\d\d)[-_](\d\d)[ _](\d\d)[-_](\d\d)[-_](\d\d)[-_](\d\d).*",
                        System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            If oMatch.Success Then
                ' Groups 1 to 6 give year, month, day, hour, minute and second. The last two
                ' digits are scaled by 10 into milliseconds. An out-of-range value makes DateTime
                ' throw, which lands in the Catch and leaves the start time at 0.
                t = New DateTime(CInt(oMatch.Groups(1).ToString),
                                 CInt(oMatch.Groups(2).ToString),
                                 CInt(oMatch.Groups(3).ToString),
                                 CInt(oMatch.Groups(4).ToString),
                                 CInt(oMatch.Groups(5).ToString),
                                 CInt(oMatch.Groups(6).ToString),
                                 CInt(oMatch.Groups(7).ToString) * 10,
                                 DateTimeKind.Local)
            Else

                '
                ' fallback: use the file write time (helps support BENCH and custom frames.csv files)
                '
                Dim fInfo As IO.FileInfo = My.Computer.FileSystem.GetFileInfo(m_path)
                t = fInfo.LastWriteTime

            End If

            '
            ' use the calculated value
            '
            SetStartTime(t, True)

        Catch ex As Exception
            Dim sMsg As String = "error in SetStartTime(null): " + ex.Message
            DebugAssert(False, sMsg)
            m_rStartTime = 0
            RaiseEvent ErrorMessage(sMsg)
        End Try


    End Sub


End Class
