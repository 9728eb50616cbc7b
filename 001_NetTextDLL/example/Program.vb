' Example: translate a text with NetTextDLL.
' Usage: NetTextExample.exe <translation folder> <text> [arguments...]
Module Program

    Function Main(ByVal args() As String) As Integer
        If args.Length < 2 Then
            Console.WriteLine("usage: NetTextExample <translation folder> <text> [arguments...]")
            Return 2
        End If
        Dim textArgs() As Object = args.Skip(2).Cast(Of Object)().ToArray()
        Dim nt As New NetTextDLL.CNetText
        nt.sT_Init(0, "", args(0))
        Console.WriteLine(nt.sT_(args(1), textArgs))
        Console.WriteLine(nt.sExp(args(1), textArgs))
        Console.WriteLine("LastError: " & nt.LastError)
        Return 0
    End Function

End Module
