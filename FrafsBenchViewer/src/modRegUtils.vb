' Stores and restores settings in the VB GetSetting/SaveSetting store, keyed by title, section and
' name, converting booleans, colors and dates to and from text. Form geometry is kept under the
' form's Name as Left, Top, Width, Height and State. On load, these values pass through
' SetFormLocation, which clamps them to the form's size limits and the screen's working area
' before applying them.
Option Compare Text
Option Strict Off
Option Explicit On
Option Infer Off


Imports FrafsBenchViewer.modSafe


Friend Module modRegUtils

    ''' <summary>
    ''' A default of True is written as "-1" by CStr(CInt(True)); SafeBoolean reads "true" or any
    ''' nonzero leading number as True.
    ''' </summary>
    Public Function RegLoadBoolean(ByVal sTitle As String, ByVal sSection As String, ByVal sName As String, ByVal boolDefault As Boolean) As Boolean
        RegLoadBoolean = SafeBoolean(GetSetting(sTitle, sSection, sName, CStr(CInt(boolDefault))), False)
    End Function


    ''' <summary>
    ''' Colors round-trip as one ARGB integer in text, the form RegSaveColor writes.
    ''' </summary>
    Public Function RegLoadColor(ByVal sTitle As String, ByVal sSection As String, ByVal sName As String, ByVal colorDefault As System.Drawing.Color) As System.Drawing.Color
        RegLoadColor = System.Drawing.Color.FromArgb(CInt(GetSetting(sTitle, sSection, sName, CStr(colorDefault.ToArgb))))
    End Function


    ''' <summary>
    ''' The default is formatted by ToString and parsed back by CDate, both using the current
    ''' culture's date format.
    ''' </summary>
    Public Function RegLoadDate(ByVal sTitle As String, ByVal sSection As String, ByVal sName As String, ByVal dateDefault As Date) As Date
        RegLoadDate = CDate(GetSetting(sTitle, sSection, sName, dateDefault.ToString))
    End Function


    ''' <summary>
    ''' Missing keys fall back to the form's current values, so a form with nothing saved keeps its
    ''' bounds apart from clamping. Val takes each value's leading number, or 0 if there is none.
    ''' Bounds are applied before WindowState, so a maximized form still has normal bounds to return
    ''' to.
    ''' </summary>
    Public Sub RegLoadFormPosition(ByRef frm As System.Windows.Forms.Form, Optional ByVal LoadSize As Boolean = True, Optional ByVal AppTitle As String = "")
        Dim posX As Integer
        Dim posY As Integer
        Dim wid As Integer
        Dim hgt As Integer
        Dim ex As Exception

        Try
            If Len(AppTitle) = 0 Then
                AppTitle = My.Application.Info.ProductName
            End If

            With frm
                posX = CInt(Val(GetSetting(AppTitle, .Name, "Left", CStr(.Left))))
                posY = CInt(Val(GetSetting(AppTitle, .Name, "Top", CStr(.Top))))
                If Not LoadSize Then
                    wid = .Width
                    hgt = .Height
                Else
                    wid = CInt(Val(GetSetting(AppTitle, .Name, "Width", CStr(.Width))))
                    hgt = CInt(Val(GetSetting(AppTitle, .Name, "Height", CStr(.Height))))
                End If
                SetFormLocation(frm, posX, posY, wid, hgt)
                .WindowState = CInt(Val(GetSetting(AppTitle, .Name, "State", CStr(.WindowState))))
            End With
        Catch ex
            DebugAssert(False, "")
        End Try
    End Sub


    Public Sub RegSaveColor(ByVal sTitle As String, ByVal sSection As String, ByVal sName As String, ByVal color As System.Drawing.Color)
        SaveSetting(sTitle, sSection, sName, CStr(color.ToArgb))
    End Sub


    ''' <summary>
    ''' Bounds are written only while the window is Normal, so ending maximized or minimized keeps
    ''' the last normal bounds. State is always written as the enum's number, which
    ''' RegLoadFormPosition reads back with Val.
    ''' </summary>
    Public Sub RegSaveFormPosition(ByRef frm As System.Windows.Forms.Form, Optional ByVal SaveSize As Boolean = True, Optional ByVal AppTitle As String = "")
        Dim ex As Exception

        Try
            If Len(AppTitle) = 0 Then
                AppTitle = My.Application.Info.ProductName
            End If

            With frm
                If .WindowState = System.Windows.Forms.FormWindowState.Normal Then
                    SaveSetting(AppTitle, .Name, "Left", CStr(.Left))
                    SaveSetting(AppTitle, .Name, "Top", CStr(.Top))
                    If SaveSize Then
                        SaveSetting(AppTitle, .Name, "Width", CStr(.Width))
                        SaveSetting(AppTitle, .Name, "Height", CStr(.Height))
                    End If
                End If
                SaveSetting(AppTitle, .Name, "State", CStr(.WindowState))
            End With
        Catch ex
            DebugAssert(False, "")
        End Try
    End Sub


    Public Sub SetFormLocation(ByRef frm As System.Windows.Forms.Form, _
                               Optional ByVal posX As Integer = Integer.MinValue, _
                               Optional ByVal posY As Integer = Integer.MinValue, _
                               Optional ByVal wid As Integer = Integer.MinValue, _
                               Optional ByVal hgt As Integer = Integer.MinValue)

        Dim r As Rectangle
        Dim ex As Exception

        Try
            With frm
                ' Integer.MinValue marks an omitted argument and keeps the form's current value.
                If posX = Integer.MinValue Then
                    posX = .Left
                End If
                If posY = Integer.MinValue Then
                    posY = .Top
                End If
                If wid = Integer.MinValue Then
                    wid = .Width
                End If
                If hgt = Integer.MinValue Then
                    hgt = .Height
                End If

                ' My.Computer.Screen is the primary screen, so forms are kept on it.
                r = My.Computer.Screen.WorkingArea

                ' Width is raised to MinimumSize, then capped by MaximumSize (0 means no limit)
                ' and then by the working area, so the working area wins over MinimumSize.
                wid = Math.Max(wid, .MinimumSize.Width)
                wid = Math.Min(wid, IIf(.MaximumSize.Width > 0, .MaximumSize.Width, Integer.MaxValue))
                wid = Math.Min(wid, r.Width)

                hgt = Math.Max(hgt, .MinimumSize.Height)
                hgt = Math.Min(hgt, IIf(.MaximumSize.Height > 0, .MaximumSize.Height, Integer.MaxValue))
                hgt = Math.Min(hgt, r.Height)

                ' Each coordinate is clamped so the whole window fits in the working area. Because
                ' wid was capped to r.Width, the upper bound never falls below r.X. Example: area
                ' X 0, Width 1920, wid 800, posX 1500 gives 1120; posX -50 gives 0.
                posX = Math.Min(Math.Max(r.X, posX), r.X + r.Width - wid)
                posY = Math.Min(Math.Max(r.Y, posY), r.Y + r.Height - hgt)

                .Location = New System.Drawing.Point(posX, posY)
                .Size = New System.Drawing.Size(wid, hgt)
            End With
        Catch ex
            DebugAssert(False, "")
        End Try


    End Sub


End Module
