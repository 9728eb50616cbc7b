' Keeps a most-recent-first list of files or folders in the application settings, under keys
' RecentFile1, RecentFile2 and so on, and mirrors it into the caller's menu items.
' UpdateRecentFiles moves a new path to the top of the stored list, using the menus' Tag values as
' the current order, and then rebuilds the menus from the stored keys, showing only paths that
' still exist. PathEllipses2 shortens long paths for menu text.
Option Compare Text
Option Strict On
Option Explicit On

Module modRecentFiles

    ''' <summary>
    ''' Used as the Tag and the default value for an empty slot. It fails the existence check, so
    ''' such slots never show.
    ''' </summary>
    Public Const RECENT_NULLFILE As String = ":recent:"

    Public Function PathEllipses2(ByVal FullPath As String, ByVal maxChars As Integer) As String
        Dim arr() As String

        If FullPath Is Nothing Then
            Return Nothing
        End If

        If FullPath.Length <= maxChars Then
            Return FullPath
        End If

        Dim s As String = FullPath
        Dim isUnc As Boolean = False

        ' detect and convert UNC path to unusual twin-pounds format
        If s.StartsWith("\\") Then
            ' Hiding the leading backslashes keeps Split from producing two empty elements. For
            ' example, "\\srv\share\f" splits into "##srv", "share" and "f".
            s = "##" + s.Substring(2)
            isUnc = True
        End If

        arr = s.Split("\"c)
        Dim len As Integer = arr.Length

        ' handle true case of UNC path
        If isUnc Then arr(0) = "\\" + arr(0).Substring(2)
        ' handle appropriate ellipses formatting for UNC path after using regular UNC formatting
        If isUnc Then s = "\\" + s.Substring(2)

        'Prioritize keeping base filename for appending chars
        For i As Integer = 2 To len - 3
            ' Each pass turns one more middle folder into "..." while keeping arr(0), arr(1),
            ' arr(len-2) and the file name. For C:\a\b\c\d\f.txt the passes try C:\a\...\c\d\f.txt
            ' and then C:\a\...\d\f.txt.
            arr(i) = "..."
            s = ""
            For j As Integer = 0 To len - 2
                s = s & arr(j) & "\"
            Next
            s = s & arr(len - 1)

            s = s.Replace("...\...", "...")
            s = s.Replace("...\...", "...")
            If (s.Length <= maxChars) Then
                Return s
            End If
        Next

        If len > 4 Then
            s = arr(0) & "\" + arr(1) & "\...\" & arr(len - 2) & "\" & arr(len - 1)
            If s.Length <= maxChars Then
                Return s

            End If
        End If

        If len > 3 Then
            s = arr(0) & "\...\" & arr(len - 2) & "\" & arr(len - 1)
            If s.Length <= maxChars Then
                Return s
            End If
        End If

        If len > 2 Then
            s = arr(0) & "\...\" & arr(len - 1)
            If s.Length <= maxChars Then
                Return s
            End If
        End If

        ' The result may still exceed maxChars. With one or two path parts it is the full path.
        Return s

    End Function

    Public Function UpdateRecentFiles(ByVal NewFile As String, _
                                      ByVal menuSep As ToolStripSeparator, _
                                      ByVal menus As List(Of ToolStripMenuItem), _
                                      Optional ByVal AppName As String = "", _
                                      Optional ByVal sSection As String = "", _
                                      Optional ByVal ClearAll As Boolean = False, _
                                      Optional ByVal FolderPaths As Boolean = False, _
                                      Optional ByVal ShortPathLength As Integer = 0) As Boolean

        ' Any runtime error jumps to errexit, and the function then returns False.
        On Error GoTo errexit

        If Len(AppName) = 0 Then
            AppName = My.Application.Info.ProductName
        End If
        If Len(sSection) = 0 Then
            sSection = "Recent Files"
        End If
        Dim nummenus As Integer
        nummenus = menus.Count - 1
        'first remove current file if already on list
        Dim bExists As Boolean         'file exists?
        Dim i As Integer, j As Integer  'counters
        Dim IsCurFile As Boolean
        Dim k As Integer
        Dim curRecentFile As String


        If (ClearAll) Then

            menuSep.Visible = False
            For i = 0 To nummenus
                menus.Item(i).Tag = RECENT_NULLFILE
                menus.Item(i).Visible = False
                DeleteSetting(AppName, sSection, "RecentFile" & CStr(i + 1))
            Next
            Return True
        End If

        If FolderPaths Then
            bExists = My.Computer.FileSystem.DirectoryExists(NewFile)
        Else
            bExists = My.Computer.FileSystem.FileExists(NewFile)
        End If

        ' A path that does not exist leaves the stored list untouched, but the menus are still
        ' rebuilt.
        If bExists Then
            IsCurFile = False
            For i = 0 To nummenus
                ' Option Compare Text makes this match case-insensitive. If nothing matches, the
                ' loop leaves i at nummenus + 1.
                If (NewFile = CStr(menus.Item(i).Tag)) Then
                    IsCurFile = True
                    Exit For        'removes file from list by setting i
                End If
            Next

            ' Example with four menus and the match at i = 1: slots 4, 3 and 2 get tags 3, 2 and
            ' 0. That leaves slot 1 for NewFile, and the other entries keep their order.
            If i <= nummenus Then    'file found, move higher entries down
                j = nummenus
                For k = nummenus To 0 Step -1
                    'copy all entries between i and j to next higher entry
                    If (i <> k) Then
                        SaveSetting(AppName, sSection, "RecentFile" & CStr(j + 1), CStr(menus.Item(k).Tag))
                        j = j - 1
                    End If
                Next
                ' Exactly one entry was skipped, so the countdown ends at zero.
                DebugAssert(j = 0, "")
                SaveSetting(AppName, sSection, "RecentFile1", NewFile)
            Else
                'file not found, move all up one
                For j = nummenus - 1 To 0 Step -1
                    ' When the path is not on the list, every entry shifts down one slot and the
                    ' last menu's entry is dropped.
                    SaveSetting(AppName, sSection, "RecentFile" & CStr(j + 2), CStr(menus.Item(j).Tag))
                Next
                SaveSetting(AppName, sSection, "RecentFile1", NewFile)
            End If

        End If

        For k = 0 To menus.Count - 1
            menus.Item(k).Visible = False
        Next

        j = 0
        Dim prev As String = ""

        For i = 0 To nummenus

            ' Slots whose path is gone stay in the settings but are skipped, and the visible items
            ' are packed from index 0. A path equal to the previous slot's path is also skipped.
            curRecentFile = GetSetting(AppName, sSection, "RecentFile" & CStr(i + 1), RECENT_NULLFILE)

            If FolderPaths Then
                bExists = My.Computer.FileSystem.DirectoryExists(curRecentFile)
            Else
                bExists = My.Computer.FileSystem.FileExists(curRecentFile)
            End If

            If bExists AndAlso curRecentFile <> prev Then
                If (j = 0) Then
                    menuSep.Visible = True
                End If
                menus.Item(j).Tag = curRecentFile
                ' Paths are shortened only when ShortPathLength is at least 24; the default of 0
                ' shows full paths.
                If (ShortPathLength) >= 24 Then
                    menus.Item(j).Text = PathEllipses2(curRecentFile, ShortPathLength)
                Else
                    menus.Item(j).Text = curRecentFile
                End If
                menus.Item(j).Visible = True
                j += 1
            End If

            prev = curRecentFile
        Next

        Return True

errexit:

        DebugAssert(False, "")
        Err.Clear()
        Return False

    End Function
End Module
