Public Delegate Sub BoolValueChangedEventHandler(ByVal sender As Object, ByVal e As BoolValueChangedEventArgs)

''' <summary>
''' Check box column whose current cell changes on a click and raises BoolValueChanged; the
''' handler's EndEdit writes the new value into the row and ends the row's edit. A click that
''' moves the current cell is left to the form's Click handler.
''' </summary>
Public Class ClickableBooleanColumn : Inherits DataGridBoolColumn
    Public Event BoolValueChanged As BoolValueChangedEventHandler
    Private grid As DataGrid
    Private clickedRow As Integer = -1
    Private clickedValue As Boolean
    Private pressedCell As DataGridCell

    Protected Overrides Sub SetDataGridInColumn(ByVal value As DataGrid)
        MyBase.SetDataGridInColumn(value)
        If Not grid Is Nothing Then RemoveHandler grid.MouseUp, AddressOf GridMouseUp
        If Not grid Is Nothing Then RemoveHandler grid.MouseDown, AddressOf GridMouseDown
        grid = value
        If Not grid Is Nothing Then AddHandler grid.MouseUp, AddressOf GridMouseUp
        If Not grid Is Nothing Then AddHandler grid.MouseDown, AddressOf GridMouseDown
    End Sub

    ' Raised before the grid moves its current cell to the pressed one.
    Private Sub GridMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        pressedCell = grid.CurrentCell
    End Sub

    Private Sub GridMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim hit As DataGrid.HitTestInfo = grid.HitTest(e.X, e.Y)
        If hit.Type <> DataGrid.HitTestType.Cell Then Exit Sub
        If hit.Column <> Me.DataGridTableStyle.GridColumnStyles.IndexOf(Me) Then Exit Sub
        If Not pressedCell.Equals(New DataGridCell(hit.Row, hit.Column)) Then Exit Sub
        Dim cm As CurrencyManager = CType(grid.BindingContext(grid.DataSource, grid.DataMember), CurrencyManager)
        Dim dv As DataView = TryCast(cm.List, DataView)
        If dv Is Nothing OrElse dv.Table.TableName <> Me.DataGridTableStyle.MappingName Then Exit Sub
        clickedRow = hit.Row
        clickedValue = Not Object.Equals(Me.GetColumnValueAtRow(cm, hit.Row), Me.TrueValue)
        RaiseEvent BoolValueChanged(Me, New BoolValueChangedEventArgs(hit.Row, hit.Column, clickedValue))
    End Sub

    Protected Overrides Function Commit(ByVal dataSource As CurrencyManager, ByVal rowNum As Integer) As Boolean
        ' A row that the list does not hold has nothing to commit.
        If rowNum >= dataSource.Count Then Return True
        ' Only a click changes the value, so that what the form writes into the row stays.
        MyBase.Abort(rowNum)
        If rowNum = clickedRow Then
            clickedRow = -1
            Me.SetColumnValueAtRow(dataSource, rowNum, If(clickedValue, Me.TrueValue, Me.FalseValue))
        End If
        dataSource.EndCurrentEdit()
        Return True
    End Function
End Class
