Option Explicit On
Option Strict On

#Region "History"
'HISTORY -- dateYMD -- note
' 110406 -- original submission
#End Region

Friend Module modDebug
	''' <summary>
	''' Check with breakpoint if b is false
	''' </summary>
	Friend Sub DebugAssert(b As Boolean, Optional msg As String = "")
		Debug.Assert(b)
	End Sub

	''' <summary>
	''' Empty statement to use as a convenient
	''' place for a breakpoint
	''' </summary>
	Friend Sub DebugBreak()
	End Sub


End Module
