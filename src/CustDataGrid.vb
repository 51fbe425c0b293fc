Public Class CustDataGrid
    Inherits DataGrid

    Private Const WM_KEYDOWN As Integer = &H100
    Private Const WM_HSCROLL As Integer = &H114
    Private Const WM_CHAR As Integer = &H102

    ''' <summary>
    ''' The current row as the code uses it: -1 while the list is empty, where Mono's grid says 0,
    ''' and the last row after the last row was deleted, where Mono's grid stays on the new-row
    ''' line; setting it ends the edit of the row, which Mono's grid leaves open.
    ''' </summary>
    Public Shadows Property CurrentRowIndex() As Integer
        Get
            If Me.DataSource Is Nothing Then Return MyBase.CurrentRowIndex
            Return Math.Min(MyBase.CurrentRowIndex, Me.BindingContext(Me.DataSource, Me.DataMember).Count - 1)
        End Get
        Set(ByVal value As Integer)
            MyBase.CurrentRowIndex = value
            Me.BindingContext(Me.DataSource, Me.DataMember).EndCurrentEdit()
        End Set
    End Property

    ''' <summary>
    ''' A refused cell value opens its message while the grid handles the mouse press, and the
    ''' message takes the button's release: the grid lets go of the mouse once the button is up,
    ''' or its capture would take the next click anywhere.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        If Control.MouseButtons = MouseButtons.None Then Me.Capture = False
    End Sub

    ' Mono's grid keeps the state of its new row in private fields: the row is dropped when it is
    ' left with nothing typed into it, but a move to another cell of the row (Home, Tab, a click)
    ' makes it an ordinary row, which is kept.
    Private Shared ReadOnly InNewRow As Reflection.FieldInfo = GetType(DataGrid).GetField("cursor_in_add_row", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
    Private Shared ReadOnly KeepNewRow As Reflection.FieldInfo = GetType(DataGrid).GetField("commit_row_changes", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
    Private Shared ReadOnly NewRowTyped As Reflection.FieldInfo = GetType(DataGrid).GetField("add_row_changed", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
    Private newRow As Integer = -1

    ''' <summary>
    ''' After a move within the new row the grid takes it for its new row again, kept only if
    ''' something was typed into it.
    ''' </summary>
    Protected Overrides Sub OnCurrentCellChanged(ByVal e As EventArgs)
        If Not InNewRow Is Nothing Then
            If CurrentCell.RowNumber = newRow AndAlso Not InNewRow.GetValue(Me) AndAlso TypeOf ListManager.Current Is DataRowView AndAlso CType(ListManager.Current, DataRowView).IsNew Then
                InNewRow.SetValue(Me, True)
                KeepNewRow.SetValue(Me, NewRowTyped.GetValue(Me))
            End If
            newRow = If(InNewRow.GetValue(Me), CurrentCell.RowNumber, -1)
        End If
        MyBase.OnCurrentCellChanged(e)
    End Sub

    ''' <summary>
    ''' The character of a Tab, which Mono hands to the editor of the cell that the key moved to,
    ''' is not typed into that editor: it would make an untouched new row a typed one.
    ''' </summary>
    Protected Overrides Function ProcessKeyPreview(ByRef m As Message) As Boolean
        If m.Msg = WM_CHAR AndAlso m.WParam.ToInt32() = Keys.Tab Then Return True
        Return MyBase.ProcessKeyPreview(m)
    End Function

    ''' <summary>
    ''' Hands a Delete keystroke to the grid, as the key does while the grid has focus (SendKeys
    ''' reaches no window on Mono without a window manager).
    ''' </summary>
    Public Sub SendDelete()
        PreProcessMessage(Message.Create(Handle, WM_KEYDOWN, New IntPtr(Keys.Delete), IntPtr.Zero))
    End Sub

    ''' <summary>
    ''' Handles Delete, Shift+Delete and Ctrl+Delete only when a row is selected; other keys go to
    ''' the base grid.
    ''' </summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Try
            Dim r As Integer
            Dim rr As Boolean = False
            Dim cur As BindingManagerBase = Me.BindingContext(Me.DataSource)
            Dim drv As DataRowView = cur.Current
            For r = 0 To cur.Count - 1
                If IsSelected(r) = True Then
                    rr = True
                    Exit For
                End If
            Next r
            If (keyData = System.Windows.Forms.Keys.Delete Or keyData = CType(System.Windows.Forms.Keys.Shift + System.Windows.Forms.Keys.Delete, System.Windows.Forms.Keys) Or keyData = CType(System.Windows.Forms.Keys.Control + System.Windows.Forms.Keys.Delete, System.Windows.Forms.Keys)) And rr = True Then
                ' One protected row in the selection cancels the whole deletion.
                If drv.Row.Table.TableName = "SprKoef" Then
                    For r = 0 To cur.Count - 1
                        If IsSelected(r) And CType(Me.Item(r, 0), Date).Year = 2008 Then
                            MessageBox.Show("Коэффициенты на 2008 г. удалять нельзя!", "Защита данных", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return True
                        End If
                    Next r
                ElseIf drv.Row.Table.TableName = "SprRezerv" Then
                    For r = 0 To cur.Count - 1
                        If IsSelected(r) And Me.Item(r, 0) = 4 Then
                            MessageBox.Show("НДС удалять нельзя!", "Защита данных", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return True
                        End If
                    Next r
                End If
                ' Button2 makes No the default; No consumes the key.
                If MessageBox.Show("Удалить выделенные записи?", "Удаление", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then Return True
                ' Returning True stops the base grid deleting again; other grids get the base
                ' delete.
                If Me.Name = "DgLsm" Then
                    Dim dv As DataView = CType(cur.Current, DataRowView).DataView
                    Dim dv1 As New DataView(dv.Table)
                    Dim rfs As String = dv.RowFilter
                    For r = 0 To dv.Count - 1
                        If IsSelected(r) Then
                            ' An m=1 row takes its m=2 rows whose p starts with its p, e.g. '01'
                            ' takes '01.1'.
                            If dv(r).Item("m") = 1 Then
                                dv1.RowFilter = rfs + " and m=2 and p like '" & dv(r).Item("p") & "%'"
                                ' Setting m to 7 drops the row out of dv1, so Count reaches zero.
                                While dv1.Count > 0
                                    dv1(0).BeginEdit()
                                    dv1(0).Item("m") = 7
                                    dv1(0).EndEdit()
                                End While
                            End If
                            ' Only marked here; deleting would shift positions that IsSelected(r)
                            ' reads.
                            dv(r).BeginEdit()
                            dv(r).Item("m") = 7
                            dv(r).EndEdit()
                        End If
                    Next r
                    dv.RowFilter = rfs + " and m=7"
                    While dv.Count > 0
                        dv(0).Delete()
                    End While
                    dv.RowFilter = rfs
                    Return True
                End If
            End If
            Return MyBase.ProcessDialogKey(keyData)
        Catch ex As Exception
            Return True
        End Try
    End Function


End Class
