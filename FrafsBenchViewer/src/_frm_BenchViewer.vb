' Holds a Windows Forms window's controls, Win32 key and focus imports, timing and size constants,
' and its Dispose override. The WithEvents fields connect the form to menu and toolbar items, a
' CBenchFile and three CBenchChart objects. The constants fix timeouts in milliseconds and the
' pixel sizes of two standard window layouts.
Option Compare Text
Option Explicit On

Imports System.Environment
Imports System.Runtime.InteropServices

Imports Shell32

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class _frm_BenchViewer
  Inherits System.Windows.Forms.Form

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  ''' <summary>
  ''' WithEvents lets handlers in this class attach to these items with Handles clauses, so they are
  ''' rewired whenever a new item is assigned.
  ''' </summary>
  Friend WithEvents tbbExploreItem1 As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents tbbExploreItem2 As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents tbbExploreRecent1 As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents tbbExploreRecent2 As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents tbbExploreSep1 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents tbbExploreRecent3 As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents tbbExploreRecent4 As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ctxItemStdV As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ctxItemStdV_Max480 As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ctxItemStdV_Max120 As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ctxItemStdV_Min30 As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ctxItemStdV_Min10 As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ctxItemStdH As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ctxItemStdH_Long As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ctxItemStdH_Med As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ctxItemStdH_Short As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents tbbTextNote As System.Windows.Forms.ToolStripButton
  Friend WithEvents ctxItemTextNote As System.Windows.Forms.ToolStripMenuItem

  ' Pinvokes
  Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Long
  ''' <summary>
  ''' GetKeyState takes a Win32 virtual key code, such as KEY_LEFT or KEY_RIGHT below, and reports
  ''' that key's current state.
  ''' </summary>
  Private Declare Function GetKeyState Lib "user32" (ByVal nVirtKey As Integer) As Integer

  Private m_picBitmap As Bitmap
  ''' <summary>
  ''' Assigning a new object to any of these WithEvents fields moves this class's Handles-bound
  ''' handlers from the old object to the new one.
  ''' </summary>
  Private WithEvents m_file As CBenchFile
  Private WithEvents m_chtTime As CBenchChart
  Private WithEvents m_chtRank As CBenchChart
  Private WithEvents m_chtFPS As CBenchChart

  Private m_frmPlotOptions As frmPlotOptions

  Private Const STATUS_NOCHANGE As String = "!!!"

  Private m_lastTextbox As System.Windows.Forms.TextBox
  Private Const TOOLTIP_MAX_FRAMESPERPIXEL As Single = 0.9

  Private Const MOUSELASTCOUNT = 8

  Private m_stopwatch_due As Long

  Private Const TIMEOUT_EXPLORE As Integer = 500 'milliseconds
  Private Const TIMEOUT_STATUS As Integer = 250 'milliseconds
  Private Const TIMEOUT_UPDATE As Long = 32 'milliseconds (1frame is 16 millisecs at 60fps)

  Private Const stdSizeSmall_Width As Integer = 640
  Private Const stdSizeSmall_Height As Integer = 270

  ''' <summary>
  ''' Written as a sum, so the large standard width is 712 + 136 = 848 pixels, against 640 for the
  ''' small size.
  ''' </summary>
  Private Const stdSizeLarge_Width As Integer = 712 + 136
  Private Const stdSizeLarge_Height As Integer = 384

  ''' <summary>
  ''' These are the standard Win32 virtual key codes for the left and right arrow keys.
  ''' </summary>
  Private Const KEY_LEFT As Integer = &H25
  Private Const KEY_RIGHT As Integer = &H27

  Private Const IMAGE_RENDER_BYPASS As Boolean = False

  'Form overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    ' The Finally block makes sure the base form is disposed even if disposing the component
    ' container throws.
    Try
      ' Components are released only on an explicit Dispose call, when disposing is True, and only
      ' if the designer created the container.
      If disposing AndAlso components IsNot Nothing Then
        components.Dispose()
      End If
    Finally
      MyBase.Dispose(disposing)
    End Try
  End Sub
End Class
