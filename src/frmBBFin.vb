Imports System.Data.OleDb
''' <summary>
''' Search-result window: it builds a part / shifr / nomer / otdel / razdel / n_tab tree from the
''' search hits, lists the children of a chosen level, shows the indicators of a chosen group with
''' their corrections, and inserts the chosen indicator and its checked corrections into the
''' estimate grid of frmM.
''' </summary>
Public Class frmBBFin
    ''' <summary>
    ''' Holds several kinds of text: SQL in frmBBFin_Load and MakeDG, the list filter in TreeIzm,
    ''' and afterwards the text of the last list item kept by the duplicate check there.
    ''' </summary>
    Dim strSQL As String
    ''' <summary>
    ''' Both adapters are created once in MakeDG and refilled later with new values for their
    ''' positional ? parameters. modaBB takes part, shifr, nomer, n_tab; modaP takes shifr, nomer,
    ''' n_tab, kod.
    ''' </summary>
    Dim modaBB As OleDbDataAdapter, modaP As OleDbDataAdapter
    ''' <summary>
    ''' All search hits, one row per group. It is filled once in frmBBFin_Load, feeds the tree, and
    ''' is filtered again by TreeIzm for the list.
    ''' </summary>
    Dim Fdt As New DataTable
    ''' <summary>
    ''' Corrections of the current indicator. The object is kept and only cleared and refilled, so
    ''' mdv and DgPF keep pointing at it; MakeDG adds the check column "v".
    ''' </summary>
    Dim mdtP As New DataTable
    ''' <summary>
    ''' Indicators of the opened group. The object is kept and cleared before each refill, so the
    ''' TNaim binding and the CurrencyManager in cm stay attached to it.
    ''' </summary>
    Dim mdtBB As New DataTable
    ''' <summary>
    ''' Check column of mdtP. FormatGridRow and DgPF_Click read it as grid column 0, and the insert
    ''' button filters on it with "v=true".
    ''' </summary>
    Dim mdtcCheck As DataColumn = New DataColumn("v")
    ''' <summary>
    ''' Replaced in MakeDG by mdtP.DefaultView; DgPF is bound back to this view after every refill
    ''' of mdtP.
    ''' </summary>
    Dim mdv As DataView = New DataView
    ''' <summary>
    ''' Position manager of DgBBF; its PositionChanged event runs Position_Changed, which loads the
    ''' corrections of the new current indicator.
    ''' </summary>
    Dim cm As CurrencyManager
    ''' <summary>
    ''' Grid row whose tooltip was last set, -1 for none; both grid MouseMove handlers share it, so
    ''' the tooltip text is only replaced when the hovered row changes.
    ''' </summary>
    Dim hitRow As Integer
    ''' <summary>
    ''' Disabled brushes are painted by FormatGridRow on rows whose check column is set.
    ''' </summary>
    Dim disabledBackBrush As Brush
    Dim disabledTextBrush As Brush
    ''' <summary>
    ''' Bold font and back brush mark the current row of DgPF in FormatGridRow.
    ''' </summary>
    Dim currentRowFont As Font
    Dim currentRowBackBrush As Brush
    ''' <summary>
    ''' Index, within its parent, of the tree node last hovered by TreeBBF_MouseMove; -1 before any
    ''' node.
    ''' </summary>
    Dim oldNodeIndex As Integer = -1
    Dim toolTip1 As ToolTip
    ''' <summary>
    ''' Set by DgPF_CurrentCellChanged and cleared by every DgPF_Click, so a click toggles a check
    ''' only when it first moved the current cell.
    ''' </summary>
    Dim afterCurrentCellChanged As Boolean = False

    ''' <summary>
    ''' Picks one of three query shapes from the frmFindBB choices and inserts the condition text in
    ''' uFind into each. It fills Fdt and turns its rows into the tree, then calls MakeDG. Part 3 is
    ''' left out in every shape, and GROUP BY folds the repeated rows that several word matches give
    ''' into one row per group.
    ''' </summary>
    Private Sub frmBBFin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With rbShifr checked, the condition is tested against structura alone.
        If frmFindBB.rbShifr.Checked Then
            strSQL = "Select z.part,z.shifr,z.n_shifr,z.nomer,z.n_nomer,z.otdel,z.n_otdel,z.razdel,z.n_razdel,z.n_tab,z.naim " + _
                "FROM structura z " + _
                "WHERE " + uFind + " AND z.part<>3 " + _
                "GROUP BY z.part,z.shifr,z.n_shifr,z.nomer,z.n_nomer,z.otdel,z.n_otdel,z.razdel,z.n_razdel,z.n_tab,z.naim"
        ElseIf frmFindBB.usl.SelectedIndex = 0 Then
            ' With the first condition, the inner query joins slova to structura, exposing the
            ' word as sl1, and then joins slova once more as l1, so the condition can test two
            ' word entries of the same group.
            strSQL = "SELECT z.part,z.shifr,z.n_shifr,z.nomer,z.n_nomer,z.otdel,z.n_otdel,z.razdel,z.n_razdel,z.n_tab,z.naim " + _
                "FROM (SELECT l.sl AS sl1, s.* FROM slova l INNER JOIN structura s ON l.part=s.part AND l.shifr=s.shifr AND l.nomer=s.nomer AND l.n_tab=s.n_tab) z INNER JOIN slova l1 " + _
                "ON z.part=l1.part AND z.shifr=l1.shifr AND z.nomer=l1.nomer AND z.n_tab=l1.n_tab " + _
                "WHERE " + uFind + " AND z.part<>3 " + _
                "GROUP BY z.part,z.shifr,z.n_shifr,z.nomer,z.n_nomer,z.otdel,z.n_otdel,z.razdel,z.n_razdel,z.n_tab,z.naim"
        Else
            ' With any other condition, slova is joined once; part is tested on l, which the join
            ' makes equal to z.part.
            strSQL = "Select z.part,z.shifr,z.n_shifr,z.nomer,z.n_nomer,z.otdel,z.n_otdel,z.razdel,z.n_razdel,z.n_tab,z.naim " + _
                "FROM slova l INNER JOIN structura z " + _
                "ON l.part=z.part AND l.shifr=z.shifr AND l.nomer=z.nomer AND l.n_tab=z.n_tab " + _
                "WHERE " + uFind + " AND l.part<>3 " + _
                "GROUP BY z.part,z.shifr,z.n_shifr,z.nomer,z.n_nomer,z.otdel,z.n_otdel,z.razdel,z.n_razdel,z.n_tab,z.naim"
        End If
        ' Access database at rssPath, opened through the Jet 4.0 OLE DB provider.
        Dim da As New OleDbDataAdapter(strSQL, "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & rssPath)
        Try
            ' On a failed fill Fdt keeps no rows, so the message is followed by the no-results
            ' branch below.
            da.Fill(Fdt)
        Catch ex As Exception
            MessageBox.Show("Произошла ошибка." & vbLf & "Данные отсутствуют.", "Подключение к данным", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Dim drView As DataRow
        Dim selNode As TreeNode
        Dim parentNode As TreeNode
        ' Keys of the previous row per level. They start at 0 so the first row opens every level,
        ' and each CByte limits a key to 0..255.
        Dim but1, but2, but3, but4, but5 As Byte

        If Fdt.Rows.Count > 0 Then
            TreeBBF.BeginUpdate()
            ' Rows with equal keys must come one after another, or the same level gets a second
            ' node.
            but1 = 0
            but2 = 0
            but3 = 0
            but4 = 0
            but5 = 0

            ' Per row, the first level whose key differs gets a new node, and every level below it
            ' is reset. parentNode always ends on the deepest node made so far, a razdel node once
            ' the row is done, and the tags P, H, S, O, R and T give each node its level and key.
            For Each drView In Fdt.Rows
                ' the parent node is the root node
                If but1 <> CByte(drView("part")) Then
                    but1 = drView("part")
                    but2 = 0
                    but3 = 0
                    but4 = 0
                    but5 = 0
                    ' Part 1 gets the first root label; any other part, which is 2 once part 3 is
                    ' excluded, gets the second.
                    If but1 = 1 Then
                        selNode = TreeBBF.Nodes.Add("I - Виды работ")
                        selNode.ImageIndex = 1
                        selNode.SelectedImageIndex = 1
                        selNode.Tag = "P1"
                    Else
                        selNode = TreeBBF.Nodes.Add("II - Комплексы работ")
                        selNode.ImageIndex = 2
                        selNode.SelectedImageIndex = 2
                        selNode.Tag = "P2"
                    End If
                    ' The new root becomes the parent for the shifr node that the reset keys force
                    ' next.
                    parentNode = selNode
                End If
                ' When the previous row's razdel node is parentNode, the four Parent steps R, O,
                ' S, H reach the part node.
                If but2 <> CByte(drView("shifr")) Then
                    but2 = drView("shifr")
                    but3 = 0
                    but4 = 0
                    but5 = 0
                    If Mid(parentNode.Tag, 1, 1) <> "P" Then
                        parentNode = parentNode.Parent.Parent.Parent.Parent
                    End If
                    ' The display name comes from n_shifr and the numeric key from shifr; later
                    ' steps read that key back from the tag.
                    selNode = parentNode.Nodes.Add(drView("n_shifr").ToString)
                    selNode.Tag = "H" & drView("shifr").ToString
                    selNode.ImageIndex = 5
                    selNode.SelectedImageIndex = 5
                    parentNode = selNode
                End If

                ' From a razdel node, three Parent steps reach the shifr node under which the new
                ' nomer node goes.
                If but3 <> CByte(drView("nomer")) Then
                    but3 = drView("nomer")
                    but4 = 0
                    but5 = 0
                    If Mid(parentNode.Tag, 1, 1) <> "H" Then
                        parentNode = parentNode.Parent.Parent.Parent
                    End If
                    selNode = parentNode.Nodes.Add(drView("n_nomer").ToString)
                    selNode.Tag = "S" & drView("nomer").ToString
                    selNode.ImageIndex = 5
                    selNode.SelectedImageIndex = 5
                    parentNode = selNode
                End If

                ' Example: after row (1,2,3,4,5) the row (1,2,3,7,1) changes otdel. The climb goes
                ' from R5 two steps to S3, O7 is added there, and razdel 1 differs from the reset
                ' 0, so R1 is added under O7.
                If but4 <> CByte(drView("otdel")) Then
                    but4 = drView("otdel")
                    but5 = 0
                    If Mid(parentNode.Tag, 1, 1) <> "S" Then
                        parentNode = parentNode.Parent.Parent
                    End If
                    selNode = parentNode.Nodes.Add(drView("n_otdel").ToString)
                    selNode.Tag = "O" & drView("otdel").ToString
                    selNode.ImageIndex = 5
                    selNode.SelectedImageIndex = 5
                    parentNode = selNode
                End If

                ' From a razdel node, one Parent step reaches its otdel node.
                If but5 <> CByte(drView("razdel")) Then
                    but5 = drView("razdel")
                    If Mid(parentNode.Tag, 1, 1) <> "O" Then
                        parentNode = parentNode.Parent
                    End If
                    selNode = parentNode.Nodes.Add(drView("n_razdel").ToString)
                    selNode.Tag = "R" & drView("razdel").ToString
                    selNode.ImageIndex = 5
                    selNode.SelectedImageIndex = 5
                    parentNode = selNode
                End If

                ' Each row adds one group leaf under the current razdel node; the leaf tag carries
                ' n_tab.
                selNode = parentNode.Nodes.Add(drView("naim").ToString)
                selNode.Tag = "T" & drView("n_tab").ToString
                selNode.ImageIndex = 5
                selNode.SelectedImageIndex = 7
            Next

            TreeBBF.EndUpdate()

            ' Walks Nodes(0), FirstNode, Nodes(0), FirstNode and Nodes(0) down to the first razdel
            ' node. Selecting it runs TreeIzm through BeforeSelect, which needs only Fdt, so this
            ' can run before MakeDG creates the adapters.
            TreeBBF.SelectedNode = TreeBBF.Nodes(0).FirstNode.Nodes(0).FirstNode.Nodes(0)
            TreeBBF.SelectedNode.Expand()
            MakeDG()
        Else
            ' no results
            Text = Text & " (Поиск не дал результатов.)"
        End If

        ' Until a group is opened, the insert button is disabled and the grids and the name box
        ' stay hidden.
        TBarBBF.Buttons(2).Enabled = False
        TBarBBF.Buttons(5).Visible = False
        DgBBF.Visible = False
        DgPF.Visible = False
        TNaim.Visible = False

        ' Mono enables the windows that ShowDialog disabled only when the dialog closes, not when it
        ' hides: a result closes it, which hides it as before.
        frmFindBB.DialogResult = DialogResult.Cancel
        frmFindBB.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs when the clickable check column reports a change. It ends the edit so the value reaches
    ''' mdtP, repaints the row so FormatGridRow sees the new state, then reopens the cell.
    ''' </summary>
    Private Sub BoolCellClicked(ByVal sender As Object, ByVal e As BoolValueChangedEventArgs)
        ' end edit and commit changes
        DgPF.EndEdit(DgPF.TableStyles(0).GridColumnStyles("v"), e.Row, False)
        ' refresh the row
        RefreshRow(e.Row)
        ' and begin edit
        DgPF.BeginEdit(DgPF.TableStyles(0).GridColumnStyles("v"), e.Row)
    End Sub

    ''' <summary>
    ''' Serves every text column of DgPF, columns 1 to 4, since column 0 is the check column. Checks
    ''' are tested in this order: a checked row is greyed, a row with a negative rab or mat under
    ''' the matching caption is marked rose, the current row is bold on a blue back, and any other
    ''' rab or mat cell is beige.
    ''' </summary>
    Private Sub FormatGridRow(ByVal sender As Object, ByVal e As DataGridFormatCellEventArgs)
        ' Format the cell depending on whether the row is selected or not
        '
        ' don't alter the look of the row if it's selected
        If DgPF.IsSelected(e.Row) Then Exit Sub
        ' Column 0 is "v", so a checked correction greys every text cell of its row.
        If e.Column > 0 And CBool(DgPF(e.Row, 0)) Then
            e.BackBrush = disabledBackBrush
            e.ForeBrush = disabledTextBrush
        ElseIf DgPF.CaptionText = "Выбор поправок" AndAlso _
          (DgPF(e.Row, 3) < 0 Or DgPF(e.Row, 4) < 0) Then
            ' Columns 3 and 4 are rab and mat; this marking applies only while the grid caption
            ' equals the compared text.
            e.BackBrush = Brushes.MistyRose
            e.ForeBrush = Brushes.Tomato
        Else
            ' The current row gets the bold font, and base drawing is turned off so the custom
            ' brush and font take effect.
            If e.Column > 0 AndAlso e.Row = DgPF.CurrentRowIndex Then
                e.BackBrush = currentRowBackBrush
                e.TextFont = currentRowFont

                ' Specify not to draw base class formatting
                e.UseBaseClassDrawing = False
            ElseIf e.Column > 2 Then
                e.BackBrush = Brushes.Beige

            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs when the current indicator in DgBBF moves. It closes any edit in DgPF, unchecks its
    ''' current row and moves to column 1. For part 1 it then reloads mdtP for the new indicator,
    ''' and finally shows DgPF only when it has rows.
    ''' </summary>
    Private Sub Position_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim x As CurrencyManager
        ' While TreeIzm refills the unbound grid, it reloads DgPF itself.
        If DgBBF.DataSource Is Nothing Then Exit Sub
        ' Column 1 is the first visible text column; the repaint shows the cleared check.
        If DgPF.Visible AndAlso DgPF.CurrentRowIndex <> -1 Then
            DgPF.EndEdit(CurrentColumn(DgPF), DgPF.CurrentRowIndex, False)
            DgPF.CurrentRowIndex = DgPF.CurrentRowIndex
            DgPF(DgPF.CurrentRowIndex, 0) = False
            DgPF.CurrentCell = New DataGridCell(DgPF.CurrentRowIndex, 1)
            RefreshRow(DgPF.CurrentRowIndex)
        End If
        ' Column 0 of DgBBF is part; columns 1 to 4 are shifr, nomer, n_tab and kod, in the order
        ' of the ? marks in the modaP query.
        If DgBBF.VisibleRowCount > 0 And DgBBF.CurrentRowIndex <> -1 Then
            ' Corrections belong to part 1 indicators only (column 0), as in the book.
            If DgBBF(DgBBF.CurrentRowIndex, 0) <> 1 Then Exit Sub
            modaP.SelectCommand.Parameters(0).Value = DgBBF(DgBBF.CurrentRowIndex, 1)
            modaP.SelectCommand.Parameters(1).Value = DgBBF(DgBBF.CurrentRowIndex, 2)
            modaP.SelectCommand.Parameters(2).Value = DgBBF(DgBBF.CurrentRowIndex, 3)
            modaP.SelectCommand.Parameters(3).Value = DgBBF(DgBBF.CurrentRowIndex, 4)
            Try
                ' DgPF is unbound while mdtP is cleared and filled, then bound to mdv again and
                ' put on row 0, column 1. Any error is swallowed, and the grid keeps whatever
                ' state it reached.
                DgPF.DataSource = Nothing
                mdtP.Clear()
                modaP.Fill(mdtP)
                RC.MSmNewR_Click(mdtP, "")
                DgPF.DataSource = mdv
                DgPF.CurrentRowIndex = 0
                DgPF.CurrentCell = New DataGridCell(0, 1)
            Catch
            End Try
        End If
        ' DgPF is only shown when the reload left rows.
        x = BindingContext(DgPF.DataSource)
        If x.Count > 0 Then
            DgPF.Visible = True
        Else
            DgPF.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Keeps the current cell off the hidden key columns, which are 0 to 4.
    ''' </summary>
    Private Sub DgBBF_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DgBBF.CurrentCellChanged
        ' Tabbing left from column 5 lands on column 4. On rows after the first this wraps to the
        ' last column, 10, of the row above; for example, row 3 column 5 goes to row 2 column 10.
        If DgBBF.CurrentCell.ColumnNumber = 4 And DgBBF.CurrentRowIndex <> 0 Then
            DgBBF.CurrentCell = New DataGridCell(DgBBF.CurrentRowIndex - 1, 10)
        Else
            Dim dgcc As DataGridCell = DgBBF.CurrentCell
            ' On row 0, or on column 0, the cell moves to column 5, the first visible column. The
            ' new cell is never 0 or 4, so the event raised again does nothing more.
            If dgcc.ColumnNumber = 4 Or DgBBF.CurrentCell.ColumnNumber = 0 Then
                DgBBF.CurrentCell = New DataGridCell(DgBBF.CurrentRowIndex, 5)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs before DgDF_Click-style toggling can happen: on a checked row the current cell is kept
    ''' in the check column, and the flag lets the following Click toggle the check.
    ''' </summary>
    Private Sub DgPF_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DgPF.CurrentCellChanged
        Dim mouseDownX As Point = DgPF.PointToClient(MousePosition)
        Dim hti As DataGrid.HitTestInfo = DgPF.HitTest(mouseDownX)
        Dim x As BindingManagerBase = Me.BindingContext(DgPF.DataSource, DgPF.DataMember)
        ' A hit row of -1, off the rows, also passes this test.
        If DgPF.CurrentRowIndex < x.Count And hti.Row < x.Count Then

            If DgPF(DgPF.CurrentRowIndex, 0) Then
                DgPF.CurrentCell = New DataGridCell(DgPF.CurrentRowIndex, 0)
            End If
            afterCurrentCellChanged = True
        End If
    End Sub

    ''' <summary>
    ''' Toggles the check of the clicked row only for a click on a column 0 cell that came right
    ''' after a current-cell change. The flag is cleared on every click.
    ''' </summary>
    Private Sub DgPF_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DgPF.Click
        Dim mouseDownX As Point = DgPF.PointToClient(MousePosition)
        Dim hti As DataGrid.HitTestInfo = DgPF.HitTest(mouseDownX)
        Dim x As BindingManagerBase = Me.BindingContext(DgPF.DataSource, DgPF.DataMember)
        If afterCurrentCellChanged And hti.Row < x.Count And _
          hti.Type = DataGrid.HitTestType.Cell And hti.Column = 0 Then
            ' Writes through the grid to mdtP; RefreshRow then repaints the text cells with the
            ' new state.
            DgPF(hti.Row, 0) = Not CBool(DgPF(hti.Row, 0))

            RefreshRow(hti.Row)
        End If
        afterCurrentCellChanged = False
    End Sub

    ''' <summary>
    ''' Sets the tooltip of DgBBF to the namer text, column 6, of the hovered row. A row with empty
    ''' text resets hitRow to -1.
    ''' </summary>
    Private Sub dgBBF_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DgBBF.MouseMove
        ' this handles the ToolTip
        Dim hti As DataGrid.HitTestInfo
        hti = DgBBF.HitTest(e.X, e.Y)
        Dim cm As BindingManagerBase = Me.BindingContext( _
          DgBBF.DataSource, DgBBF.DataMember)
        ' only set the caption if the mouse is over a valid row
        If hti.Row < cm.Count AndAlso _
          hti.Type = DataGrid.HitTestType.Cell AndAlso _
          hti.Row <> hitRow Then
            If Not toolTip1 Is Nothing AndAlso toolTip1.Active Then
                toolTip1.Active = False
            End If
            ' construct the tooltip caption based on the hit tested cell 
            Dim tipText As String = ""
            ' Column 6 follows the order of the obosn table style built in MakeDG.
            tipText = DgBBF(hti.Row, 6).ToString
            If tipText <> "" Then
                hitRow = hti.Row
                toolTip1.SetToolTip(DgBBF, tipText)
                toolTip1.Active = True
            Else
                hitRow = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' A left click on a row header clears every selected row and then selects only the clicked
    ''' one, making it current.
    ''' </summary>
    Private Sub DgBBF_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles DgBBF.MouseUp
        Dim hti As DataGrid.HitTestInfo = DgBBF.HitTest(e.X, e.Y)

        If e.Button = MouseButtons.Left AndAlso _
           hti.Type = DataGrid.HitTestType.RowHeader Then

            'mousedown was over the row header           
            'clear existing selection
            Dim i As Integer
            ' The loop runs over all rows of the bound list, not only the visible ones.
            For i = 0 To DgBBF.BindingContext(DgBBF.DataSource, DgBBF.DataMember).Count - 1
                DgBBF.UnSelect(i)
            Next
            'set current cell
            DgBBF.CurrentRowIndex = hti.Row
            'select clicked row
            DgBBF.Select(hti.Row)
        End If
    End Sub

    ''' <summary>
    ''' Same tooltip logic as dgBBF_MouseMove, but for the prim text, column 2 of DgPF; it returns
    ''' while DgPF is unbound.
    ''' </summary>
    Private Sub DgPF_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DgPF.MouseMove
        ' this handles the ToolTip
        Dim hti As DataGrid.HitTestInfo
        hti = DgPF.HitTest(e.X, e.Y)

        If DgPF.DataSource Is Nothing Then
            Exit Sub
        End If
        Dim cm As BindingManagerBase = _
          Me.BindingContext(DgPF.DataSource)

        ' only set the caption if the mouse is over a valid row
        If hti.Row < cm.Count AndAlso _
          hti.Type = DataGrid.HitTestType.Cell AndAlso _
          hti.Row <> hitRow Then
            If Not toolTip1 Is Nothing AndAlso toolTip1.Active Then
                toolTip1.Active = False
            End If
            Dim tipText As String = ""
            ' Column 2 follows the order of the poprav table style: v, obosn, prim, rab, mat.
            tipText = DgPF(hti.Row, 2).ToString
            If tipText <> "" Then
                hitRow = hti.Row
                toolTip1.SetToolTip(DgPF, tipText)
                toolTip1.Active = True
            Else
                hitRow = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs for the node about to be selected, expanded or collapsed, and for double clicks. A
    ''' group node (T) loads its indicators into DgBBF and, for part 1, their corrections into DgPF.
    ''' Any other node fills ListBBF with its children from Fdt.
    ''' </summary>
    Private Sub TreeIzm(ByVal selNode As TreeNode)
        Dim x As BindingManagerBase
        ' Pending edits in both grids are committed before their data is cleared or hidden; the
        ' DgPF step also unchecks the current correction.
        If DgBBF.Visible AndAlso DgBBF.CurrentRowIndex <> -1 Then
            DgBBF.EndEdit(CurrentColumn(DgBBF), DgBBF.CurrentRowIndex, False)
            DgBBF.CurrentRowIndex = DgBBF.CurrentRowIndex
        End If
        If DgPF.Visible AndAlso DgPF.CurrentRowIndex <> -1 Then
            DgPF.EndEdit(CurrentColumn(DgPF), DgPF.CurrentRowIndex, False)
            DgPF.CurrentRowIndex = DgPF.CurrentRowIndex
            DgPF(DgPF.CurrentRowIndex, 0) = False
            DgPF.CurrentCell = New DataGridCell(DgPF.CurrentRowIndex, 1)
            RefreshRow(DgPF.CurrentRowIndex)
        End If
        ' Group branch: on the first group opened, the list is swapped for the splitter, the grids
        ' and the name box, and the insert button is enabled.
        If Mid(selNode.Tag, 1, 1) = "T" Then
            If Not DgBBF.Visible Then
                TBarBBF.Buttons(2).Enabled = True
                Sp2BBF.Visible = True
                ListBBF.Visible = False
                TNaim.Visible = True
            End If

            ' The other visible columns take 350 of the 410 subtracted, namely 85 + 50 + 70 + 65 +
            ' 80.
            DgBBF.TableStyles("obosn").GridColumnStyles("namer").Width = DgBBF.Width - 410
            ' Indicators are loaded only when the group does not sit directly under a part node.
            If Mid(selNode.Parent.Tag, 1, 1) <> "P" Then
                Dim b1, b3, b4, b5 As Short
                Try
                    ' Mono's grid fails when its emptied list gets a first row: it is bound again
                    ' after the fill.
                    DgBBF.DataSource = Nothing
                    ' mdtBB is cleared, not replaced, so the TNaim binding and cm stay on the same
                    ' table.
                    mdtBB.Clear()
                    ' The keys come from the ancestor tags with the letter stripped. For tags P1,
                    ' H2, S3, O4, R5, T17 the parameters are part 1, shifr 2, nomer 3, n_tab 17.
                    ' If a conversion or the fill fails, b1 stays 0 and the part-1 branch below is
                    ' skipped.
                    b3 = CByte(Mid(selNode.Parent.Parent.Parent.Parent.Tag, 2))
                    b4 = CByte(Mid(selNode.Parent.Parent.Parent.Tag, 2))
                    b5 = CShort(Mid(selNode.Tag, 2))
                    b1 = CByte(Mid(selNode.Parent.Parent.Parent.Parent.Parent.Tag, 2))

                    modaBB.SelectCommand.Parameters(0).Value = b1
                    modaBB.SelectCommand.Parameters(1).Value = b3
                    modaBB.SelectCommand.Parameters(2).Value = b4
                    modaBB.SelectCommand.Parameters(3).Value = b5
                    modaBB.Fill(mdtBB)
                    DgBBF.DataSource = mdtBB
                    RC.MSmNewR_Click(mdtBB, "")

                Catch
                End Try

                ' Corrections are loaded only for part 1, as in Position_Changed; other parts hide
                ' DgPF and show buttons 5 and 6 instead.
                If b1 = 1 Then
                    Try
                        DgPF.DataSource = Nothing
                        mdtP.Clear()
                        ' The corrections of the first indicator are read from DgBBF columns 1 to
                        ' 4, which are shifr, nomer, n_tab and kod.
                        If mdtBB.Rows.Count > 0 Then
                            modaP.SelectCommand.Parameters(0).Value = DgBBF(DgBBF.CurrentRowIndex, 1)
                            modaP.SelectCommand.Parameters(1).Value = DgBBF(DgBBF.CurrentRowIndex, 2)
                            modaP.SelectCommand.Parameters(2).Value = DgBBF(DgBBF.CurrentRowIndex, 3)
                            modaP.SelectCommand.Parameters(3).Value = DgBBF(DgBBF.CurrentRowIndex, 4)
                        Else
                            ' With no indicators there is no current grid row to read, so zeros
                            ' are passed instead.
                            modaP.SelectCommand.Parameters(0).Value = 0
                            modaP.SelectCommand.Parameters(1).Value = 0
                            modaP.SelectCommand.Parameters(2).Value = 0
                            modaP.SelectCommand.Parameters(3).Value = 0
                        End If

                        modaP.Fill(mdtP)
                        DgPF.DataSource = mdv
                        RC.MSmNewR_Click(mdtP, "")
                    Catch
                    End Try
                    ' DgPF is shown only when the fill left rows.
                    x = BindingContext(DgPF.DataSource)
                    If x.Count > 0 Then
                        DgPF.Visible = True
                    Else
                        DgPF.Visible = False
                    End If
                    ' Buttons 5 and 6 stay hidden for part 1 groups.
                    TBarBBF.Buttons(5).Visible = False
                    TBarBBF.Buttons(6).Visible = False
                Else
                    DgPF.Visible = False
                    TBarBBF.Buttons(5).Visible = True
                    TBarBBF.Buttons(6).Visible = True
                End If

            End If
            DgBBF.Visible = True
            ' Both grids start on row 0 at their first visible column, 5 in DgBBF and 1 in DgPF.
            ' The prim column is then stretched by the grid width minus 325.
            DgBBF.CurrentCell = New DataGridCell(0, 5)
            DgBBF.CurrentRowIndex = 0
            If DgPF.Visible Then
                DgPF.CurrentCell = New DataGridCell(0, 1)
                DgPF.CurrentRowIndex = 0
                DgPF.TableStyles("poprav").GridColumnStyles("prim").Width = DgPF.Width - 325
            End If
            Exit Sub
        End If

        ' List branch: the grids are hidden and the list is shown.
        TBarBBF.Buttons(2).Enabled = False
        TBarBBF.Buttons(5).Visible = False
        TBarBBF.Buttons(6).Visible = False
        Sp2BBF.Visible = False
        ListBBF.Visible = True
        ' Setting the current row above opens the cell editor again, and Mono shows it over the
        ' grid when the grid is shown for the next group: it is closed before the grid hides.
        If DgBBF.Visible AndAlso DgBBF.CurrentRowIndex <> -1 Then DgBBF.EndEdit(CurrentColumn(DgBBF), DgBBF.CurrentRowIndex, False)
        DgBBF.Visible = False
        DgPF.Visible = False
        TNaim.Visible = False

        ' Builds a RowFilter over Fdt from the node's key and its ancestors' keys. For an otdel
        ' node O4 under S3, H2, P1, the filter is "part=1 AND shifr=2 AND nomer=3 AND otdel=4".
        If Mid(selNode.Tag, 1, 1) = "P" Then
            strSQL = "part=" & CByte(Mid(selNode.Tag, 2))
        ElseIf Mid(selNode.Tag, 1, 1) = "H" Then
            strSQL = "part=" & CByte(Mid(selNode.Parent.Tag, 2)) & _
              " AND shifr=" & CByte(Mid(selNode.Tag, 2))
        ElseIf Mid(selNode.Tag, 1, 1) = "S" Then
            strSQL = "part=" & CByte(Mid(selNode.Parent.Parent.Tag, 2)) & _
              " AND shifr=" & CByte(Mid(selNode.Parent.Tag, 2)) & _
              " AND nomer=" & CByte(Mid(selNode.Tag, 2))
        ElseIf Mid(selNode.Tag, 1, 1) = "O" Then

            strSQL = "part=" & CByte(Mid(selNode.Parent.Parent.Parent.Tag, 2)) & _
              " AND shifr=" & CByte(Mid(selNode.Parent.Parent.Tag, 2)) & _
              " AND nomer=" & CByte(Mid(selNode.Parent.Tag, 2)) & _
              " AND otdel=" & CByte(Mid(selNode.Tag, 2))

        ElseIf Mid(selNode.Tag, 1, 1) = "R" Then

            strSQL = "part=" & CByte(Mid(selNode.Parent.Parent.Parent.Parent.Tag, 2)) & _
              " AND shifr=" & CByte(Mid(selNode.Parent.Parent.Parent.Tag, 2)) & _
              " AND nomer=" & CByte(Mid(selNode.Parent.Parent.Tag, 2)) & _
              " AND otdel=" & CByte(Mid(selNode.Parent.Tag, 2)) & _
              " AND razdel=" & CByte(Mid(selNode.Tag, 2))
        End If

        ' Data view to filter

        Dim dv As DataView = New DataView(Fdt)
        ' Fdt has one row per group, so the view holds every group below the node, and the same
        ' child appears once per group.
        dv.RowFilter = strSQL
        ListBBF.Columns.Clear()
        ListBBF.Clear()

        ' strSQL and t1 keep the text and numeric key of the last item added; they start empty and
        ' at -1 so the first row is always added.
        strSQL = ""
        Dim t1 As Short = -1
        Dim lvi As ListViewItem
        Dim colHead As String = "Виды работ"
        Dim i As Short
        ' Each item shows the level one below the node, and its tag uses the tree's tag letters so
        ' ListBBF_DoubleClick can find the matching tree child.
        For i = 0 To dv.Count - 1
            lvi = New ListViewItem
            If Mid(selNode.Tag, 1, 1) = "P" Then
                colHead = "Виды работ"
                lvi.Text = dv(i)("n_shifr")
                lvi.Tag = "H" & dv(i)("shifr").ToString
            ElseIf Mid(selNode.Tag, 1, 1) = "H" Then
                colHead = "Разделы"
                lvi.Text = dv(i)("n_nomer")
                lvi.Tag = "S" & dv(i)("nomer").ToString
            ElseIf Mid(selNode.Tag, 1, 1) = "S" Then
                colHead = "Подразделы"
                lvi.Text = dv(i)("n_otdel")
                lvi.Tag = "O" & dv(i)("otdel").ToString
            ElseIf Mid(selNode.Tag, 1, 1) = "O" Then
                colHead = "Параграфы"
                lvi.Text = dv(i)("n_razdel")
                lvi.Tag = "R" & dv(i)("razdel").ToString
            ElseIf Mid(selNode.Tag, 1, 1) = "R" Then
                colHead = "Группы"
                lvi.Text = dv(i)("naim")
                lvi.Tag = "T" & dv(i)("n_tab").ToString
            End If
            lvi.ImageIndex = 5
            ' A row is skipped when both its text and key match the item before it. For example,
            ' three groups under razdel 5 give three equal rows but only one item.
            If strSQL <> lvi.Text Or t1 <> Val(Mid(lvi.Tag, 2)) Then
                strSQL = lvi.Text
                t1 = Val(Mid(lvi.Tag, 2))
                ListBBF.Items.Add(lvi)
            End If
        Next
        ' One column as wide as the list minus 4, the same width that ListBBF_SizeChanged keeps.
        ListBBF.Columns.Add(colHead, ListBBF.Width - 4, HorizontalAlignment.Center)

        ' Part nodes get selected image 4 and other levels get 6.
        If Mid(selNode.Tag, 1, 1) = "P" Then
            selNode.SelectedImageIndex = 4
        Else
            selNode.SelectedImageIndex = 6
        End If


    End Sub

    ''' <summary>
    ''' Called once from frmBBFin_Load. It creates the tooltip, brushes and adapters, fills mdtBB
    ''' and mdtP once so they have their columns, binds both grids, and adds the table styles whose
    ''' column order gives the grid indices used by the other handlers.
    ''' </summary>
    Private Sub MakeDG()
        'variables to use for the tooltip
        hitRow = -1

        ' Until this runs toolTip1 is Nothing; the MouseMove handlers use it afterwards.
        toolTip1 = New ToolTip
        toolTip1.InitialDelay = 300
        AddHandler DgBBF.MouseMove, AddressOf dgBBF_MouseMove

        disabledBackBrush = New SolidBrush(SystemColors.InactiveCaptionText)
        disabledTextBrush = New SolidBrush(SystemColors.GrayText)
        currentRowFont = New Font( _
         DgPF.Font.Name, DgPF.Font.Size, FontStyle.Bold)
        currentRowBackBrush = Brushes.DeepSkyBlue

        Dim column As DataGridTextBoxColumn
        ' OLE DB matches ? placeholders by position, so the Parameters.Add calls below must stay
        ' in the order part, shifr, nomer, n_tab.
        strSQL = "Select o.part,o.shifr,o.nomer,o.n_tab,o.kod,o.Obosn,o.Namer,o.Ed_izm,r.Rab,r.Mat" + _
            " From obosn o INNER JOIN obosn_0 r " + _
            "ON o.part=r.part AND o.shifr=r.shifr AND o.nomer=r.nomer AND o.n_tab=r.n_tab AND o.kod=r.kod " + _
            "Where (o.part=?) and (o.shifr=?) and (o.nomer=?) and (o.n_tab=?) order by o.kod"
        modaBB = New OleDbDataAdapter(strSQL, "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & rssPath)
        modaBB.SelectCommand.Parameters.Add( _
          "part", OleDbType.SmallInt, 0, "part")
        modaBB.SelectCommand.Parameters.Add( _
          "shifr", OleDbType.SmallInt, 0, "shifr")
        modaBB.SelectCommand.Parameters.Add( _
          "nomer", OleDbType.SmallInt, 0, "nomer")
        modaBB.SelectCommand.Parameters.Add( _
          "n_tab", OleDbType.SmallInt, 0, "n_tab")
        ' This first fill gives mdtBB its columns before the itogo column, the grid binding and
        ' the TNaim binding are added.
        Try
            modaBB.SelectCommand.Parameters(0).Value = 0
            modaBB.SelectCommand.Parameters(1).Value = 0
            modaBB.SelectCommand.Parameters(2).Value = 0
            modaBB.SelectCommand.Parameters(3).Value = 0

            mdtBB.TableName = "obosn"
            modaBB.Fill(mdtBB)

            ' itogo is not returned by the query; it exists so the style column "itogo" has a
            ' source column.
            Dim colItogo As DataColumn = New DataColumn("itogo")
            colItogo.DataType = Type.GetType("System.Int32")
            mdtBB.Columns.Add(colItogo)

            DgBBF.DataSource = mdtBB
            ' TNaim follows the namer of the current indicator through the form's BindingContext,
            ' the same manager that cm gets.
            TNaim.DataBindings.Add(New Binding("Text", mdtBB, "Namer"))
            ' cm is the manager that raises PositionChanged for Position_Changed.
            cm = CType(Me.BindingContext(DgBBF.DataSource, DgBBF.DataMember), _
              CurrencyManager)
            AddHandler cm.PositionChanged, AddressOf Position_Changed
        Catch
        End Try


        Dim dgStyleBBF As DataGridTableStyle = _
        New DataGridTableStyle
        ' Matches mdtBB.TableName. The grid columns are 0 part, 1 shifr, 2 nomer, 3 n_tab, 4 kod,
        ' all width 0, then 5 obosn, 6 namer, 7 ed_izm, 8 itogo, 9 rab, 10 mat.
        dgStyleBBF.MappingName = "obosn"
        ' make column for hidden column, and set its width to zero.
        column = New DataGridTextBoxColumn
        column.MappingName = "part"
        column.Width = 0
        dgStyleBBF.GridColumnStyles.Add(column)

        column = New DataGridTextBoxColumn
        column.MappingName = "shifr"
        column.Width = 0
        dgStyleBBF.GridColumnStyles.Add(column)

        column = New DataGridTextBoxColumn
        column.MappingName = "nomer"
        column.Width = 0
        dgStyleBBF.GridColumnStyles.Add(column)

        column = New DataGridTextBoxColumn
        column.MappingName = "n_tab"
        column.Width = 0
        dgStyleBBF.GridColumnStyles.Add(column)

        column = New DataGridTextBoxColumn
        column.MappingName = "kod"
        column.Width = 0
        dgStyleBBF.GridColumnStyles.Add(column)

        column = New DataGridTextBoxColumn
        column.MappingName = "obosn"
        column.HeaderText = "Шифр"
        column.Width = 85
        dgStyleBBF.GridColumnStyles.Add(column)
        column = New DataGridTextBoxColumn
        column.MappingName = "namer"
        column.HeaderText = "Наименование"
        column.Width = 225
        dgStyleBBF.GridColumnStyles.Add(column)
        column = New DataGridTextBoxColumn
        column.MappingName = "ed_izm"
        column.HeaderText = "Ед.изм."
        column.Width = 50
        dgStyleBBF.GridColumnStyles.Add(column)
        column = New DataGridTextBoxColumn
        column.MappingName = "itogo"
        column.HeaderText = "Всего, руб.  '"
        column.Width = 70
        column.Alignment = HorizontalAlignment.Right
        dgStyleBBF.GridColumnStyles.Add(column)
        column = New DataGridTextBoxColumn
        column.MappingName = "rab"
        column.HeaderText = "(работа)  '"
        column.Width = 65
        column.Alignment = HorizontalAlignment.Right
        dgStyleBBF.GridColumnStyles.Add(column)
        column = New DataGridTextBoxColumn
        column.MappingName = "mat"
        column.HeaderText = "(материалы)  '"
        column.Width = 80
        column.Alignment = HorizontalAlignment.Right
        dgStyleBBF.GridColumnStyles.Add(column)

        DgBBF.TableStyles.Add(dgStyleBBF)

        Dim fcolumn As FormattableTextBoxColumn
        Dim bcolumn As ClickableBooleanColumn
        ' The placeholders are shifr, nomer, n_tab and kod, in that order; corrections come sorted
        ' by n_koef.
        strSQL = "SELECT o.Obosn,o.Prim,r.Rab,r.Mat " + _
            "FROM poprav o INNER JOIN poprav_0 r " + _
            "ON o.shifr = r.shifr AND o.nomer = r.nomer AND o.n_tab = r.n_tab AND o.kod = r.kod AND o.n_koef = r.n_koef " + _
            "WHERE (o.shifr = ?) AND (o.nomer = ?) AND (o.n_tab = ?) AND (o.kod = ?)" + _
            " ORDER BY o.n_koef"

        ' kod is bound as Integer and the other keys as SmallInt, matching the values copied from
        ' DgBBF columns 1 to 4.
        modaP = New OleDbDataAdapter(strSQL, "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & rssPath)
        modaP.SelectCommand.Parameters.Add( _
          "shifr", OleDbType.SmallInt, 0, "shifr")
        modaP.SelectCommand.Parameters.Add( _
          "nomer", OleDbType.SmallInt, 0, "nomer")
        modaP.SelectCommand.Parameters.Add( _
          "n_tab", OleDbType.SmallInt, 0, "n_tab")
        modaP.SelectCommand.Parameters.Add( _
          "kod", OleDbType.Integer, 0, "kod")

        ' With default False, every filled correction row starts unchecked.
        mdtcCheck.DataType = Type.GetType("System.Boolean")
        mdtcCheck.DefaultValue = False
        Try
            modaP.SelectCommand.Parameters(0).Value = 0
            modaP.SelectCommand.Parameters(1).Value = 0
            modaP.SelectCommand.Parameters(2).Value = 0
            modaP.SelectCommand.Parameters(3).Value = 0
            mdtP.TableName = "poprav"
            modaP.Fill(mdtP)
            ' v is added after the first fill; later fills keep it, and the Clear before each
            ' refill drops every checked state.
            mdtP.Columns.Add(mdtcCheck)
            ' mdv becomes the view that DgPF and the insert button work on.
            mdv = mdtP.DefaultView
            ' The view allows no new or deleted rows, so the grid offers neither.
            mdv.AllowNew = False
            mdv.AllowDelete = False
            DgPF.DataSource = mdv
        Catch
        End Try

        Dim dgStylePF As DataGridTableStyle = _
        New DataGridTableStyle
        ' Matches mdtP.TableName; columns 0 v, 1 obosn, 2 prim, 3 rab, 4 mat.
        dgStylePF.MappingName = "poprav"
        bcolumn = New ClickableBooleanColumn
        bcolumn.MappingName = "v"
        bcolumn.HeaderText = ""
        bcolumn.Width = 20
        bcolumn.AllowNull = False
        ' Each check change goes through BoolCellClicked to commit and repaint.
        AddHandler bcolumn.BoolValueChanged, _
        AddressOf BoolCellClicked
        dgStylePF.GridColumnStyles.Add(bcolumn)

        fcolumn = New FormattableTextBoxColumn
        fcolumn.MappingName = "obosn"
        fcolumn.HeaderText = "Шифр"
        fcolumn.Width = 100
        fcolumn.ReadOnly = True
        ' All four text columns send their paint formatting to FormatGridRow.
        AddHandler fcolumn.SetCellFormat, _
        AddressOf FormatGridRow
        dgStylePF.GridColumnStyles.Add(fcolumn)

        fcolumn = New FormattableTextBoxColumn
        fcolumn.MappingName = "prim"
        fcolumn.HeaderText = "Применение"
        fcolumn.Width = 300
        fcolumn.ReadOnly = True
        fcolumn.TextBox.Multiline = True
        fcolumn.TextBox.WordWrap = True
        fcolumn.TextBox.ScrollBars = ScrollBars.Vertical
        AddHandler fcolumn.SetCellFormat, _
        AddressOf FormatGridRow
        dgStylePF.GridColumnStyles.Add(fcolumn)

        fcolumn = New FormattableTextBoxColumn
        fcolumn.MappingName = "rab"
        fcolumn.HeaderText = "работа"
        fcolumn.ReadOnly = True
        fcolumn.Alignment = HorizontalAlignment.Center
        AddHandler fcolumn.SetCellFormat, _
        AddressOf FormatGridRow
        dgStylePF.GridColumnStyles.Add(fcolumn)

        fcolumn = New FormattableTextBoxColumn
        fcolumn.MappingName = "mat"
        fcolumn.HeaderText = "материалы"
        fcolumn.ReadOnly = True
        fcolumn.Alignment = HorizontalAlignment.Center
        AddHandler fcolumn.SetCellFormat, _
        AddressOf FormatGridRow
        dgStylePF.GridColumnStyles.Add(fcolumn)
        ' Taller rows leave room for the wrapped prim text.
        dgStylePF.PreferredRowHeight = 28

        DgPF.TableStyles.Add(dgStylePF)
    End Sub

    ''' <summary>
    ''' Invalidates one DgPF row from the right edge of its check cell across the grid width, so the
    ''' text cells repaint with the current check state.
    ''' </summary>
    Private Sub RefreshRow(ByVal row As Integer)
        Dim c As Rectangle = DgPF.GetCellBounds(row, 0)
        c = New Rectangle(c.Right, c.Top, DgPF.Width, c.Height)
        DgPF.Invalidate(c)
    End Sub

    ''' <summary>
    ''' Handles three buttons: inserting into the estimate grid of frmM, opening frmTex owned by
    ''' this form, and opening frmInfo while DgBBF is bound.
    ''' </summary>
    Private Sub TBarBBF_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles TBarBBF.ButtonClick
        Dim i As Short
        If e.Button Is BtnInsBBF Then
            ' Inserting needs the estimate grid DgLsm of frmM to be visible and a current
            ' indicator here.
            If Not frmM.DgLsm.Visible Then
                MessageBox.Show("Для вставки позиций откройте смету!", "Ошибка", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            If DgBBF.CurrentRowIndex = -1 Then
                Exit Sub
            End If
            Dim b1 As Integer
            Dim i0 As Short
            Dim b2 As Byte
            Dim rowindex0 As Integer
            Dim i1, k0 As Single
            Dim rowv As DataRowView
            Dim rowBB As DataRowView
            Dim vi, vi0 As DataView
            Dim rowindex, nom1 As Integer
            Dim nokray As Byte
            ' The section value and the i and kr fields of the current section row are copied into
            ' every inserted row.
            b2 = frmM.Razdel.SelectedValue
            rowv = CType(frmM.BindingContext(frmM.Razdel.DataSource).Current, DataRowView)
            i1 = rowv("i")
            k0 = rowv("kr")
            vi0 = CType(frmM.DgLsm.DataSource, DataView)
            rowBB = CType(Me.BindingContext(DgBBF.DataSource).Current, DataRowView)
            ' rowindex is the nom in column 1 of the current estimate row, and the new rows are
            ' numbered after it. Without a current row numbering starts at 1.
            If frmM.DgLsm.CurrentRowIndex <> -1 Then
                rowindex = frmM.DgLsm(frmM.DgLsm.CurrentRowIndex, 1)
                rowindex0 = frmM.DgLsm.CurrentRowIndex
            Else
                rowindex = 0
                rowindex0 = -1
            End If

            ' b1 counts the rows to insert: the indicator plus each checked correction.
            b1 = 1 'строка коду
            If DgPF.Visible AndAlso Not DgPF.DataSource Is Nothing Then 'вставка поправок
                If DgPF.CurrentRowIndex <> -1 Then
                    DgPF.EndEdit(CurrentColumn(DgPF), DgPF.CurrentRowIndex, False)
                    DgPF.CurrentRowIndex = DgPF.CurrentRowIndex
                    DgPF.CurrentCell = New DataGridCell(0, 1)
                    DgPF.CurrentRowIndex = 0
                End If

                ' This filter lasts until the filtered loop below clears it.
                vi = CType(DgPF.DataSource, DataView)
                vi.RowFilter = "v=true"
                b1 = b1 + vi.Count
            End If
            ' nom(i) ends up as the count of unused nom numbers before row i. The view rows must
            ' be in ascending nom order for this to hold.
            Dim nom(vi0.Count) As Short
            nokray = 0
            i0 = 0
            nom1 = 0
            ' Example: noms 1, 2, 5, 6 give gaps 0, 0, 2, 2. The loop stops at the first row whose
            ' gap covers b1, and nom1 becomes the last row before it.
            For i = 0 To vi0.Count - 1
                nom(i) = vi0(i)("nom") - nom1 - 1 + i0
                nom1 = vi0(i)("nom")
                i0 = nom(i) 'коректірування нумерації вставки
                If i0 >= b1 Then
                    nom1 = i - 1
                    Exit For
                End If
            Next
            ' If no gap covers b1, every row is a candidate for shifting.
            If i = vi0.Count Then
                nom1 = vi0.Count - 1
            End If
            ' Rows after the insert point move up by b1 less the free numbers before them.
            ' Example: noms 1, 2, 5, 6, rowindex 1, b1 2 stop at row 2 with nom1 1. Nom 2 becomes
            ' 4, giving 1, 4, 5, 6, and the new rows take 2 and 3.
            For i = nom1 To 0 Step -1 'коректірування нумерації робіт перед вставкою
                If vi0(i)("nom") > rowindex Then
                    vi0(i).BeginEdit()
                    vi0(i)("nom") = vi0(i)("nom") + b1 - nom(i)
                    vi0(i).EndEdit()
                End If
            Next
            'вставка шифру коду роботи
            rowindex = rowindex + 1 'нумерація робіт
            ' m = 1 marks the indicator row and m = 2 the correction rows added below.
            rowv = vi0.AddNew()
            rowv.BeginEdit()
            rowv("m") = 1
            rowv("R") = b2
            rowv("nom") = rowindex
            ' After the indicator takes rowindex + 1, the next number is kept for the first
            ' correction.
            rowindex = rowindex + 1 'нумерація коду
            rowv("i") = i1
            rowv("kr") = k0
            rowv("p") = rowBB("obosn")
            rowv("n") = rowBB("namer")
            rowv("izm") = rowBB("ed_izm")
            rowv("e2") = CInt(rowBB("rab"))
            rowv("e3") = CInt(rowBB("mat"))
            rowv.EndEdit()
            'вставка поправок
            If DgPF.Visible AndAlso Not DgPF.DataSource Is Nothing Then
                vi = CType(DgPF.DataSource, DataView)
                ' Mono's grid fails when the filter has emptied its list and clearing it fills the
                ' list again: DgPF is bound again after the filter is cleared.
                DgPF.DataSource = Nothing
                vi.RowFilter = "v=true"
                ' Each checked correction becomes one row with the next nom. The unit comes from
                ' the indicator, and rab and mat are rounded to Integer by CInt.
                For i = 0 To vi.Count - 1
                    rowv = vi0.AddNew()
                    rowv.BeginEdit()
                    rowv("m") = 2
                    rowv("R") = b2
                    rowv("nom") = rowindex
                    rowindex = rowindex + 1
                    rowv("i") = i1
                    rowv("kr") = k0
                    rowv("p") = vi(i)("obosn")
                    rowv("n") = vi(i)("prim")
                    rowv("izm") = rowBB("ed_izm")
                    rowv("e2") = CInt(vi(i)("rab"))
                    rowv("e3") = CInt(vi(i)("mat"))
                    rowv.EndEdit()
                Next
                ' Clearing the filter shows all corrections again, and DgPF is bound to the same
                ' view once more.
                vi.RowFilter = ""
                DgPF.DataSource = vi
            End If
            ' Column 5 of the row after the old current row is set to 1, and the edit is ended so
            ' the value is stored.
            frmM.DgLsm(rowindex0 + 1, 5) = 1 'замечание
            frmM.DgLsm.EndEdit(CurrentColumn(frmM.DgLsm), frmM.DgLsm.CurrentRowIndex, False)
            ' The current row moves b1 rows past the old one, for example from 3 to 5 when two
            ' rows were inserted.
            frmM.DgLsm.CurrentCell = New DataGridCell(rowindex0 + b1, 1)
            frmM.DgLsm.CurrentRowIndex = rowindex0 + b1
            ' When the numeric value of RFreg differs from the selected Reg value, RegSm is given
            ' the fixed text.
            If Val(RFreg) <> frmM.Reg.SelectedValue Then
                frmM.RegSm.Text = "0 - неизвестен"
            End If
            MessageBox.Show("Выбранная позиция вставлена!", "Вставка", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' Focus comes back here after the message box.
            Me.Activate()
        ElseIf e.Button Is BtnTexBBF Then
            ' frmTex opens modally with this form as owner and is disposed after it closes.
            Dim frmT As New frmTex
            frmT.Owner = Me
            frmT.ShowDialog()
            frmT.Dispose()
        ElseIf e.Button Is BtnDop Then
            ' frmInfo opens only while DgBBF is bound.
            If DgBBF.DataSource Is Nothing Then
                Exit Sub
            End If
            Dim frmA As New frmInfo
            frmA.ShowDialog()
            frmA.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' A double click reloads the content of the selected node even when it is already selected.
    ''' </summary>
    Private Sub TreeBBF_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeBBF.DoubleClick
        TreeIzm(TreeBBF.SelectedNode)
    End Sub

    ''' <summary>
    ''' TreeIzm runs before a node is selected, expanded or collapsed, so the list or grids follow
    ''' the node the user acts on.
    ''' </summary>
    Private Sub TreeBBF_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeBBF.BeforeExpand, TreeBBF.BeforeCollapse, TreeBBF.BeforeSelect
        TreeIzm(e.Node)
    End Sub

    ''' <summary>
    ''' Expanding or collapsing selects the node; when that changes the selection, BeforeSelect runs
    ''' TreeIzm again.
    ''' </summary>
    Private Sub TreeBBF_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeBBF.AfterExpand, TreeBBF.AfterCollapse
        TreeBBF.SelectedNode = e.Node
    End Sub

    ''' <summary>
    ''' Opens the tree node that matches the double-clicked list item: a child of the selected node,
    ''' or a sibling when the item has the same level letter.
    ''' </summary>
    Private Sub ListBBF_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBBF.DoubleClick
        Dim lvi As ListViewItem = ListBBF.SelectedItems(0)
        Dim selNode As TreeNode = TreeBBF.SelectedNode
        Dim node1 As TreeNode
        ' The same letter means the list shows siblings of the selected node, as after opening a
        ' group, so the search moves up to the parent.
        If Mid(selNode.Tag, 1, 1) = Mid(lvi.Tag, 1, 1) Then selNode = selNode.Parent
        For Each node1 In selNode.Nodes
            If node1.Tag = lvi.Tag Then
                selNode = node1
                Exit For
            End If
        Next
        ' Mono expands a collapsed parent when its child is selected: it is expanded first.
        selNode.EnsureVisible()
        TreeIzm(selNode)
        TreeBBF.SelectedNode = selNode
        TreeBBF.SelectedNode.Expand()
    End Sub

    ''' <summary>
    ''' Keeps namer filling the width left by the other DgBBF columns, as TreeIzm does.
    ''' </summary>
    Private Sub DgBBF_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DgBBF.SizeChanged
        If DgBBF.TableStyles("obosn") IsNot Nothing Then
            DgBBF.TableStyles("obosn").GridColumnStyles("namer").Width = DgBBF.Width - 410
        End If
    End Sub

    Private Sub DgPF_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DgPF.SizeChanged
        If DgPF.TableStyles("poprav") IsNot Nothing Then
            DgPF.TableStyles("poprav").GridColumnStyles("prim").Width = DgPF.Width - 325
        End If
    End Sub

    ''' <summary>
    ''' Keeps the single list column as wide as the list minus 4.
    ''' </summary>
    Private Sub ListBBF_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBBF.SizeChanged
        If ListBBF.Columns.Count > 0 Then
            ListBBF.Columns(0).Width = ListBBF.Width - 4
        End If
    End Sub

    ''' <summary>
    ''' The form is disposed together with its controls while it closes.
    ''' </summary>
    Private Sub frmBBFin_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Me.Dispose(True)
    End Sub

    ''' <summary>
    ''' The form reference frmBBF is cleared, frmBB is shown, and the search dialog frmFindBB,
    ''' closed by frmBBFin_Load, opens again modally.
    ''' </summary>
    Private Sub frmBBFin_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        frmBBF = Nothing
        frmBB.Show()
        frmFindBB.ShowDialog()
    End Sub

    ''' <summary>
    ''' Shows the text of the hovered tree node as the tooltip of TreeBBF.
    ''' </summary>
    Private Sub TreeBBF_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeBBF.MouseMove
        ' handle the ToolTip here
        Dim myNode As TreeNode = TreeBBF.GetNodeAt(e.X, e.Y)

        If Not (myNode Is Nothing) Then
            Dim thisNodeIndex As Integer = myNode.Index

            ' The tooltip is replaced only when the hovered node's Index, its position among its
            ' siblings, differs from the last one.
            If thisNodeIndex <> oldNodeIndex Then
                oldNodeIndex = thisNodeIndex
                'Hides ToolTip when form loads  if not already set
                If Not (toolTip1 Is Nothing) And toolTip1.Active Then
                    toolTip1.Active = False
                End If
                'Sets ToolTip Message
                toolTip1.SetToolTip(TreeBBF, myNode.Text.ToString)
                'Shows ToolTip
                toolTip1.Active = True
            End If
        End If
    End Sub


End Class
