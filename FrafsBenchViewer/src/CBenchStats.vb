' Computes frame-time statistics for a span of frames in a CBenchFile. The constructor checks the
' frame range and walks each frame once, gathering the per-frame values, their extremes and the
' count of long frames. It then sorts those values to read percentiles from them. All results are
' kept in fields and exposed through read-only properties. initialized tells whether the
' constructor got through its checks, since a bad range makes it exit early with the cleared
' values. Clear resets only the statistics, not the name, file, range or count.
Option Compare Text

'''''''''''''''''''''''''''
' CBenchStats class
Public Class CBenchStats
#Region "Methods"

    Public Sub Clear()
        With Me
            m_bInit = False
            m_rDiffMax = 0.0
            m_rFpsMax = 0.0
            ' Starts high so the first positive frame time replaces it; if no frame time is
            ' positive it stays at 100000.
            m_rDiffMin = 100000.0
            m_rAvgTime = 0.0
            m_r1PctTime = 0.0
            m_r1PmilTime = 0.0
            m_fPctLong = 0
            m_iCountLong = 0
            m_rRanks = New Double() {}
        End With
    End Sub
    Private Sub New()
        Clear()
    End Sub

    Public Sub New(ByVal Name As String, ByVal File As CBenchFile, ByVal iFrMin As Integer, ByVal iFrMax As Integer)
        ' Bench Stats Chart
        Clear()
        m_Name = Name
        ' get us started - reality check
        m_file = File
        ' On a bad range the constructor returns with initialized still False and an empty rank
        ' array, so readers should check initialized first.
        If iFrMin < 0 OrElse iFrMin >= m_file.count Then
            DebugAssert(False)
            Exit Sub
        End If
        ' Both bounds are inclusive and iFrMax must exceed iFrMin, so a valid span has at least
        ' two frames, which keeps the later division by count - 1 above zero.
        If iFrMax <= iFrMin OrElse iFrMax >= m_file.count Then
            DebugAssert(False)
            Exit Sub
        End If
        m_iFrMin = iFrMin
        m_iFrMax = iFrMax

        ' count
        m_iCount = (iFrMax - iFrMin) + 1
        If m_iCount <= 0 OrElse m_iCount > m_file.count Then
            DebugAssert(False)
            Exit Sub
        End If
        ' One slot per frame in the span; example: frames 10 to 19 give count 10 and indices 0 to
        ' 9.
        ReDim m_rRanks(m_iCount - 1)
        Dim rTotal As Double = 0

        With m_file
            Dim rTime As Double = 0
            Dim rDiff As Double = 0
            Dim iRanksIdx As Integer = 0
            For iFr As Integer = m_iFrMin To m_iFrMax
                rTime = .frameTime(iFr)
                rDiff = m_file(iFr)
                If rDiff > m_rDiffMax Then
                    m_rDiffMax = rDiff
                End If
                ' Only positive values compete for the minimum, so zero gaps never make the best
                ' frame time zero.
                If 0 < rDiff And rDiff < m_rDiffMin Then
                    m_rDiffMin = rDiff
                End If
                ' A frame counts as long when its value exceeds m_rLongTime, which is 1000/60,
                ' about 16.67.
                If rDiff > m_rLongTime Then
                    m_iCountLong = m_iCountLong + 1
                End If
                m_rRanks(iRanksIdx) = rDiff

                iRanksIdx = iRanksIdx + 1
            Next
            DebugAssert(iRanksIdx = m_iCount)
            ' The total is the distance between the first and last frame stamps, not the sum of
            ' the per-frame values.
            rTotal = .frameTime(m_iFrMax) - .frameTime(m_iFrMin)
        End With

        ' Ascending order, so index 0 is the shortest frame time; both percentile picks and
        ' diffByRank depend on this.
        Array.Sort(m_rRanks)
        m_rFpsMax = Time2Fps(m_rDiffMin)
        ' The span from the first to the last stamp holds count - 1 frame times. Example: stamps at
        ' 0 and 90 ms over 10 frames give 10 ms.
        m_rAvgTime = rTotal / (m_iCount - 1)
        ' The index is count * 0.99 rounded by CInt (to even on .5), then clamped to the array;
        ' example: 150 frames give 148.5, rounded to 148, the 149th shortest value.
        m_r1PctTime = m_rRanks(System.Math.Min(System.Math.Max(0, CInt(m_iCount * 0.99)), m_iCount - 1))  ' 99% of frames are faster than this value
        m_r1PmilTime = m_rRanks(System.Math.Min(System.Math.Max(0, CInt(m_iCount * 0.999)), m_iCount - 1))  ' 99.9% of frames are faster than this value
        ' A fraction from 0 to 1 rather than a percent: 5 long frames out of 200 give 0.025.
        m_fPctLong = CSng(m_iCountLong) / CSng(m_iCount) ' percentage of slow frames
        m_bInit = True
    End Sub

    ' trivial readers
#End Region

#Region "Data"
    Public ReadOnly Property avgTime() As System.Double
        Get
            Return m_rAvgTime
        End Get
    End Property
    Public ReadOnly Property iCount() As Integer
        Get
            Return m_iCount
        End Get
    End Property
    Public ReadOnly Property Name() As String
        Get
            Return m_Name
        End Get
    End Property

    ' via rank (shortest frame times first)
    Default Public ReadOnly Property diffByRank(ByVal Index As Integer) As Double
        Get
            If Index < iFrMin OrElse Index > iFrMax Then
                DebugAssert(False, "out of range")
            End If
            ' Index is offset by the first frame number, so Index = iFrMin gives the shortest
            ' value and Index = iFrMax the longest.
            Return m_rRanks(Index - m_iFrMin)
        End Get
    End Property
    Public ReadOnly Property File() As CBenchFile
        Get
            Return m_file
        End Get
    End Property
    Public ReadOnly Property iFrMin() As Integer
        Get
            Return m_iFrMin
        End Get
    End Property
    Public ReadOnly Property iFrMax() As Integer
        Get
            Return m_iFrMax
        End Get
    End Property
    Public ReadOnly Property initialized() As Boolean
        Get
            Return m_bInit
        End Get
    End Property
    Public ReadOnly Property rDiffMax() As Double
        Get
            Return m_rDiffMax
        End Get
    End Property
    Public ReadOnly Property rFpsMax() As Double
        Get
            Return m_rFpsMax
        End Get
    End Property
    Public ReadOnly Property rDiffMin() As Double
        Get
            Return m_rDiffMin
        End Get
    End Property
    Public ReadOnly Property rAvgTime() As Double
        Get
            Return m_rAvgTime
        End Get
    End Property
    Public ReadOnly Property r1PctTime() As Double
        Get
            Return m_r1PctTime
        End Get
    End Property
    Public ReadOnly Property r1PmilTime() As Double
        Get
            Return m_r1PmilTime
        End Get
    End Property
    Public ReadOnly Property fPctLong() As Single
        Get
            Return m_fPctLong
        End Get
    End Property
    Public ReadOnly Property iCountLong() As Integer
        Get
            Return m_iCountLong
        End Get
    End Property
    Public ReadOnly Property rLongTime() As Double
        Get
            Return m_rLongTime
        End Get
    End Property

    ' frame time threshold of a "long frame" (60 fps)
    Const BV_LONGTIME As Double = 1000.0 / 60.0
    Private m_rDiffMax As Double 'maximum frame time
    Private m_rFpsMax As Double
    Private m_rDiffMin As Double 'minimum frame time (best FPS)
    Private m_rAvgTime As Double 'average frame time (FPS incl. long frames)
    Private m_r1PctTime As Double ' 99% of all frames are faster than this
    Private m_r1PmilTime As Double ' 99.9% of all frames are faster than this
    Private m_fPctLong As Single ' percentage of long frames
    Private m_iCountLong As Integer ' count of long frames

    ''' <summary>
    ''' Set once from the constant; Clear does not change it.
    ''' </summary>
    Private m_rLongTime As Double = BV_LONGTIME ' exceeds this -> long frame
    Private m_rRanks() As Double
    Private m_file As CBenchFile

    Private m_Name As String = ""
    Private m_iFrMin As Integer = -1 ' first frame
    Private m_iFrMax As Integer = -1 ' last frame
    Private m_iCount As Integer

    Private m_bInit As Boolean = False
#End Region
End Class
