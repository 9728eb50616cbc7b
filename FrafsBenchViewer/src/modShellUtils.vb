' Resolves paths to Shell32 folder items through one lazily created, shared Shell object, and uses
' them to follow shortcuts and open the Open With dialog.
Option Compare Text
Option Strict Off
Option Explicit On
Option Infer Off


Imports Shell32


Friend Module modShellUtils

    Private m_Shell As Shell32.Shell

    Public Function ShellGetFolderItem(ByVal sPath As String) As Shell32.FolderItem
        If m_Shell Is Nothing Then
            m_Shell = New Shell32.Shell
        End If
        Try
            ShellGetFolderItem = m_Shell.NameSpace(Shell32.ShellSpecialFolderConstants.ssfDESKTOP).ParseName(sPath)
        Catch
            ShellGetFolderItem = Nothing
        End Try
    End Function


    ''' <summary>
    ''' Returns Path unchanged when it cannot be resolved, is not a shortcut, or its target cannot
    ''' be read; otherwise returns the shortcut's target path.
    ''' </summary>
    Public Function ShellGetLinkTarget(ByVal Path As String) As String
        Dim target As Shell32.FolderItem = Nothing

        Try
            target = ShellGetFolderItem(Path)
            If target Is Nothing Then
                Return Path
            End If
        Catch
            Return Path
        End Try

        Try
            If Not target.IsLink Then
                Return Path
            End If
            Return target.GetLink.Path
        Catch
            Return Path
        End Try
    End Function


    ''' <summary>
    ''' The "openas" verb shows the shell's Open With dialog.
    ''' </summary>
    Public Sub ShellOpenWithDialog(ByVal sPath As String)
        ShellGetFolderItem(sPath).InvokeVerb("openas")
    End Sub

End Module
