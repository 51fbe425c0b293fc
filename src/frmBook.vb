' Lets the user browse a catalogue kept in a Jet database and copy a chosen row into the DgLsm
' grid of frmM. Tree node tags carry the keys: TreeIzm either lists a node's children in ListBB,
' adding them to the tree on the first visit, or, for a group node, fills DgBB with the group's
' rows and DgP with the poprav rows or analogue elements of the current row. Position_Changed
' reloads DgP whenever the current DgBB row changes. The user ticks DgP rows, and the insert
' button copies the DgBB row and the ticked rows into DgLsm, renumbering the rows after the
' insertion point. MakeDG must run before any group is shown, since it builds the adapters, the
' mdsP tables and the grid styles; DgBB's and DgP's captions also mark which column layout is in
' place.
Option Explicit On

Imports System.Data.OleDb

Public Class frmBook

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ' The brush for disabled cells
    Private disabledBackBrush As Brush
    ''' <summary>
    ''' Paired with disabledBackBrush; FormatGridRow paints the text columns of every ticked DgP row
    ''' with these two brushes.
    ''' </summary>
    Private disabledTextBrush As Brush
    ' The font used for the current cell
    Private currentRowFont As Font
    ''' <summary>
    ''' Together with currentRowFont, marks the current DgP row in FormatGridRow, which also turns
    ''' off base-class drawing for those cells.
    ''' </summary>
    Private currentRowBackBrush As Brush
    ' Tooltip for DG cell details--
    Private hitRow As Integer
    ''' <summary>
    ''' One tooltip serves DgBB, DgP and TreeBB; it is created in MakeDG.
    ''' </summary>
    Private toolTip1 As ToolTip
    ''' <summary>
    ''' Scratch SQL text reused by TreeIzm, Position_Changed and MakeDG, so a branch that sets
    ''' nothing leaves the text it held last.
    ''' </summary>
    Private strSQL As String
    ''' <summary>
    ''' Loads the rows of one group into mdtBB; its four positional parameters are part, shifr,
    ''' nomer and n_tab.
    ''' </summary>
    Private modaBB As OleDbDataAdapter
    ''' <summary>
    ''' modaP loads the poprav rows of one DgBB row into mdsP table 0; modaPA loads analogue
    ''' elements into table 1, with its command text replaced to choose the measure column.
    ''' </summary>
    Private modaP, modaPA As OleDbDataAdapter
    ''' <summary>
    ''' Holds the "poprav" table at index 0 and "poprav_analog" at index 1, the order MakeDG adds
    ''' them in.
    ''' </summary>
    Private mdsP As New DataSet
    ''' <summary>
    ''' Named "obosn" in MakeDG and rebound to DgBB on every group load; the same object stays the
    ''' key of cm.
    ''' </summary>
    Private mdtBB As New DataTable
    ''' <summary>
    ''' Replaced in MakeDG by the default views of mdsP tables 0 and 1; DgP is bound to one or the
    ''' other depending on the group type.
    ''' </summary>
    Private mdv, mdvA As New DataView
    ''' <summary>
    ''' CurrencyManager of mdtBB; its PositionChanged event drives Position_Changed.
    ''' </summary>
    Private cm As CurrencyManager

    ''' <summary>
    ''' Index of the tree node whose text the tooltip shows; −1 before the first hover.
    ''' </summary>
    Private oldNodeIndex As Integer = -1
    ''' <summary>
    ''' Set by dgP_CurrentCellChanged and cleared by dgP_Click, so a click toggles a tick only when
    ''' the current cell changed just before it.
    ''' </summary>
    Private afterCurrentCellChanged As Boolean = False
    ''' <summary>
    ''' Builds the three root parts, each with a "*" placeholder child so it shows an expand sign;
    ''' TreeIzm swaps the placeholder for real children on the first visit. The tags P1 to P3 carry
    ''' the part number that later SQL reads with Mid(Tag, 2).
    ''' </summary>
    Private Sub frmBook_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim node As TreeNode = Me.TreeBB.Nodes.Add("I - Виды работ")
        node.ImageIndex = 1
        node.SelectedImageIndex = 1
        node.Tag = "P1"
        node.Nodes.Add("*")
        node = Me.TreeBB.Nodes.Add("II - Комплексы работ")
        node.ImageIndex = 2
        node.SelectedImageIndex = 2
        node.Tag = "P2"
        node.Nodes.Add("*")
        node = Me.TreeBB.Nodes.Add("III - Объекты аналоги")
        node.ImageIndex = 3
        node.SelectedImageIndex = 3
        node.Tag = "P3"
        node.Nodes.Add("*")
        ' Selecting the first root raises BeforeSelect, so TreeIzm lists its children in ListBB;
        ' this happens before MakeDG, but a "P" tag takes TreeIzm's listing branch, which builds
        ' its own adapter.
        Me.TreeBB.SelectedNode = Me.TreeBB.Nodes.Item(0)
        Call MakeDG()
        ' The grids and the name box stay hidden until a group (a "T" node) is opened; until then
        ' ListBB fills the view.
        Me.DgBB.Visible = False
        Me.DgP.Visible = False
        Me.TNaim.Visible = False
    End Sub

    Private Sub frmBook_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        frmBB = Nothing
    End Sub

    Private Sub frmBook_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Me.Dispose(True)
    End Sub

    ' Обработчик для активации и дезактивации строк
    Private Sub BoolCellClicked(ByVal sender As Object, ByVal e As BoolValueChangedEventArgs)
        ' Fires when a tick changes in DgP row e.Row. DgBB column 0 holds part: part 1 means DgP
        ' shows the "poprav" style (TableStyles(0), tick column "v"), and any other part means the
        ' "poprav_analog" style (TableStyles(1), "vv"). The edit is ended to commit the value into
        ' the row, the row is repainted so FormatGridRow greys or restores it, and the edit is
        ' begun again on the same checkbox.
        If (DgBB.Item(DgBB.CurrentRowIndex, 0) = 1) Then
            DgP.EndEdit(Me.DgP.TableStyles(0).GridColumnStyles("v"), e.Row, False)
        Else
            DgP.EndEdit(Me.DgP.TableStyles(1).GridColumnStyles("vv"), e.Row, False)
        End If
        ' Отображаем изменения
        Call RefreshRow(e.Row)
        If (DgBB.Item(DgBB.CurrentRowIndex, 0) = 1) Then
            DgP.BeginEdit(Me.DgP.TableStyles(0).GridColumnStyles("v"), e.Row)
        Else
            DgP.BeginEdit(Me.DgP.TableStyles(1).GridColumnStyles("vv"), e.Row)
        End If
    End Sub


    ' Обработчик для форматирования ячеек
    Private Sub FormatGridRow(ByVal sender As Object, ByVal e As DataGridFormatCellEventArgs)
        ' Raised by each FormattableTextBoxColumn, so e.Column is 1 or more and the checkbox
        ' column never comes here. Selected rows keep default painting. The branches are tried in
        ' order, so a ticked row is greyed even when its amounts are negative.
        If DgP.IsSelected(e.Row) Then
            Return
        End If
        ' Column 0 of DgP is the tick; every text cell of a ticked row gets the disabled brushes.
        If (e.Column > 0 And DgP(e.Row, 0)) Then
            e.BackBrush = Me.disabledBackBrush
            e.ForeBrush = Me.disabledTextBrush
        ElseIf DgP.CaptionText = "Выбор поправок" AndAlso (DgP(e.Row, 3) < 0 Or DgP(e.Row, 4) < 0) Then
            e.BackBrush = Brushes.MistyRose
            e.ForeBrush = Brushes.Tomato
        ElseIf (e.Column > 0 And e.Row = DgP.CurrentRowIndex) Then
            e.BackBrush = Me.currentRowBackBrush
            e.TextFont = Me.currentRowFont
            e.UseBaseClassDrawing = False
        ElseIf e.Column > 2 Then
            e.BackBrush = Brushes.Beige
        End If
    End Sub

    ''' <summary>
    ''' Keeps DgBB's current cell off the hidden key columns 0 to 4 (part, shifr, nomer, n_tab, kod,
    ''' all width 0). Moving left from column 5 lands on column 4 and wraps to the last visible
    ''' column of the previous row; on row 0, or on column 0, it jumps to column 5, the first
    ''' visible one. The last column depends on the layout TreeIzm built: parts 1 and 2 use the
    ''' indicator layout ending at mat, index 10, and part 3 uses the analogue layout ending at rab,
    ''' index 8.
    ''' </summary>
    Private Sub dgBB_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DgBB.CurrentCellChanged
        Dim ncCell As DataGridCell
        If (DgBB.Item(DgBB.CurrentRowIndex, 0) = 1) Or (DgBB.Item(DgBB.CurrentRowIndex, 0) = 2) Then
            ncCell = DgBB.CurrentCell
            If (ncCell.ColumnNumber = 4) And DgBB.CurrentRowIndex <> 0 Then
                ' Example: current cell (3, 4) becomes (2, 10).
                DgBB.CurrentCell = New DataGridCell(DgBB.CurrentRowIndex - 1, 10)
            ElseIf ((DgBB.CurrentCell.ColumnNumber = 4) Or (DgBB.CurrentCell.ColumnNumber = 0)) Then
                DgBB.CurrentCell = New DataGridCell(DgBB.CurrentRowIndex, 5)
            End If
        Else
            ncCell = DgBB.CurrentCell
            If (ncCell.ColumnNumber = 4) And DgBB.CurrentRowIndex <> 0 Then
                ' Analogue layout: columns 0 to 7 plus rab at index 8, so (3, 4) becomes (2, 8).
                DgBB.CurrentCell = New DataGridCell(DgBB.CurrentRowIndex - 1, 8)
            ElseIf ((DgBB.CurrentCell.ColumnNumber = 4) Or (DgBB.CurrentCell.ColumnNumber = 0)) Then
                DgBB.CurrentCell = New DataGridCell(DgBB.CurrentRowIndex, 5)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hooked to cm in MakeDG, so it runs whenever the current DgBB row changes, and reloads DgP
    ''' with that row's poprav rows (part 1) or analogue elements (part 3).
    ''' </summary>
    Private Sub Position_Changed(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim bm As BindingManagerBase
        ' While TreeIzm refills the unbound grid, it reloads DgP itself.
        If DgBB.DataSource Is Nothing Then Exit Sub
        ' Before the reload, the pending DgP edit is committed and the current row's tick is
        ' cleared, with the current cell moved off the checkbox and the row repainted; the reload
        ' below then clears the whole table anyway.
        If Me.DgP.Visible AndAlso Me.DgP.CurrentRowIndex <> -1 Then
            DgP.EndEdit(CurrentColumn(DgP), DgP.CurrentRowIndex, False)
            DgP.CurrentRowIndex = DgP.CurrentRowIndex
            DgP.Item(DgP.CurrentRowIndex, 0) = False
            DgP.CurrentCell = New DataGridCell(DgP.CurrentRowIndex, 1)
            Call RefreshRow(DgP.CurrentRowIndex)
        End If
        ' With no visible DgBB rows the reload is skipped and DgP visibility is decided from the
        ' list it already holds.
        If DgBB.VisibleRowCount > 0 Then
            If (DgBB.Item(DgBB.CurrentRowIndex, 0) = 1) Then
                ' The hidden DgBB columns 1 to 4 (shifr, nomer, n_tab, kod) feed modaP's four
                ' parameters in the order MakeDG declared them.
                modaP.SelectCommand.Parameters(0).Value = DgBB(DgBB.CurrentRowIndex, 1)
                modaP.SelectCommand.Parameters(1).Value = DgBB(DgBB.CurrentRowIndex, 2)
                modaP.SelectCommand.Parameters(2).Value = DgBB(DgBB.CurrentRowIndex, 3)
                modaP.SelectCommand.Parameters(3).Value = DgBB(DgBB.CurrentRowIndex, 4)
                Try
                    ' DgP is unbound while its table is cleared and refilled, then bound again to
                    ' mdv, the default view of that table. An exception in this block is caught
                    ' and ignored.
                    DgP.DataSource = Nothing
                    mdsP.Tables(0).Clear()
                    modaP.Fill(mdsP, "poprav")
                    RC.MSmNewR_Click(mdsP.Tables("poprav"), "")
                    DgP.DataSource = mdv
                Catch
                End Try
            ElseIf (DgBB.Item(DgBB.CurrentRowIndex, 0) = 3) Then
                ' For an analogue row, kod (column 4) picks which poprav_analog_0 measure is
                ' returned as itogo: 1 objem, 2 plos, 3 poset. Any other kod leaves strSQL with
                ' the text it last held.
                If (DgBB.Item(DgBB.CurrentRowIndex, 4) = 1) Then
                    strSQL = "SELECT o.obosn,o.kod9,o.o_name,r.objem as itogo FROM poprav_analog o INNER JOIN poprav_analog_0 r ON " & _
                    "o.kod_analog=r.kod_analog AND o.kod9=r.kod9 WHERE (o.kod_analog = ?) ORDER BY o.kod9"
                ElseIf (DgBB.Item(DgBB.CurrentRowIndex, 4) = 2) Then
                    strSQL = "SELECT o.obosn,o.kod9,o.o_name,r.plos as itogo FROM poprav_analog o INNER JOIN poprav_analog_0 r ON " & _
                    "o.kod_analog=r.kod_analog AND o.kod9=r.kod9 WHERE (o.kod_analog = ?) ORDER BY o.kod9"
                ElseIf (DgBB.Item(DgBB.CurrentRowIndex, 4) = 3) Then
                    strSQL = "SELECT o.obosn,o.kod9,o.o_name,r.poset as itogo FROM poprav_analog o INNER JOIN poprav_analog_0 r ON " & _
                    "o.kod_analog=r.kod_analog AND o.kod9=r.kod9 WHERE (o.kod_analog = ?) ORDER BY o.kod9"
                End If
                ' The kod_analog parameter is not set here; it keeps the n_tab value TreeIzm gave
                ' it when the group was opened, so from row to row only the measure column
                ' changes.
                modaPA.SelectCommand.CommandText = strSQL
                Try
                    DgP.DataSource = Nothing
                    mdsP.Tables(1).Clear()
                    ' Elements load only for rows whose nomer (column 2) is 1; otherwise the table
                    ' stays empty and DgP is hidden below.
                    If (DgBB.Item(DgBB.CurrentRowIndex, 2) = 1) Then
                        modaPA.Fill(mdsP, "poprav_analog")
                        RC.MSmNewR_Click(mdsP.Tables("poprav_analog"), DgBB.Item(DgBB.CurrentRowIndex, 4).ToString)
                    End If
                    DgP.DataSource = mdvA
                Catch
                End Try
            Else
                ' Any other part leaves DgP as TreeIzm set it; TreeIzm hides DgP for groups
                ' outside parts 1 and 3.
                Exit Sub
            End If
        End If
        ' With rows, DgP starts on row 0 at column 1, the first text column, and is shown; an
        ' empty list hides it.
        bm = Me.BindingContext(DgP.DataSource)
        If bm.Count > 0 Then
            DgP.CurrentRowIndex = 0
            DgP.CurrentCell = New DataGridCell(0, 1)
            Me.DgP.Visible = True
        Else
            Me.DgP.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Runs on every DgP current-cell change. The mouse position is hit-tested only to check its
    ''' row against the list count; HitTest gives −1 off the cells, which passes. A ticked row keeps
    ''' the current cell on its checkbox, column 0. Setting afterCurrentCellChanged lets the next
    ''' dgP_Click toggle the tick.
    ''' </summary>
    Private Sub dgP_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DgP.CurrentCellChanged
        Dim bm As BindingManagerBase
        Dim hInfo As DataGrid.HitTestInfo
        Dim p As System.Drawing.Point = DgP.PointToClient(MousePosition)
        hInfo = DgP.HitTest(p)
        bm = Me.BindingContext(DgP.DataSource, DgP.DataMember)
        If DgP.CurrentRowIndex < bm.Count And hInfo.Row < bm.Count Then
            If DgP.Item(DgP.CurrentRowIndex, 0) Then
                Me.DgP.CurrentCell = New DataGridCell(DgP.CurrentRowIndex, 0)
            End If
            afterCurrentCellChanged = True
        End If
    End Sub

    ''' <summary>
    ''' A click toggles a tick only when it lands on a column 0 cell and the current cell changed
    ''' just before, as on the first click into another row. The flag is cleared after every click,
    ''' so a second click on the same cell does not toggle again here.
    ''' </summary>
    Private Sub dgP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DgP.Click
        Dim bm As BindingManagerBase
        Dim hInfo As DataGrid.HitTestInfo
        Dim p As System.Drawing.Point = DgP.PointToClient(MousePosition)
        hInfo = DgP.HitTest(p)
        If DgP.DataSource Is Nothing Then
            Exit Sub
        End If
        bm = Me.BindingContext(DgP.DataSource, DgP.DataMember)
        If afterCurrentCellChanged And hInfo.Row < bm.Count And hInfo.Type = DataGrid.HitTestType.Cell And hInfo.Column = 0 Then
            ' Example: a click on row 2's checkbox flips False to True, and RefreshRow repaints
            ' that row's text columns in the disabled colours.
            DgP.Item(hInfo.Row, 0) = Not (DgP.Item(hInfo.Row, 0))
            RefreshRow(hInfo.Row)
        End If
        afterCurrentCellChanged = False
    End Sub

    ''' <summary>
    ''' Shows the full name of the hovered DgBB row (column 6, namer) as a tooltip. hitRow keeps the
    ''' tip from being reset while the mouse stays on one row; a row with an empty name sets it to
    ''' −1 and leaves the tip off.
    ''' </summary>
    Private Sub dgBB_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DgBB.MouseMove
        Dim bm As BindingManagerBase
        Dim hInfo As DataGrid.HitTestInfo
        Dim hText As String
        hInfo = Me.DgBB.HitTest(New Point(e.X, e.Y))
        If DgBB.DataSource Is Nothing Then
            Exit Sub
        End If
        bm = Me.BindingContext(DgBB.DataSource, DgBB.DataMember)
        If hInfo.Row < bm.Count AndAlso hInfo.Type = DataGrid.HitTestType.Cell AndAlso hInfo.Row <> hitRow Then
            If toolTip1 IsNot Nothing AndAlso toolTip1.Active Then
                toolTip1.Active = False
            End If
            hText = ""
            hText = DgBB(hInfo.Row, 6).ToString
            If hText <> "" Then
                hitRow = hInfo.Row
                toolTip1.SetToolTip(DgBB, hText)
                toolTip1.Active = True
            Else
                Me.hitRow = -1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps at most one DgBB row selected: a left click on a row header unselects every row, makes
    ''' the clicked row current, which raises Position_Changed through cm, and selects it; any other
    ''' click just clears the selection.
    ''' </summary>
    Private Sub DgBB_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DgBB.MouseUp
        Dim bm As BindingManagerBase
        Dim hInfo As DataGrid.HitTestInfo
        hInfo = Me.DgBB.HitTest(New Point(e.X, e.Y))
        If DgBB.DataSource Is Nothing Then
            Exit Sub
        End If
        bm = DgBB.BindingContext(DgBB.DataSource, DgBB.DataMember)
        If e.Button = MouseButtons.Left AndAlso hInfo.Type = DataGrid.HitTestType.RowHeader Then
            For i As Integer = 0 To bm.Count - 1
                DgBB.UnSelect(i)
            Next
            If hInfo.Row < bm.Count Then
                DgBB.CurrentRowIndex = hInfo.Row
                DgBB.Select(hInfo.Row)
            End If
        Else
            For i As Integer = 0 To bm.Count - 1
                DgBB.UnSelect(i)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same tooltip scheme as dgBB_MouseMove, for DgP, using column 2, which is prim in the poprav
    ''' layout and o_name in the analogue one. Both handlers share hitRow.
    ''' </summary>
    Private Sub DgP_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DgP.MouseMove
        Dim bm As BindingManagerBase
        Dim hInfo As DataGrid.HitTestInfo
        Dim hText As String
        hInfo = Me.DgP.HitTest(New Point(e.X, e.Y))
        If DgP.DataSource Is Nothing Then
            Exit Sub
        End If
        bm = Me.BindingContext(DgP.DataSource)
        If hInfo.Row < bm.Count AndAlso hInfo.Type = DataGrid.HitTestType.Cell AndAlso hInfo.Row <> hitRow Then
            If toolTip1 IsNot Nothing AndAlso toolTip1.Active Then
                toolTip1.Active = False
            End If
            hText = ""
            hText = DgP(hInfo.Row, 2).ToString
            If hText <> "" Then
                hitRow = hInfo.Row
                toolTip1.SetToolTip(DgP, hText)
                toolTip1.Active = True
            Else
                Me.hitRow = -1
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shows the given tree node. Node tags are a letter plus numbers: P part, H shifr, S nomer, O
    ''' otdel, R razdel, T group (n_tab); under P3 the children are T tags of the form
    ''' T&lt;n_tab&gt;.&lt;nomer&gt;. A T node loads its rows into DgBB and the current row's poprav
    ''' rows or elements into DgP; any other node fills ListBB with its children and, on the first
    ''' visit, adds them to the tree. Several tree events call it, so it can run more than once for
    ''' one user action.
    ''' </summary>
    Private Sub TreeIzm(ByVal selNode As TreeNode)
        Dim bChild As Boolean = False
        Dim bm As BindingManagerBase
        Dim sTypeShifr, sPart, sNomer, nomB As Byte
        Dim sShifr As Short
        ' Pending grid edits are committed first, since both grids may be rebound or hidden below.
        If Me.DgBB.Visible AndAlso Me.DgBB.CurrentRowIndex <> -1 Then
            DgBB.EndEdit(CurrentColumn(DgBB), DgBB.CurrentRowIndex, False)
            DgBB.CurrentRowIndex = DgBB.CurrentRowIndex
            ' Setting the current row opens the cell editor again, and Mono shows it over the grid
            ' when the grid is shown for a later group: it is closed before either branch below
            ' can hide the grid.
            DgBB.EndEdit(CurrentColumn(DgBB), DgBB.CurrentRowIndex, False)
        End If
        If Me.DgP.Visible AndAlso Me.DgP.CurrentRowIndex <> -1 Then
            DgP.EndEdit(CurrentColumn(DgP), DgP.CurrentRowIndex, False)
            DgP.CurrentRowIndex = DgP.CurrentRowIndex
            DgP.Item(DgP.CurrentRowIndex, 0) = False
            DgP.CurrentCell = New DataGridCell(DgP.CurrentRowIndex, 1)
            Call RefreshRow(DgP.CurrentRowIndex)
            ' Likewise for the editor that the current cell opened.
            DgP.EndEdit(CurrentColumn(DgP), DgP.CurrentRowIndex, False)
        End If
        If Mid(selNode.Tag, 1, 1) = "T" Then
            ' Coming from the list view, the grid panel replaces ListBB; toolbar button 2 is
            ' enabled only while a group is shown.
            If Me.DgBB.Visible = True Then
            Else
                Me.TBarBB.Buttons(2).Enabled = True
                Me.Sp2BB.Visible = True
                Me.ListBB.Visible = False
                Me.TNaim.Visible = True
            End If
            ' A T node not directly under a root sits five levels down (T, R, O, S, H, P), and its
            ' query keys are read from those ancestors' tags.
            If Mid(selNode.Parent.Tag, 1, 1) <> "P" Then
                Try
                    ' Mono's grid fails when its emptied list gets a first row: it is bound again
                    ' after the fill.
                    DgBB.DataSource = Nothing
                    mdtBB.Clear()
                    ' Example: P1, H5, S2, O1, R3, T12 gives part 1, shifr 5, nomer 2, n_tab 12,
                    ' bound to modaBB as part, shifr, nomer, n_tab. sPart here holds the H node's
                    ' number and sShifr the T node's; otdel and razdel only shape the tree and are
                    ' not queried.
                    sPart = CByte(Mid(selNode.Parent.Parent.Parent.Parent.Tag, 2))
                    sNomer = CByte(Mid(selNode.Parent.Parent.Parent.Tag, 2))
                    sShifr = CShort(Mid(selNode.Tag, 2))
                    sTypeShifr = CByte(Mid(selNode.Parent.Parent.Parent.Parent.Parent.Tag, 2))
                    modaBB.SelectCommand.Parameters(0).Value = sTypeShifr
                    modaBB.SelectCommand.Parameters(1).Value = sPart
                    modaBB.SelectCommand.Parameters(2).Value = sNomer
                    modaBB.SelectCommand.Parameters(3).Value = sShifr
                    modaBB.Fill(mdtBB)
                    RC.MSmNewR_Click(mdtBB, "")
                    ' DgBB's caption marks which column layout is in place. Switching back from
                    ' the analogue layout (columns 0 to 7 plus rab at 8) removes rab at index 8
                    ' and appends itogo, rab and mat, restoring the indices 8, 9 and 10 that
                    ' dgBB_CurrentCellChanged expects.
                    If Me.DgBB.CaptionText <> "Выбор показателя" Then
                        Me.DgBB.TableStyles(0).GridColumnStyles.RemoveAt(8)
                        Dim newColumn1 As New DataGridTextBoxColumn
                        newColumn1.MappingName = "itogo"
                        newColumn1.HeaderText = "Всего, руб.  '"
                        newColumn1.Width = 70
                        newColumn1.Alignment = HorizontalAlignment.Right
                        Me.DgBB.TableStyles(0).GridColumnStyles.Add(newColumn1)
                        Dim newColumn2 As New DataGridTextBoxColumn
                        newColumn2.MappingName = "rab"
                        newColumn2.HeaderText = "(работа)  '"
                        newColumn2.Width = 65
                        newColumn2.Alignment = HorizontalAlignment.Right
                        Me.DgBB.TableStyles(0).GridColumnStyles.Add(newColumn2)
                        Dim newColumn3 As New DataGridTextBoxColumn
                        newColumn3.MappingName = "mat"
                        newColumn3.HeaderText = "(материалы)  '"
                        newColumn3.Width = 80
                        newColumn3.Alignment = HorizontalAlignment.Right
                        Me.DgBB.TableStyles(0).GridColumnStyles.Add(newColumn3)
                        Me.DgBB.CaptionText = "Выбор показателя"
                    End If
                    ' Binding again also binds the columns added above, which Mono's grid
                    ' leaves out otherwise.
                    DgBB.DataSource = mdtBB
                Catch
                End Try
                ' Only part 1 has poprav rows. With rows, DgP is loaded for DgBB's current row
                ' after the rebind; an empty group passes 0 for all four parameters.
                If sTypeShifr = 1 Then
                    Try
                        DgP.DataSource = Nothing
                        mdsP.Tables(0).Clear()
                        If mdtBB.Rows.Count > 0 Then
                            modaP.SelectCommand.Parameters(0).Value = DgBB(DgBB.CurrentRowIndex, 1)
                            modaP.SelectCommand.Parameters(1).Value = DgBB(DgBB.CurrentRowIndex, 2)
                            modaP.SelectCommand.Parameters(2).Value = DgBB(DgBB.CurrentRowIndex, 3)
                            modaP.SelectCommand.Parameters(3).Value = DgBB(DgBB.CurrentRowIndex, 4)
                        Else
                            modaP.SelectCommand.Parameters(0).Value = 0
                            modaP.SelectCommand.Parameters(1).Value = 0
                            modaP.SelectCommand.Parameters(2).Value = 0
                            modaP.SelectCommand.Parameters(3).Value = 0
                        End If
                        modaP.Fill(mdsP, "poprav")
                        RC.MSmNewR_Click(mdsP.Tables("poprav"), "")
                        DgP.DataSource = mdv
                        DgP.CaptionText = "Выбор поправок"
                    Catch
                    End Try
                    bm = Me.BindingContext(DgP.DataSource)
                    If bm.Count > 0 Then
                        Me.DgP.Visible = True
                        ' prim takes what the other columns leave; DgP_SizeChanged applies the
                        ' same rule on resize.
                        Me.DgP.TableStyles("poprav").GridColumnStyles("prim").Width = Me.DgP.Width - 325
                    Else
                        Me.DgP.Visible = False
                    End If
                Else
                    Me.DgP.Visible = False
                End If
                ' Toolbar buttons 5 and 6 are hidden for part 1 and shown for the other parts and
                ' for analogue groups.
                If sTypeShifr = 1 Then
                    Me.TBarBB.Buttons(5).Visible = False
                    Me.TBarBB.Buttons(6).Visible = False
                Else
                    Me.TBarBB.Buttons(5).Visible = True
                    Me.TBarBB.Buttons(6).Visible = True
                End If
                ' Same width rule that DgBB_SizeChanged applies under the indicator caption.
                Me.DgBB.TableStyles("obosn").GridColumnStyles("namer").Width = Me.DgBB.Width - 410
            Else
                ' A T node directly under P3 is an analogue group: part 3, shifr 1, and nomer and
                ' n_tab split from the tag at the dot. Example: "T12.1" has the dot at index 3, so
                ' Mid(tag, 5) gives nomer 1 and Mid(tag, 2, 2) gives n_tab 12.
                Try
                    DgBB.DataSource = Nothing
                    mdtBB.Clear()
                    sTypeShifr = 3
                    sPart = 1
                    nomB = CStr(selNode.Tag).IndexOf(".")
                    sNomer = CShort(Mid(selNode.Tag, nomB + 2))
                    sShifr = CShort(Mid(selNode.Tag, 2, nomB - 1))
                    modaBB.SelectCommand.Parameters(0).Value = sTypeShifr
                    modaBB.SelectCommand.Parameters(1).Value = sPart
                    modaBB.SelectCommand.Parameters(2).Value = sNomer
                    modaBB.SelectCommand.Parameters(3).Value = sShifr
                    modaBB.Fill(mdtBB)
                    RC.MSmNewR_Click(mdtBB, "")
                    ' Switching to the analogue layout removes itogo, rab and mat from the top
                    ' down (indices 10, 9, 8) so the lower indices stay valid, then appends one
                    ' rab column headed as the total, leaving it at index 8.
                    If Me.DgBB.CaptionText <> "Выбор типа аналога" Then
                        Me.DgBB.TableStyles(0).GridColumnStyles.RemoveAt(10)
                        Me.DgBB.TableStyles(0).GridColumnStyles.RemoveAt(9)
                        Me.DgBB.TableStyles(0).GridColumnStyles.RemoveAt(8)
                        Dim newColumn2 As New DataGridTextBoxColumn
                        newColumn2.MappingName = "rab"
                        newColumn2.HeaderText = "Всего, руб."
                        newColumn2.Alignment = HorizontalAlignment.Right
                        Me.DgBB.TableStyles(0).GridColumnStyles.Add(newColumn2)
                        Me.DgBB.CaptionText = "Выбор типа аналога"
                    End If
                    DgBB.DataSource = mdtBB
                Catch ex As Exception
                    ' Unlike the indicator branch, a failure here is shown to the user.
                    MessageBox.Show(ex.ToString)
                End Try
                Try
                    DgP.DataSource = Nothing
                    mdsP.Tables(1).Clear()
                    ' Elements exist only for nomer 1; the command text is reset to the objem
                    ' variant and kod_analog is set to the group's n_tab, the value
                    ' Position_Changed later keeps.
                    If sNomer = 1 Then
                        strSQL = "SELECT o.obosn,o.kod9,o.o_name,r.objem as itogo FROM poprav_analog o INNER JOIN poprav_analog_0 r ON " _
                        & "o.kod_analog=r.kod_analog AND o.kod9=r.kod9 WHERE (o.kod_analog = ?) ORDER BY o.kod9"
                        modaPA.SelectCommand.CommandText = strSQL
                        modaPA.SelectCommand.Parameters(0).Value = sShifr
                        modaPA.Fill(mdsP, "poprav_analog")
                        RC.MSmNewR_Click(mdsP.Tables("poprav_analog"), "1")
                    End If
                    DgP.DataSource = mdvA
                    DgP.CaptionText = "Выбор элементов для замены"
                Catch
                End Try
                bm = Me.BindingContext(DgP.DataSource)
                If bm.Count > 0 Then
                    Me.DgP.Visible = True
                    Me.DgP.TableStyles("poprav_analog").GridColumnStyles("o_name").Width = Me.DgP.Width - 240
                Else
                    Me.DgP.Visible = False
                End If
                Me.TBarBB.Buttons(5).Visible = True
                Me.TBarBB.Buttons(6).Visible = True
                Me.DgBB.TableStyles("obosn").GridColumnStyles("namer").Width = Me.DgBB.Width - 270
            End If
            ' The grid opens on row 0 at column 5, the first visible column, and DgP on its first
            ' text column.
            Me.DgBB.Visible = True
            Me.DgBB.CurrentCell = New DataGridCell(0, 5)
            Me.DgBB.CurrentRowIndex = 0
            If Me.DgP.Visible Then
                Me.DgP.CurrentCell = New DataGridCell(0, 1)
                Me.DgP.CurrentRowIndex = 0
            End If
        Else
            ' Any non-T node switches to the list view and hides both grids.
            Me.TBarBB.Buttons(2).Enabled = False
            Me.TBarBB.Buttons(5).Visible = False
            Me.TBarBB.Buttons(6).Visible = False
            Me.Sp2BB.Visible = False
            Me.ListBB.Visible = True
            Me.DgBB.Visible = False
            Me.DgP.Visible = False
            Me.TNaim.Visible = False
            ' The "*" placeholder marks children not yet loaded; it is cleared and bChild set so
            ' the rows below also become tree nodes. ListBB is refilled on every visit.
            If selNode.FirstNode.Text = "*" Then
                selNode.Nodes.Clear()
                bChild = True
            End If
            ' Each prefix queries structura one level down, filtered by the numbers in the tags
            ' above. The numbers pass through CByte, so only values 0 to 255 reach the SQL text; a
            ' larger or non-numeric tag makes CByte throw before any query runs.
            If Mid(selNode.Tag, 1, 1) = "P" Then
                If selNode.Tag = "P3" Then
                    ' P3 lists analogue groups directly, keeping nomer in each row to build the
                    ' T<n_tab>.<nomer> tags below.
                    strSQL = "Select nomer,n_tab as kkey,naim as txt from structura where part=3 group by nomer,otdel,n_tab,naim order by nomer,otdel,n_tab"
                Else
                    strSQL = "Select shifr as kkey,n_shifr as txt from structura where part=" & _
                    CByte(Mid(selNode.Tag, 2)).ToString & " group by shifr,n_shifr order by shifr"
                End If
            ElseIf Mid(selNode.Tag, 1, 1) = "H" Then
                strSQL = "Select nomer as kkey,n_nomer as txt from structura where part=" & CByte(Mid(selNode.Parent.Tag, 2)).ToString & _
                    " and shifr=" & CByte(Mid(selNode.Tag, 2)).ToString & " group by nomer,n_nomer order by nomer"
            ElseIf Mid(selNode.Tag, 1, 1) = "S" Then
                strSQL = "Select otdel as kkey,n_otdel as txt from structura where part=" & CByte(Mid(selNode.Parent.Parent.Tag, 2)).ToString & " and shifr=" & CByte(Mid(selNode.Parent.Tag, 2)).ToString & _
                    "and nomer=" & CByte(Mid(selNode.Tag, 2)).ToString & _
                " group by otdel,n_otdel order by otdel"
            ElseIf Mid(selNode.Tag, 1, 1) = "O" Then
                strSQL = "Select razdel as kkey,n_razdel as txt from structura where part=" & CByte(Mid(selNode.Parent.Parent.Parent.Tag, 2)).ToString & _
                " and shifr=" & CByte(Mid(selNode.Parent.Parent.Tag, 2)).ToString & "and nomer=" & CByte(Mid(selNode.Parent.Tag, 2)).ToString & _
                    " and otdel=" & CByte(Mid(selNode.Tag, 2)).ToString & _
                " group by razdel,n_razdel order by razdel"
            ElseIf Mid(selNode.Tag, 1, 1) = "R" Then
                strSQL = "Select n_tab as kkey,naim as txt from structura where part=" & CByte(Mid(selNode.Parent.Parent.Parent.Parent.Tag, 2)).ToString & _
                " and shifr=" & CByte(Mid(selNode.Parent.Parent.Parent.Tag, 2)).ToString & "and nomer=" & CByte(Mid(selNode.Parent.Parent.Tag, 2)).ToString & _
                    " and otdel=" & CByte(Mid(selNode.Parent.Tag, 2)).ToString & " and razdel=" & CByte(Mid(selNode.Tag, 2)).ToString & _
                " group by n_tab,naim order by n_tab"
            End If
            ' A new adapter is made for each visit; a failed fill is ignored and leaves an empty
            ' list.
            Dim msmda As New OleDbDataAdapter(strSQL, "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & rssPath)
            Dim mdt As New DataTable
            Dim datarow As DataRow
            Try
                msmda.Fill(mdt)
            Catch exs As Exception
            End Try
            Me.ListBB.Columns.Clear()
            Me.ListBB.Clear()
            Me.ListBB.BeginUpdate()
            Dim nPref, nText As String
            ' nPref is the tag letter of the child level and nText the list header; both are set
            ' inside the loop, so a query with no rows keeps "T" and "Наименование".
            nPref = "T" : nText = "Наименование"
            For Each datarow In mdt.Rows
                If Mid(selNode.Tag, 1, 1) = "P" Then
                    If selNode.Tag = "P3" Then
                        nPref = "T" : nText = "Наименование"
                    Else
                        nPref = "H" : nText = "Виды работ"
                    End If
                ElseIf Mid(selNode.Tag, 1, 1) = "H" Then
                    nPref = "S" : nText = "Разделы"
                ElseIf Mid(selNode.Tag, 1, 1) = "S" Then
                    nPref = "O" : nText = "Подразделы"
                ElseIf Mid(selNode.Tag, 1, 1) = "O" Then
                    nPref = "R" : nText = "Параграфы"
                ElseIf Mid(selNode.Tag, 1, 1) = "R" Then
                    nPref = "T" : nText = "Группы"
                End If
                If bChild Then
                    Dim node As TreeNode
                    node = selNode.Nodes.Add(datarow("txt").ToString)
                    If selNode.Tag = "P3" Then
                        node.Tag = nPref & datarow("kkey").ToString & "." & datarow("nomer").ToString
                    Else
                        node.Tag = nPref & datarow("kkey").ToString
                    End If
                    ' Non-group children get their own "*" placeholder so they can be expanded; T
                    ' children are leaves with selected image 7. Under P3 the image follows nomer:
                    ' 5 for 1, 8 for 2.
                    If nPref <> "T" Then
                        node.Nodes.Add("*")
                        node.ImageIndex = 5
                        node.SelectedImageIndex = 5
                    Else
                        If selNode.Tag = "P3" Then
                            If datarow("nomer") = 1 Then
                                node.ImageIndex = 5
                            ElseIf datarow("nomer") = 2 Then
                                node.ImageIndex = 8
                            End If
                        Else
                            node.ImageIndex = 5
                        End If
                        node.SelectedImageIndex = 7
                    End If

                End If
                Dim viItem As ListViewItem
                viItem = New ListViewItem(datarow("txt").ToString)


                If selNode.Tag = "P3" Then
                    If datarow("nomer") = 1 Then
                        viItem.ImageIndex = 5
                    ElseIf datarow("nomer") = 2 Then
                        viItem.ImageIndex = 8
                    End If
                Else
                    viItem.ImageIndex = 5
                End If
                ' List items carry the same tag as the matching tree node, which
                ' ListBB_DoubleClick uses to find that node.
                If selNode.Tag = "P3" Then
                    viItem.Tag = nPref & datarow("kkey").ToString & "." & datarow("nomer").ToString
                Else
                    viItem.Tag = nPref & datarow("kkey").ToString
                End If
                Me.ListBB.Items.Add(viItem)
            Next
            ' The single column spans the list width minus 4, the rule ListBB_SizeChanged keeps.
            Me.ListBB.Columns.Add(nText, Me.ListBB.Width - 4, HorizontalAlignment.Center)
            Me.ListBB.EndUpdate()
            ' Root nodes and deeper nodes get different selected images once their contents are
            ' listed.
            If Mid(selNode.Tag, 1, 1) = "P" Then
                selNode.SelectedImageIndex = 4
            Else
                selNode.SelectedImageIndex = 6
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds the adapters, tables, views and table styles every other method relies on. Each
    ''' adapter is filled once with all parameters 0 so its table gets its columns from the query
    ''' result before any group is chosen; later fills clear the rows and keep these columns.
    ''' Exceptions in both fill blocks are caught and ignored.
    ''' </summary>
    Private Sub MakeDG()
        ' Initialize the brushes and font used for painting the cells
        Me.hitRow = -1
        toolTip1 = New System.Windows.Forms.ToolTip
        toolTip1.InitialDelay = 300
        ' add event to show tooltip
        AddHandler DgBB.MouseMove, New MouseEventHandler(AddressOf dgBB_MouseMove)
        ' Brushes and font used by FormatGridRow.
        Me.disabledBackBrush = New SolidBrush(SystemColors.InactiveCaptionText)
        Me.disabledTextBrush = New SolidBrush(SystemColors.GrayText)
        Me.currentRowFont = New Font(Me.DgP.Font.Name, Me.DgP.Font.Size, FontStyle.Bold)
        Me.currentRowBackBrush = Brushes.DeepSkyBlue
        ' Rows for one group; the four ? placeholders are positional, so the parameters below must
        ' be added in this order.
        strSQL = "Select o.part,o.shifr,o.nomer,o.n_tab,o.kod,o.Obosn,o.Namer,o.Ed_izm,r.Rab,r.Mat From obosn o INNER JOIN obosn_0 r ON " & _
        "o.part=r.part AND o.shifr=r.shifr AND o.nomer=r.nomer AND o.n_tab=r.n_tab AND o.kod=r.kod Where (o.part=?) and (o.shifr=?) and " & _
        "(o.nomer=?) and (o.n_tab=?) order by o.kod"
        modaBB = New OleDbDataAdapter(strSQL, "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & rssPath)
        ' Настраиваем параметры:
        modaBB.SelectCommand.Parameters.Add("part", OleDbType.SmallInt, 0, "part")
        modaBB.SelectCommand.Parameters.Add("shifr", OleDbType.SmallInt, 0, "shifr")
        modaBB.SelectCommand.Parameters.Add("nomer", OleDbType.SmallInt, 0, "nomer")
        modaBB.SelectCommand.Parameters.Add("n_tab", OleDbType.SmallInt, 0, "n_tab")

        Try
            modaBB.SelectCommand.Parameters(0).Value = 0
            modaBB.SelectCommand.Parameters(1).Value = 0
            modaBB.SelectCommand.Parameters(2).Value = 0
            modaBB.SelectCommand.Parameters(3).Value = 0
            ' The table name "obosn" matches the TSobosn style's MappingName, so DgBB applies that
            ' style.
            mdtBB.TableName = "obosn"
            modaBB.Fill(mdtBB)
            ' itogo is not in the query; it is added as an Int32 column so the itogo grid column
            ' has a field to map to.
            Dim itogoColumn As New DataColumn("itogo")
            itogoColumn.DataType = Type.GetType("System.Int32")
            mdtBB.Columns.Add(itogoColumn)
            Me.DgBB.DataSource = mdtBB
            Me.DgBB.CaptionText = "Выбор показателя"
            ' TNaim follows the current DgBB row's name through the same binding context.
            Me.TNaim.DataBindings.Add(New Binding("Text", mdtBB, "Namer"))
            ' TreeIzm rebinds the same mdtBB object, so this CurrencyManager, looked up by that
            ' object, stays the one DgBB uses and keeps raising Position_Changed.
            cm = CType(Me.BindingContext(DgBB.DataSource), CurrencyManager)
            AddHandler cm.PositionChanged, New EventHandler(AddressOf Position_Changed)
        Catch ex As Exception

        End Try
        ' настраиваем таблицу OBOSN
        Dim TSobosn As New DataGridTableStyle()
        ' Columns 0 to 4 (part, shifr, nomer, n_tab, kod) have width 0: hidden, yet read by index
        ' in the handlers, e.g. DgBB(row, 1) to DgBB(row, 4) in Position_Changed. Visible columns
        ' start at index 5 (obosn), with namer at 6.
        TSobosn.MappingName = "obosn"
        ' part
        Dim txtTextColumn As New DataGridTextBoxColumn()
        txtTextColumn.MappingName = "part"
        txtTextColumn.Width = 0
        TSobosn.GridColumnStyles.Add(txtTextColumn)
        ' shifr
        Dim TextColumn As New DataGridTextBoxColumn()
        TextColumn.MappingName = "shifr"
        TextColumn.Width = 0
        TSobosn.GridColumnStyles.Add(TextColumn)
        ' nomer
        Dim NTextColumn As New DataGridTextBoxColumn()
        NTextColumn.MappingName = "nomer"
        NTextColumn.Width = 0
        TSobosn.GridColumnStyles.Add(NTextColumn)
        ' n_tab
        Dim nTTextColumn As New DataGridTextBoxColumn()
        nTTextColumn.MappingName = "n_tab"
        nTTextColumn.Width = 0
        TSobosn.GridColumnStyles.Add(nTTextColumn)
        ' kod
        Dim kTextColumn As New DataGridTextBoxColumn()
        kTextColumn.MappingName = "kod"
        kTextColumn.Width = 0
        TSobosn.GridColumnStyles.Add(kTextColumn)
        ' Obosn
        Dim OTextColumn As New DataGridTextBoxColumn()
        OTextColumn.MappingName = "obosn"
        OTextColumn.HeaderText = "Шифр"
        OTextColumn.Width = 85
        TSobosn.GridColumnStyles.Add(OTextColumn)
        ' Namer
        Dim NamerTextColumn As New DataGridTextBoxColumn()
        NamerTextColumn.MappingName = "namer"
        NamerTextColumn.HeaderText = "Наименование"
        NamerTextColumn.Width = 225
        TSobosn.GridColumnStyles.Add(NamerTextColumn)
        ' Ed_izm
        Dim izmTextColumn As New DataGridTextBoxColumn()
        izmTextColumn.MappingName = "ed_izm"
        izmTextColumn.HeaderText = "Ед.изм."
        izmTextColumn.Width = 50
        TSobosn.GridColumnStyles.Add(izmTextColumn)
        ' itogo
        Dim iTextColumn As New DataGridTextBoxColumn()
        iTextColumn.MappingName = "itogo"
        iTextColumn.HeaderText = "Всего, руб.  '"
        iTextColumn.Alignment = HorizontalAlignment.Right
        iTextColumn.Width = 70
        TSobosn.GridColumnStyles.Add(iTextColumn)
        ' rab
        Dim rTextColumn As New DataGridTextBoxColumn()
        rTextColumn.MappingName = "rab"
        rTextColumn.HeaderText = "(работа)  '"
        rTextColumn.Alignment = HorizontalAlignment.Right
        rTextColumn.Width = 65
        TSobosn.GridColumnStyles.Add(rTextColumn)
        ' mat
        Dim mTextColumn As New DataGridTextBoxColumn()
        mTextColumn.MappingName = "mat"
        mTextColumn.HeaderText = "(материалы)  '"
        mTextColumn.Width = 80
        mTextColumn.Alignment = HorizontalAlignment.Right
        TSobosn.GridColumnStyles.Add(mTextColumn)

        Me.DgBB.TableStyles.Add(TSobosn)

        ' poprav rows for one DgBB row; the parameters shifr, nomer, n_tab and kod match the
        ' hidden DgBB columns 1 to 4.
        strSQL = "SELECT o.Obosn,o.Prim,r.Rab,r.Mat FROM poprav o INNER JOIN poprav_0 r ON o.shifr = r.shifr AND" & _
        " o.nomer = r.nomer AND o.n_tab = r.n_tab AND o.kod = r.kod AND o.n_koef = r.n_koef WHERE (o.shifr = ?) AND" & _
        " (o.nomer = ?) AND (o.n_tab = ?) AND (o.kod = ?) ORDER BY o.N_koef"
        modaP = New OleDbDataAdapter(strSQL, "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & rssPath)
        modaP.SelectCommand.Parameters.Add("shifr", OleDbType.SmallInt, 0, "shifr")
        modaP.SelectCommand.Parameters.Add("nomer", OleDbType.SmallInt, 0, "nomer")
        modaP.SelectCommand.Parameters.Add("n_tab", OleDbType.SmallInt, 0, "n_tab")
        modaP.SelectCommand.Parameters.Add("kod", OleDbType.Integer, 0, "kod")
        ' The default analogue query, with objem as itogo; Position_Changed and TreeIzm replace
        ' the command text to choose objem, plos or poset.
        strSQL = "SELECT o.obosn,o.kod9,o.o_name,r.objem as itogo FROM poprav_analog o INNER JOIN poprav_analog_0 r ON " _
            & "o.kod_analog=r.kod_analog AND o.kod9=r.kod9 WHERE (o.kod_analog = ?) ORDER BY o.kod9"
        modaPA = New OleDbDataAdapter(strSQL, "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & rssPath)
        modaPA.SelectCommand.Parameters.Add("kod_analog", OleDbType.SmallInt, 0, "kod_analog")
        ' v and vv are the tick columns, Boolean with default False; they are added after the
        ' first fill, and later Clear and Fill calls keep them, so refilled rows start unticked.
        Dim vColumn As New DataColumn("v")
        Dim vvColumn As New DataColumn("vv")
        vColumn.DataType = Type.GetType("System.Boolean")
        vColumn.DefaultValue = False
        vvColumn.DataType = Type.GetType("System.Boolean")
        vvColumn.DefaultValue = False
        Try
            modaP.SelectCommand.Parameters(0).Value = 0
            modaP.SelectCommand.Parameters(1).Value = 0
            modaP.SelectCommand.Parameters(2).Value = 0
            modaP.SelectCommand.Parameters(3).Value = 0
            Dim mdtr As New DataTable("poprav")
            modaP.Fill(mdtr)
            mdtr.Columns.Add(vColumn)
            ' poprav is added first and poprav_analog second: the code reaches them as
            ' mdsP.Tables(0) and (1), and the styles added below take the same indexes in
            ' DgP.TableStyles that BoolCellClicked reads.
            mdsP.Tables.Add(mdtr)
            modaPA.SelectCommand.Parameters(0).Value = 0
            mdtr = New DataTable("poprav_analog")
            modaPA.Fill(mdtr)
            mdtr.Columns.Add(vvColumn)
            mdsP.Tables.Add(mdtr)
            mdv = mdsP.Tables(0).DefaultView
            ' The views allow no new or deleted rows, so DgP shows no append row.
            mdv.AllowNew = False
            mdv.AllowDelete = False
            mdvA = mdsP.Tables(1).DefaultView
            mdvA.AllowNew = False
            mdvA.AllowDelete = False
            Me.DgP.DataSource = mdv
        Catch ex As Exception
        End Try
        ' настраиваем таблицу poprav
        Dim TSpoprav As New DataGridTableStyle()
        TSpoprav.MappingName = "poprav"
        ' Add a BoolCellColumn
        Dim boolColumn As New ClickableBooleanColumn()
        AddHandler boolColumn.BoolValueChanged, New BoolValueChangedEventHandler(AddressOf BoolCellClicked)
        boolColumn.MappingName = "v"
        boolColumn.HeaderText = ""
        boolColumn.Width = 20
        boolColumn.AllowNull = False
        TSpoprav.GridColumnStyles.Add(boolColumn)
        ' Every text column raises SetCellFormat into FormatGridRow, which colours the whole row
        ' by its tick and amounts.
        Dim fTextColumn As New FormattableTextBoxColumn()
        ' add event to change row's back color
        AddHandler fTextColumn.SetCellFormat, New FormatCellEventHandler(AddressOf FormatGridRow)
        fTextColumn.MappingName = "obosn"
        fTextColumn.HeaderText = "Шифр"
        fTextColumn.Width = 100
        fTextColumn.ReadOnly = True
        TSpoprav.GridColumnStyles.Add(fTextColumn)
        Dim gTextColumn As New FormattableTextBoxColumn()
        ' add event to change row's back color
        AddHandler gTextColumn.SetCellFormat, New FormatCellEventHandler(AddressOf FormatGridRow)
        gTextColumn.MappingName = "prim"
        gTextColumn.HeaderText = "Применение"
        gTextColumn.Width = 300
        gTextColumn.ReadOnly = True
        ' Multiline, wrapping editors let long texts wrap inside the taller rows set below.
        gTextColumn.TextBox.ScrollBars = ScrollBars.Vertical
        gTextColumn.TextBox.Multiline = True
        gTextColumn.TextBox.WordWrap = True
        TSpoprav.GridColumnStyles.Add(gTextColumn)
        Dim hTextColumn As New FormattableTextBoxColumn()
        AddHandler hTextColumn.SetCellFormat, New FormatCellEventHandler(AddressOf FormatGridRow)
        hTextColumn.MappingName = "rab"
        hTextColumn.HeaderText = "работа"
        hTextColumn.ReadOnly = True
        hTextColumn.Alignment = HorizontalAlignment.Center
        TSpoprav.GridColumnStyles.Add(hTextColumn)
        Dim matTextColumn As New FormattableTextBoxColumn()
        AddHandler matTextColumn.SetCellFormat, New FormatCellEventHandler(AddressOf FormatGridRow)
        matTextColumn.MappingName = "mat"
        matTextColumn.HeaderText = "материалы"
        matTextColumn.ReadOnly = True
        matTextColumn.Alignment = HorizontalAlignment.Center
        TSpoprav.GridColumnStyles.Add(matTextColumn)
        TSpoprav.PreferredRowHeight = 28
        Me.DgP.TableStyles.Add(TSpoprav)
        ' настраиваем таблицу poprav_analog
        Dim TSpoprav_analog As New DataGridTableStyle()
        TSpoprav_analog.MappingName = "poprav_analog"
        ' Add a BoolCellColumn
        Dim vboolColumn As New ClickableBooleanColumn()
        AddHandler vboolColumn.BoolValueChanged, New BoolValueChangedEventHandler(AddressOf BoolCellClicked)
        vboolColumn.MappingName = "vv"
        vboolColumn.HeaderText = ""
        vboolColumn.Width = 20
        vboolColumn.AllowNull = False
        TSpoprav_analog.GridColumnStyles.Add(vboolColumn)
        Dim vfTextColumn As New FormattableTextBoxColumn()
        ' add event to change row's back color
        AddHandler vfTextColumn.SetCellFormat, New FormatCellEventHandler(AddressOf FormatGridRow)
        vfTextColumn.MappingName = "obosn"
        vfTextColumn.HeaderText = "Шифр"
        vfTextColumn.Width = 90
        vfTextColumn.ReadOnly = True
        TSpoprav_analog.GridColumnStyles.Add(vfTextColumn)
        Dim vgTextColumn As New FormattableTextBoxColumn()
        ' add event to change row's back color
        AddHandler vgTextColumn.SetCellFormat, New FormatCellEventHandler(AddressOf FormatGridRow)
        vgTextColumn.MappingName = "o_name"
        vgTextColumn.HeaderText = "Элемент"
        vgTextColumn.Width = 300
        vgTextColumn.ReadOnly = True
        vgTextColumn.TextBox.ScrollBars = ScrollBars.Vertical
        vgTextColumn.TextBox.Multiline = True
        vgTextColumn.TextBox.WordWrap = True
        TSpoprav_analog.GridColumnStyles.Add(vgTextColumn)
        Dim vhTextColumn As New FormattableTextBoxColumn()
        AddHandler vhTextColumn.SetCellFormat, New FormatCellEventHandler(AddressOf FormatGridRow)
        ' itogo holds whichever measure the current analogue query aliases as itogo.
        vhTextColumn.MappingName = "itogo"
        vhTextColumn.HeaderText = "Сумма"
        vhTextColumn.ReadOnly = True
        vhTextColumn.Alignment = HorizontalAlignment.Center
        TSpoprav_analog.GridColumnStyles.Add(vhTextColumn)
        TSpoprav_analog.PreferredRowHeight = 28
        Me.DgP.TableStyles.Add(TSpoprav_analog)
    End Sub

    ''' <summary>
    ''' Invalidates DgP row "row" from the right edge of the checkbox cell to the grid's width, so
    ''' the text columns repaint with FormatGridRow's colours while the checkbox itself is not
    ''' redrawn here.
    ''' </summary>
    Private Sub RefreshRow(ByVal row As Integer)
        Dim rectColumn As Rectangle = Me.DgP.GetCellBounds(row, 0)
        ' Get the bounds of all other columns in the row 
        rectColumn = New Rectangle(rectColumn.Right, rectColumn.Top,
            Me.DgP.Width, rectColumn.Height)
        ' Invalidate the row 
        Me.DgP.Invalidate(rectColumn)
    End Sub

    Private Sub TBarBB_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles TBarBB.ButtonClick
        If e.Button Is Me.BtnFindBB Then
            frmFindBB = New frmFind
            frmFindBB.ShowDialog()
        ElseIf e.Button Is Me.BtnInsBB Then
            If frmM.DgLsm.Visible = False Then
                System.Windows.Forms.MessageBox.Show("Для вставки позиций откройте смету!", "Ошибка", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            If Not Me.DgBB.CurrentRowIndex = -1 Then
                Dim nRazdel As Byte = frmM.Razdel.SelectedValue
                ' The row current in frmM.Razdel supplies R, i and kr for every inserted row.
                Dim drvR As DataRowView = CType(frmM.BindingContext(frmM.Razdel.DataSource), BindingManagerBase).Current
                Dim lsbInd As Single = CSng(drvR("i"))
                Dim lsbKr As Single = CSng(drvR("kr"))
                Dim lsmDV As DataView = frmM.DgLsm.DataSource
                Dim drv As DataRowView = BindingContext(Me.DgBB.DataSource).Current
                Dim lsmLastNomQ As Integer
                Dim nRow As Integer
                ' lsmLastNomQ is the nom in column 1 of the current DgLsm row, the number after
                ' which new rows go; with no current row insertion starts after 0.
                If Not (frmM.DgLsm.CurrentRowIndex = -1) Then
                    lsmLastNomQ = frmM.DgLsm(frmM.DgLsm.CurrentRowIndex, 1)
                    nRow = frmM.DgLsm.CurrentRowIndex
                Else
                    lsmLastNomQ = 0
                    nRow = -1
                End If
                ' dmD counts the rows to insert: the main row, plus one per ticked poprav row or
                ' two per ticked analogue element (a minus row and a "+" row). Example: 3 ticked
                ' poprav rows give 4; 2 ticked elements give 5.
                Dim dmD As Integer = 1
                If Me.DgP.Visible AndAlso Me.DgP.DataSource IsNot Nothing Then
                    ' The pending tick edit is committed first so the filter below sees it.
                    If Me.DgP.CurrentRowIndex <> -1 Then
                        DgP.EndEdit(CurrentColumn(DgP), DgP.CurrentRowIndex, False)
                        DgP.CurrentRowIndex = DgP.CurrentRowIndex
                        DgP.CurrentCell = New DataGridCell(0, 1)
                        DgP.CurrentRowIndex = 0
                    End If
                    Dim drvP As DataView = CType(Me.DgP.DataSource, DataView)
                    drvP.RowFilter = IIf(Me.DgP.CaptionText = "Выбор поправок", "v=true", "vv=true")
                    If DgP.CaptionText = "Выбор поправок" Then
                        dmD = dmD + drvP.Count
                    Else
                        dmD = dmD + drvP.Count * 2
                    End If

                End If
                ' marlsmNom(i) counts the unused nom numbers before row i, in view order: each row
                ' adds the gap since the previous nom. Example: noms 1, 2, 5, 6, 10 give 0, 0, 2,
                ' 2, 5. The loop stops at the first row whose count reaches dmD; rows from there
                ' on need no shift, so kPos becomes the index before it. kPos first holds the
                ' previous nom and then that index.
                Dim marlsmNom((lsmDV.Count)) As Short
                Dim js As Short = 0
                Dim nDelta As Short = 0
                Dim kPos As Integer = 0
                Dim i As Short
                For i = 0 To lsmDV.Count - 1 Step 1
                    marlsmNom(i) = lsmDV(i)("nom") - kPos - 1 + js
                    kPos = lsmDV(i)("nom")
                    js = marlsmNom(i)
                    If js >= dmD Then
                        kPos = i - 1
                        nDelta = 1
                        Exit For
                    End If
                Next
                ' With no gap large enough, every row is a candidate for shifting.
                If nDelta = 0 Then
                    kPos = lsmDV.Count - 1
                End If
                ' Rows after the insertion point move up by dmD minus the gaps already before
                ' them. Continuing the example with dmD 4 after nom 2: 6 becomes 8 and 5 becomes
                ' 7, leaving 3 to 6 free for the new rows and 10 unchanged.
                For i = kPos To 0 Step -1
                    If lsmDV(i)("nom") > lsmLastNomQ Then
                        lsmDV(i).BeginEdit()
                        lsmDV(i)("nom") = lsmDV(i)("nom") + dmD - marlsmNom(i)
                        lsmDV(i).EndEdit()
                    End If
                Next
                lsmLastNomQ = lsmLastNomQ + 1
                ' The main row gets m = 1 and the first free nom after the insertion point.
                Dim drvn As DataRowView = lsmDV.AddNew
                drvn.BeginEdit()
                drvn("m") = 1
                drvn("R") = nRazdel
                drvn("nom") = lsmLastNomQ
                lsmLastNomQ = lsmLastNomQ + 1
                drvn("i") = lsbInd
                drvn("kr") = lsbKr
                drvn("p") = drv("obosn")
                drvn("n") = drv("namer")
                drvn("izm") = drv("ed_izm")
                ' The poprav layout, or a hidden DgP, fills e2 and e3 from rab and mat; the
                ' analogue layout puts its rab total in e4.
                If DgP.Visible Then
                    If DgP.CaptionText = "Выбор поправок" Then
                        drvn("e2") = CInt(drv("rab"))
                        drvn("e3") = CInt(drv("mat"))
                    Else
                        drvn("e4") = CInt(drv("rab"))
                    End If
                Else
                    drvn("e2") = CInt(drv("rab"))
                    drvn("e3") = CInt(drv("mat"))
                End If
                drvn.EndEdit()
                ' Each ticked poprav row becomes an m = 2 row with its own rab and mat; each
                ' ticked element becomes an m = 2 row subtracting its itogo in e4 and an m = 0 row
                ' named with a leading "+" and no amount. All take the main row's unit and
                ' consecutive noms.
                If DgP.Visible AndAlso DgP.DataSource IsNot Nothing Then
                    Dim drvP As DataView = CType(Me.DgP.DataSource, DataView)
                    ' Mono's grid fails when the filter has emptied its list and clearing it fills
                    ' the list again: DgP is bound again after the filter is cleared.
                    DgP.DataSource = Nothing
                    drvP.RowFilter = IIf(Me.DgP.CaptionText = "Выбор поправок", "v=true", "vv=true")
                    For i = 0 To drvP.Count - 1
                        If DgP.CaptionText = "Выбор поправок" Then
                            drvn = lsmDV.AddNew
                            drvn.BeginEdit()
                            drvn("m") = 2
                            drvn("R") = nRazdel
                            drvn("nom") = lsmLastNomQ
                            lsmLastNomQ = lsmLastNomQ + 1
                            drvn("i") = lsbInd
                            drvn("kr") = lsbKr
                            drvn("p") = drvP(i)("obosn")
                            drvn("n") = drvP(i)("prim")
                            drvn("izm") = drv("ed_izm")
                            drvn("e2") = CInt(drvP(i)("rab"))
                            drvn("e3") = CInt(drvP(i)("mat"))
                            drvn.EndEdit()

                        Else
                            drvn = lsmDV.AddNew
                            drvn.BeginEdit()
                            drvn("m") = 2
                            drvn("R") = nRazdel
                            drvn("nom") = lsmLastNomQ
                            lsmLastNomQ = lsmLastNomQ + 1
                            drvn("i") = lsbInd
                            drvn("kr") = lsbKr
                            drvn("p") = drvP(i)("obosn")
                            drvn("n") = drvP(i)("o_name")
                            drvn("izm") = drv("ed_izm")
                            drvn("e4") = CInt(drvP(i)("itogo")) * -1
                            drvn.EndEdit()
                            drvn = lsmDV.AddNew
                            drvn.BeginEdit()
                            drvn("m") = 0
                            drvn("R") = nRazdel
                            drvn("nom") = lsmLastNomQ
                            lsmLastNomQ = lsmLastNomQ + 1
                            drvn("i") = lsbInd
                            drvn("kr") = lsbKr
                            drvn("p") = "+" & drvP(i)("obosn")
                            drvn("n") = drvP(i)("o_name")
                            drvn("izm") = drv("ed_izm")
                            drvn.EndEdit()
                        End If
                    Next
                    ' The filter is removed so DgP shows all rows again, ticks kept.
                    drvP.RowFilter = ""
                    DgP.DataSource = drvP
                End If
                ' Column 5 of the first inserted row (nRow + 1) is set to 1, and the current cell
                ' moves dmD rows below the former current row, e.g. from row 4 to row 8 when dmD
                ' is 4.
                frmM.DgLsm.Item(nRow + 1, 5) = 1
                frmM.DgLsm.EndEdit(CurrentColumn(frmM.DgLsm), frmM.DgLsm.CurrentRowIndex, False)
                frmM.DgLsm.CurrentCell = New DataGridCell(nRow + dmD, 1)
                frmM.DgLsm.CurrentRowIndex = nRow + dmD
                If (Val(RFreg) <> frmM.Reg.SelectedValue) Then
                    frmM.RegSm.Text = "0 - неизвестен"
                End If
                MessageBox.Show("Выбранная позиция вставлена!", "Вставка", _
                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Brings this form back to the front after the message box.
                Me.Activate()
            End If
        ElseIf e.Button Is Me.BtnTex Then
            ' frmTex opens modally, owned by this form, and is disposed when closed.
            Dim FTex As New frmTex
            FTex.Owner = Me
            FTex.ShowDialog()
            FTex.Dispose()
        ElseIf e.Button Is Me.BtnInfo Then
            ' Info opens only while DgBB is bound.
            If Me.DgBB.DataSource Is Nothing Then
                Exit Sub
            End If
            Dim FInfo As New frmInfo
            FInfo.ShowDialog()
            FInfo.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' A double-click reloads the selected node, refreshing the grids or the list.
    ''' </summary>
    Private Sub TreeBB_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeBB.DoubleClick
        TreeIzm(Me.TreeBB.SelectedNode)
    End Sub

    ''' <summary>
    ''' TreeIzm runs before each select, expand and collapse, so one user action can call it more
    ''' than once; once the first visit has removed the "*" child, later calls only refresh the
    ''' view.
    ''' </summary>
    Private Sub TreeBB_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeBB.BeforeSelect, TreeBB.BeforeCollapse, TreeBB.BeforeExpand
        TreeIzm(e.Node)
    End Sub

    ''' <summary>
    ''' Opens the double-clicked list item's tree node; the handler relies on at least one selected
    ''' item.
    ''' </summary>
    Private Sub ListBB_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBB.DoubleClick
        Dim viItem As ListViewItem = Me.ListBB.SelectedItems(0)
        Dim node As TreeNode
        Dim selNode As TreeNode = Me.TreeBB.SelectedNode
        ' When the list holds items of the same level as the selected node, their node is looked
        ' up among the parent's children instead.
        If Mid(selNode.Tag, 1, 1) = Mid(viItem.Tag, 1, 1) Then selNode = selNode.Parent
        Dim nd As TreeNode = selNode
        ' If no child matches the item's tag, nd stays the node searched from.
        For Each node In selNode.Nodes
            If node.Tag = viItem.Tag Then
                nd = node
                Exit For
            End If
        Next
        ' Mono expands a collapsed parent when its child is selected, and the expand handlers
        ' select the parent: it is expanded first.
        nd.EnsureVisible()
        ' TreeIzm runs here and again through BeforeSelect when nd becomes selected.
        TreeIzm(nd)
        Me.TreeBB.SelectedNode = nd
        Me.TreeBB.SelectedNode.Expand()
    End Sub

    ''' <summary>
    ''' Expanding or collapsing with the plus or minus sign also selects the node, so its contents
    ''' are shown.
    ''' </summary>
    Private Sub TreeBB_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeBB.AfterExpand, TreeBB.AfterCollapse
        Me.TreeBB.SelectedNode = e.Node
    End Sub


    ''' <summary>
    ''' Shows the full text of the hovered node as a tooltip, updated only when the hovered node's
    ''' index differs from the last one.
    ''' </summary>
    Private Sub TreeBB_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeBB.MouseMove
        Dim node As TreeNode = TreeBB.GetNodeAt(e.X, e.Y)
        If node Is Nothing Then Exit Sub
        Dim i As Integer = node.Index
        If i = oldNodeIndex Then Exit Sub
        oldNodeIndex = i
        If Not toolTip1 Is Nothing And toolTip1.Active Then
            toolTip1.Active = False
        End If
        toolTip1.SetToolTip(TreeBB, node.Text.ToString)
        toolTip1.Active = True

    End Sub

    ''' <summary>
    ''' Before MakeDG adds the "obosn" style the lookup finds nothing and resizing is ignored.
    ''' </summary>
    Private Sub DgBB_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DgBB.SizeChanged
        If Not Me.DgBB.TableStyles("obosn") Is Nothing Then
            If Me.DgBB.CaptionText = "Выбор показателя" Then
                ' The name column takes the grid width minus the other visible columns. An
                ' 800-pixel DgBB gives namer 390 in indicator mode and 530 for analogues. DgBB's
                ' caption names its layout, also for a part 2 group, which sets no DgP caption.
                Me.DgBB.TableStyles("obosn").GridColumnStyles("namer").Width = Me.DgBB.Width - 410
            Else
                Me.DgBB.TableStyles("obosn").GridColumnStyles("namer").Width = Me.DgBB.Width - 270
            End If
        End If
    End Sub

    ''' <summary>
    ''' The poprav layout gives prim the width minus 325 and the analogue one gives o_name the width
    ''' minus 240; a 700-pixel DgP gives 375 or 460. Before MakeDG adds the styles nothing is
    ''' resized.
    ''' </summary>
    Private Sub DgP_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DgP.SizeChanged
        If Not Me.DgP.TableStyles("poprav") Is Nothing Then
            If Me.DgP.CaptionText = "Выбор поправок" Then
                Me.DgP.TableStyles("poprav").GridColumnStyles("prim").Width = Me.DgP.Width - 325
            Else
                Me.DgP.TableStyles("poprav_analog").GridColumnStyles("o_name").Width = Me.DgP.Width - 240
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps the single column as wide as the list minus 4 pixels; before TreeIzm adds the column
    ''' there is nothing to resize.
    ''' </summary>
    Private Sub ListBB_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBB.SizeChanged
        If Me.ListBB.Columns.Count > 0 Then
            Me.ListBB.Columns(0).Width = Me.ListBB.Width - 4
        End If

    End Sub

End Class
