Public Delegate Sub BoolValueChangedEventHandler(ByVal sender As Object, ByVal e As BoolValueChangedEventArgs)

''' <summary>
''' Check box column that toggles its cell on a mouse click and raises BoolValueChanged.
''' </summary>
Public Class ClickableBooleanColumn : Inherits DataGridBoolColumn
    Public Event BoolValueChanged As BoolValueChangedEventHandler
    Private grid As DataGrid

    Protected Overrides Sub SetDataGridInColumn(ByVal value As DataGrid)
        MyBase.SetDataGridInColumn(value)
        If Not grid Is Nothing Then RemoveHandler grid.MouseDown, AddressOf GridMouseDown
        grid = value
        If Not grid Is Nothing Then AddHandler grid.MouseDown, AddressOf GridMouseDown
    End Sub

    Private Sub GridMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim hit As DataGrid.HitTestInfo = grid.HitTest(e.X, e.Y)
        If hit.Type <> DataGrid.HitTestType.Cell Then Exit Sub
        If hit.Column <> Me.DataGridTableStyle.GridColumnStyles.IndexOf(Me) Then Exit Sub
        Dim cm As CurrencyManager = CType(grid.BindingContext(grid.DataSource, grid.DataMember), CurrencyManager)
        Dim dv As DataView = TryCast(cm.List, DataView)
        If dv Is Nothing OrElse dv.Table.TableName <> Me.DataGridTableStyle.MappingName Then Exit Sub
        Dim value As Boolean = Not Object.Equals(Me.GetColumnValueAtRow(cm, hit.Row), Me.TrueValue)
        Me.SetColumnValueAtRow(cm, hit.Row, value)
        RaiseEvent BoolValueChanged(Me, New BoolValueChangedEventArgs(hit.Row, hit.Column, value))
    End Sub
End Class
