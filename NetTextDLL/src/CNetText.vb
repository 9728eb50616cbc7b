Option Compare Text
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices

''' <summary>
''' ComClass gives the class ClassId and its interface InterfaceId. COM clients bind to these
''' GUIDs, so changing either one breaks existing registrations.
''' </summary>
<ComClass(CNetText.ClassId, CNetText.InterfaceId)> _
Public Class CNetText

    ' ----------------------------------------------------------------
    ' COM IID

    Public Const ClassId As String = "C31383C6-F05A-4e4f-9CDD-A78068B618D1"
    Public Const InterfaceId As String = "27E61036-DAA2-48f9-9C69-0A6EAAC4EACF"

    ' ----------------------------------------------------------------
    ' internal data

    Private m_sT_Initialized As Boolean
    Private m_sT_Source As Integer
    Private m_sT_Language As String
    Private m_sT_Path As String
    ''' <summary>
    ''' Keys are stored after xTrimZ and compared case-sensitively, since Option Compare Text
    ''' does not affect Dictionary. Values hold the raw msgstr text, escapes included. sT_ reads
    ''' this only while m_sT_Initialized is True.
    ''' </summary>
    Private m_dictT As Dictionary(Of String, String)

    Private m_lastError As String

    ' ----------------------------------------------------------------
    ' interface

    Public ReadOnly Property LastError() As String
        Get
            Return m_lastError
        End Get
    End Property

    Public ReadOnly Property OptionIDList() As String
        Get
            Return "OptionID=0 (text file; <App.Path>\Lang\<language>(.po2|-po.txt)"

        End Get
    End Property

    ''' <summary>
    ''' Makes text pass through sExp unchanged. For example, 50% "x" becomes 50%% ""x"", and
    ''' sExp turns each %% back into %.
    ''' </summary>
    Public Function sEsc(ByVal s As String) As String
        ' Prepare a string for sExp or sT_ when it contains "%" and "'"

        If s Is Nothing Then Return ""

        If s.Contains("""") Then
            If s.Contains("%") Then
                Return s.Replace("""", """""").Replace("%", "%%")
            Else
                Return s.Replace("""", """""")
            End If

        Else
            If s.Contains("%") Then
                Return s.Replace("%", "%%")
            Else
                Return s
            End If
        End If
    End Function

    Public Function sExp(ByVal msg As String, ByVal ParamArray args() As Object) As String
        ' Expand message using special sequencing.
        ' - msg = text (message) to expand
        ' - Returns the expanded message

        If msg Is Nothing Then Return ""

        Dim iArg As Integer
        Dim p As Integer
        Dim iEsc As Integer
        Dim sEsc As String

        Dim sb As New System.Text.StringBuilder()
        ' p is changed inside the loop. After the body sets p to the escape character, Next
        ' steps past it, so each escape consumes exactly two characters.
        For p = 0 To msg.Length - 1
            ' check for an escaped value
            iEsc = msg.IndexOf("%", p)
            If iEsc < 0 Then
                ' no escaped values remaining
                sb.Append(msg.Substring(p))
                Exit For
            End If

            ' process the part between escapes
            sb.Append(msg.Substring(p, iEsc - p))

            ' move on to the escape sequence
            p = iEsc + 1
            ' A lone "%" at the end of msg is dropped.
            If p >= msg.Length Then Exit For
            sEsc = msg.Substring(p, 1)

            ' handle the escape sequence
            If sEsc = "%"c Then
                ' a percent literal
                sb.Append("%")

            Else
                ' Only one character is read, so %10 means %1 followed by "0". Val gives 0 for
                ' a non-digit, so iArg is -1 for n, t, z and {. Under Option Compare Text the
                ' letter tests below also match N, T and Z.
                iArg = SafeInt(sEsc, -1) - 1
                ' %0, or a digit beyond args.Length, falls through to the letter tests and
                ' throws at the final Else.
                If iArg >= 0 AndAlso iArg < args.Length Then
                    ' a replacement parameter
                    sb.Append(args(iArg))

                ElseIf sEsc = "n"c Then
                    ' a newline
                    sb.AppendLine()

                ElseIf sEsc = "t"c Then
                    ' a tab
                    sb.Append(vbTab)

                ElseIf sEsc = "z"c Then
                    ' The rest of msg is dropped. "Total %1%z note" with args(0)=5 gives
                    ' "Total 5".
                    Exit For

                ElseIf sEsc = "{"c Then
                    ' a long-form replacement parameter
                    iArg = -1
                    ' The argument digit must come right after "{", and the first "}" closes
                    ' the sequence, so the format itself cannot contain "}".
                    If p + 1 < msg.Length Then
                        iEsc = msg.IndexOf("}", p)
                        If iEsc > p Then
                            sEsc = msg.Substring(p + 1, 1)
                            iArg = SafeInt(sEsc, -1) - 1
                        End If
                    End If

                    If iArg < 0 OrElse iArg >= args.Length Then
                        Throw New Exception("CNetText.sExp: missing arg or bad ID (1)")
                    Else
                        ' For "%{1:N2}" the substring is ":N2}", giving
                        ' String.Format("{0:N2}", args(0)). 3.14159 becomes "3.14", with the
                        ' current culture's decimal separator.
                        sb.Append(String.Format("{0" + msg.Substring(p + 2, iEsc - p - 1), args(iArg)))
                        ' Next then moves past the "}".
                        p = iEsc
                    End If

                Else
                    Throw New Exception("CNetText.sExp: missing arg or bad ID (2)")
                End If
            End If
        Next p

        Return sb.ToString
    End Function

    Function sT_(ByVal s As String, ByVal ParamArray args() As Object) As String
        ' return text translated for the current language.
        ' - s = original text
        ' Each language-originator corresponds to a "translation file", for example
        ' for Spanish a file named "es-po.txt".
        ' - args = arguments that may be substituted when original text
        '   contains argument symbols (%1, %2, ... , %n -- the percent symbol "escapes"
        '   the meaning of the next character).
        ' Notes:
        ' - A separate function, sEsc, modifies "s" to "s escaped" (eEsc = escape): when
        '   "s" contains double quotes ("), this function replaces such character by two
        '   consecutive double quotes (""). This is like escaping a double quote so it
        '   can be included in a string constant; Translate uses this replacement so the
        '   translated text can be included in files and forms. When found in file and form
        '   (resx) files, the pair (consecutive double quotes) is replaced by one double
        '   quote when read by the application. While when present in any other activity,
        '   VB compilation included, only the first double quote terminates the parsed string,
        '   and it must be escaped (using two consecutive double quotes) to include it in
        '   the string constant.
        ' Note: we also have a library function, sExp, a utility that expands message specified
        '   with arguments specified (like Translate does), but not only it doesn't reads the
        '   text to be expanded from a file, not relies on translation, but also it does not
        '   replaces escaped double quotes by double escaped, but expands them as in the string.

        If s Is Nothing OrElse s.Length = 0 Then Return ""

        Dim sT As String
        If m_sT_Initialized Then
            ' Normalized the same way as the keys loaded by sT_Init, so "%z" tails do not
            ' prevent a match.
            Dim sKey As String = xTrimZ(s)
            If m_dictT.ContainsKey(sKey) Then
                sT = m_dictT.Item(sKey)
            Else
                sT = ""
            End If
        Else
            sT = ""
        End If
        ' A missing translation, or no successful sT_Init, returns the source text, which is
        ' still expanded below.
        If sT.Length = 0 Then sT = s
        ' Text without "%" is returned as is and args are ignored. sExp throws on an unknown
        ' escape or a missing argument, and that exception reaches the caller.
        If sT.Contains("%") Then sT = sExp(sT, args)

        Return sT
    End Function

    Function sT_Init(ByVal OptionID As Integer, Optional ByVal sLanguage As String = "", Optional ByVal sPath As String = "") As Boolean
        ' (see sT_ for more detailed information)
        ' Initialize translation configuration and data, considered as a single module.
        ' - OptionID:
        '   0 = text file
        ' - sLanguage (optional) = not used; the language code (i.e., "es" for Spanish,
        '   "ca" for Catalan) is read from "language.ini" in the translation path or,
        '   when absent there, taken from the UI culture.
        ' - sPath (optional) = path where translation files are set. When omitted or empty,
        '   it defaults to the application's "Lang" subdirectory.

        Const OPTION_TEXT_FILE As Integer = 0

        ' resolve parameters
        OptionID = OPTION_TEXT_FILE

        If sPath Is Nothing OrElse sPath.Length = 0 Then sPath = My.Application.Info.DirectoryPath + "\Lang"
        m_sT_Path = sPath
        ' Reads the lines before the first [section]. The key must be exactly "language"
        ' (case-sensitive) with no spaces around "=", e.g. language=es.
        sLanguage = IniReadValue(m_sT_Path & "\language.ini", "", "language", "")
        If sLanguage Is Nothing OrElse sLanguage.Length = 0 Then
            ' For example "es" under a Spanish UI culture.
            sLanguage = My.Application.UICulture.TwoLetterISOLanguageName
            If sLanguage.Length = 0 Then
                DebugAssert(False)
                m_lastError = "sT_Init: no valid Language value"
                ' This returns before the reset below, so a table loaded by an earlier call
                ' stays in use.
                Return False
            End If
        End If
        m_sT_Language = sLanguage

        ' initialize translation configuration
        m_sT_Source = -1
        ' From here on, any failure leaves sT_ returning source texts until a later call
        ' succeeds.
        m_sT_Initialized = False
        m_lastError = ""

        ' choose a language-file name for the option specified
        Dim sFile As String = m_sT_Path & "\" & m_sT_Language
        Select Case OptionID
            Case OPTION_TEXT_FILE
                m_sT_Source = OPTION_TEXT_FILE
                ' ".po2" wins when both files exist, e.g. es.po2 before es-po.txt.
                If My.Computer.FileSystem.FileExists(sFile + ".po2") Then
                    sFile += ".po2"
                ElseIf My.Computer.FileSystem.FileExists(sFile + "-po.txt") Then
                    sFile += "-po.txt"
                Else
                    ' Both names were tried, but the message shows only the .po2 one.
                    m_lastError = "sT_Init: File not found: '" & sFile & ".po2" & "'"
                    Return False
                End If

            Case Else
                DebugAssert(False)
                m_lastError = "sT_Init: invalid OptionID: " & CStr(OptionID)
                Return False
        End Select

        ' initialization
        Dim oTR As IO.TextReader = Nothing
        Dim s As String
        Dim sKey As String
        Dim sT As String

        Try
            ' StreamReader reads UTF-8 unless a byte order mark selects another encoding.
            oTR = New IO.StreamReader(New IO.FileStream( _
                                      sFile, _
                                      IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read))
        Catch ex As IO.FileNotFoundException
            ' The file can still disappear between the existence check and this open.
            m_lastError = "sT_Init: File not found: '" & sFile & "'"
            Return False

        Catch ex As Exception
            m_lastError = "sT_Init: Error opening '" & sFile & "': " & ex.Message
            Return False
        End Try

        ' read the translation file and import the translation values
        m_dictT = New Dictionary(Of String, String)
        ' The previous table has already been discarded, so a read failure cannot fall back to
        ' it.
        Try
            Do While oTR.Peek >= 0
                s = oTR.ReadLine
                If Not s Is Nothing AndAlso s.StartsWith("msgid """) Then
                    ' "key" (untranslated text)
                    If Not s.EndsWith("""") Then
                        ' text must end with a quote char
                        DebugAssert(False)
                        Continue Do
                    End If
                    ' "msgid " plus the quote is 7 characters. msgid "Hello" (length 13) gives
                    ' Substring(7, 5) = "Hello".
                    sKey = xTrimZ(s.Substring(7, s.Length - 8))
                    If Not sKey Is Nothing AndAlso sKey.Length > 0 Then
                        ' import multiline methods
                        If oTR.Peek < 0 Then Exit Do
                        ' This line is consumed whether or not it is a msgstr. Only
                        ' single-line msgid/msgstr pairs are read.
                        s = oTR.ReadLine()
                        ' At most one msg_comment line may sit between msgid and msgstr.
                        If Not s Is Nothing AndAlso s.StartsWith("msg_comment ") Then
                            s = oTR.ReadLine()
                        End If
                        If Not s Is Nothing AndAlso s.StartsWith("msgstr """) Then
                            ' "val" (translated text)
                            If Not s.EndsWith("""") Then
                                ' text must end with a quote char
                                DebugAssert(False)
                                Continue Do
                            End If
                            ' msgstr "Hola" (length 13) gives Substring(8, 4) = "Hola". The
                            ' value is not passed through xTrimZ.
                            sT = s.Substring(8, s.Length - 9)
                            ' An empty msgstr is not stored, so sT_ falls back to the source
                            ' text.
                            If Not sT Is Nothing AndAlso sT.Length > 0 Then
                                Try
                                    ' add value
                                    m_dictT.Add(sKey, sT)
                                Catch
                                    ' (duplicate key: the first translation is kept)

                                    Continue Do
                                End Try
                            End If

                        Else
                            ' (no translation given)
                            ' avoid adding the value to the dictionary
                            Continue Do

                        End If

                    Else
                        ' (skip original message holders)
                        Continue Do

                    End If

                Else
                    ' (line is an empty string -- at the end of file--; or is a comment)
                    Continue Do

                End If
            Loop

            ' Set only after the whole file has been read. An exception while reading leaves
            ' it False.
            m_sT_Initialized = True
            Return True

        Catch ex As Exception
            m_lastError = "sT_Init: unexpected error: " & ex.Message
            Return False

        Finally
            ' Closing the reader also closes the FileStream it wraps.
            If Not oTR Is Nothing Then
                oTR.Close()
                oTR.Dispose()
            End If
        End Try
    End Function

    ' ----------------------------------------------------------------
    ' internal methods

    Private Function xTrimZ(ByVal msg As String) As String
        ' Normalize a message used as a translation key:
        ' escape sequences are kept as they are, a trailing "%" is kept,
        ' and the text from a "%z" sequence on is dropped.

        If msg Is Nothing Then Return ""

        Dim p As Integer
        Dim iEsc As Integer

        Dim sEsc As String
        Dim sb As New System.Text.StringBuilder
        ' Text without "%" is returned unchanged.
        If msg.IndexOf("%") < 0 Then Return msg
        ' The output equals the input up to the first unescaped %z (or %Z under Option Compare
        ' Text). "Saved%z debug" gives "Saved", while "%%z" is a literal percent followed by
        ' z.
        For p = 0 To msg.Length - 1
            ' check for an escaped value
            iEsc = msg.IndexOf("%", p)
            If iEsc < 0 Then
                ' no escaped values remaining
                sb.Append(msg.Substring(p))
                Exit For
            End If

            ' process the part between escapes
            sb.Append(msg.Substring(p, iEsc - p))

            ' move on to the escape sequence
            p = iEsc + 1
            If p >= msg.Length Then
                ' Unlike sExp, a trailing "%" is kept in the key.
                sb.Append("%")
                Exit For
            End If
            sEsc = msg.Substring(p, 1)

            ' handle the escape sequence
            If sEsc = "%"c Then
                ' a percent literal
                sb.Append("%%")

            ElseIf sEsc = "z"c Then
                Exit For

            Else
                sb.Append("%" & sEsc)
            End If
        Next p

        Return sb.ToString
    End Function

End Class
