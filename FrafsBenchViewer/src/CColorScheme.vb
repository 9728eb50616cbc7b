' Holds the colours used to draw the viewer and keeps them in the per-user settings store through
' GetSetting and SaveSetting. Setting Scheme first resets the base colours and then picks the data
' and drop-shadow colours for that scheme, so any colour set before it is lost. For this reason
' CopyTo and RegLoad assign Scheme before the individual colours. A new instance starts as the tan
' scheme.
Option Compare Text

'''''''''''''''''''''''''''''''''''''''''''''''''''''
' CColorScheme
Public Class CColorScheme

    ' Enumerators
    Enum eColorSchemes
        ''' <summary>
        ''' Saved as its integer value, so reordering the members changes what existing settings
        ''' load as.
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
    ''' Scheme is copied first because its setter would overwrite the colours copied after it; the
    ''' target object is changed in place.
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
        ' Errors are skipped line by line: a stored Scheme that is not a number makes CInt fail,
        ' that line is skipped and Scheme keeps its current value, while the colour lines still
        ' run.
        On Error Resume Next

        ' Empty arguments fall back to the product name and the Colors section; RegSave uses the
        ' same defaults, so loading and saving must be given matching arguments.
        If Len(sTitle) = 0 Then sTitle = My.Application.Info.ProductName
        If Len(sSection) = 0 Then sSection = "Colors"

        With Me
            ' Scheme is read first so its colour reset happens before the saved colours are laid
            ' over it; each colour read is given the current colour.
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

        ' Cleared before the writes so the check at the end reports only failures from saving,
        ' asserting once for any number of them.
        Err.Clear()
        With Me
            ' Written as its integer, matching the CInt read in RegLoad.
            SaveSetting(sTitle, sSection, "Scheme", CStr(CInt(.Scheme)))
            RegSaveColor(sTitle, sSection, "colorBgGradStart", .colorBgGradStart)
            RegSaveColor(sTitle, sSection, "colorBgGradEnd", .colorBgGradEnd)
            RegSaveColor(sTitle, sSection, "colorHatch", .colorHatch)
            RegSaveColor(sTitle, sSection, "colorData", .colorData)
            RegSaveColor(sTitle, sSection, "colorDropshadow", .colorDropshadow)
            RegSaveColor(sTitle, sSection, "colorTextLight", .colorTextLight)
            RegSaveColor(sTitle, sSection, "colorTextMain", .colorTextMain)
        End With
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
            m_clrGrad2 = Color.WhiteSmoke
            m_clrHatch = Color.Silver
            m_clrTxtMain = Color.Black
            m_clrTxtLite = Color.DarkGray

            ' scheme colors
            If Value = eColorSchemes.esRed Then
                ' Each scheme sets only the data and drop-shadow colours; the other five keep the
                ' base values just assigned, and they are reset even when the same scheme is
                ' assigned again.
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
                ' Any value outside the four named schemes, including out-of-range integers from
                ' the settings store, lands here and is recorded as tan rather than as the given
                ' value.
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
            ' Colour setters leave Scheme untouched, so a later Scheme assignment undoes them.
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
    ''' <summary>
    ''' Only ever holds one of the five named members, since the Scheme setter maps anything else to
    ''' tan.
    ''' </summary>
    Private m_scheme As eColorSchemes
#End Region
End Class
