' Stands in for Infragistics.Win.UltraWinGrid.ExcelExport and Infragistics.Excel: writes the rows and
' columns a grid shows to a SpreadsheetML 2003 file, which Excel opens.
Imports <xmlns="urn:schemas-microsoft-com:office:spreadsheet">
Imports <xmlns:ss="urn:schemas-microsoft-com:office:spreadsheet">

Namespace Infragistics.Excel
    Public Class Workbook
        Public ReadOnly Property Worksheets As New WorksheetCollection From {New Worksheet With {.Name = "Sheet1"}}
    End Class

    Public Class WorksheetCollection
        Inherits List(Of Worksheet)

        Default Public Overloads ReadOnly Property Item(name As String) As Worksheet
            Get
                Return Find(Function(w) w.Name = name)
            End Get
        End Property
    End Class

    Public Class Worksheet
        Public Property Name As String
    End Class
End Namespace

Namespace Infragistics.Win.UltraWinGrid.ExcelExport
    Public Class BeginExportEventArgs
        Inherits EventArgs
        Public ReadOnly Property Workbook As Infragistics.Excel.Workbook

        Public Sub New(workbook As Infragistics.Excel.Workbook)
            Me.Workbook = workbook
        End Sub
    End Class

    Public Class UltraGridExcelExporter
        Inherits Component

        Public Event BeginExport As EventHandler(Of BeginExportEventArgs)

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Public Function Export(grid As UltraGrid, fileName As String) As Infragistics.Excel.Workbook
            Dim book As New Infragistics.Excel.Workbook
            RaiseEvent BeginExport(Me, New BeginExportEventArgs(book))
            ' Takes columns from the first band only, visible ones in display order, whereas
            ' Infragistics also exports child bands.
            Dim cols = grid.DisplayLayout.Bands.Take(1).SelectMany(Function(b) b.Columns).Where(Function(c) Not c.Hidden).OrderBy(Function(c) c.View.Index).ToList()
            ' Only the first sheet's name is read back from the book given to BeginExport, so
            ' other changes made to it are not written, unlike Infragistics, which saves that
            ' workbook.
            Dim x = <?xml version="1.0"?>
                    <?mso-application progid="Excel.Sheet"?>
                    <Workbook>
                        <Worksheet ss:Name=<%= book.Worksheets(0).Name %>>
                            <Table>
                                <Row><%= From c In cols Select <Cell><Data ss:Type="String"><%= c.Header.Caption %></Data></Cell> %></Row>
                                <%= From r In grid.Shown Select <Row><%= From c In cols Select ExcelCell(r.Cells(c.Index)) %></Row> %>
                            </Table>
                        </Worksheet>
                    </Workbook>
            x.Save(fileName)
            Return book
        End Function

        Private Shared Function ExcelCell(cell As UltraGridCell) As XElement
            Dim v = cell.Value
            If IsDBNull(v) Then Return <Cell/>
            Dim code = Type.GetTypeCode(v.GetType())
            If code >= TypeCode.SByte AndAlso code <= TypeCode.Decimal Then
                Return <Cell><Data ss:Type="Number"><%= Convert.ToString(v, Globalization.CultureInfo.InvariantCulture) %></Data></Cell>
            End If
            Return <Cell><Data ss:Type="String"><%= cell.GetText(0) %></Data></Cell>
        End Function
    End Class
End Namespace
