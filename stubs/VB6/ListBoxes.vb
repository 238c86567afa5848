' Stand-in for Microsoft.VisualBasic.Compatibility.VB6 (the VB6 compatibility library): the drive,
' folder and file list boxes frmDragDrop uses, over WinForms list controls and the real file system.
Imports System.IO

Namespace Microsoft.VisualBasic.Compatibility.VB6

    ''' <summary>The machine's drives (here the mount points); Drive is the one selected.</summary>
    Public Class DriveListBox
        Inherits ComboBox

        Public Sub New()
            DropDownStyle = ComboBoxStyle.DropDownList
            For Each d As DriveInfo In DriveInfo.GetDrives()
                Items.Add(d.Name)
            Next
            Drive = CurDir()
        End Sub

        ''' <summary>Setting a drive or any path on it selects the drive holding that path.</summary>
        Public Property Drive() As String
            Get
                Return CStr(SelectedItem)
            End Get
            Set(ByVal value As String)
                Dim strFull As String = System.IO.Path.GetFullPath(value)
                Dim strBest As String = Nothing
                For Each strDrive As String In Items
                    If strFull.StartsWith(strDrive, StringComparison.OrdinalIgnoreCase) AndAlso _
                       (strBest Is Nothing OrElse strDrive.Length > strBest.Length) Then strBest = strDrive
                Next
                If strBest Is Nothing Then Throw New IOException("Device unavailable: " & value)
                SelectedItem = strBest
            End Set
        End Property
    End Class

    ''' <summary>The folders under Path ("..", then the subfolders); a double-click opens one.</summary>
    Public Class DirListBox
        Inherits ListBox

        Public Event Change As EventHandler
        Private m_Path As String

        Public Sub New()
            Path = CurDir()
        End Sub

        Public Property Path() As String
            Get
                Return m_Path
            End Get
            Set(ByVal value As String)
                Dim strPath As String = System.IO.Path.GetFullPath(value)
                If strPath.Length > System.IO.Path.GetPathRoot(strPath).Length Then strPath = strPath.TrimEnd(System.IO.Path.DirectorySeparatorChar)
                Dim strDirs() As String = Directory.GetDirectories(strPath)
                Array.Sort(strDirs, StringComparer.OrdinalIgnoreCase)
                Items.Clear()
                ' Unlike the VB6 DirListBox, which lists Path's parent folders above its
                ' subfolders, this stub gives one ".." entry.
                If Directory.GetParent(strPath) IsNot Nothing Then Items.Add("..")
                For Each strDir As String In strDirs
                    Items.Add(System.IO.Path.GetFileName(strDir))
                Next
                If strPath <> m_Path Then
                    m_Path = strPath
                    RaiseEvent Change(Me, EventArgs.Empty)
                End If
            End Set
        End Property

        Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
            MyBase.OnDoubleClick(e)
            If SelectedIndex < 0 Then Return
            If CStr(SelectedItem) = ".." Then
                Path = Directory.GetParent(m_Path).FullName
            Else
                Path = System.IO.Path.Combine(m_Path, CStr(SelectedItem))
            End If
        End Sub
    End Class

    ''' <summary>The files in Path matching Pattern (patterns separated by ";" or ",").</summary>
    Public Class FileListBox
        Inherits ListBox

        Private m_Path As String = CurDir()
        Private m_Pattern As String = "*.*"

        Public Property Path() As String
            Get
                Return m_Path
            End Get
            Set(ByVal value As String)
                m_Path = System.IO.Path.GetFullPath(value)
                Refresh()
            End Set
        End Property

        Public Property Pattern() As String
            Get
                Return m_Pattern
            End Get
            Set(ByVal value As String)
                m_Pattern = value
                Refresh()
            End Set
        End Property

        ''' <summary>
        ''' FileName is read-only in this stub; the VB6 control also lets it be set.
        ''' </summary>
        Public ReadOnly Property FileName() As String
            Get
                Return If(SelectedIndex < 0, "", CStr(SelectedItem))
            End Get
        End Property

        ''' <summary>Reads the folder again, then redraws.</summary>
        Public Overrides Sub Refresh()
            ' Hidden and system files are listed too; the VB6 FileListBox leaves them out unless
            ' its Hidden and System properties are set.
            Dim strFiles() As String = Directory.GetFiles(m_Path)
            Array.Sort(strFiles, StringComparer.OrdinalIgnoreCase)
            Items.Clear()
            For Each strFile As String In strFiles
                Dim strName As String = System.IO.Path.GetFileName(strFile)
                For Each strPattern As String In m_Pattern.Split(New Char() {";"c, ","c}, StringSplitOptions.RemoveEmptyEntries)
                    If LCase(strName) Like LCase(Trim(strPattern)) Then
                        Items.Add(strName)
                        Exit For
                    End If
                Next
            Next
            MyBase.Refresh()
        End Sub
    End Class

End Namespace
