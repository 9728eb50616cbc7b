' Stateless formatting and color helpers: millisecond and frame-rate text, axis-step labels,
' fps/frame-time conversion, color blending and alpha replacement, and a random integer.
Option Compare Text
Option Strict On
Option Explicit On

Friend Module mod_Utils
	Public Function DiffTimeFmt(ByVal diffTimeMillis As Double) As String
		' Fewer decimals as the value grows: 5.678 gives 5.68, 56.78 gives 56.8, 5678 gives 5,678.
		If diffTimeMillis < 10 Then
			Return Format(diffTimeMillis, "0.00")
		ElseIf diffTimeMillis < 100 Then
			Return Format(diffTimeMillis, "0.0")
		ElseIf diffTimeMillis < 1000 Then
			Return Format(diffTimeMillis, "0")
		ElseIf diffTimeMillis < 10000 Then
			Return Format(diffTimeMillis, "#,##0")
		Else
			Return FormatEx(diffTimeMillis, "EngK", 3)
		End If
	End Function

	''' <summary>
	''' Doubles each ampersand so WinForms text shows it literally instead of as a mnemonic marker.
	''' </summary>
	Friend Function AmpEsc(s As String) As String
		Return s.Replace("&", "&&")
	End Function

	Public Function FpsFmt(ByVal fps As Double) As String
		Return Format(fps, "###0")
	End Function

	''' <summary>
	''' Inverse of Time2Fps; 60 fps gives 16.67 ms.
	''' </summary>
	Friend Function Fps2Time(ByVal fps As Single) As Double
		Return 1000.0/fps
	End Function

	Friend Function Time2Fps(ByVal millis As Double) As Single
		Return 1000.0F/CSng(millis)
	End Function

	Friend Function Time2Label(ByVal frametime As Double) As String
		Dim valScale As String
		' Rounds to a multiple of 20, 2, 0.2 or 0.02 by range; CInt rounds halves to even, so 47
		' gives 40 and 5 gives 4.0.
		If frametime >= 20 Then
			valScale = Format(20.0*CInt(0.05*frametime), "0")
		ElseIf frametime >= 9.6 Then
			valScale = Format(2.0*CInt(0.5*frametime), "0")
		ElseIf frametime >= 2 Then
			valScale = Format(2.0*CInt(0.5*frametime), "0.0")
		ElseIf frametime >= 0.2 Then
			valScale = Format(0.2*CInt(5*frametime), "0.0")
		ElseIf frametime >= 0.02 Then
			valScale = Format(0.02*CInt(50.0*frametime), "0.00")
		Else
			Return "0.0"
		End If
		DebugAssert(valScale <> "0", "step")
		Return valScale
	End Function

	Public Function colorInterpolate(color1 As Color, color2 As Color, PercentColor1 As Single, _
			Optional Opacity As Integer = 255) As Color
		' Blends each channel with PercentColor1 on color1; weight 0.25 between red 200 and 100
		' gives 50 + 75 = 125. Input alpha is ignored.
		PercentColor1 = Math.Min(Math.Max(0F, PercentColor1), 1.0F)
		Opacity = Math.Min(Math.Max(0, Opacity), 255)

		Dim a1 As Integer = color1.ToArgb
		Dim a2 As Integer = color2.ToArgb

		Dim n As Integer = a1 And &HFF0000
		Dim c1r As Single = n \ &H10000
		Dim c2r As Single = (a2 And &HFF0000) \ &H10000
		Dim clr As Single = c1r*PercentColor1 + c2r*(1.0F - PercentColor1)
		Dim c1g As Single = (a1 And &HFF00&) \ &H100&
		Dim c2g As Single = (a2 And &HFF00&) \ &H100&
		Dim clg As Single = c1g*PercentColor1 + c2g*(1.0F - PercentColor1)
		Dim c1b As Single = (a1 And &HFF&)
		Dim c2b As Single = (a2 And &HFF&)
		Dim clb As Single = c1b*PercentColor1 + c2b*(1.0F - PercentColor1)


		Return Color.FromArgb(Opacity, CInt(Math.Min(Math.Max(0.01F, clr), 254.99F)),
									 CInt(Math.Min(Math.Max(0.01F, clg), 254.99F)),
									 CInt(Math.Min(Math.Max(0.01F, clb), 254.99F)))
	End Function

	'Set the control's BackColor by linearly interpolating the parent's
	'top and bottom colors at the control's vertical center
	Public Sub colorInterpolateBackColor(ctl As Control, parent As Control,
			 parentColorTop As Color, parentColorBottom As Color)
		' Fraction measured down from the parent's top, used as the bottom color's weight: a
		' center three quarters down gets 75% bottom color.
		Dim CenterPercent As Single = CSng((ctl.Top + 0.5*ctl.Height)/parent.Height)
		ctl.BackColor = colorInterpolate(parentColorBottom, parentColorTop, CenterPercent, 255)
	End Sub

	Friend Function colorTransparent(ByVal opacity As Byte, c As System.Drawing.Color) As System.Drawing.Color
		Dim a As Integer = c.ToArgb
		Return System.Drawing.Color.FromArgb(CInt(opacity), (a And &HFF0000) \ &H10000,
								((a And &HFF00) \ &H100), (a And &HFF))
	End Function


	Public Function RandInRange(lo As Short, hi As Short) As Integer
		' Rnd is below 1, so the floor spans lo through hi inclusive; lo 1 and hi 6 give 1 to 6.
		Return CInt(Math.Floor(Rnd()*((hi - lo) + 1) + lo))
	End Function
End Module
