' Stand-in for the VB6 compatibility library's file system controls (Microsoft.VisualBasic.Compatibility),
' which is not to be had here: only what Form1 uses, working on the real file system.

''' <summary>
''' Lists the machine's drives (roots). Setting Drive to a drive or any path selects that path's
''' drive, which raises SelectedValueChanged.
''' </summary>
Public Class DriveListBox
    Inherits ComboBox

    Public Sub New()
        DropDownStyle = ComboBoxStyle.DropDownList
        Items.AddRange(Directory.GetLogicalDrives())
        Drive = Directory.GetCurrentDirectory()
    End Sub

    Public Property Drive As String
        Get
            Return SelectedItem
        End Get
        Set(value As String)
            SelectedItem = System.IO.Path.GetPathRoot(System.IO.Path.GetFullPath(value))
        End Set
    End Property
End Class

''' <summary>
''' Shows Path, the folders above it and its subfolders. Opening an entry makes it the Path; every
''' Path change raises Change. A folder that does not exist throws.
''' </summary>
Public Class DirListBox
    Inherits ListBox

    Public Event Change As EventHandler
    Private folders As New List(Of String)
    Private opened As String

    Public Sub New()
        Path = Directory.GetCurrentDirectory()
    End Sub

    Public Property Path As String
        Get
            Return opened
        End Get
        Set(value As String)
            Dim folder As New DirectoryInfo(value)
            Dim subfolders As String() = Directory.GetDirectories(folder.FullName)
            Array.Sort(subfolders, StringComparer.OrdinalIgnoreCase)
            folders.Clear()
            Do While folder IsNot Nothing
                folders.Insert(0, folder.FullName)
                folder = folder.Parent
            Loop
            Dim depth As Integer = folders.Count
            opened = folders(depth - 1)
            folders.AddRange(subfolders)
            Items.Clear()
            For i As Integer = 0 To folders.Count - 1
                Items.Add(New String(" "c, 2 * Math.Min(i, depth)) & New DirectoryInfo(folders(i)).Name)
            Next
            SelectedIndex = depth - 1
            RaiseEvent Change(Me, EventArgs.Empty)
        End Set
    End Property

    Protected Overrides Sub OnDoubleClick(e As EventArgs)
        MyBase.OnDoubleClick(e)
        If SelectedIndex >= 0 Then Path = folders(SelectedIndex)
    End Sub
End Class

''' <summary>
''' The names of the files in Path that match Pattern, a ";"-separated list of wildcards matched
''' without regard to case. Setting Pattern, or Path to another folder, refreshes the list; a folder
''' that does not exist throws.
''' </summary>
Public Class FileListBox
    Inherits ListBox

    Private folder As String
    Private patterns As String = "*.*"

    Public Sub New()
        Sorted = True
        Path = Directory.GetCurrentDirectory()
    End Sub

    Public Property Path As String
        Get
            Return folder
        End Get
        Set(value As String)
            If value <> folder Then Fill(value)
        End Set
    End Property

    Public Property Pattern As String
        Get
            Return patterns
        End Get
        Set(value As String)
            patterns = value
            Fill(folder)
        End Set
    End Property

    Private Sub Fill(value As String)
        Dim files As String() = Directory.GetFiles(value)
        folder = value
        Items.Clear()
        For Each file As String In files
            Dim name As String = System.IO.Path.GetFileName(file)
            For Each wildcard As String In Split(patterns, ";")
                If LCase(name) Like LCase(wildcard) Then
                    Items.Add(name)
                    Exit For
                End If
            Next
        Next
    End Sub
End Class
