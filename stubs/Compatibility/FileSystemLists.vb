' Stand-in for the VB6 compatibility controls DriveListBox, DirListBox and FileListBox
' (Microsoft.VisualBasic.Compatibility.VB6), with only the members that Form2 uses.
Namespace Microsoft.VisualBasic.Compatibility.VB6

    ' Lists this machine's drives (mount points here); Drive is the chosen one.
    Public Class DriveListBox
        Inherits ComboBox

        Public Sub New()
            DropDownStyle = ComboBoxStyle.DropDownList
            For Each d As IO.DriveInfo In IO.DriveInfo.GetDrives()
                Items.Add(d.Name)
            Next
        End Sub

        Public ReadOnly Property Drive As String
            Get
                Return CStr(SelectedItem)
            End Get
        End Property
    End Class

    ' Lists the folders under Path and ".." for the way up; a double-click on one makes it
    ' the Path and raises Change.
    Public Class DirListBox
        Inherits ListBox

        Private folder As String
        Public Event Change As EventHandler

        Public Sub New()
            Path = IO.Directory.GetCurrentDirectory()
        End Sub

        Public Property Path As String
            Get
                Return folder
            End Get
            Set(value As String)
                folder = IO.Path.GetFullPath(value)
                Items.Clear()
                Items.Add("..")
                For Each d As String In IO.Directory.GetDirectories(folder)
                    Items.Add(IO.Path.GetFileName(d))
                Next
                RaiseEvent Change(Me, EventArgs.Empty)
            End Set
        End Property

        Protected Overrides Sub OnDoubleClick(e As EventArgs)
            MyBase.OnDoubleClick(e)
            If SelectedItem IsNot Nothing Then Path = IO.Path.Combine(folder, CStr(SelectedItem))
        End Sub
    End Class

    ' Lists the files of Path whose names match Pattern, ignoring case; FileName is the chosen one.
    Public Class FileListBox
        Inherits ListBox

        Private folder As String = IO.Directory.GetCurrentDirectory()
        Private filePattern As String = "*.*"

        Public Property Path As String
            Get
                Return folder
            End Get
            Set(value As String)
                folder = value
                Fill()
            End Set
        End Property

        Public Property Pattern As String
            Get
                Return filePattern
            End Get
            Set(value As String)
                filePattern = value
                Fill()
            End Set
        End Property

        Public ReadOnly Property FileName As String
            Get
                Return CStr(SelectedItem)
            End Get
        End Property

        Private Sub Fill()
            Items.Clear()
            For Each f As String In IO.Directory.GetFiles(folder)
                Dim name As String = IO.Path.GetFileName(f)
                If name.ToLowerInvariant() Like filePattern.ToLowerInvariant() Then Items.Add(name)
            Next
        End Sub
    End Class
End Namespace
