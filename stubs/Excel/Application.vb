' Stands in for Excel (COM, late-bound through CreateObject("Excel.Application")): opens workbook files
' and keeps whether the program is visible.
Imports System.Runtime.InteropServices

Namespace Excel
    <ProgId("Excel.Application")>
    Public Class Application
        Public ReadOnly Property Workbooks As New Workbooks
        Public Property Visible As Boolean
    End Class

    ' The full paths of the workbook files opened.
    Public Class Workbooks
        Inherits List(Of String)

        Public Sub Open(fileName As String)
            If Not IO.File.Exists(fileName) Then Throw New IO.FileNotFoundException("Workbook not found", fileName)
            Add(IO.Path.GetFullPath(fileName))
        End Sub
    End Class
End Namespace
