Option Compare Text
Option Strict On
Option Explicit On

Module modINI

    ' ----------------------------------------------------------------
    ' INI file handling: INI file reading, section reading and key reading

    Friend Function IniReadSection( _
                                  ByVal iniPath As String, ByVal sSection As String, _
                                  ByRef dict As Dictionary(Of String, String), _
                                  ByRef errMsg As String) As Boolean
        ' Read one section of an INI file.
        ' - iniPath = INI file location
        ' - sSection = if set, the name of the section to read

        Dim sr As IO.StreamReader = Nothing
        ' dict is not cleared. Values merge into whatever the caller passed, and a failure can
        ' leave it partly filled.
        Try
            sr = New IO.StreamReader( _
                                New IO.FileStream( _
                                               iniPath, _
                                               IO.FileMode.Open, _
                                               IO.FileAccess.Read, _
                                               IO.FileShare.Read))
        Catch ex As Exception
            ' file access error

            errMsg = "File access error: " & ex.Message
            If Not sr Is Nothing Then sr.Close()
            Return False
        End Try

        Dim bInSection As Boolean = False
        Dim bInFile As Boolean = True
        ' An empty sSection reads only the lines before the first "[" header.
        If Not sSection Is Nothing AndAlso sSection.Length > 0 Then
            ' the section to find is not the file comments
            bInFile = False
        End If
        Try
            Do Until sr.EndOfStream
                ' read a line for processing
                Dim s As String = sr.ReadLine
                If s Is Nothing Then Exit Do
                s = s.Trim
                ' Lines are trimmed, and only a leading ";" marks a comment.
                If s.Trim.Length = 0 Then Continue Do ' ignore empty lines
                Dim sFirstChar As String = s.Substring(0, 1)

                ' exclude commented lines
                If sFirstChar = ";"c Then Continue Do

                ' see if starting something
                If sFirstChar = "["c Then
                    ' came to a new section
                    If bInSection And bInFile Then
                        ' finished reading wanted comments section
                        Exit Do
                    ElseIf sSection Is Nothing OrElse sSection.Length = 0 Then
                        ' skip all other sections than the lead comments section
                        Exit Do
                    End If
                    ' Matches "name" or "[name]", case-insensitively under Option Compare
                    ' Text.
                    If s = sSection _
                    OrElse s = "[" + sSection + "]" Then
                        ' found beginning of wanted section
                        bInFile = True
                    End If
                    ' Lines of non-matching sections are skipped. After the wanted section
                    ' starts, the next header ends reading.
                    bInSection = True
                    Continue Do
                End If

                ' (at this point, only values to read remain)

                If bInFile Then
                    ' read a value
                    Dim iEqual As Integer = s.IndexOf("=")
                    ' Lines with no "=", or starting with "=", are ignored. Key and value are
                    ' not trimmed: "a = b" gives key "a " and value " b".
                    If iEqual > 0 Then
                        Dim sKey As String = s.Substring(0, iEqual)
                        Dim sVal As String = s.Substring(iEqual + 1)
                        ' A later duplicate key replaces the earlier value.
                        dict.Remove(sKey) ' remove a previous value, if any
                        Try
                            dict.Add(sKey, sVal) ' add value
                        Catch
                        End Try
                    End If
                End If
            Loop

            Return True

        Catch ex As Exception
            errMsg = "Unexpected error: " & ex.Message
            Return False

        Finally
            If Not sr Is Nothing Then sr.Close()
        End Try
    End Function

    Friend Function IniReadValue( _
                        ByVal iniPath As String, _
                        ByVal sSection As String, ByVal sName As String, _
                        ByVal sDefault As String) As String
        ' Read one value from one section of an INI file.
        ' - iniPath = INI file location
        ' - sSection = if set, the name of the section to read

        If Not My.Computer.FileSystem.FileExists(iniPath) Then
            ' if file does not exist, don't check further

            Return sDefault
        End If

        ' A missing file, a read error and a missing key all return sDefault.
        Dim dict As New Dictionary(Of String, String)
        Dim errMsg As String = ""
        If Not IniReadSection(iniPath, sSection, dict, errMsg) Then Return sDefault

        Dim sValue As String
        Try
            ' The lookup is case-sensitive, because Dictionary uses its default comparer
            ' whatever Option Compare says.
            sValue = dict.Item(sName)
        Catch ex As Exception
            sValue = sDefault
        End Try

        Return sValue
    End Function

End Module
