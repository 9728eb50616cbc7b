Option Compare Text

'''''''''''''''''''''''''''
' CBenchStats class
Public Class CBenchStats
#Region "Methods"

    ''' <summary>
    ''' Only the results are reset; name, file, range, count and the long-frame threshold keep their
    ''' values. m_rDiffMin starts high so that the first positive frame time replaces it.
    ''' </summary>
    Public Sub Clear()
        With Me
            m_bInit = False
            m_rDiffMax = 0.0
            m_rFpsMax = 0.0
            m_rDiffMin = 100000.0
            m_rAvgTime = 0.0
            m_r1PctTime = 0.0
            m_r1PmilTime = 0.0
            m_fPctLong = 0
            m_iCountLong = 0
            m_rRanks = New Double() {}
        End With
    End Sub
    ''' <summary>
    ''' Private, so a stats object always gets a file and a range through the other constructor.
    ''' </summary>
    Private Sub New()
        Clear()
    End Sub

    ''' <summary>
    ''' Computes all statistics for frames iFrMin..iFrMax of File, both ends included. On a bad
    ''' range it stops early, leaving initialized False and the rank array empty.
    ''' </summary>
    Public Sub New(ByVal Name As String, ByVal File As CBenchFile, ByVal iFrMin As Integer, ByVal iFrMax As Integer)
        ' Bench Stats Chart
        Clear()
        m_Name = Name
        ' get us started - reality check
        m_file = File
        ' iFrMin must lie in 0..count-1 and iFrMax in iFrMin+1..count-1, so a valid range always
        ' holds at least two frames.
        If iFrMin < 0 OrElse iFrMin >= m_file.count Then
            DebugAssert(False)
            Exit Sub
        End If
        If iFrMax <= iFrMin OrElse iFrMax >= m_file.count Then
            DebugAssert(False)
            Exit Sub
        End If
        m_iFrMin = iFrMin
        m_iFrMax = iFrMax

        ' count
        m_iCount = (iFrMax - iFrMin) + 1
        ' Example: frames 10 to 19 give a count of 10.
        If m_iCount <= 0 OrElse m_iCount > m_file.count Then
            DebugAssert(False)
            Exit Sub
        End If
        ReDim m_rRanks(m_iCount - 1)
        Dim rTotal As Double = 0

        With m_file
            Dim rTime As Double = 0
            Dim rDiff As Double = 0
            Dim iRanksIdx As Integer = 0
            For htm As Integer = m_iFrMin To m_iFrMax
                rTime = .frameTime(htm)
                rDiff = m_file(htm)
                If rDiff > m_rDiffMax Then
                    m_rDiffMax = rDiff
                End If
                ' Only positive frame times count toward the minimum. If none is positive,
                ' m_rDiffMin keeps the 100000 start value from Clear.
                If 0 < rDiff And rDiff < m_rDiffMin Then
                    m_rDiffMin = rDiff
                End If
                ' A frame is long only when it strictly exceeds m_rLongTime, by default 1000/60 ≈
                ' 16.67 ms. A frame of exactly that length is not counted.
                If rDiff > m_rLongTime Then
                    m_iCountLong = m_iCountLong + 1
                End If
                m_rRanks(iRanksIdx) = rDiff

                iRanksIdx = iRanksIdx + 1
            Next
            DebugAssert(iRanksIdx = m_iCount)
            ' The total is the gap between the first and last time stamps of the range, not the
            ' sum of the frame times.
            rTotal = .frameTime(m_iFrMax) - .frameTime(m_iFrMin)
        End With

        ' Sorting must come before the percentile lookups below, which read the ranks shortest
        ' first.
        Array.Sort(m_rRanks)
        m_rFpsMax = Time2Fps(m_rDiffMin)
        ' The span from the first to the last stamp holds count - 1 frame times. Example: stamps at
        ' 0 and 90 ms over 10 frames give 10 ms.
        m_rAvgTime = rTotal / (m_iCount - 1)
        ' The index is count*0.99, rounded by CInt (to even at .5), then clamped to 0..count-1.
        ' Example: 250 frames give 247.5, rounded to 248; 100 frames give 99, which is the slowest
        ' frame.
        m_r1PctTime = CDbl(m_rRanks(System.Math.Min(System.Math.Max(0, CInt(m_iCount * 0.99)), m_iCount - 1)))  ' 99% of frames are faster than this value
        ' Example: 200 frames give 199.8, rounded to 200 and clamped to 199, which is the slowest
        ' frame.
        m_r1PmilTime = CDbl(m_rRanks(System.Math.Min(System.Math.Max(0, CInt(m_iCount * 0.999)), m_iCount - 1)))  ' 99.9% of frames are faster than this value
        ' This is stored as a fraction from 0 to 1, not multiplied by 100: 5 long frames out of
        ' 200 give 0.025.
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
            ' Index is expected in iFrMin..iFrMax and is shifted by iFrMin into the sorted array.
            ' Out of range it only asserts, and the array access then throws.
            If Index < iFrMin OrElse Index > iFrMax Then
                DebugAssert(False, "out of range")
            End If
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
    ''' Each frame time is compared with this in the constructor, so it drives iCountLong and
    ''' fPctLong.
    ''' </summary>
    Private m_rLongTime As Double = CDbl(BV_LONGTIME) ' exceeds this -> long frame
    Private m_rRanks() As Double
    Private m_file As CBenchFile

    Private m_Name As String = ""
    Private m_iFrMin As Integer = -1 ' first frame
    Private m_iFrMax As Integer = -1 ' last frame
    Private m_iCount As Integer

    Private m_bInit As Boolean = False
#End Region
End Class

'''''''''''''''''''''''''''''''''''''''''''''''''''''
' CColorScheme
Public Class CColorScheme

    ' Enumerators
    Enum eColorSchemes
        ''' <summary>
        ''' The scheme is saved as its integer value under "Scheme", so reordering these members
        ''' changes what stored settings load as.
        ''' </summary>
        esTan
        esRed
        esGreen
        esBlue
        esGray
    End Enum

    ' methods
    Public Sub New()
        Scheme = eColorSchemes.esTan
    End Sub

    ''' <summary>
    ''' Scheme is copied first because its setter overwrites the other colours. o must already
    ''' exist.
    ''' </summary>
    Public Sub CopyTo(ByRef o As CColorScheme)
        With Me
            o.Scheme = .Scheme
            o.colorBgGradStart = .colorBgGradStart
            o.colorBgGradEnd = .colorBgGradEnd
            o.colorData = .colorData
            o.colorDropshadow = .colorDropshadow
            o.colorHatch = .colorHatch
            o.colorTextLight = .colorTextLight
            o.colorTextMain = .colorTextMain
        End With
    End Sub

    Public Sub RegLoad(Optional ByVal sTitle As String = "", Optional ByVal sSection As String = "")
        On Error Resume Next

        If Len(sTitle) = 0 Then sTitle = My.Application.Info.ProductName
        If Len(sSection) = 0 Then sSection = "Colors"

        With Me
            ' Scheme is loaded first so each colour below defaults to the scheme's value when none
            ' is stored. Under On Error Resume Next, a value that fails to convert skips its
            ' assignment and the property keeps its previous value.
            .Scheme = CType(CInt(GetSetting(sTitle, sSection, "Scheme", "0")), eColorSchemes)
            .colorBgGradStart = RegLoadColor(sTitle, sSection, "colorBgGradStart", .colorBgGradStart)
            .colorBgGradEnd = RegLoadColor(sTitle, sSection, "colorBgGradEnd", .colorBgGradEnd)
            .colorHatch = RegLoadColor(sTitle, sSection, "colorHatch", .colorHatch)
            .colorData = RegLoadColor(sTitle, sSection, "colorData", .colorData)
            .colorDropshadow = RegLoadColor(sTitle, sSection, "colorDropshadow", .colorDropshadow)
            .colorTextLight = RegLoadColor(sTitle, sSection, "colorTextLight", .colorTextLight)
            .colorTextMain = RegLoadColor(sTitle, sSection, "colorTextMain", .colorTextMain)
        End With
        Err.Clear()
    End Sub
    Public Sub RegSave(Optional ByVal sTitle As String = "", Optional ByVal sSection As String = "")
        On Error Resume Next

        If Len(sTitle) = 0 Then sTitle = My.Application.Info.ProductName
        If Len(sSection) = 0 Then sSection = "Colors"

        Err.Clear()
        With Me
            SaveSetting(sTitle, sSection, "Scheme", CStr(CInt(.Scheme)))
            RegSaveColor(sTitle, sSection, "colorBgGradStart", .colorBgGradStart)
            RegSaveColor(sTitle, sSection, "colorBgGradEnd", .colorBgGradEnd)
            RegSaveColor(sTitle, sSection, "colorHatch", .colorHatch)
            RegSaveColor(sTitle, sSection, "colorData", .colorData)
            RegSaveColor(sTitle, sSection, "colorDropshadow", .colorDropshadow)
            RegSaveColor(sTitle, sSection, "colorTextLight", .colorTextLight)
            RegSaveColor(sTitle, sSection, "colorTextMain", .colorTextMain)
        End With
        ' Errors from single writes are passed over as they happen and reported once here.
        If Err.Number Then DebugAssert(0) : Err.Clear()
    End Sub

    ' external scheme defines the rest of colors, so you have to do it last
    Public Property Scheme() As eColorSchemes
        Get
            Return m_scheme
        End Get
        Set(ByVal Value As eColorSchemes)
            ' internal default colors (really HOT Web colors!)
            m_clrGrad1 = Color.White
            ' Together with the line above, these resets discard any custom gradient, hatch and
            ' text colours, so those must be assigned after Scheme.
            m_clrGrad2 = Color.WhiteSmoke
            m_clrHatch = Color.Silver
            m_clrTxtMain = Color.Black
            m_clrTxtLite = Color.DarkGray

            ' scheme colors
            If Value = eColorSchemes.esRed Then
                m_clrData = Color.OrangeRed
                m_clrDropshad = Color.WhiteSmoke
                m_scheme = Value
            ElseIf Value = eColorSchemes.esGreen Then
                m_clrData = Color.LimeGreen
                m_clrDropshad = Color.MintCream
                m_scheme = Value
            ElseIf Value = eColorSchemes.esBlue Then
                m_clrData = Color.DodgerBlue
                m_clrDropshad = Color.GhostWhite
                m_scheme = Value
            ElseIf Value = eColorSchemes.esGray Then
                m_clrData = Color.DarkGray
                m_clrDropshad = Color.WhiteSmoke
                m_scheme = Value
            Else
                ' This is the default: TAN
                m_clrData = Color.Goldenrod
                m_clrDropshad = Color.LightGoldenrodYellow
                ' Any value outside the enum falls back to Tan, so m_scheme never holds an unknown
                ' number.
                m_scheme = eColorSchemes.esTan
            End If
        End Set
    End Property
    ' trivial property readers
    Public Property colorBgGradStart() As Color
        Get
            Return m_clrGrad1
        End Get
        Set(ByVal Value As Color)
            m_clrGrad1 = Value
        End Set
    End Property
    Public Property colorBgGradEnd() As Color
        Get
            Return m_clrGrad2
        End Get
        Set(ByVal Value As Color)
            m_clrGrad2 = Value
        End Set
    End Property
    Public Property colorData() As Color
        Get
            Return m_clrData
        End Get
        Set(ByVal Value As Color)
            m_clrData = Value
        End Set
    End Property
    Public Property colorDropshadow() As Color
        Get
            Return m_clrDropshad
        End Get
        Set(ByVal Value As Color)
            m_clrDropshad = Value
        End Set
    End Property
    Public Property colorHatch() As Color
        Get
            Return m_clrHatch
        End Get
        Set(ByVal Value As Color)
            m_clrHatch = Value
        End Set
    End Property
    Public Property colorTextLight() As Color
        Get
            Return m_clrTxtLite
        End Get
        Set(ByVal Value As Color)
            m_clrTxtLite = Value
        End Set
    End Property
    Public Property colorTextMain() As Color
        Get
            Return m_clrTxtMain
        End Get
        Set(ByVal Value As Color)
            m_clrTxtMain = Value
        End Set
    End Property
#Region "Data"
    ' internal colors (base for all schemes)
    Private m_clrGrad1 As Color
    Private m_clrGrad2 As Color
    Private m_clrHatch As Color
    Private m_clrData As Color
    Private m_clrTxtMain As Color
    Private m_clrTxtLite As Color
    Private m_clrDropshad As Color
    Private m_scheme As eColorSchemes
#End Region
End Class

'''''''''''''''''''''''''''''''''''''''''''''''''''''
' CFrRingbuf_MouseEvents
Public Class CFrRingbuf_MouseEvents
    Inherits CFrRingbuf(Of TMouseEvents)

    Public Sub New(Optional ByVal buffersize As Integer = CInt(eLimits.DFT_BUFFER_SIZE))
        ' base class c'tor
        MyBase.New(buffersize)
    End Sub

    ''' <summary>
    ''' Returns the mean X and Y of all buffered events; Millis and IsDown stay at their defaults.
    ''' An empty buffer gives 0, 0.
    ''' </summary>
    Public Function Average() As TMouseEvents
        Dim count As UInteger = Me.count
        Dim r_count As UInteger
        Dim iter As UInteger
        Dim t As TMouseEvents
        Dim result As New TMouseEvents()
        If count = 0 Then Return result

        Dim avgX, avgY As Single
        avgX = 0.0F : avgY = 0.0F
        r_count = 0 : iter = 0
        ' The first item seeds the sums and IterateNext adds the rest, so each item is counted
        ' once before dividing by count.
        If IterateFirst(r_count, iter, t) Then
            avgX = t.X : avgY = t.Y
            Do While IterateNext(r_count, iter, t)
                avgX += t.X : avgY += t.Y
            Loop
        End If
        result.X = avgX / count
        result.Y = avgY / count
        Return result
    End Function

    ' data
    Structure TMouseEvents
        Public X, Y As Single
        Public Millis As Long
        Public IsDown As Boolean
        Public Sub New(ByVal aX As Single, ByVal aY As Single, ByVal aMillis As Long, ByVal aIsDown As Boolean)
            X = aX
            Y = aY
            Millis = aMillis
            IsDown = aIsDown
        End Sub
    End Structure
End Class
