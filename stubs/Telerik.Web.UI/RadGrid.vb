' Stand-in for Telerik's RadGrid: a GridView that asks for its data through NeedDataSource and pages, sorts and
' filters that DataTable itself. Only the members that the page uses are here.
Imports System.Text.RegularExpressions

Namespace Telerik.Web.UI

    Public Class RadGrid
        Inherits GridView

        Public Event NeedDataSource(source As Object, e As GridNeedDataSourceEventArgs)
        Public Event ItemDataBound(sender As Object, e As GridItemEventArgs)
        Public Event ItemCommand(source As Object, e As GridCommandEventArgs)

        Public ReadOnly Property MasterTableView As GridTableView
        Public ReadOnly Property GroupingSettings As New GridGroupingSettings
        Public ReadOnly Property ClientSettings As New GridClientSettings
        Public ReadOnly Property FilterMenu As New GridFilterMenu

        Public Sub New()
            MasterTableView = New GridTableView(Me)
        End Sub

        Public Property CurrentPageIndex As Integer
            Get
                Return PageIndex
            End Get
            Set(value As Integer)
                PageIndex = value
            End Set
        End Property

        Public Sub Rebind()
            RaiseEvent NeedDataSource(Me, New GridNeedDataSourceEventArgs)
            Dim table = TryCast(DataSource, DataTable)
            If table IsNot Nothing Then
                table.CaseSensitive = GroupingSettings.CaseSensitive
                Dim filters As New List(Of String)
                For i = 0 To Columns.Count - 1
                    Dim text As String = ViewState("Filter" & i)
                    If text <> "" Then filters.Add(String.Format("Convert([{0}], 'System.String') LIKE '%{1}%'", CType(Columns(i), GridTemplateColumn).DataField, Regex.Replace(text.Replace("'", "''"), "[*%\[\]]", "[$0]")))
                Next
                DataSource = New DataView(table, String.Join(" AND ", filters), Trim(ViewState("Sort") & IIf(ViewState("Descending"), " DESC", "")), DataViewRowState.CurrentRows)
            End If
            DataBind()
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            If Not Page.IsPostBack Then Rebind()
        End Sub

        Protected Overrides Function CreateRow(rowIndex As Integer, dataSourceIndex As Integer, rowType As DataControlRowType, rowState As DataControlRowState) As GridViewRow
            If rowType = DataControlRowType.DataRow Then Return New GridDataItem(rowIndex, dataSourceIndex, rowType, rowState)
            Return New GridItem(rowIndex, dataSourceIndex, rowType, rowState)
        End Function

        ' The filter row: a text box under the header of each visible column that allows filtering.
        Protected Overrides Sub OnRowCreated(e As GridViewRowEventArgs)
            MyBase.OnRowCreated(e)
            If e.Row.RowType <> DataControlRowType.Header OrElse Not MasterTableView.AllowFilteringByColumn Then Return
            For i = 0 To Columns.Count - 1
                Dim column = TryCast(Columns(i), GridTemplateColumn)
                If column Is Nothing OrElse Not column.Visible OrElse Not column.AllowFiltering Then Continue For
                Dim box As New TextBox With {.ID = "Filter" & i, .AutoPostBack = True, .Text = ViewState("Filter" & i)}
                box.Style("display") = "block"
                AddHandler box.TextChanged, AddressOf FilterChanged
                e.Row.Cells(i).Controls.Add(box)
            Next
        End Sub

        Private Sub FilterChanged(sender As Object, e As EventArgs)
            ViewState(sender.ID) = sender.Text
            PageIndex = 0
            Rebind()
        End Sub

        Protected Overrides Sub OnRowDataBound(e As GridViewRowEventArgs)
            MyBase.OnRowDataBound(e)
            RaiseEvent ItemDataBound(Me, New GridItemEventArgs(e.Row))
        End Sub

        Protected Overrides Sub OnRowCommand(e As GridViewCommandEventArgs)
            MyBase.OnRowCommand(e)
            RaiseEvent ItemCommand(Me, New GridCommandEventArgs(e))
        End Sub

        Protected Overrides Sub OnPageIndexChanging(e As GridViewPageEventArgs)
            PageIndex = e.NewPageIndex
            Rebind()
        End Sub

        ' A header click sorts by that column; a second click on the same column reverses the order.
        Protected Overrides Sub OnSorting(e As GridViewSortEventArgs)
            ViewState("Descending") = e.SortExpression = ViewState("Sort") AndAlso Not ViewState("Descending")
            ViewState("Sort") = e.SortExpression
            Rebind()
        End Sub
    End Class

    Public Class GridTableView
        Inherits AttributeHolder
        Private ReadOnly owner As RadGrid

        Public Sub New(owner As RadGrid)
            Me.owner = owner
        End Sub

        <ComponentModel.TypeConverter(GetType(StringArrayConverter))>
        Public Property DataKeyNames As String()
            Get
                Return owner.DataKeyNames
            End Get
            Set(value As String())
                owner.DataKeyNames = value.Distinct().ToArray()
            End Set
        End Property

        Public Property AllowFilteringByColumn As Boolean

        Public ReadOnly Property Columns As DataControlFieldCollection
            Get
                Return owner.Columns
            End Get
        End Property
    End Class

    Public Class GridTemplateColumn
        Inherits TemplateField

        Public Property DataField As String
        Public Property AllowFiltering As Boolean = True
        Public Property UniqueName As String
        Public Property DataType As String
        Public Property Reorderable As Boolean
        Public Property AutoPostBackOnFilter As Boolean
        ''' <summary>
        ''' Like DataType, Reorderable and AutoPostBackOnFilter, this is held but never read: each
        ''' filter box posts back on change and matches values that contain its text, while
        ''' Telerik's RadGrid applies the function named here, such as EqualTo or StartsWith.
        ''' </summary>
        Public Property CurrentFilterFunction As String
    End Class

    Public Class GridItem
        Inherits GridViewRow

        Public Sub New(rowIndex As Integer, dataItemIndex As Integer, rowType As DataControlRowType, rowState As DataControlRowState)
            MyBase.New(rowIndex, dataItemIndex, rowType, rowState)
        End Sub
    End Class

    Public Class GridDataItem
        Inherits GridItem

        Public Sub New(rowIndex As Integer, dataItemIndex As Integer, rowType As DataControlRowType, rowState As DataControlRowState)
            MyBase.New(rowIndex, dataItemIndex, rowType, rowState)
        End Sub

        Public Function GetDataKeyValue(keyName As String) As Object
            Return CType(NamingContainer, RadGrid).DataKeys(RowIndex)(keyName)
        End Function
    End Class

    Public Class GridNeedDataSourceEventArgs
        Inherits EventArgs
    End Class

    Public Class GridItemEventArgs
        Inherits EventArgs
        Public ReadOnly Property Item As GridItem

        Public Sub New(item As GridItem)
            Me.Item = item
        End Sub
    End Class

    Public Class GridCommandEventArgs
        Inherits CommandEventArgs

        Public Sub New(e As CommandEventArgs)
            MyBase.New(e)
        End Sub
    End Class

    Public Class GridGroupingSettings
        Inherits AttributeHolder
        Public Property CaseSensitive As Boolean = True
    End Class

    Public Class GridClientSettings
        Inherits AttributeHolder
        Public ReadOnly Property Selecting As New AttributeHolder
        Public ReadOnly Property Resizing As New AttributeHolder
    End Class

    Public Class GridFilterMenu
        Inherits AttributeHolder
        Public ReadOnly Property CollapseAnimation As New AttributeHolder
    End Class

End Namespace
