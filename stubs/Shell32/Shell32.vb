' Stand-in for the Windows Shell's COM library (Shell32), which does not exist outside Windows.
' It holds only the members that modShellUtils calls: looking up a file or folder, reading the
' target of a Windows shortcut (.lnk) from the shortcut's link information, and handing an item
' to the stand-in file manager (stubs/explorer).

Public Enum ShellSpecialFolderConstants
    ssfDESKTOP = 0
End Enum

Public Class Shell
    Public Function [NameSpace](ByVal folder As ShellSpecialFolderConstants) As Folder
        Return New Folder()
    End Function
End Class

Public Class Folder
    ''' <summary>The item for a file or folder that exists, else Nothing.</summary>
    Public Function ParseName(ByVal path As String) As FolderItem
        If IO.File.Exists(path) OrElse IO.Directory.Exists(path) Then Return New FolderItem(path)
        Return Nothing
    End Function
End Class

Public Class FolderItem
    Private ReadOnly m_path As String

    Public Sub New(ByVal path As String)
        m_path = path
    End Sub

    Public ReadOnly Property Path() As String
        Get
            Return m_path
        End Get
    End Property

    ''' <summary>True for a Windows shortcut: a .lnk file that starts with the shell link header.</summary>
    Public ReadOnly Property IsLink() As Boolean
        Get
            If Not m_path.EndsWith(".lnk", StringComparison.OrdinalIgnoreCase) OrElse Not IO.File.Exists(m_path) Then Return False
            Dim data As Byte() = IO.File.ReadAllBytes(m_path)
            Return data.Length >= &H4C AndAlso BitConverter.ToInt32(data, 0) = &H4C
        End Get
    End Property

    Public ReadOnly Property GetLink() As ShellLinkObject
        Get
            Return New ShellLinkObject(IO.File.ReadAllBytes(m_path))
        End Get
    End Property

    ''' <summary>Any verb ("openas" among them) shows the item in the stand-in file manager.</summary>
    Public Sub InvokeVerb(ByVal verb As String)
        Process.Start("explorer", """" & m_path & """")
    End Sub
End Class

Public Class ShellLinkObject
    Private ReadOnly m_path As String = ""

    ''' <summary>
    ''' Reads the target from the link information: the header is 0x4C bytes, its flags at 0x14
    ''' say whether an item ID list (size-prefixed) and the link information follow; the
    ''' latter holds the offsets of the local base path and of the common path suffix.
    ''' </summary>
    Public Sub New(ByVal data As Byte())
        Dim flags As Integer = BitConverter.ToInt32(data, &H14)
        Dim p As Integer = &H4C
        If (flags And 1) <> 0 Then p += 2 + BitConverter.ToUInt16(data, p)
        If (flags And 2) = 0 Then Return
        Dim basePath As String = xReadZ(data, p + BitConverter.ToInt32(data, p + 16))
        Dim suffix As String = xReadZ(data, p + BitConverter.ToInt32(data, p + 24))
        m_path = basePath & suffix
    End Sub

    Public ReadOnly Property Path() As String
        Get
            Return m_path
        End Get
    End Property

    Private Shared Function xReadZ(ByVal data As Byte(), ByVal p As Integer) As String
        Dim e As Integer = Array.IndexOf(data, CByte(0), p)
        Return Text.Encoding.Default.GetString(data, p, e - p)
    End Function
End Class
