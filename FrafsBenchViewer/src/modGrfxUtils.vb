' Draws text with an outline on a GDI+ Graphics. The string is painted four times in the shadow
' brush, at diagonal offsets of dropOffset, and then once in the text brush at the original spot,
' so the shadow shows as a border on every side.
Option Compare Text
Option Strict On
Option Explicit On 


Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Runtime.InteropServices


Module modGrfxUtils 


    Public Sub drawStringWithOutline(ByVal txt As String, _
                                     ByVal dropOffset As Single, _
                                     ByRef TextFont As Font, _
                                     ByRef TextBrush As Brush, _
                                     ByRef ShadBrush As Brush, _
                                     ByRef rct As RectangleF, _
                                     ByRef g As Graphics, _
                                     Optional ByVal TabWidth As Integer = 4) 'should use textsize?

        TabWidth = Math.Min(Math.Max(0, TabWidth), 128)
        Dim stringformatTmp As StringFormat = Nothing
        Dim tabwidthunits As Single
        Try
            stringformatTmp = New StringFormat(StringFormatFlags.NoClip)
            stringformatTmp.Trimming = StringTrimming.Word
            stringformatTmp.LineAlignment = StringAlignment.Near

            ' TabWidth is a count of font heights, clamped to 0..128 above. For example, 4 with a
            ' 12-pixel font gives tab stops 48 units apart.
            tabwidthunits = CSng(TabWidth * TextFont.Height)

            stringformatTmp.SetTabStops(0.0F, New Single() {tabwidthunits, tabwidthunits, tabwidthunits, tabwidthunits, tabwidthunits, 
                                                            tabwidthunits, tabwidthunits, tabwidthunits})

            'write Left and REALLY Right
            rct.Offset(-dropOffset, -dropOffset)

            ' rct is ByRef and is moved in place. The five offsets (-d,-d), (+2d,0), (-2d,+2d),
            ' (+2d,0) and (-d,-d) sum to zero, so the final draw and the caller's rectangle end
            ' where they started.
            g.DrawString(txt, TextFont, ShadBrush, rct, stringformatTmp)

            rct.Offset(dropOffset * 2.0F, 0.0F)

            g.DrawString(txt, TextFont, ShadBrush, rct, stringformatTmp)

            rct.Offset(-dropOffset * 2.0F, dropOffset * 2.0F)

            g.DrawString(txt, TextFont, ShadBrush, rct, stringformatTmp)

            rct.Offset(dropOffset * 2.0F, 0.0F)

            g.DrawString(txt, TextFont, ShadBrush, rct, stringformatTmp)

            rct.Offset(-dropOffset, -dropOffset)

            'TextColor
            g.DrawString(txt, TextFont, TextBrush, rct, stringformatTmp)
        Catch
            'boo
        Finally
            ' Runs whether the drawing succeeded or the Catch dropped an error, so the
            ' StringFormat built for this call is always handed off.
            SafeDispose(stringformatTmp)
        End Try

    End Sub

End Module
