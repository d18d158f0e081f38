' Stand-in for the drive and folder list boxes of the VB6 compatibility library, which is not
' to be had here. Only the members that fDirSel uses are written.
Imports System.IO
Imports System.Windows.Forms

Namespace Microsoft.VisualBasic.Compatibility.VB6

    ''' <summary>Lists this machine's drives.</summary>
    Public Class DriveListBox : Inherits ComboBox

        Public Sub New()
            DropDownStyle = ComboBoxStyle.DropDownList
            Items.AddRange(Directory.GetLogicalDrives())
        End Sub

    End Class

    ''' <summary>
    ''' Shows the folders of Path, with ".." for the folder above. A double-click goes into a folder
    ''' or back up. Path is given with backslashes, as the VB6 control gives it.
    ''' </summary>
    Public Class DirListBox : Inherits ListBox

        Private Const UP_DIR As String = ".."
        Private currentDir As String

        Public Property Path() As String
            Get
                Return currentDir.Replace(IO.Path.DirectorySeparatorChar, "\"c)
            End Get
            Set(ByVal value As String)
                Dim fullDir As String = IO.Path.GetFullPath(value.Replace("\"c, IO.Path.DirectorySeparatorChar))
                ' Throws for a folder that does not exist or can't be read, and the list stays.
                Dim subDirs() As String = Directory.GetDirectories(fullDir)
                Array.Sort(subDirs, StringComparer.OrdinalIgnoreCase)
                currentDir = fullDir
                BeginUpdate()
                Items.Clear()
                If Directory.GetParent(fullDir) IsNot Nothing Then Items.Add(UP_DIR)
                For Each subDir As String In subDirs
                    Items.Add(IO.Path.GetFileName(subDir))
                Next
                EndUpdate()
            End Set
        End Property

        Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
            If SelectedItem IsNot Nothing Then
                If CStr(SelectedItem) = UP_DIR Then
                    Path = Directory.GetParent(currentDir).FullName
                Else
                    Path = IO.Path.Combine(currentDir, CStr(SelectedItem))
                End If
            End If
            MyBase.OnDoubleClick(e)
        End Sub

    End Class

End Namespace
