Imports System.IO
''' <summary>
''' Callers must set WebDocument before the form loads, because Load reads EntityType, EntityID and
''' Report_Info from it and would fail on Nothing.
''' </summary>
Public Class frmDragDrop
    ''' <summary>
    ''' Backing field for WebDocument; cmdAdd_Click writes FileName and Comment into this same
    ''' object before passing it to Write_File_To_DB.
    ''' </summary>
    Private WD As WebDocument_Stuff
    Private gstrUserPath As String


    ''' <summary>
    ''' Pointing the folder list at the chosen drive raises DirListBox1.Change, so the handler below
    ''' then refreshes the file list; any error is swallowed and the lists keep their previous
    ''' contents.
    ''' </summary>
    Private Sub DriveListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DriveListBox1.SelectedIndexChanged
        Try
            DirListBox1.Path = DriveListBox1.Drive
            DriveListBox1.Refresh()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub DirListBox1_Change(ByVal sender As Object, ByVal e As System.EventArgs) Handles DirListBox1.Change

    End Sub

    ''' <summary>
    ''' Bound to three events so the file list follows the folder whether it was clicked, selected
    ''' or changed in code.
    ''' </summary>
    Private Sub DirListBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DirListBox1.SelectedIndexChanged, DirListBox1.Click, DirListBox1.Change
        Try
            FileListBox1.Path = DirListBox1.Path
            FileListBox1.Refresh()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' A string compare against "" is true for any non-empty name, so nothing is written unless a
    ''' file is selected; the form closes either way, so Add with no selection acts like Cancel.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        If FileListBox1.FileName > "" Then
            WebDocument.FileName = DirListBox1.Path & "\" & FileListBox1.FileName
            WebDocument.Comment = txtComment.Text
            Debug_to_Log("Writing file " & WebDocument.FileName & " to database from form...", WebDocument.Report_Info)
            Write_File_To_DB(WebDocument)

        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs on every close, including after Add, so the next Load restores this size, drive and
    ''' folder.
    ''' </summary>
    Private Sub frmDragDrop_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        My.Settings.DialogSize = Me.Size
        My.Settings.DriveImport = Me.DriveListBox1.Drive
        My.Settings.DirImport = Me.DirListBox1.Path
        My.Settings.Save()
    End Sub

    Private Sub frmDragDrop_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Me.Size = My.Settings.DialogSize
        ' Replaces the pattern set in the designer with a semicolon-separated list.
        FileListBox1.Pattern = "*.pdf;*.doc;*.xls;*.jpg;*.gif;*.tif;*.docx;*.xlsx"
        ' Empty saved values are skipped, keeping the list's default drive and folder; so is a
        ' saved drive or folder that is no longer there.
        Try
            If My.Settings.DriveImport > "" Then
                DriveListBox1.Drive = My.Settings.DriveImport
            End If

            If My.Settings.DirImport > "" Then
                DirListBox1.Path = My.Settings.DirImport
            End If
        Catch ex As Exception

        End Try
        gstrUserPath = Environ("APPDATA") & "\" & My.Application.Info.CompanyName & "\" & My.Application.Info.AssemblyName & "\" & WebDocument.Report_Info.UserID
        ' Table and key column both come from EntityType: for EntityType "Client" and EntityID 7
        ' this builds "Select top 1 * from tblClient Where ClientID=7".
        Dim strSQL As String = "Select top 1 * from tbl" & WebDocument.EntityType & " Where " & WebDocument.EntityType & "ID=" & WebDocument.EntityID
        Dim ds As New DataSet
        Debug_to_Log(WebDocument.EntityType & " ID " & WebDocument.EntityID & " is being checked!", WebDocument.Report_Info)
        Get_Dataset(ds, strSQL, WebDocument.Report_Info)
        ' TOP 1 allows at most one row, so the title is set once; with no match it keeps the
        ' designer text.
        If ds.Tables(0).Rows.Count > 0 Then

            For Each row As Object In ds.Tables(0).Rows
                Me.Text = "Attach files for " & WebDocument.EntityType & " " & row(WebDocument.EntityType & "Name") & " - " & row(WebDocument.EntityType & "Ref")

            Next
        End If

    End Sub
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
    Public Property WebDocument() As WebDocument_Stuff
        Get
            Return WD
        End Get
        Set(ByVal value As WebDocument_Stuff)
            WD = value
        End Set
    End Property

End Class
