' Val reads the leading number, so "7a" gives 7 and "n" gives 0; errVal comes back only when
' conversion throws.
Option Strict On
Option Explicit On

Module modSafe

#Region "Conversion functions"

    Friend Function SafeInt(ByVal s As String, ByVal errVal As Integer) As Integer
        Try
            Return CInt(Val(s))

        Catch ex As Exception
            Return errVal

        End Try
    End Function

#End Region

End Module
