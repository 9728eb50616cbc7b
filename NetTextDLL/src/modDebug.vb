' Writes the caller's call stack into a StringBuilder and supplies assertion and break hooks that
' do nothing. DebugStackTrace adds one line per frame with module and method name, plus a file and
' line line when symbols supply them. It stops at the first named frame whose module, without its
' extension, differs from the application's assembly name. Any error it meets is written into the
' builder instead of being thrown.
Option Strict On
Option Explicit On

Module modDebug

    ' ----------------------------------------------------------------
    ' utility methods

    Friend Sub DebugStackTrace(ByVal sb As System.Text.StringBuilder)
        ' Insert call stack in string builder

        Try
            Dim sAppFileName As String = ""
            ' Skipping one frame leaves out DebugStackTrace itself, and True asks for file and
            ' line data.
            Dim st As New StackTrace(1, True)
            Dim i As Integer

            For i = 0 To st.FrameCount - 1
                Dim sf As StackFrame = st.GetFrame(i)

                Dim sModuleName As String = ""
                Dim sMethodName As String = ""
                Try
                    sModuleName = sf.GetMethod.Module.Name
                    sMethodName = sf.GetMethod.Name
                Catch ex As Exception
                    Err.Clear()
                End Try
                If sModuleName.Length = 0 Then
                    sb.AppendLine("  * ??? : " & sMethodName)
                Else
                    sb.AppendLine("  * " & sModuleName & " : " & sMethodName)

                    ' don't go beyond this assembly's functions
                    If sAppFileName.Length = 0 Then
                        ' The extension is taken once from the first named module, so
                        ' "NetTextDLL.dll" keeps ".dll", and the same length is cut from every
                        ' later module name.
                        sAppFileName = sModuleName.Remove(0, sModuleName.LastIndexOf("."))
                    End If
                    sModuleName = sModuleName.Remove(sModuleName.Length - sAppFileName.Length)
                    ' The comparison ignores case, so a module that differs only in case still
                    ' counts as this assembly.
                    If String.Compare(sModuleName, My.Application.Info.AssemblyName, True) <> 0 Then Exit Sub
                End If

                Dim sFilePath As String = ""
                Dim iFileLine As Integer = -1
                Try
                    sFilePath = sf.GetFileName
                    iFileLine = sf.GetFileLineNumber
                Catch ex As Exception
                    Err.Clear()
                End Try
                If Not sFilePath Is Nothing AndAlso sFilePath.Length > 0 Then
                    sb.AppendLine("     @@ " & sFilePath & "(" & CStr(iFileLine) & ")")
                End If
            Next i

        Catch ex As Exception
            sb.AppendLine("(DebugStackTrace error): " & ex.Message)
        End Try
    End Sub

    Friend Sub DebugAssert(ByVal b As Boolean, Optional ByVal msg As String = "")
        ' assertion hook (no action)
    End Sub

    Friend Sub DebugBreak()
        ' helper to stop execution on special cases (no action)
    End Sub

End Module
