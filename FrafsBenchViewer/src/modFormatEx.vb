Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Runtime.InteropServices

''' <summary>
''' Formatting and parsing helpers for numbers with engineering or byte-size suffixes, and for time
''' intervals.
''' </summary>
Module modFormatEx

    Private Const LEN_SUFX1 As Short = 2
    ''' <summary>
    ''' Both suffix tables are indexed by decimal exponent / 3 + 4: index 0 is pico, 4 is no prefix,
    ''' 8 is tera. They stay empty until xFormatEng_Init runs.
    ''' </summary>
    Private m_Suffixes1(8) As String
    Private m_Suffixes2(8) As String
    Private m_bInit As Boolean

    Private Const LOG10 As Double = 2.30258509299405
    Private Const TERA As Double = 1000000000000@
    Private Const GIGA As Integer = 1000000000
    Private Const MEGA As Integer = 1000000
    Private Const KILO As Short = 1000
    Private Const MILI As Integer = 0 'cLongNull
    Private Const MICR As Integer = 0 'cLongNull
    Private Const NANO As Integer = 0 'cLongNull
    Private Const PICO As Integer = 0 'cLongNull
    Private Const KILOBYTE As Short = 1024     '2 ^ 10, not 1000!
    Private Const MEGABYTE As Integer = 1048576   '2 ^ 20, not 1000000!
    Private Const GIGABYTE As Integer = 1073741824 '2 ^ 30, not 1000000000!
    Private Const TERABYTE As Double = 1099511627776@ '2 ^ 40, not 1000000000000!

    Private m_timestring As String = (New DateTime).ToString("HH:mm:ss.ff")
    ''' <summary>
    ''' Indexed by decimals as 10 ^ (3 - decimals). m_div(d) * m_div(3 - d) is always 1000.
    ''' </summary>
    Private m_div() As Integer = {1000, 100, 10, 1}

    'format uses 'byte' capacities, but easy to convert
    Public Function FormatByteSize(ByVal v As Double, Optional ByVal decimals As Integer = 2) As String
        ' Convert a byte capacity to an approx. kilo/mega/giga/tera-foo byte capacity
        ' for outputting a byte capacity without bothering the user too much

        decimals = Min(Max(0, decimals), 3)

        ' The suffix tables are filled lazily, so this must run before m_Suffixes1 is indexed.
        If Not m_bInit Then Call xFormatEng_Init()

        Dim expdiv As Integer = m_div(decimals)
        Dim denom As Integer = m_div(3 - decimals)

        ' Below 1000 the whole number is returned with no suffix, and decimals has no effect.
        If (v < KILO) Then
            Return Int(v)

        ElseIf (v < MEGA) Then
            ' Prefixes here are decimal (1000), not the 1024-based constants. With decimals = 2,
            ' 123456 gives Int(123457 / 10) / 100 = "123.45 K".
            Return Int((v + 1.0#) / expdiv) / denom & m_Suffixes1(5)

        ElseIf (v < GIGA) Then
            Return Int((v / 1000.0# + 1.0#) / expdiv) / denom & m_Suffixes1(6)

        ElseIf (v < TERA) Then
            Return Int((v / 1000.0# / 1000.0# + 1.0#) / expdiv) / denom & m_Suffixes1(7)

        Else
            Return Int((v / 1000.0# / 1000.0# / 1000.0# + 1.0#) / expdiv) / denom & m_Suffixes1(8)
        End If

    End Function
    Public Function FormatEx(ByVal Value As Double, _
                             Optional ByVal FormatExp As String = "", _
                             Optional ByVal SignificantDigits As Integer = -1) As String
        'output of 6.3583452 for different formats:
        '   General Number:      6.3583452
        '   MFF0.000:            6.358  (retains significant digits)
        '   MFFScientific:       6.358E+00
        '   MFFEng++:            6.358 (single-letter suffixes)
        '   MFFEng++K (or 'G'/'M'/'k'/'m'/'u')      # only one output per line
        '   MFFEng SI:           6.358e+00  (some stds throw in a space)
        '   MFFEng SIK           6.358 (ss std uses lowercase)
        '   MFFX60:              0000003C  (left end will be padded w/ zeros)
        '   MFFxa:               a

        'format: MFF<in mem format string>+++<list of digit suffixes>
        'maybe need another format-var for standardization (eg. eng++, eng SI)
        Dim e As Double
        Dim FixedValue As Double
        Dim formatstring As String
        Dim iret As Integer
        Dim sSuffix As String
        Dim Temp As String
        Dim v As Double
        Dim wSign As Integer
        Dim Modulo As Integer
        Dim mantissaExp As Integer
        Dim startpad As Integer
        Dim ipos As Integer
        Dim numIntegerPaddingZeros As Integer


        ' Hex output. The count of leading x's sets the minimum width. "xxxx" with 60 gives
        ' "003C", and a longer hex string is never cut.
        If LCase$(Left$(FormatExp, 1)) = "x" Then

            FormatExp = LCase$(Trim$(FormatExp))
            For ipos = 1 To Len(FormatExp)
                If Mid$(FormatExp, ipos, 1) <> "x" Then Exit For
            Next

            Dim hexStr As String = Hex$(Value)
            numIntegerPaddingZeros = Max(0, ipos - 1 - Len(hexStr))
            Return (New String("0", numIntegerPaddingZeros)) & hexStr
        End If

        ' Out-of-range or omitted digit counts become 10.
        If ((SignificantDigits < 1) Or (SignificantDigits > 10)) Then
            SignificantDigits = 10
        End If

        ' Zero skips normalisation, so FixedValue and mantissaExp stay 0.
        If Value <> 0 Then

            v = Value
            wSign = Math.Sign(v)
            v = Math.Abs(v)
            Modulo = IIf(v >= 1, 1, -1)
            ' Values below 1 are normalised through the reciprocal times 10 and then turned back.
            ' 0.005 becomes 2000, gives e = 3 and v = 2, and ends as 5 with exponent -3.
            If (Modulo < 0) Then
                v = ((1 / v) * 10.0#)
            End If
            e = 0
            ' Uses > rather than >=, so a mantissa of exactly 10 is kept with no extra exponent
            ' step. An infinite value never gets smaller, so it is kept as it is.
            Do While (v > 10.0#) AndAlso Not Double.IsInfinity(v)
                v /= 10.0#
                e += 1
            Loop
            e *= Modulo
            v *= wSign
            If (Modulo < 0) Then
                v = ((1 / v) * 10.0#)
            End If

            startpad = CInt(10 ^ (SignificantDigits - 1))
            ' Int is a floor, so halves round toward positive infinity. With 4 digits, 6.3583452
            ' gives Int(6358.3452 + 0.5) / 1000 = 6.358.
            v = Int(v * startpad + 0.5) / startpad

            ' The rounded mantissa is also used to rebuild Value, so the plain Format$ path prints
            ' the rounded figure.
            Value = v * 10.0# ^ e
            FixedValue = v
            mantissaExp = CInt(e)

        End If

        ' Any format other than "Eng..." or "Scientific" goes straight to Format$. "Scientific"
        ' falls through to the E notation below.
        If StrComp(Left$(FormatExp, 3), "Eng", vbTextCompare) <> 0 Then
            If StrComp(FormatExp, "Scientific", vbTextCompare) <> 0 Then Return Format$(Value, FormatExp)

        Else
            FormatExp = Trim$(FormatExp)

            If Not m_bInit Then Call xFormatEng_Init()

            'force to be divisible by three (for eng measures)
            iret = mantissaExp Mod 3
            ' Shifts the exponent down to a multiple of 3 and scales the mantissa to match. VB Mod
            ' keeps the dividend's sign, so -4 Mod 3 = -1, which gives 5e-4 as 500e-6.
            If (iret > 0) Then
                If (iret = 2) Then
                    mantissaExp = mantissaExp - 2
                    FixedValue *= 100.0#
                Else
                    mantissaExp = mantissaExp - 1
                    FixedValue *= 10.0#
                End If
            ElseIf (iret < 0) Then
                If (iret = -2) Then
                    mantissaExp = mantissaExp - 1
                    FixedValue *= 10.0#
                Else
                    mantissaExp = mantissaExp - 2
                    FixedValue *= 100.0#
                End If
            End If

            ' The suffix tables cover only exponents -12 to 12. Anything outside them is written
            ' in E notation.
            If (mantissaExp < -12) Or (mantissaExp > 12) Then GoTo fxEng_error

            ' The text after "Eng" picks the table: "K" for one-letter suffixes, "G" for
            ' spelled-out prefixes. Anything else uses E notation with the engineering exponent.
            Temp = Mid$(FormatExp, 4)
            sSuffix = ""
            If (Temp = "K") Then
                ' Nano and pico are written as milli, with the mantissa scaled to match.
                If (mantissaExp = -12) Then
                    mantissaExp = -4
                    FixedValue /= 1000000000.0#
                ElseIf (mantissaExp = -9) Then
                    mantissaExp = -3
                    FixedValue /= 1000000.0#
                End If
                ' Exponent 3 gives index 5 (" K"), and -6 gives index 2 (" µ").
                sSuffix = m_Suffixes1(CShort(mantissaExp / 3.0#) + 4)
                formatstring = FixedValue & sSuffix
                GoTo fxEng_exit '
            ElseIf (Temp = "G") Then
                sSuffix = m_Suffixes2(CShort(mantissaExp / 3.0#) + 4)
                formatstring = FixedValue & sSuffix
                GoTo fxEng_exit '
            End If

        End If

' Reached by fall-through for "Scientific" and for Eng formats without K or G.
fxEng_error:

        sSuffix = "E" & IIf(mantissaExp >= 0, "+", "-") & CStr(Abs(mantissaExp))
        ' The mantissa is padded with zeros and then cut to SignificantDigits characters. The
        ' decimal point and any minus sign count toward that width, so 6.358 with 4 gives "6.35".
        formatstring = (Left$(FixedValue & "0000", SignificantDigits) & sSuffix)

fxEng_exit:

        FormatEx = formatstring


    End Function
    ''' <summary>
    ''' outputPrecision is a budget of digits. Each shown field uses 1 or 2 of them, and fractional
    ''' seconds are shown only while the budget lasts.
    ''' </summary>
    Public Function FormatTimeInterval(ByVal timeMillis As Double,
                                       Optional ByVal outputPrecision As Integer = 8, _
                                       Optional ByVal decimals As Integer = 2, _
                                       Optional ByVal shortSuffixes As Boolean = False) As String
        'return time interval in minutes, seconds, milliseconds...

        'how many significant digits (<1ms max resolution, <4afp instrs
        outputPrecision = Min(8, Max(1, outputPrecision))
        'how many fractional seconds decimals to output
        decimals = Min(2, Max(0, decimals))

        ' The unit labels pass through sT_, which returns the key text unchanged if the lookup
        ' throws.
        Dim Hours As String = IIf(shortSuffixes, sT_(" h %z// hour"), sT_(" hr "))
        Dim minutes As String = IIf(shortSuffixes, sT_(" m %z// minute"), sT_(" min "))
        Dim seconds As String = IIf(shortSuffixes, sT_(" s %z// second"), sT_(" sec "))
        Dim sb As New Text.StringBuilder(64)
        ' Rounded to the decimals wanted before it is split, so 970 ms gives "1.0", not "0.0".
        Dim ts As TimeSpan = TimeSpan.FromMilliseconds(Round(timeMillis / m_div(decimals), MidpointRounding.AwayFromZero) * m_div(decimals))
        Dim precision_remaining As Integer = outputPrecision

        ' TimeSpan.Hours excludes whole days, so any days part is never shown.
        If (ts.Hours > 0) Then
            sb.Append(ts.Hours.ToString("0")).Append(Hours)
            precision_remaining -= IIf(ts.Hours >= 10, 2, 1)
        End If
        ' Minutes are skipped when zero, while seconds are always written if the budget allows.
        If (ts.Minutes > 0) AndAlso (precision_remaining > 0) Then
            sb.Append(ts.Minutes.ToString("0")).Append(minutes)
            precision_remaining -= IIf(ts.Minutes >= 10, 2, 1)
        End If
        If (precision_remaining > 0) Then
            sb.Append(ts.Seconds.ToString("0"))
            precision_remaining -= IIf(ts.Seconds >= 10, 2, 1)
            If (precision_remaining >= 2) AndAlso (decimals >= 2) Then
                ' Substring(1) drops the leading "0", so 20 ms gives ".02". The digits are cut, not
                ' rounded, so 995 ms gives ".99" and never ".00".
                sb.Append((0.01 * (ts.Milliseconds \ 10)).ToString("0.00").Substring(1)) '.020
            ElseIf (precision_remaining >= 1) AndAlso (decimals >= 1) Then
                sb.Append((0.1 * (ts.Milliseconds \ 100)).ToString("0.0").Substring(1)) '.020
            End If
            sb.Append(seconds)
        End If
        Return sb.ToString
    End Function
    Public Function FormatTimeInterval2(ByVal timeMillis As Double,
                                        Optional ByVal decimals As Integer = 3,
                                        Optional ByVal hours As Boolean = False,
                                        Optional ByVal suffix As Boolean = False) As String


        ' timeMillis is truncated to whole milliseconds before the fractional seconds are taken.
        Dim timeInSec As Double = Int(timeMillis) / 1000
        ' hh:mm:ss too, so 12999.678 gives 12.9 and not 13.9.
        timeMillis = Int(timeMillis)
        decimals = Min(3, Max(0, decimals))
        Dim fracSeconds As Double = timeInSec - Int(timeInSec)
        Dim sb As New Text.StringBuilder(32)
        If (hours) Then
            ' Milliseconds / 86,400,000 is a fraction of a day, so only the time of day is
            ' formatted. 90,500 ms gives "00:01:30", and HH starts again at 24 hours.
            Dim dt As DateTime = DateTime.FromOADate(timeMillis / 1000 / 86400)
            sb.Append(Format(dt, "HH:mm:ss")) 'hh:mm:ss
        Else
            If (timeMillis < 60 * 1000) Then
                Dim dt As DateTime = DateTime.FromOADate(timeMillis / 1000 / 86400)
                ' "%s" makes a lone "s" read as a custom specifier: seconds with no leading zero.
                sb.Append(Format(dt, "%s")) 'ss
            Else
                Dim dt As DateTime = DateTime.FromOADate(timeMillis / 1000 / 86400)
                sb.Append(Format(dt, "m:ss")) 'mm:ss
            End If
        End If
        If (decimals > 0) Then
            ' "0.000" yields "0.xyz". Starting at character 2 keeps the point plus decimals
            ' digits, so 0.25 with 2 gives ".25".
            sb.Append(Mid$(Format(fracSeconds, "0.000"), 2, decimals + 1))
        End If
        If Not hours Then
            If (suffix) Then
                If (timeMillis < 60 * 1000) Then
                    sb.Append(sT_(" (sec)%z//seconds"))
                Else
                    sb.Append(sT_(" (mm:ss)%z//minutes:seconds"))
                End If
            End If
        End If
        Return sb.ToString
    End Function
    Public Function UnFormatByteSize(ByVal v As String) As Single
        Dim dTmpEng As Double

        'note: fractional MB/KB values do not count
        dTmpEng = 10 * UnFormatEng(v, -1.0#)
        ' The binary factor is chosen by size, and dTmpEng is ten times the value. "2 M" parses to
        ' 2e6, and 2e7 * 0.1 * 1.048576 = 2,097,152; "500" stays 500. Unparseable text gives -1.
        If (dTmpEng >= 10 * TERA) Then
            UnFormatByteSize = dTmpEng * 0.1 * (TERABYTE / TERA)

        ElseIf (dTmpEng >= 10.0# * GIGA) Then
            UnFormatByteSize = dTmpEng * 0.1 * (GIGABYTE / GIGA)

        ElseIf (dTmpEng >= 10.0# * MEGA) Then
            UnFormatByteSize = dTmpEng * 0.1 * (MEGABYTE / MEGA)

        ElseIf (dTmpEng >= 10.0# * KILO) Then
            UnFormatByteSize = dTmpEng * 0.1 * (KILOBYTE / KILO)

        Else
            UnFormatByteSize = dTmpEng * 0.1
        End If

    End Function
    Public Function UnFormatEng(ByVal v As String, _
                                Optional ByVal DefaultValue As Double = 0.0#) As Double
        '// c-like, unformat string input that may or may not contain valid
        'eng notation (units bust be separated by space) if present (MF++)

        Dim cTmp As String
        Dim Number As Double 'Single 'need embedded suffix chars
        Dim test As Double
        Dim i As Integer
        Dim l As Integer
        Dim p As Integer

        ' Conversion failures are read from Err instead of thrown, so every CDbl must be checked
        ' and then cleared.
        On Error Resume Next

        test = CDbl(v)
        If Err.Number = 0 Then
            'probably sent an orig unformatted number
            UnFormatEng = test
            Exit Function
        End If

        Err.Clear()

        If Not m_bInit Then Call xFormatEng_Init()

        cTmp = Trim$(v)
        l = Len(cTmp)

        ' Grows the prefix until CDbl fails. p becomes the length of the last prefix that parsed,
        ' or 0 if the first character already fails.
        For i = 1 To l
            Number = CDbl(Left$(cTmp, i))
            If (Err.Number <> 0) Then
                Err.Clear()
                p = i - 1
                Exit For
            End If
        Next


        'suck up whitespace (I can extend to unformat space-delimited units here)
        Do While (p > 0) AndAlso (Len(Trim$(Mid$(cTmp, p, 1))) = 0)
            p = p - 1
        Loop

        p = p + 1
        ' With no numeric prefix the result is DefaultValue.
        If (p <= 1) Then
            test = DefaultValue
            GoTo unFE_exit '
        End If

        test = CDbl(Left$(cTmp, p - 1))
        If (Err.Number <> 0) Then
            DebugAssert(False, "")
            Err.Clear()
            test = DefaultValue
            GoTo unFE_exit '
        End If

        '//process suffix (note: we ignore decimal point)
        cTmp = Mid$(cTmp, p)

        ' The compare is Binary, so " m" (milli) and " M" (mega) stay distinct despite Option
        ' Compare Text. The spelled-out prefixes are tried first, so " micro" is not read as " m".
        ' An unmatched suffix leaves the number unscaled.
        For i = 4 To -4 Step -1
            If (InStr(1, cTmp, m_Suffixes2(i + 4), CompareMethod.Binary) = 1) Then
                test = test * (10.0# ^ (3 * i))
                GoTo unFE_exit '
            End If
        Next

        For i = 4 To -4 Step -1
            If (InStr(1, cTmp, m_Suffixes1(i + 4), CompareMethod.Binary) = 1) Then
                test = test * (10.0# ^ (3 * i))
                GoTo unFE_exit '
            End If
        Next

        Err.Clear()

unFE_exit:

        UnFormatEng = test

    End Function
    Private Sub xFormatEng_Init()
        'eng suffixes
        '//-----------------------------------------------------------------------------------------
        '//  Give user control over abs/rel appearance of axes by allowing scale
        '//  and auto-scale inputs.
        '//
        '// xmlformat string is machine-generated simplified xml string, used to provide
        '// stepsize cmd for up and down strokes and max/min values, and to provide localization
        '// for special eng-notation or other formatting types
        '//
        '// units in UTF8??? decimal equivalents
        '// 0x0C3 removed (\xc3\x9c0) is mu (the nice greek symbol, although it looks like a 'u' in most fonts via gdi+)

        m_Suffixes1(8) = " T"
        m_Suffixes1(7) = " G"
        m_Suffixes1(6) = " M"
        m_Suffixes1(5) = " K"

        'space (made very short to permit eng++ unformat w/o parens)
        m_Suffixes1(4) = "  "

        m_Suffixes1(3) = " m"
        m_Suffixes1(2) = " µ"
        m_Suffixes1(1) = " n"
        m_Suffixes1(0) = " p"


        'these ought to be localized by formatstring input, but ?
        m_Suffixes2(8) = " Tera"
        m_Suffixes2(7) = " Giga"
        m_Suffixes2(6) = " Mega"
        m_Suffixes2(5) = " Kilo"
        m_Suffixes2(4) = "  "               'what is consistent w/ old fn?
        m_Suffixes2(3) = " milli"
        m_Suffixes2(2) = " micro"
        m_Suffixes2(1) = " nano"
        m_Suffixes2(0) = " pico"

        ' Set last, so the tables are complete before any caller skips the init.
        m_bInit = True


    End Sub
End Module
