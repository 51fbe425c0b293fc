Public Delegate Sub BoolValueChangedEventHandler(ByVal sender As Object, ByVal e As BoolValueChangedEventArgs)

''' <summary>
''' Check box column whose cell changes on the first click and raises BoolValueChanged; the
''' handler's EndEdit writes the new value into the row and ends the row's edit.
''' </summary>
Public Class ClickableBooleanColumn : Inherits DataGridBoolColumn
    Public Event BoolValueChanged As BoolValueChangedEventHandler
    Private grid As DataGrid
    Private clickedRow As Integer = -1
    Private clickedValue As Boolean

    Protected Overrides Sub SetDataGridInColumn(ByVal value As DataGrid)
        MyBase.SetDataGridInColumn(value)
        If Not grid Is Nothing Then RemoveHandler grid.MouseUp, AddressOf GridMouseUp
        grid = value
        If Not grid Is Nothing Then AddHandler grid.MouseUp, AddressOf GridMouseUp
    End Sub

    Private Sub GridMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim hit As DataGrid.HitTestInfo = grid.HitTest(e.X, e.Y)
        If hit.Type <> DataGrid.HitTestType.Cell Then Exit Sub
        If hit.Column <> Me.DataGridTableStyle.GridColumnStyles.IndexOf(Me) Then Exit Sub
        Dim cm As CurrencyManager = CType(grid.BindingContext(grid.DataSource, grid.DataMember), CurrencyManager)
        Dim dv As DataView = TryCast(cm.List, DataView)
        If dv Is Nothing OrElse dv.Table.TableName <> Me.DataGridTableStyle.MappingName Then Exit Sub
        clickedRow = hit.Row
        clickedValue = Not Object.Equals(Me.GetColumnValueAtRow(cm, hit.Row), Me.TrueValue)
        RaiseEvent BoolValueChanged(Me, New BoolValueChangedEventArgs(hit.Row, hit.Column, clickedValue))
    End Sub

    Protected Overrides Function Commit(ByVal dataSource As CurrencyManager, ByVal rowNum As Integer) As Boolean
        If rowNum <> clickedRow Then Return MyBase.Commit(dataSource, rowNum)
        MyBase.Abort(rowNum)
        clickedRow = -1
        Me.SetColumnValueAtRow(dataSource, rowNum, If(clickedValue, Me.TrueValue, Me.FalseValue))
        dataSource.EndCurrentEdit()
        Return True
    End Function
End Class
