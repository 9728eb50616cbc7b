Option Compare Text

''' <summary>
''' Holds the viewer's settings as public fields, copies them to another instance, and loads or
''' saves them with the Visual Basic GetSetting, SaveSetting and DeleteSetting functions, keyed by
''' an application title and a section. RegLoad and RegSave default the title to the product name
''' and the section to "Prefs", while the colour scheme is handed to its own object under the
''' "Colors" section. Numbers are written as text through CStr and read back through CType, booleans
''' are written as CInt values, and the TimeSpan is kept as total milliseconds. Both methods run
''' under On Error Resume Next, so a failing key affects only its own statement.
''' </summary>
Class CPrefs
    ' methods
    Public Sub New()
    End Sub
    ''' <summary>
    ''' o.scheme is filled in place, so o must already hold a scheme object, which the field
    ''' initializer provides.
    ''' </summary>
    Public Sub CopyTo(ByRef o As CPrefs)
        ' Each field is assigned one by one, so a new field must be added here as well as in
        ' RegLoad, RegSave and the declarations below, or it will not be copied.
        With Me
            o.AutoOpenFolder = .AutoOpenFolder
            .scheme.CopyTo(o.scheme)
            o.XFrames = .XFrames
            o.XCustomTime = .XCustomTime
            o.XCustomTimeEnable = .XCustomTimeEnable
            o.ParseHeaderRow = .ParseHeaderRow
            o.ParseIgnoreErrors = .ParseIgnoreErrors
            o.ParseTimeColumn = .ParseTimeColumn
            o.ParseTimeScale = .ParseTimeScale
            o.ParseStartEvent = .ParseStartEvent
            o.ParseStartEventEnable = .ParseStartEventEnable
            o.ShowFileName = .ShowFileName
            o.ShowFileNote = .ShowFileNote
            o.ShowFileStats = .ShowFileStats
            o.LimitFileStats = .LimitFileStats
            o.ReferenceFps1 = .ReferenceFps1
            o.ReferenceFps2 = .ReferenceFps2
            o.FileNote = .FileNote
        End With
    End Sub

    ''' <summary>
    ''' Missing keys take the defaults passed here, which can differ from the field initializers
    ''' below.
    ''' </summary>
    Public Sub RegLoad(Optional ByVal sTitle As String = "", Optional ByVal sSection As String = "")
        ' A statement that raises an error is skipped and the next one runs; the Err.Clear at the
        ' end leaves no error pending for the caller.
        On Error Resume Next

        ' RegSave applies the same defaults, so calls without arguments read and write the same
        ' place.
        If Len(sTitle) = 0 Then sTitle = My.Application.Info.ProductName
        If Len(sSection) = 0 Then sSection = "Prefs"

        With Me
            .AutoOpenFolder = RegLoadBoolean(sTitle, sSection, "AutoOpenFolder", True)

            ' Colours always use the "Colors" section, whatever sSection is.
            .scheme.RegLoad(sTitle, "Colors")

            .XFrames = RegLoadBoolean(sTitle, sSection, "XFrames", True)
            ' Read as milliseconds text to match RegSave; for example "1500" gives a 1.5 second
            ' TimeSpan, and a missing key gives zero.
            .XCustomTime = TimeSpan.FromMilliseconds(CType(GetSetting(sTitle, sSection, "XCustomTime", "0"), Double))
            .XCustomTimeEnable = RegLoadBoolean(sTitle, sSection, "XCustomTimeEnable", False)
            .ParseHeaderRow = RegLoadBoolean(sTitle, sSection, "ParseHeaderRow", True)
            .ParseIgnoreErrors = RegLoadBoolean(sTitle, sSection, "ParseIgnoreErrors", True)
            ' Text is converted with the current culture, as CStr does in RegSave. A stored value
            ' that fails to convert leaves the field unchanged under On Error Resume Next.
            .ParseTimeColumn = CType(GetSetting(sTitle, sSection, "ParseTimeColumn", "1"), Integer)
            .ParseTimeScale = CType(GetSetting(sTitle, sSection, "ParseTimeScale", "1.0"), Double)
            .ParseStartEvent = CType(GetSetting(sTitle, sSection, "ParseStartEvent", "0"), Integer)
            .ParseStartEventEnable = RegLoadBoolean(sTitle, sSection, "ParseStartEventEnable", False)
            .ShowFileName = RegLoadBoolean(sTitle, sSection, "ShowFileName", True)
            .ShowFileNote = RegLoadBoolean(sTitle, sSection, "ShowFileNote", False)
            .ShowFileStats = RegLoadBoolean(sTitle, sSection, "ShowFileStats", True)
            .LimitFileStats = RegLoadBoolean(sTitle, sSection, "LimitFileStats", True)
            ' Missing keys give 30 and 60, the same values as the field initializers.
            .ReferenceFps1 = CType(GetSetting(sTitle, sSection, "ReferenceFps1", "30"), Single)
            .ReferenceFps2 = CType(GetSetting(sTitle, sSection, "ReferenceFps2", "60"), Single)
            .FileNote = (GetSetting(sTitle, sSection, "FileNote", ""))
        End With
        Err.Clear()
    End Sub
    Public Sub RegSave(Optional ByVal sTitle As String = "", Optional ByVal sSection As String = "")
        ' Same error mode as RegLoad: a failing SaveSetting does not stop the remaining keys from
        ' being written.
        On Error Resume Next

        If Len(sTitle) = 0 Then sTitle = My.Application.Info.ProductName
        If Len(sSection) = 0 Then sSection = "Prefs"

        ' The whole section is removed first so only the keys written below remain; the "Colors"
        ' section is not removed. If the section does not exist yet, the error is cleared below.
        DeleteSetting(sTitle, sSection, Nothing)

        Err.Clear()
        With Me
            ' CInt stores True as -1 and False as 0.
            SaveSetting(sTitle, sSection, "AutoOpenFolder", CStr(CInt(.AutoOpenFolder)))
            .scheme.RegSave(sTitle, "Colors")
            SaveSetting(sTitle, sSection, "XFrames", CStr(CInt(.XFrames)))
            ' Written with CStr in the current culture and read back with CType in RegLoad, so a
            ' fractional value such as 1500.5 reads back correctly only while the decimal
            ' separator stays the same.
            SaveSetting(sTitle, sSection, "XCustomTime", CStr(.XCustomTime.TotalMilliseconds))
            SaveSetting(sTitle, sSection, "XCustomTimeEnable", CStr(CInt(.XCustomTimeEnable)))
            SaveSetting(sTitle, sSection, "ParseHeaderRow", CStr(CInt(.ParseHeaderRow)))
            SaveSetting(sTitle, sSection, "ParseIgnoreErrors", CStr(CInt(.ParseIgnoreErrors)))
            SaveSetting(sTitle, sSection, "ParseTimeColumn", CStr(.ParseTimeColumn))
            SaveSetting(sTitle, sSection, "ParseTimeScale", CStr(ParseTimeScale))
            SaveSetting(sTitle, sSection, "ParseStartEvent", CStr(.ParseStartEvent))
            SaveSetting(sTitle, sSection, "ParseStartEventEnable", CStr(CInt(.ParseStartEventEnable)))
            SaveSetting(sTitle, sSection, "ShowFileName", CStr(CInt(.ShowFileName)))
            SaveSetting(sTitle, sSection, "ShowFileNote", CStr(CInt(.ShowFileNote)))
            SaveSetting(sTitle, sSection, "ShowFileStats", CStr(CInt(.ShowFileStats)))
            SaveSetting(sTitle, sSection, "LimitFileStats", CStr(CInt(.LimitFileStats)))
            SaveSetting(sTitle, sSection, "ReferenceFps1", CStr(.ReferenceFps1))
            SaveSetting(sTitle, sSection, "ReferenceFps2", CStr(.ReferenceFps2))
            SaveSetting(sTitle, sSection, "FileNote", .FileNote)
        End With
        ' Any error left by the saves since the Clear above leads to a DebugAssert(0) call and is
        ' then cleared, so the caller never sees it.
        If Err.Number Then DebugAssert(0) : Err.Clear()
    End Sub

    Public AutoOpenFolder As Boolean = True

    ''' <summary>
    ''' Each instance gets its own scheme object; CopyTo, RegLoad and RegSave call into it rather
    ''' than replacing it.
    ''' </summary>
    Public scheme As New CColorScheme()

    Public XFrames As Boolean = True
    Public XCustomTime As TimeSpan = TimeSpan.FromMilliseconds(0)
    Public XCustomTimeEnable As Boolean = False

    ''' <summary>
    ''' RegLoad falls back to True for this key, so a fresh instance and one loaded from an empty
    ''' section differ here.
    ''' </summary>
    Public ParseHeaderRow As Boolean = False
    Public ParseIgnoreErrors As Boolean = True
    Public ParseTimeColumn As Integer = 1
    Public ParseTimeScale As Double = 1
    Public ParseStartEvent As Integer = 0
    Public ParseStartEventEnable As Boolean = False

    Public ShowFileName As Boolean = True
    ''' <summary>
    ''' RegLoad falls back to False for this key, the opposite of this initializer.
    ''' </summary>
    Public ShowFileNote As Boolean = True
    Public ShowFileStats As Boolean = True
    Public LimitFileStats As Boolean = True
    Public ReferenceFps1 As Single = 30
    Public ReferenceFps2 As Single = 60
    Public FileNote As String = ""
End Class
