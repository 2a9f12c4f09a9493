' Stand-in for the VB6 compatibility library's FileListBox (Microsoft.VisualBasic.Compatibility),
' which is not to be had here. It holds only what Table Loader uses: Path, Pattern, Items and
' Refresh.
Namespace VB6
    ''' <summary>
    ''' A ListBox whose Items are the names of the files in Path that match Pattern.
    ''' </summary>
    Public Class FileListBox
        Inherits ListBox

        Private _path As String = ""
        Private _pattern As String = "*.*"

        Public Property Path As String
            Get
                Return _path
            End Get
            Set(value As String)
                _path = value
                Refresh()
            End Set
        End Property

        Public Property Pattern As String
            Get
                Return _pattern
            End Get
            Set(value As String)
                _pattern = value
                Refresh()
            End Set
        End Property

        ''' <summary>
        ''' Re-reads the folder, so files added or removed since the last read are listed.
        ''' </summary>
        Public Overrides Sub Refresh()
            Items.Clear()
            If _path <> "" Then
                Dim names As New List(Of String)
                For Each file As String In IO.Directory.GetFiles(_path, _pattern)
                    names.Add(IO.Path.GetFileName(file))
                Next
                names.Sort(StringComparer.OrdinalIgnoreCase)
                Items.AddRange(names.ToArray())
            End If
            MyBase.Refresh()
        End Sub
    End Class
End Namespace
