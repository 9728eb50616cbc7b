' Wraps a NetTextDLL.CNetText translator. sT_Init must run first to create it and point it at the
' Lang folder beside the executable; after that, sT_ passes each text through it and falls back to
' the untranslated text on any exception.
Option Compare Text
Option Explicit On 
Option Strict On
Module modNetText

    Private m_txt As NetTextDLL.CNetText
    Private m_txtLastError As String = ""
    Private m_txtIsInit As Boolean = False

    Friend Function sT_(ByVal s As String, ByVal ParamArray args() As Object) As String
        Static bCalled As Boolean
        Dim retstr As String
        Try
            retstr = m_txt.sT_(s, args)
        Catch ex As Exception
            ' The Static flag keeps only the first exception message, including one from a call
            ' made before sT_Init has set m_txt.
            If Not bCalled Then
                m_txtLastError = "Exception calling m_txt.sT_: " + ex.Message
                bCalled = True
            End If
            retstr = s
        End Try
        Return retstr
    End Function
    Friend Function sT_Init() As Boolean

        Try
            m_txt = New NetTextDLL.CNetText
            If (m_txt.sT_Init(0, "", My.Application.Info.DirectoryPath & "\Lang")) Then
                m_txtIsInit = True
            Else
                m_txtIsInit = False
                m_txtLastError = (m_txt.LastError)
                ' A missing language file still counts as initialized, so the program runs with
                ' untranslated text.
                If m_txtLastError.Contains("File not found") Then
                    m_txtIsInit = True
                End If
            End If
        Catch ex As Exception
            m_txtLastError = "Exception calling m_txt.sT_Init: " + ex.Message
            DebugAssert(False, m_txtLastError)
            m_txtIsInit = False
        End Try
        Return m_txtIsInit
    End Function
End Module
