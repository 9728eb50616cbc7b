' Converts objects and strings to booleans, dates and numbers, and closes or disposes objects,
' returning fallback values instead of raising errors. SafeDate shares a lazily set floor date
' across calls.
Option Compare Text
Option Strict Off
Option Explicit On
Option Infer Off


Imports FrafsBenchViewer.modDebug


Friend Module modSafe

    Private m_firstDate As Date
    Private m_bInit As Boolean

    ''' <summary>
    ''' DefaultValue applies only when v cannot become a string. Otherwise "true" in any case, or
    ''' any nonzero leading number, is True, so "-1" is True while "false" and "" are False.
    ''' </summary>
    Public Function SafeBoolean(ByVal v As Object, Optional ByVal DefaultValue As Boolean = False) As Boolean
        Dim s As String

        On Error Resume Next

        s = LCase(Trim(CStr(v)))
        If Err.Number <> 0 Then
            Err.Clear()
            SafeBoolean = DefaultValue
            Exit Function
        End If

        If s = "true" Then
            SafeBoolean = True
            Exit Function
        End If

        If Val(s) Then
            SafeBoolean = True
        Else
            SafeBoolean = False
        End If

        Err.Clear()
    End Function


    ''' <summary>
    ''' Late-bound call: Nothing is skipped and any exception is swallowed.
    ''' </summary>
    Friend Sub SafeClose(ByVal o As Object)
        Try
            If Not o Is Nothing Then o.Close()
        Catch
        End Try
    End Sub


    Friend Sub SafeDispose(ByVal o As Object)
        Try
            If Not o Is Nothing Then o.Dispose()
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Single quotes are stripped before parsing. Unparseable input returns sDefault, and parsed
    ''' dates at or before 1-Jan-1900 00:01 are raised to that floor.
    ''' </summary>
    Public Function SafeDate(ByVal sDate As String, Optional ByVal sDefault As String = "1-Jan-1900 00:01:00") As Date
        Dim dt As Date

        On Error Resume Next

        If Not m_bInit Then
            m_firstDate = CDate("1-Jan-1900 00:01:00")
            m_bInit = True
        End If
        dt = CDate(Replace(sDate, "'", ""))
        If Err.Number <> 0 Then
            Err.Clear()
            SafeDate = CDate(sDefault)
            Exit Function
        Else
            If dt <= m_firstDate Then
                SafeDate = m_firstDate
            Else
                SafeDate = dt
            End If
        End If
    End Function


    Friend Function SafeDouble(ByVal s As String, ByVal errVal As Double) As Double
        Try
            Return Val(s)
        Catch ex As Exception
            Return errVal
        End Try
    End Function


    Friend Function SafeSingle(ByVal s As String, ByVal errVal As Single) As Single
        Try
            Return CSng(Val(s))
        Catch ex As Exception
            Return errVal
        End Try
    End Function


    ''' <summary>
    ''' Val gives 0 for text with no leading number, so errVal is returned only when conversion
    ''' throws, such as "1e10" overflowing CInt.
    ''' </summary>
    Friend Function SafeInt(ByVal s As String, ByVal errVal As Integer) As Integer
        Try
            Return CInt(Val(s))
        Catch ex As Exception
            Return errVal
        End Try
    End Function

End Module
