' Overrides the button gradients of ProfessionalColorTable with system caption colors, so they
' follow the Windows color settings. Checked and pressed buttons share the active-caption set,
' while selected buttons use the inactive-caption set. Every other color keeps the base table's
' value.
Option Strict On
Option Explicit On

Imports System.Drawing
Imports System.Windows.Forms

Public Class CToolbarColors1
	Inherits ProfessionalColorTable

	Public Overrides ReadOnly Property ButtonCheckedGradientBegin() As Color
		Get
			Return SystemColors.GradientActiveCaption
		End Get
	End Property

	Public Overrides ReadOnly Property ButtonCheckedGradientEnd() As Color
		Get
			Return SystemColors.ActiveCaptionText
		End Get
	End Property

	Public Overrides ReadOnly Property ButtonCheckedGradientMiddle() As Color
		Get
			Return SystemColors.ActiveCaption
		End Get
	End Property

	''' <summary>
	''' Selected is the hover state; the inactive-caption trio keeps it distinct from checked and
	''' pressed.
	''' </summary>
	Public Overrides ReadOnly Property ButtonSelectedGradientBegin() As Color
		Get
			Return SystemColors.GradientInactiveCaption
		End Get
	End Property

	Public Overrides ReadOnly Property ButtonSelectedGradientEnd() As Color
		Get
			Return SystemColors.InactiveCaptionText
		End Get
	End Property

	Public Overrides ReadOnly Property ButtonSelectedGradientMiddle() As Color
		Get
			Return SystemColors.InactiveCaption
		End Get
	End Property
	''' <summary>
	''' Pressed repeats the checked colors exactly, so a pressed button looks the same as a checked
	''' one.
	''' </summary>
	Public Overrides ReadOnly Property ButtonPressedGradientBegin() As Color
		Get
			Return SystemColors.GradientActiveCaption
		End Get
	End Property

	Public Overrides ReadOnly Property ButtonPressedGradientEnd() As Color
		Get
			Return SystemColors.ActiveCaptionText
		End Get
	End Property

	Public Overrides ReadOnly Property ButtonPressedGradientMiddle() As Color
		Get
			Return SystemColors.ActiveCaption
		End Get
	End Property
End Class
