' Example: translate a text with NetTextDLL.
' Usage: NetTextExample.exe <translation folder> <text> [arguments...]
Module Program

    Function Main(ByVal args() As String) As Integer
        If args.Length < 2 Then
            Console.WriteLine("usage: NetTextExample <translation folder> <text> [arguments...]")
            Return 2
        End If
        ' An argument that reads as a number (invariant culture) is passed on as a Double, so that
        ' formats such as %{1:N2} apply to it.
        Dim textArgs() As Object = args.Skip(2).Select(AddressOf NumberOrText).ToArray()
        Dim nt As New NetTextDLL.CNetText
        nt.sT_Init(0, "", args(0))
        Console.WriteLine(nt.sT_(args(1), textArgs))
        Console.WriteLine(nt.sExp(args(1), textArgs))
        Console.WriteLine("LastError: " & nt.LastError)
        Return 0
    End Function

    Function NumberOrText(ByVal arg As String) As Object
        Dim number As Double
        If Double.TryParse(arg, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, number) Then Return number
        Return arg
    End Function

End Module
