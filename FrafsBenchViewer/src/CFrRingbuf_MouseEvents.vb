' A ring buffer of mouse samples that can average their positions. Average walks the stored
' entries with the base class's IterateFirst and IterateNext. It returns a sample whose X and Y
' are the means, leaving Millis and IsDown at their defaults.
Option Compare Text

'''''''''''''''''''''''''''''''''''''''''''''''''''''
' CFrRingbuf_MouseEvents
Public Class CFrRingbuf_MouseEvents
    Inherits CFrRingbuf(Of TMouseEvents)

    Public Sub New(Optional ByVal buffersize As Integer = eLimits.DFT_BUFFER_SIZE)
        ' base class c'tor
        MyBase.New(buffersize)
    End Sub

    Public Function Average() As TMouseEvents
        Dim count As UInteger = Me.count
        Dim r_count As UInteger
        Dim iter As UInteger
        Dim t As TMouseEvents
        Dim result As New TMouseEvents()
        ' An empty buffer returns a zero sample without iterating.
        If count = 0 Then Return result

        Dim avgX, avgY As Single
        avgX = 0.0F : avgY = 0.0F
        r_count = 0 : iter = 0
        If IterateFirst(r_count, iter, t) Then
            avgX = t.X : avgY = t.Y
            Do While IterateNext(r_count, iter, t)
                avgX += t.X : avgY += t.Y
            Loop
        End If
        ' The sums are divided by the stored count; example: X values 2, 4 and 6 give 6 / 3...
        ' rather 12 / 3 = 4.
        result.X = avgX / count
        result.Y = avgY / count
        Return result
    End Function

    ' data
    Structure TMouseEvents
        Public X, Y As Single
        Public Millis As Long
        Public IsDown As Boolean
        Public Sub New(ByVal aX As Single, ByVal aY As Single, ByVal aMillis As Long, ByVal aIsDown As Boolean)
            X = aX
            Y = aY
            Millis = aMillis
            IsDown = aIsDown
        End Sub
    End Structure
End Class
