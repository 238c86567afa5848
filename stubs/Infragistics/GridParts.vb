' Stands in for the layout, bands, columns, rows, cells and their collections of Infragistics.Win.UltraWinGrid,
' built from the bound DataTable and its relations.
Namespace Infragistics.Win.UltraWinGrid

    Public Class UltraGridLayout
        Public ReadOnly Property Grid As UltraGrid
        Public Property Appearance As New Appearance
        Public Property BorderStyle As UIElementBorderStyle
        Public Property CaptionVisible As DefaultableBoolean
        Public ReadOnly Property GroupByBox As New GroupByBox
        Public Property MaxColScrollRegions As Integer
        Public Property MaxRowScrollRegions As Integer
        Public ReadOnly Property Override As New UltraGridOverride
        Public Property ScrollBounds As ScrollBounds
        Public Property ScrollStyle As ScrollStyle
        Public Property ViewStyleBand As ViewStyleBand
        Public Property AutoFitStyle As AutoFitStyle
        Public ReadOnly Property BandsSerializer As New List(Of UltraGridBand)
        Public ReadOnly Property Bands As New List(Of UltraGridBand)

        Friend Sub New(grid As UltraGrid)
            Me.Grid = grid
        End Sub

        Public Sub Save(path As String)
            Using s = File.Create(path)
                Save(s)
            End Using
        End Sub

        ' Keeps column order, widths, hidden columns, captions, sort and filters of every band.
        Public Sub Save(stream As Stream, Optional categories As PropertyCategories = PropertyCategories.All)
            ' The categories argument is ignored, so all of these are written as XML, whereas
            ' Infragistics writes only the chosen categories, in a binary format unless saved as
            ' XML.
            Dim x = <Layout><%= From b In Bands Select
                                <Band Index=<%= b.Index %>><%= From c In b.Columns Select
                                    <Column Key=<%= c.Key %> Position=<%= c.View.Index %> Width=<%= c.View.Width %>
                                        Hidden=<%= c.Hidden %> Caption=<%= c.Header.Caption %> Sort=<%= b.SortedColumns.IndexOf(c) %>
                                        Descending=<%= c.Descending %>><%= From f In b.ColumnFilters Where f.Column Is c
                                                                           From v In f.FilterConditions Select <Filter Value=<%= v.Value %>/> %>
                                    </Column> %>
                                </Band> %>
                    </Layout>
            x.Save(stream)
            stream.SetLength(stream.Position)
        End Sub

        Public Sub Load(path As String)
            Using s = File.OpenRead(path)
                Load(s)
            End Using
        End Sub

        ''' <summary>
        ''' The categories argument is ignored here too, unlike Infragistics.
        ''' </summary>
        Public Sub Load(stream As Stream, Optional categories As PropertyCategories = PropertyCategories.All)
            Dim x = XElement.Load(stream)
            For Each xb In x.<Band>
                Dim b = Bands.ElementAtOrDefault(CInt(xb.@Index))
                If b Is Nothing Then Continue For
                Dim found = From xc In xb.<Column> Let c = b.Columns.FirstOrDefault(Function(col) col.Key = xc.@Key)
                            Where c IsNot Nothing Select xc, c
                For Each p In found.OrderBy(Function(q) CInt(q.xc.@Position))
                    Grid.MoveColumn(p.c, CInt(p.xc.@Position))
                    p.c.View.Width = CInt(p.xc.@Width)
                    p.c.Hidden = CBool(p.xc.@Hidden)
                    p.c.Header.Caption = p.xc.@Caption
                    p.c.Descending = CBool(p.xc.@Descending)
                    b.ColumnFilters(p.c.Index).FilterConditions.Clear()
                    b.ColumnFilters(p.c.Index).FilterConditions.AddRange(From xf In p.xc.<Filter> Select New FilterCondition(xf.@Value))
                Next
                b.SortedColumns.Clear()
                b.SortedColumns.AddRange(From p In found Where CInt(p.xc.@Sort) >= 0 Order By CInt(p.xc.@Sort) Select p.c)
            Next
            Grid.SortRows(Grid.Rows)
            Grid.ShowRows()
        End Sub
    End Class

    Public Class UltraGridBand
        Public Property GroupHeadersVisible As Boolean
        Public ReadOnly Property Override As New UltraGridOverride
        Public ReadOnly Property Columns As New ColumnsCollection
        Public ReadOnly Property SortedColumns As New List(Of UltraGridColumn)
        Public ReadOnly Property ColumnFilters As New List(Of ColumnFilter)
        Public ReadOnly Property Layout As UltraGridLayout
        Public ReadOnly Property Index As Integer
        Friend ReadOnly Relation As DataRelation
        Friend ReadOnly ParentBand As UltraGridBand

        ''' <summary>
        ''' Keeps neither the key nor the parent index, so the band gets no layout, no columns and
        ''' index 0, unlike Infragistics, which keeps both.
        ''' </summary>
        Public Sub New(key As String, parentIndex As Integer)
        End Sub

        Friend Sub New(layout As UltraGridLayout, table As DataTable, relation As DataRelation, parentBand As UltraGridBand)
            Me.Layout = layout
            Me.Relation = relation
            Me.ParentBand = parentBand
            Index = layout.Bands.Count
            For Each dc As DataColumn In table.Columns
                Dim c As New UltraGridColumn(Me, dc)
                Columns.Add(c)
                ColumnFilters.Add(New ColumnFilter(c))
            Next
        End Sub

        Friend Function IsFilteredOut(row As UltraGridRow) As Boolean
            Return ColumnFilters.Any(Function(f) f.FilterConditions.Any(Function(v) v.Value <> row.Cells(f.Column.Index).Text))
        End Function
    End Class

    Public Class ColumnsCollection
        Inherits List(Of UltraGridColumn)

        Default Public Overloads ReadOnly Property Item(key As String) As UltraGridColumn
            Get
                Dim c = Find(Function(col) String.Equals(col.Key, key, StringComparison.OrdinalIgnoreCase))
                If c Is Nothing Then Throw New ArgumentException("Key not found: " & key, NameOf(key))
                Return c
            End Get
        End Property
    End Class

    Public Class ColumnHeader
        Private ReadOnly column As UltraGridColumn
        Public Property Appearance As New Appearance

        Friend Sub New(column As UltraGridColumn)
            Me.column = column
        End Sub

        Public Property Caption As String
            Get
                Return column.View.HeaderText
            End Get
            Set(value As String)
                column.View.HeaderText = value
            End Set
        End Property
    End Class

    Public Class UltraGridColumn
        Friend ReadOnly View As New DataGridViewTextBoxColumn With {.SortMode = DataGridViewColumnSortMode.Programmatic}
        Friend ReadOnly Band As UltraGridBand
        Friend Descending As Boolean
        Private fmt As String
        Public ReadOnly Property Key As String
        Public ReadOnly Property Index As Integer
        Public ReadOnly Property DataType As Type
        Public ReadOnly Property Header As ColumnHeader
        Public Property CellMultiLine As DefaultableBoolean
        Public Property MaskDisplayMode As UltraWinMaskedEdit.MaskMode

        Friend Sub New(band As UltraGridBand, dc As DataColumn)
            Me.Band = band
            Key = dc.ColumnName
            Index = dc.Ordinal
            DataType = dc.DataType
            Header = New ColumnHeader(Me)
            View.HeaderText = dc.Caption
            View.Name = dc.ColumnName
            View.Tag = Me
        End Sub

        Public Property Hidden As Boolean
            Get
                Return Not View.Visible
            End Get
            Set(value As Boolean)
                View.Visible = Not value
            End Set
        End Property

        Public Property Format As String
            Get
                Return fmt
            End Get
            Set(value As String)
                fmt = value
                Band.Layout.Grid.Invalidate(True)
            End Set
        End Property
    End Class

    Public Class ColumnFilter
        Public ReadOnly Property Column As UltraGridColumn
        Public ReadOnly Property FilterConditions As New List(Of FilterCondition)

        Friend Sub New(column As UltraGridColumn)
            Me.Column = column
        End Sub

        Public Sub ClearFilterConditions()
            FilterConditions.Clear()
            Column.Band.Layout.Grid.ShowRows()
        End Sub
    End Class

    ' A condition keeps the rows whose cell shows the given text.
    Public Class FilterCondition
        Friend ReadOnly Value As String

        Friend Sub New(value As String)
            Me.Value = value
        End Sub
    End Class

    Public Class RowsCollection
        Inherits List(Of UltraGridRow)

        ''' <summary>
        ''' Always false in this stub, since it never groups rows.
        ''' </summary>
        Public ReadOnly Property IsGroupByRows As Boolean

        Public ReadOnly Property FilteredInRowCount As Integer
            Get
                Return Enumerable.Count(Me, Function(r) Not r.IsFilteredOut)
            End Get
        End Property

        Public Function All() As UltraGridRow()
            Return ToArray()
        End Function

        Public Function GetFilteredInNonGroupByRows() As UltraGridRow()
            Return Where(Function(r) Not r.IsFilteredOut).ToArray()
        End Function
    End Class

    Public Class UltraGridRow
        Friend ReadOnly Data As DataRow
        Friend ReadOnly Order As Integer
        Friend ReadOnly Siblings As RowsCollection
        Friend ReadOnly Children As New RowsCollection
        Private cellList As CellsCollection
        Public ReadOnly Property Band As UltraGridBand
        Public ReadOnly Property Appearance As New Appearance
        Public ReadOnly Property RowSelectorAppearance As New Appearance
        Public ReadOnly Property IsGroupByRow As Boolean
        ''' <summary>
        ''' Only stored in this stub: setting it shows or hides no child rows, unlike Infragistics.
        ''' </summary>
        Public Property Expanded As Boolean

        Friend Sub New(band As UltraGridBand, data As DataRow, order As Integer, siblings As RowsCollection)
            Me.Band = band
            Me.Data = data
            Me.Order = order
            Me.Siblings = siblings
        End Sub

        Public ReadOnly Property Cells As CellsCollection
            Get
                If cellList Is Nothing Then cellList = New CellsCollection(Me)
                Return cellList
            End Get
        End Property

        Public ReadOnly Property IsFilteredOut As Boolean
            Get
                Return Band.IsFilteredOut(Me)
            End Get
        End Property

        ''' <summary>
        ''' Reflects filtering only and cannot be set, whereas in Infragistics Hidden is a settable
        ''' property of the row itself.
        ''' </summary>
        Public ReadOnly Property Hidden As Boolean
            Get
                Return IsFilteredOut
            End Get
        End Property

        Public Property Selected As Boolean
            Get
                Return Band.Layout.Grid.IsSelected(Me)
            End Get
            Set(value As Boolean)
                Band.Layout.Grid.SetSelected(Me, value)
            End Set
        End Property

        Public Sub Activate()
            Band.Layout.Grid.ActiveRow = Me
        End Sub

        Public Function HasChild() As Boolean
            Return Children.Count > 0
        End Function

        ''' <summary>
        ''' The which argument is ignored, so the first child is returned even for ChildRow.Last,
        ''' unlike Infragistics.
        ''' </summary>
        Public Function GetChild(which As ChildRow) As UltraGridRow
            Return Children.FirstOrDefault()
        End Function

        Public Function HasNextSibling(Optional spanBands As Boolean = False) As Boolean
            Return GetSibling(SiblingRow.Next, spanBands) IsNot Nothing
        End Function

        ''' <summary>
        ''' Any value of which other than First gives the next sibling in this stub, so Last and
        ''' Previous behave like Next, whereas Infragistics honours each value.
        ''' </summary>
        Public Function GetSibling(which As SiblingRow, Optional spanBands As Boolean = False) As UltraGridRow
            Dim list = Siblings.Where(Function(r) spanBands OrElse r.Band Is Band).ToList()
            If which = SiblingRow.First Then Return list.FirstOrDefault()
            Return list.ElementAtOrDefault(list.IndexOf(Me) + 1)
        End Function
    End Class

    Public Class CellsCollection
        Inherits List(Of UltraGridCell)
        Private ReadOnly row As UltraGridRow

        Friend Sub New(row As UltraGridRow)
            MyBase.New(From c In row.Band.Columns Select New UltraGridCell(row, c))
            Me.row = row
        End Sub

        Default Public Overloads ReadOnly Property Item(key As String) As UltraGridCell
            Get
                Return Me(row.Band.Columns(key).Index)
            End Get
        End Property
    End Class

    Public Class UltraGridCell
        Public ReadOnly Property Row As UltraGridRow
        Public ReadOnly Property Column As UltraGridColumn

        Friend Sub New(row As UltraGridRow, column As UltraGridColumn)
            Me.Row = row
            Me.Column = column
        End Sub

        Public ReadOnly Property Band As UltraGridBand
            Get
                Return Row.Band
            End Get
        End Property

        Public Property Value As Object
            Get
                Return Row.Data(Column.Index)
            End Get
            Set(value As Object)
                Row.Data(Column.Index) = value
                Band.Layout.Grid.Invalidate(True)
            End Set
        End Property

        Friend ReadOnly Property Text As String
            Get
                Dim v = Value
                If IsDBNull(v) Then Return ""
                If Column.Format <> "" AndAlso TypeOf v Is IFormattable Then Return CType(v, IFormattable).ToString(Column.Format, Nothing)
                Return v.ToString()
            End Get
        End Property

        ''' <summary>
        ''' The mode argument is ignored, so the cell's formatted text is returned whatever the mask
        ''' mode, unlike Infragistics, which applies it.
        ''' </summary>
        Public Function GetText(mode As UltraWinMaskedEdit.MaskMode) As String
            Return Text
        End Function

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    Public Class Selected
        Private ReadOnly grid As UltraGrid

        Friend Sub New(grid As UltraGrid)
            Me.grid = grid
        End Sub

        ''' <summary>
        ''' Builds a fresh copy on each read, so adding to it with Add selects nothing and only
        ''' AddRange changes the grid's selection, whereas in Infragistics this collection is live.
        ''' </summary>
        Public ReadOnly Property Rows As SelectedRowsCollection
            Get
                Return New SelectedRowsCollection(grid)
            End Get
        End Property
    End Class

    Public Class SelectedRowsCollection
        Inherits List(Of UltraGridRow)
        Private ReadOnly grid As UltraGrid

        Friend Sub New(grid As UltraGrid)
            MyBase.New(grid.SelectedList())
            Me.grid = grid
        End Sub

        Public Shadows Sub AddRange(rows As IEnumerable(Of UltraGridRow))
            For Each r In rows
                grid.SetSelected(r, True)
                Add(r)
            Next
        End Sub
    End Class

End Namespace
