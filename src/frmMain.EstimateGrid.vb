' Event handlers of frmMain that drive the estimate-line grid DgLsm and its section selector
' Razdel. Choosing a section filters the grid's DataView on column R and recomputes totals through
' LsmItog. Editing a line's amounts recomputes the derived columns and the totals, and a newly
' added line takes its number and coefficients from the current section in mdvR. The remaining
' handlers colour cells by row kind and by the sign of column 9, steer the current cell, show a
' tooltip and keep the name column filling the grid width. The other handlers read the current
' section from Razdel.SelectedValue.
Imports System.Windows.Forms
Imports Stimulsoft.Report
Imports System.Drawing.Printing
Imports System.Runtime.Serialization.Formatters.Binary
Imports Microsoft.Office.Interop
Imports System
Imports System.Data
Imports System.Data.SqlClient

Partial Public Class frmMain

#Region "обработка кнопок управления"

    ''' <summary>
    ''' Leaves edit mode: re-enables the grid and the new, edit and delete commands, hides the edit
    ''' fields, shows the section list and name box again, and locks the section date pickers.
    ''' </summary>
    Private Sub BtnNo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnNo.Click
        DgLsm.Enabled = True
        BtnDel.Enabled = True
        MDelR.Enabled = True
        MSmDelR.Enabled = True
        BtnNew.Enabled = True
        MNewR.Enabled = True
        MSmNewR.Enabled = True
        BtnEdit.Enabled = True
        MEditR.Enabled = True
        MSmEditR.Enabled = True
        BtnYes.Visible = False
        BtnNo.Visible = False
        RNaim.Visible = False
        RNomer.Visible = False
        TKoef.Visible = False
        LKoef.Visible = False
        LRazdel.Visible = False
        LNaim.Visible = False
        TNamer.Visible = True
        Razdel.Visible = True
        DT1R.Enabled = False
        DT2R.Enabled = False
        ' A control accepts only one binding per property, so this needs the Value bindings of
        ' DT1R and DT2R to have been removed before this button is clicked.
        DT1R.DataBindings.Add(New Binding("Value", Me.mdvR, "SS"))
        DT2R.DataBindings.Add(New Binding("Value", Me.mdvR, "FS"))
        RNomer.Tag = ""

    End Sub

#End Region

#Region "обработка объемов"
    ''' <summary>
    ''' Deletes the current section's lines and then either deletes the section or, when it is the
    ''' only one, resets that row to a default section.
    ''' </summary>
    Private Sub delRazdel()
        Dim bmbrzd As BindingManagerBase = Me.BindingContext.Item(Razdel.DataSource)
        Dim drvR As DataRowView = bmbrzd.Current
        Dim dv As DataView = DgLsm.DataSource
        ' The grid's view is filtered to the current section, and a deleted row leaves the view,
        ' so deleting item 0 again and again empties exactly that section.
        While dv.Count > 0
            dv.Item(0).Delete()
        End While
        ' With other sections left, the section row itself is deleted and the object's date range
        ' is rebuilt from the rest.
        If mdvR.Count > 1 Then
            drvR.Delete()
            ' Range is the earliest SS and latest FS: sections spanning March–May and
            ' February–April give February–May.
            DT1Lsm.Text = mdvR.Item(0).Item("SS")    ' получаем даты раздела на оставшемся объекте
            DT2Lsm.Text = mdvR.Item(0).Item("FS")    'вычисляя новые начальную и конечную даты
            For i As Short = 0 To mdvR.Count - 1 'после удаления строки из набора
                If CDate(mdvR.Item(i).Item("SS")) < CDate(DT1Lsm.Text) Then
                    DT1Lsm.Text = mdvR.Item(i).Item("SS")
                End If
                If CDate(mdvR.Item(i).Item("FS")) > CDate(DT2Lsm.Text) Then
                    DT2Lsm.Text = mdvR.Item(i).Item("FS")
                End If
            Next i     ' они будут использованы в качестве дат нового объекта
        Else              '---------или последнего объекта после удаления строки из набора
            ' The last section is kept and rewritten as section 1, because at least one section
            ' row must stay.
            Dim dr3 As DataRow
            Dim kk1, kk2 As Single
            Razdel.Visible = False
            kk2 = 1
            kk1 = 1
            DT1Lsm.Text = "Январь 2008 г."
            DT2Lsm.Text = "Январь 2008 г."
            ' Looks up the month coefficient for both dates in the fourth reference table; a month
            ' that is not found leaves the coefficient at 1.
            For Each dr3 In mdsSpr.Tables(3).Rows
                If dr3("mes") = DT1Lsm.Text Then kk2 = dr3("koef")
                If dr3("mes") = DT2Lsm.Text Then kk1 = dr3("koef")
            Next
            drvR.BeginEdit()
            drvR.Item("R") = 1
            drvR.Item("Rn") = "Новый раздел"
            drvR.Item("SS") = "Январь 2008 г."
            drvR.Item("FS") = "Январь 2008 г."
            ' Both dates are the same month, so the mean equals that month's coefficient, e.g.
            ' 1.25 and 1.25 give 1.25.
            drvR.Item("i") = Math.Round((kk2 + kk1) / 2, 3)
            drvR.Item("kr") = 1
            drvR.EndEdit()
            Razdel.SelectedValue = 1
            Razdel.Visible = True
        End If
    End Sub

    Private Sub Razdel_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Razdel.SelectedValueChanged

        ' An empty ValueMember means the list is not bound yet, and SelectedValue would not be a
        ' section number.
        If Razdel.ValueMember <> "" Then
            Dim view As DataView = Me.DgLsm.DataSource
            If Razdel.SelectedValue <> Nothing Then
                ' E.g. section 3 gives the filter "R=3", so the grid shows only that section's
                ' lines, and LsmItog then totals it.
                view.RowFilter = "R=" & Razdel.SelectedValue  'установка фильтра раздела 
                ' Mono's grid draws its rows again after a reset only when their count changes.
                DgLsm.Invalidate()
                LsmItog(Razdel.SelectedValue)
            End If
        End If

    End Sub

    ''' <summary>
    ''' On a move to a newly added line, fills in its number and copies the current section's
    ''' coefficients into it.
    ''' </summary>
    Private Sub Position_Changed(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim drvLsm As DataRowView
        Dim bmbrzd As BindingManagerBase = Me.BindingContext.Item(Razdel.DataSource)
        Dim drvRzd As DataRowView = bmbrzd.Current
        ' Position -1 means the list is empty and has no current row.
        If sender.position = -1 Then Return
        drvLsm = CType(sender, BindingManagerBase).Current
        If drvLsm.IsNew Then
            Dim nn As Short
            Dim nom As Short
            Dim view As DataView = DgLsm.DataSource
            ' Takes the largest nom of the saved lines: numbers 1, 2 and 5 give 6 for the new
            ' line, and an empty section gives 1.
            For nn = 0 To view.Count - 1
                If view.Item(nn).IsNew = False Then
                    If nom < view.Item(nn).Item("nom") Then
                        nom = view.Item(nn).Item("nom")
                    End If
                End If
            Next
            drvLsm.Item("nom") = nom + 1
            ' i, R and kr come from the section row, so the line joins the filtered section and is
            ' priced with its coefficients.
            drvLsm.Item("i") = drvRzd.Item("i")
            drvLsm.Item("R") = drvRzd.Item("R")
            drvLsm.Item("kr") = drvRzd.Item("kr")
        End If
    End Sub
    ''' <summary>
    ''' Keeps a line's derived columns consistent as a cell changes; ProposedValue is the incoming
    ''' value, so it stands in for the changing column in each sum.
    ''' </summary>
    Private Sub Col_Changed(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
        ' A cleared k, e1, e2 or e3 is stored as 0 so the products below stay numeric; e4 is not
        ' in this list.
        If IsDBNull(e.ProposedValue) And (e.Column.ColumnName = "k" Or e.Column.ColumnName = "e1" Or e.Column.ColumnName = "e2" _
                                          Or e.Column.ColumnName = "e3") Then
            e.ProposedValue = 0
        ElseIf e.Column.ColumnName = "e4" Then                      'для колонки " на изд. без накл. расх. "
            ' e1 is the sum e2 + e3 + e4, e.g. 40 + 20 + 10 = 70, recomputed whichever of the
            ' three parts changes.
            e.Row.Item("e1") = e.Row.Item("e2") + e.Row.Item("e3") + e.ProposedValue    ' пересчет колонки е1 (на изд. с накл. расх.)
        ElseIf e.Column.ColumnName = "e3" Then                              ' для колонки "накладные расходы"
            e.Row.Item("e1") = e.Row.Item("e2") + e.ProposedValue + e.Row.Item("e4")    ' пересчет е1 (на изд.с накл. расх.)
        ElseIf e.Column.ColumnName = "e2" Then                         ' для колонки "основная зарплата рабочих"
            e.Row.Item("e1") = e.ProposedValue + e.Row.Item("e3") + e.Row.Item("e4")    ' пересчет е1 (на изд.с накл. расх.)
        End If
        ' For rows with m = 1, a new quantity is passed to LsmKol along with the section and the
        ' row's p value.
        If e.Column.ColumnName = "k" And (e.Row.Item("m") = 1) Then 'если в строку таблицы лсм добавлен нормативный шифр норматив 
            LsmKol(Razdel.SelectedValue, e.Row.Item("p"), e.ProposedValue)    ' обнуляется
        End If

        If e.Column.ColumnName = "e1" Or e.Column.ColumnName = "e2" Or e.Column.ColumnName = "e3" Or e.Column.ColumnName = "e4" Or e.Column.ColumnName = "k" Then
            ' Example: e2=100, e3=50, e4=10.3, k=2, i=1.5, kr=1.1 give s2=330 and s3=150, and
            ' s1=CLng(30.9)+330+150=511; only s2 uses kr, and only the e4 part of s1 is rounded to
            ' a whole number.
            e.Row.Item("s2") = e.Row.Item("e2") * e.Row.Item("k") * e.Row.Item("i") * e.Row.Item("kr")
            e.Row.Item("s3") = e.Row.Item("e3") * e.Row.Item("k") * e.Row.Item("i") ' пересчет полей лсм. Здесь умножодна на другую
            e.Row.Item("s1") = CLng(e.Row.Item("e4") * e.Row.Item("k") * e.Row.Item("i")) + e.Row.Item("s2") + e.Row.Item("s3") ' колонки на изм. с накл расходами
            LsmItog(Razdel.SelectedValue)
        End If
        ' Mono's binding reads a line's name only when the line becomes current: the line box shows a
        ' name changed in the grid here, or it would write its old text back when it is validated.
        If e.Column.ColumnName = "n" Then
            For Each b As Binding In TNamer.DataBindings
                b.ReadValue()
            Next
        End If
    End Sub

    Private Sub Row_Deleted(ByVal sender As Object, ByVal e As DataRowChangeEventArgs)
        ' Also raised by RowChanged: only a line added to the table changes the totals there.
        If e.Action = DataRowAction.Delete Or e.Action = DataRowAction.Add Then LsmItog(Razdel.SelectedValue)
    End Sub

    ''' <summary>
    ''' Picks colours and fonts per cell from the row kind in column 0 and the sign of column 9;
    ''' selected rows keep the grid's default look.
    ''' </summary>
    Private Sub FormatGridRow(ByVal sender As Object, ByVal e As DataGridFormatCellEventArgs)
        If DgLsm.IsSelected(e.Row) Then Exit Sub
        ' Mono repaints the rows of a list that is being emptied; such a row has nothing to format.
        If e.Row >= BindingContext(DgLsm.DataSource).Count Then Exit Sub
        ' Kind 1 or 2 rows with a column 9 value above -1: columns 0–8 are wheat, or CadetBlue on
        ' the current row, and columns 9 onward are CadetBlue with beige text.
        If ((DgLsm.Item(e.Row, 0) = 1 Or DgLsm.Item(e.Row, 0) = 2) And DgLsm.Item(e.Row, 9) > -1) Then
            If e.Column < 9 Then
                If e.Row = DgLsm.CurrentRowIndex Then
                    e.BackBrush = Brushes.CadetBlue
                Else
                    e.BackBrush = Brushes.Wheat
                End If
            Else
                e.BackBrush = Brushes.CadetBlue
                e.ForeBrush = Brushes.Beige
            End If
            ' Columns 6 and 9 onward are drawn by this code in currentRowFont rather than by the
            ' base column style.
            If e.Column > 8 Or e.Column = 6 Then
                e.TextFont = currentRowFont
                e.UseBaseClassDrawing = False
            End If
        ElseIf DgLsm.Item(e.Row, 9) < 0 Then

            ' A negative column 9 shows red from column 9 onward; other cells of a kind 1 or 2 row
            ' use the negative brushes unless the row is current.
            If e.Column > 8 Then
                e.BackBrush = Brushes.CadetBlue
                e.ForeBrush = Brushes.Red
            ElseIf e.Row = DgLsm.CurrentRowIndex Then
                e.BackBrush = Brushes.CadetBlue
            ElseIf DgLsm.Item(e.Row, 0) = 1 Or DgLsm.Item(e.Row, 0) = 2 Then
                e.BackBrush = negativeBackBrush
                e.ForeBrush = negativeTextBrush
            End If
            If e.Column > 8 Or e.Column = 6 Then
                e.TextFont = currentRowFont
                e.UseBaseClassDrawing = False
            End If

        Else

            ' Other rows: the current row is CadetBlue throughout with its own text colours, and
            ' other rows recolour only column 6 and the columns from 9 on.
            If e.Row = DgLsm.CurrentRowIndex Then
                e.BackBrush = Brushes.CadetBlue
                If e.Column <> 6 Then
                    e.ForeBrush = Brushes.Beige

                Else
                    e.ForeBrush = Brushes.SkyBlue
                End If
                e.TextFont = currentRowFont
                e.UseBaseClassDrawing = False
            Else
                If e.Column = 6 Then
                    e.ForeBrush = Brushes.DodgerBlue
                    e.TextFont = currentRowFont
                    e.UseBaseClassDrawing = False
                End If
                If e.Column > 8 Then
                    e.BackBrush = Brushes.CadetBlue
                    e.ForeBrush = Brushes.Beige
                    e.TextFont = currentRowFont
                    e.UseBaseClassDrawing = False
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Moves the current cell to the editable column for the row kind: kind 2 rows always go to
    ''' column 1, and kind 1 rows allow columns 1 and 3 and jump to 5 otherwise.
    ''' </summary>
    Private Sub DgLsm_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DgLsm.CurrentCellChanged
        Dim drvLsm As BindingManagerBase
        Dim pntMouse As Point = DgLsm.PointToClient(Control.MousePosition)
        Dim info As DataGrid.HitTestInfo = DgLsm.HitTest(pntMouse)
        drvLsm = Me.BindingContext.Item(DgLsm.DataSource)
        ' The grid's append row has index Count and is not in the list, so the rule is skipped
        ' when it is current or under the mouse.
        If DgLsm.CurrentRowIndex < drvLsm.Count And info.Row < drvLsm.Count Then
            If (DgLsm.Item(DgLsm.CurrentRowIndex, 0) = 1) And (DgLsm.CurrentCell.ColumnNumber <> 1) And (DgLsm.CurrentCell.ColumnNumber <> 3) Then
                DgLsm.CurrentCell = New System.Windows.Forms.DataGridCell(DgLsm.CurrentRowIndex, 5)
            ElseIf DgLsm.Item(DgLsm.CurrentRowIndex, 0) = 2 Then
                DgLsm.CurrentCell = New System.Windows.Forms.DataGridCell(DgLsm.CurrentRowIndex, 1)
            End If
        End If
        ' Column 0 holds the row kind and is never left current; focus moves to column 1.
        If DgLsm.CurrentCell.ColumnNumber = 0 Then
            DgLsm.CurrentCell = New System.Windows.Forms.DataGridCell(DgLsm.CurrentRowIndex, 1)
        End If
    End Sub

    ''' <summary>
    ''' Shows column 3 of the line under the pointer as a tooltip while the pointer is over a data
    ''' cell.
    ''' </summary>
    Private Sub DgLsm_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DgLsm.MouseMove
        With DgLsm
            Dim drvLsm As BindingManagerBase
            Dim mypoint As New Point(e.X, e.Y)
            Dim info As DataGrid.HitTestInfo = .HitTest(mypoint)
            Dim str As String

            If DgLsm.DataSource Is Nothing Then Exit Sub
            drvLsm = Me.BindingContext.Item(DgLsm.DataSource)
            If info.Row < drvLsm.Count Then
                If info.Type = DataGrid.HitTestType.Cell Then
                    ' hitRow holds the row whose tooltip is set, so the tooltip is only rebuilt
                    ' when the pointer enters another row.
                    If info.Row <> hitRow Then
                        If Not toolTip1 Is Nothing Then
                            If toolTip1.Active Then
                                toolTip1.Active = False
                            End If
                        End If
                        str = ""
                        str = DgLsm.Item(info.Row, 3).ToString
                        ' An empty column 3 leaves the tooltip off and sets hitRow to -1, so the
                        ' next row entered is checked again.
                        If str <> "" Then
                            hitRow = info.Row
                            toolTip1.SetToolTip(CType(DgLsm, Control), str)
                            toolTip1.Active = True
                        Else
                            hitRow = -1
                        End If
                    End If
                End If
            End If
        End With
    End Sub
#End Region

    ''' <summary>
    ''' Both grids share this handler; PanLsm's visibility, not the sender, picks which grid's name
    ''' column is stretched.
    ''' </summary>
    Private Sub DgLsm_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DgSmeta.SizeChanged, DgLsm.SizeChanged
        If PanLsm.Visible Then
            ' The name column takes the width left after 605 pixels: a 1000-pixel grid gives it
            ' 395.
            If DgLsm.TableStyles("sm") IsNot Nothing Then DgLsm.TableStyles("sm").GridColumnStyles("n").Width = DgLsm.Width - 605
        Else
            If DgSmeta.TableStyles("OsmStroki") IsNot Nothing Then
                DgSmeta.TableStyles("OsmStroki").GridColumnStyles("Naim").Width = DgSmeta.Width - 440
            End If
        End If
    End Sub

End Class
