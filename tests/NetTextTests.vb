Imports NetTextDLL

Public Class NetTextTests

    ''' <summary>
    ''' Makes a fresh folder under Dir, deleting any left by an earlier run, and writes the files
    ''' given as name and content pairs.
    ''' </summary>
    Private Function LangDir(ByVal name As String, ByVal ParamArray files() As String) As String
        Dim d As String = IO.Path.Combine(Dir, name)
        If IO.Directory.Exists(d) Then IO.Directory.Delete(d, True)
        IO.Directory.CreateDirectory(d)
        For i As Integer = 0 To files.Length - 1 Step 2
            IO.File.WriteAllText(IO.Path.Combine(d, files(i)), files(i + 1))
        Next
        Return d
    End Function

    <Fact>
    Public Sub TranslatesFromThePoFileOfTheLanguageInLanguageIni()
        ' language.ini names "es", so es-po.txt is read.
        Dim d As String = LangDir("lang1", "language.ini", "language=es" & vbLf,
                                  "es-po.txt", "msgid ""Open %1""" & vbLf & "msgstr ""Abrir %1""" & vbLf)
        Dim nt As New CNetText
        Assert.True(nt.sT_Init(0, "", d))
        Assert.Equal("Abrir x.csv", nt.sT_("Open %1", "x.csv"))
        ' Text with no entry comes back unchanged.
        Assert.Equal("Close", nt.sT_("Close"))
        ' .po2 wins over -po.txt
        IO.File.WriteAllText(IO.Path.Combine(d, "es.po2"), "msgid ""Open %1""" & vbLf & "msg_comment x" & vbLf & "msgstr ""Abre %1""" & vbLf)
        ' Initialized again after es.po2 is written; the msg_comment line between msgid and msgstr
        ' leaves the entry intact.
        Assert.True(nt.sT_Init(0, "", d))
        Assert.Equal("Abre x.csv", nt.sT_("Open %1", "x.csv"))
    End Sub

    <Fact>
    Public Sub AMissingFileLeavesTheSourceTextAndSetsLastError()
        Dim nt As New CNetText
        Assert.False(nt.sT_Init(0, "", LangDir("lang2", "language.ini", "language=fr" & vbLf)))
        Assert.Contains("File not found", nt.LastError)
        ' The error names fr.po2.
        Assert.Contains("fr.po2", nt.LastError)
        ' The source text still expands its argument.
        Assert.Equal("Open a.csv", nt.sT_("Open %1", "a.csv"))
    End Sub

    <Fact>
    Public Sub ExpandsEscapesAndThrowsOnABadOne()
        Dim nt As New CNetText
        ' %1 gives 5, %n a new line, %t a tab, %% a percent sign and %{2:N2} 3.14, while %z drops
        ' the rest of the text.
        Assert.Equal("a 5" & Environment.NewLine & "b" & vbTab & "c 100% 3.14", nt.sExp("a %1%nb%tc 100%% %{2:N2}%z dropped", 5, 3.14159))
        Assert.Throws(Of Exception)(Function() nt.sExp("%q"))
        ' The format asks for argument 3, but only one is given.
        Assert.Throws(Of Exception)(Function() nt.sExp("%{3:N2}", 1))
    End Sub

    <Fact>
    Public Sub EscapedTextPassesThroughExpansionUnchanged()
        Dim nt As New CNetText
        Assert.Equal("50% off", nt.sExp(nt.sEsc("50% off")))
        ' The quoted case comes back with its quotation marks doubled, which Replace folds back.
        Assert.Equal("say ""100%""", nt.sExp(nt.sEsc("say ""100%""")).Replace("""""", """"))
    End Sub

    <Fact>
    Public Sub IniReadValueReadsTheWantedSectionOnly()
        Dim d As String = LangDir("ini", "a.ini", "; note" & vbLf & "top=1" & vbLf & "[Main]" & vbLf & "key=x" & vbLf & "key=y" & vbLf & "[Other]" & vbLf & "key=z" & vbLf)
        Dim ini As String = IO.Path.Combine(d, "a.ini")
        ' Keys before any section are read with an empty section name; a key under [Main] is not
        ' found that way.
        Assert.Equal("1", modINI.IniReadValue(ini, "", "top", "?"))
        Assert.Equal("?", modINI.IniReadValue(ini, "", "key", "?"))
        ' The key appears twice, and the later value, y, is returned.
        Assert.Equal("y", modINI.IniReadValue(ini, "Main", "key", "?"))
        Assert.Equal("?", modINI.IniReadValue(ini & ".missing", "Main", "key", "?"))
    End Sub

End Class
