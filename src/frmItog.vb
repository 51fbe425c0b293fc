''' <summary>
''' Shows an estimate's summary totals as a window over the shared "dn" table in frmM.mdsSm, with
''' three filtered views: kk=1 rows in dgPr, kk=2 percentage rows in dgDop, and one kk=0 row holding
''' the chosen Vrem list entry. LoadData binds the views, takes the base sum from table "sm" and
''' hooks table and position events. Every edit, deletion, row move or Vrem change ends in LsmItog,
''' which rebuilds the totals in the text boxes. BtnK_Click adds rows picked in frmAddKf. Closing
''' writes the Vrem choice and the dgDop sums back into the rows and warns when a code-4 row is not
''' last.
''' </summary>
Public Class frmItog

    ''' <summary>
    ''' View over the kk=0 rows; only its first row is used, as the stored Vrem code.
    ''' </summary>
    Private dvVr As DataView
    ''' <summary>
    ''' View over the kk=1 rows shown in dgPr; their "s" values are added to the total directly.
    ''' </summary>
    Private dvPr As DataView
    ''' <summary>
    ''' View over the kk=2 rows shown in dgDop; each adds a percentage of a running base to the
    ''' total.
    ''' </summary>
    Private dvDop As DataView
    ''' <summary>
    ''' Holds the SprVrem list (NomerVr, NaimVr, VremPr) that Vrem binds to.
    ''' </summary>
    Private dsSpr As New DataSet
    ''' <summary>
    ''' Sum of S1 over table "sm", taken once in LoadData; the Vrem percentage is applied to it.
    ''' </summary>
    Private itLsm As Long

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#End Region

    Private Sub frmItog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both grids get a style mapped to "dn", since their views share that table. Only dgDop's
        ' columns raise SetCellFormat into FormatGridRow.
        Dim tbs As New DataGridTableStyle
        Dim col As DataGridTextBoxColumn

        tbs.BackColor = Color.Ivory
        tbs.MappingName = "dn"
        col = New DataGridTextBoxColumn
        col.MappingName = "kk"
        ' Width 0 hides the kk column but keeps it in the style. FormatGridRow depends on this
        ' column order. Both kk columns are read-only, as Home in a cell moves to them.
        col.Width = 0
        col.ReadOnly = True
        tbs.GridColumnStyles.Add(col)
        col = New FormattableTextBoxColumn
        col.MappingName = "kn"
        col.HeaderText = "№"
        col.Width = 40
        ' The grid's context menu is also put on each cell editor, so it still appears while a
        ' cell is being edited.
        col.TextBox.ContextMenu = ContPr
        ' Row numbers are checked as numbers before the grid accepts them.
        AddHandler col.TextBox.Validating, New System.ComponentModel.CancelEventHandler(AddressOf kol_Validating)
        tbs.GridColumnStyles.Add(col)
        col = New DataGridTextBoxColumn
        col.MappingName = "k"
        col.HeaderText = "Код"
        col.Width = 90
        col.NullText = "<.>"
        col.ReadOnly = True
        col.TextBox.ContextMenu = ContPr
        tbs.GridColumnStyles.Add(col)
        col = New DataGridTextBoxColumn
        col.HeaderText = "Наименование"
        col.MappingName = "n"
        col.NullText = "<пусто>"
        col.Width = 70
        col.TextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        col.TextBox.Multiline = True
        col.TextBox.WordWrap = True
        col.TextBox.ContextMenu = ContPr
        tbs.GridColumnStyles.Add(col)

        col = New DataGridTextBoxColumn
        col.MappingName = "s"
        col.HeaderText = "Сумма, руб."
        col.NullText = "0"
        col.Width = 90
        col.TextBox.ContextMenu = ContPr
        tbs.GridColumnStyles.Add(col)

        tbs.PreferredRowHeight = 20
        tbs.AllowSorting = False
        dgPr.TableStyles.Add(tbs)

        tbs = New DataGridTableStyle
        tbs.BackColor = Color.Ivory
        tbs.MappingName = "dn"
        Dim FCol As FormattableTextBoxColumn
        col = New DataGridTextBoxColumn
        col.MappingName = "kk"
        col.Width = 0
        col.ReadOnly = True
        tbs.GridColumnStyles.Add(col)
        FCol = New FormattableTextBoxColumn
        FCol.MappingName = "kn"
        FCol.HeaderText = "№"
        FCol.Width = 40
        FCol.TextBox.ContextMenu = ContDop
        AddHandler FCol.SetCellFormat, New FormatCellEventHandler(AddressOf FormatGridRow)
        AddHandler FCol.TextBox.Validating, New System.ComponentModel.CancelEventHandler(AddressOf kol_Validating)
        tbs.GridColumnStyles.Add(FCol)
        FCol = New FormattableTextBoxColumn
        FCol.MappingName = "k"
        FCol.HeaderText = "Код"
        FCol.Width = 70
        FCol.NullText = "<.>"
        FCol.ReadOnly = True
        FCol.TextBox.ContextMenu = ContDop
        AddHandler FCol.SetCellFormat, New FormatCellEventHandler(AddressOf FormatGridRow)
        tbs.GridColumnStyles.Add(FCol)
        FCol = New FormattableTextBoxColumn
        FCol.HeaderText = "Наименование"
        FCol.MappingName = "n"
        FCol.NullText = "<пусто>"
        FCol.Width = 70
        FCol.TextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        FCol.TextBox.Multiline = True
        FCol.TextBox.WordWrap = True
        FCol.TextBox.ContextMenu = ContDop
        AddHandler FCol.SetCellFormat, New FormatCellEventHandler(AddressOf FormatGridRow)
        tbs.GridColumnStyles.Add(FCol)
        FCol = New FormattableTextBoxColumn
        FCol.HeaderText = "%"
        FCol.MappingName = "pr"
        FCol.NullText = "0,00"
        FCol.Width = 75
        FCol.ReadOnly = True
        FCol.TextBox.ContextMenu = ContDop
        AddHandler FCol.SetCellFormat, New FormatCellEventHandler(AddressOf FormatGridRow)
        tbs.GridColumnStyles.Add(FCol)

        tbs.PreferredRowHeight = 28
        dgDop.TableStyles.Add(tbs)
        ' LoadData runs after both styles exist, and NaimWidth after it, because NaimWidth looks
        ' up the "dn" styles.
        LoadData()
        NaimWidth()
    End Sub
    Private Sub MClose_MeasureItem(ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs) Handles MClose.MeasureItem, MClose2.MeasureItem
        Dim mItem As MenuItem = CType(sender, MenuItem)
        Dim fnt As New Font("Tahoma", 8)
        ' The 3 px added to the height matches the 3 px top offset used when the text is drawn.
        e.ItemHeight = CInt(e.Graphics.MeasureString(mItem.Text, fnt).Height + 3)
        e.ItemWidth = CInt(e.Graphics.MeasureString(mItem.Text, fnt).Width)
        fnt.Dispose()
    End Sub
    Private Sub MClose_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles MClose.DrawItem, MClose2.DrawItem
        Dim MITem As MenuItem = CType(sender, MenuItem)
        Console.WriteLine(e.BackColor.ToString)
        Console.WriteLine(e.BackColor)
        ' States are compared for equality with sums of flags, so only these exact combinations
        ' match. Any other state, including a plain item, falls to the last branch.
        If e.State = (DrawItemState.Selected + DrawItemState.NoAccelerator) Or e.State = DrawItemState.Selected Then
            e.DrawBackground()
            e.Graphics.DrawString(MITem.Text, New Font("Tahoma", 8, FontStyle.Bold), New SolidBrush(e.ForeColor), e.Bounds.Left + 15, e.Bounds.Top + 3)
        ElseIf e.State = (DrawItemState.Grayed + DrawItemState.Selected + DrawItemState.Disabled + DrawItemState.NoAccelerator) Or _
        e.State = (DrawItemState.Grayed + DrawItemState.Selected + DrawItemState.Disabled) Then
            e.DrawBackground()
            e.Graphics.DrawString(MITem.Text, New Font("Tahoma", 8), New SolidBrush(SystemColors.GrayText), e.Bounds.Left + 15, e.Bounds.Top + 3)
        ElseIf e.State = (DrawItemState.Grayed + DrawItemState.Disabled + DrawItemState.NoAccelerator) Or e.State = (DrawItemState.Grayed + DrawItemState.Disabled) Then
            ' Disabled text is drawn twice, a HighlightText copy 1 px right and down under the
            ' GrayText copy, which gives an embossed look.
            e.Graphics.FillRectangle(New SolidBrush(SystemColors.Menu), e.Bounds.Left, e.Bounds.Top, e.Bounds.Width, e.Bounds.Height)
            e.Graphics.DrawString(MITem.Text, New Font("Tahoma", 8), New SolidBrush(SystemColors.HighlightText), e.Bounds.Left + 16, e.Bounds.Top + 4)
            e.Graphics.DrawString(MITem.Text, New Font("Tahoma", 8), New SolidBrush(SystemColors.GrayText), e.Bounds.Left + 15, e.Bounds.Top + 3)
        Else
            e.Graphics.FillRectangle(New SolidBrush(SystemColors.Menu), e.Bounds.Left, e.Bounds.Top, e.Bounds.Width, e.Bounds.Height)
            e.Graphics.DrawString(MITem.Text, New Font("Tahoma", 8, FontStyle.Bold), New SolidBrush(e.ForeColor), e.Bounds.Left + 15, e.Bounds.Top + 3)
        End If
        e.DrawFocusRectangle()
    End Sub
    Private Sub MAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MAdd.Click
        ' Pressing the focused button runs BtnK_Click for this grid (SendKeys reaches no window
        ' on Mono without a window manager).
        BtnPr.Focus()
        BtnPr.PerformClick()
    End Sub
    Private Sub MDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MDel.Click
        ' CurrentRowIndex is -1 when the view has no rows, so nothing is deleted then.
        If dgPr.CurrentRowIndex <> -1 Then
            dgPr.Select(dgPr.CurrentRowIndex)
            dgPr.SendDelete()
        End If
    End Sub
    Private Sub MAdd2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MAdd2.Click
        BtnDop.Focus()
        BtnDop.PerformClick()
    End Sub
    Private Sub MDel2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MDel2.Click
        If dgDop.CurrentRowIndex <> -1 Then
            dgDop.Select(dgDop.CurrentRowIndex)
            dgDop.SendDelete()
        End If
    End Sub
    ''' <summary>
    ''' Reads the base sum, binds the views and the Vrem list, then computes the first totals. Any
    ''' failure along the way is shown as a single "no data" message.
    ''' </summary>
    Private Sub LoadData()
        Try
            TIt.Text = 0
            Dim cm As CurrencyManager
            Dim Lsm As Object
            Lsm = frmM.mdsSm.Tables("sm").Compute("Sum(S1)", "")
            ' Sum over no rows gives DBNull, whose text is empty, so the base becomes 0.
            Lsm = IIf(Not Lsm.ToString = "", Lsm.ToString, 0)
            itLsm = Lsm
            dvPr = New DataView(frmM.mdsSm.Tables("dn"))
            dvPr.AllowNew = False
            dvPr.RowFilter = "kk=1"
            dvPr.Sort = "kn"
            dgPr.DataSource = dvPr
            ' dvPr and dvDop share the "dn" table, so Row_Deleted is attached twice and LsmItog
            ' runs twice per deletion. frmItog_Closed removes both.
            AddHandler dvPr.Table.ColumnChanged, New DataColumnChangeEventHandler(AddressOf Col_Changed)
            AddHandler dvPr.Table.RowDeleted, New DataRowChangeEventHandler(AddressOf Row_Deleted)

            dvDop = New DataView(frmM.mdsSm.Tables("dn"))
            dvDop.AllowNew = False
            dvDop.RowFilter = "kk=2"
            dvDop.Sort = "kn"
            dgDop.DataSource = dvDop
            cm = CType(BindingContext(dgDop.DataSource), CurrencyManager)
            ' Moving between dgDop rows also recomputes the totals.
            AddHandler cm.PositionChanged, New EventHandler(AddressOf Position_Changed)
            AddHandler dvDop.Table.RowDeleted, New DataRowChangeEventHandler(AddressOf Row_Deleted)

            dvVr = New DataView(frmM.mdsSm.Tables("dn"))
            dvVr.RowFilter = "kk=0"
            ' dsSpr starts empty, so the SprVrem table the list binds to comes from this call.
            EncryptXml(dsSpr, fPath + "\SprVrem.x")
            ' While Vrem is hidden, Vrem_SelectedValueChanged filters by the stored kk=0 code and
            ' not by the list's selection.
            Vrem.Visible = False
            Vrem.DataSource = dsSpr.Tables("SprVrem")
            Vrem.DisplayMember = "NaimVr"
            Vrem.ValueMember = "NomerVr"
            ' This expects a kk=0 row to exist. If there is none, the exception is caught below
            ' and the form shows the "no data" message.
            ' The list's codes are read as text, and Mono's combo box matches by Equals.
            Vrem.SelectedValue = CStr(dvVr(0).Item("k"))
            ' Mono raises no SelectedValueChanged for the binding, nor for the list's first item.
            Vrem_SelectedValueChanged(Vrem, EventArgs.Empty)
            Vrem.Visible = True
            ' In mode 2, the Vrem choice and the dgPr add button are locked. LsmItog's second
            ' condition keeps totals working there.
            If frmM.Vid.SelectedValue = 2 Then
                Vrem.Enabled = False
                BtnPr.Enabled = False
            End If
            LsmItog()
            ' Closing compares against this total to decide whether the dgDop sums must be
            ' rewritten.
            oldTit = TIt.Text
        Catch ex As Exception
            MessageBox.Show("Произошла ошибка." & vbLf & "Данные отсутствуют.", "Подключение к данным", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    ''' <summary>
    ''' Total as shown right after LoadData.
    ''' </summary>
    Private oldTit As Long
    Private Sub frmItog_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim Res As Boolean = True
        Dim i As Integer

        If dvPr.Count > 0 Then
            ' Open cell edits are ended and kept (shouldAbort False), so typed values reach the
            ' rows before anything below reads them.
            dgPr.EndEdit(CurrentColumn(dgPr), dgPr.CurrentRowIndex, False)
            dgPr.CurrentRowIndex = dgPr.CurrentRowIndex
        End If
        If dvDop.Count > 0 Then
            dgDop.EndEdit(CurrentColumn(dgDop), dgDop.CurrentRowIndex, False)
            dgDop.CurrentRowIndex = dgDop.CurrentRowIndex
        End If

        ' The kk=0 row is rewritten only when the selection differs from its stored code. It takes
        ' code, name, percent and sum from the controls.
        If dvVr.Count > 0 AndAlso dvVr(0).Item("k") <> Vrem.SelectedValue Then
            dvVr(0).BeginEdit()
            dvVr(0).Item("k") = Vrem.SelectedValue
            dvVr(0).Item("n") = Vrem.Text
            dvVr(0).Item("pr") = ProcVr.Text
            dvVr(0).Item("s") = SumVR.Text
            dvVr(0).EndEdit()
        End If

        ' When the total changed, each dgDop row's "s" is recomputed with the same running-base
        ' rule as LsmItog. For example, a base of 1200, a 10% row and then a code-4 row at 20%
        ' give s = 120 and then s = round(1320 × 20 / 100) = 264.
        If TIt.Text <> oldTit Then
            Res = False
            Dim Pr As Long
            Pr = TItPr.Text
            Dim sum As Long
            sum = Pr
            For i = 0 To dvDop.Count - 1
                If dvDop.Item(i).Item("k") = "4" Then
                    Pr = sum
                    dvDop.Item(i).BeginEdit()
                    dvDop.Item(i).Item("s") = Math.Round(Pr * dvDop.Item(i).Item("pr") / 100, 0)
                    dvDop.Item(i).EndEdit()
                    sum = sum + dvDop.Item(i).Item("s")
                    If i <> dvDop.Count - 1 Then
                        MessageBox.Show("Строка НДС должна быть последней!" & vbCrLf & "Сводный сметный расчет составлен неверно!", "Ошибка", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                Else
                    dvDop.Item(i).BeginEdit()
                    dvDop.Item(i).Item("s") = Math.Round(Pr * dvDop.Item(i).Item("pr") / 100, 0)
                    dvDop.Item(i).EndEdit()
                    sum = sum + dvDop.Item(i).Item("s")
                End If
            Next
        End If
        ' With an unchanged total, only the code-4 position check is repeated.
        If Res = True Then
            For i = 0 To dvDop.Count - 1
                If dvDop.Item(i).Item("k") = "4" Then
                    If i <> dvDop.Count - 1 Then
                        MessageBox.Show("Строка НДС должна быть последней!" & vbCrLf & "Сводный сметный расчет составлен неверно!", "Ошибка", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                End If
            Next
        End If
    End Sub

    Private Sub frmItog_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' The estimate's dn table outlives the window, so its handlers go with the window.
        RemoveHandler dvPr.Table.ColumnChanged, AddressOf Col_Changed
        RemoveHandler dvPr.Table.RowDeleted, AddressOf Row_Deleted
        RemoveHandler dvDop.Table.RowDeleted, AddressOf Row_Deleted
    End Sub

    ''' <summary>Closing validates only what is shown: Mono validates the hidden cell editors too.</summary>
    Public Overrides Function ValidateChildren() As Boolean
        Return ValidateChildren(ValidationConstraints.Visible)
    End Function

    ''' <summary>
    ''' Dots become commas, so either separator is accepted before the numeric test. Cancelling
    ''' keeps focus in the cell until the value is numeric.
    ''' </summary>
    Private Sub kol_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim tb As TextBox = CType(sender, TextBox)
        tb.Text = tb.Text.Replace(".", ",")
        If Not IsNumeric(tb.Text) Then
            MessageBox.Show("Значение неверно." & vbCrLf & "Допускается использование символов '0123456789,'", "Ошибка!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
        End If

    End Sub
    Private Sub FormatGridRow(ByVal sender As Object, ByVal e As DataGridFormatCellEventArgs)
        ' Selected rows keep the grid's own highlight.
        If dgDop.IsSelected(e.Row) Then Exit Sub
        ' Column 2 is "k", after the hidden kk and the number. Rows with code 4 get the blue
        ' colouring.
        If dgDop.Item(e.Row, 2) = 4 Then
            e.BackBrush = Brushes.DeepSkyBlue
            e.ForeBrush = Brushes.GhostWhite
        End If
    End Sub
    Private Sub Position_Changed(ByVal sender As Object, ByVal e As System.EventArgs)
        LsmItog()
    End Sub
    Private Sub Col_Changed(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)
        ' A cleared sum is stored as 0, so the Long sums in LsmItog never meet DBNull. The row
        ' already holds the value here, so the 0 is set in the row, which raises this handler again.
        If IsDBNull(e.ProposedValue) And e.Column.ColumnName = "s" Then
            e.Row(e.Column) = 0
        End If
        ' A change to "kn" also counts, because dgDop is sorted by kn, and row order decides which
        ' base each percentage uses.
        If e.Column.ColumnName = "s" Or e.Column.ColumnName = "kn" Then
            LsmItog()
        End If
    End Sub
    Private Sub Row_Deleted(ByVal sender As Object, ByVal e As System.Data.DataRowChangeEventArgs)
        LsmItog()
    End Sub
    Private Sub LsmItog()
        ' Totals run only while no add dialog is open. BtnK_Click disables its button for that
        ' time, so rows it adds one by one don't recompute each time. In mode 2, BtnPr stays
        ' disabled, so only BtnDop is checked.
        If (BtnDop.Enabled And BtnPr.Enabled) Or (BtnDop.Enabled And frmM.Vid.SelectedValue = 2) Then
            Dim i As Short
            Dim SumItog As Long

            ' Base is the Vrem-adjusted sum plus every dgPr "s"; that subtotal goes to TItPr.
            SumItog = Val(TItVr.Text)
            For i = 0 To dvPr.Count - 1
                SumItog = SumItog + dvPr.Item(i).Item("s")
            Next
            Dim SumI As Long
            SumI = SumItog
            TItPr.Text = SumItog
            ' Each dgDop row adds pr% of the base. A code-4 row first moves the base to the
            ' running total. For example, with TItPr 1200, pr 10 then code 4 with pr 20: 1200 +
            ' 120 = 1320, base 1320, 1320 + 264 = 1584 in TIt.
            For i = 0 To dvDop.Count - 1
                If dvDop.Item(i).Item("k") = "4" Then
                    SumItog = SumI
                    SumI = SumI + Math.Round(SumItog * dvDop.Item(i).Item("pr") / 100, 0)
                Else
                    SumI = SumI + Math.Round(SumItog * dvDop.Item(i).Item("pr") / 100, 0)
                End If
            Next
            TIt.Text = SumI
        End If

    End Sub
    ''' <summary>
    ''' The name column takes what the fixed columns leave. dgPr's fixed columns use 220 and dgDop's
    ''' 185, with 55 to spare on each. A 600-wide dgPr therefore gets a 325-wide name column.
    ''' </summary>
    Private Sub NaimWidth()
        dgPr.TableStyles.Item("dn").GridColumnStyles.Item("n").Width = dgPr.Width - 275
        dgDop.TableStyles.Item("dn").GridColumnStyles.Item("n").Width = dgDop.Width - 240
    End Sub
    Private Sub dg_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgPr.SizeChanged, dgDop.SizeChanged
        ' Until LoadData binds dgDop, resizes are ignored.
        If Not dgDop.DataSource Is Nothing Then NaimWidth()
    End Sub

    Private Sub BtnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MClose.Click, MClose2.Click, BtnOk.Click
        Close()
    End Sub
    ''' <summary>
    ''' Disabling the pressed button both marks which grid gets the new rows and pauses LsmItog. The
    ''' button is re-enabled and the totals computed once, whether the dialog returned OK or not.
    ''' </summary>
    Private Sub BtnK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPr.Click, BtnDop.Click
        Dim dvR As DataView
        Dim dr As DataRowView
        Dim i As Integer
        Dim kk As Short


        If CType(sender, Button).Name = "BtnDop" Then
            BtnDop.Enabled = False
        Else
            BtnPr.Enabled = False
        End If

        Dim frm As New frmAddKf
        If frm.ShowDialog = DialogResult.OK Then
            dvR = CType(frm.ResultValue, DataView)
            ' Only rows whose "v" is '0' in the dialog's result are added.
            dvR.RowFilter = "v='0'"
            If BtnDop.Enabled = False Then
                ' The view allows new rows only while these are added; otherwise the grid would
                ' show an append line.
                dvDop.AllowNew = True
                ' kk starts at 0, so new rows are numbered after the highest existing kn. For
                ' example, with kn 1, 2 and 5, two new rows get 6 and 7.
                For i = 0 To dvDop.Count - 1
                    If kk < dvDop.Item(i).Item("kn") Then kk = dvDop.Item(i).Item("kn")
                Next
                kk = kk + 1
                For i = 0 To dvR.Count - 1
                    dr = dvDop.AddNew
                    dr.Item("kk") = 2
                    dr.Item("kn") = kk : kk = kk + 1
                    dr.Item("k") = dvR.Item(i).Item("NomerRezerv")
                    dr.Item("n") = dvR.Item(i).Item("NaimRezerv")
                    dr.Item("pr") = dvR.Item(i).Item("RezervPr")
                    ' Sums of these percentage rows start at 0; Closing fills them once the total
                    ' has changed.
                    dr.Item("s") = 0
                    dr.EndEdit()
                Next
                dvDop.AllowNew = False
            Else
                dvPr.AllowNew = True
                For i = 0 To dvPr.Count - 1
                    If kk < dvPr.Item(i).Item("kn") Then kk = dvPr.Item(i).Item("kn")
                Next
                kk = kk + 1
                For i = 0 To dvR.Count - 1
                    dr = dvPr.AddNew
                    dr.Item("kk") = 1
                    dr.Item("kn") = kk : kk = kk + 1
                    dr.Item("k") = dvR.Item(i).Item("Kod")
                    dr.Item("n") = dvR.Item(i).Item("NaimDop")
                    ' dgPr rows carry a ready sum from the dialog and no percentage.
                    dr.Item("pr") = 0
                    dr.Item("s") = dvR.Item(i).Item("s")
                    dr.EndEdit()
                Next
                dvPr.AllowNew = False
            End If
        End If
        frm.Close()
        frm.Dispose()
        If CType(sender, Button).Name = "BtnDop" Then
            BtnDop.Enabled = True
        Else
            BtnPr.Enabled = True
        End If
        LsmItog()

    End Sub

    Private Sub Vrem_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Vrem.SelectedValueChanged

        ' Changes that arrive while the list is bound but ValueMember is still empty, as during
        ' LoadData, are ignored.
        If Vrem.ValueMember = "" Then Exit Sub

        Dim dvSpr As New DataView(dsSpr.Tables("SprVrem"))
        If Vrem.Visible Then
            dvSpr.RowFilter = "NomerVr=" & Vrem.SelectedValue
        Else
            ' Reached from LoadData, before the list is shown, using the code saved in the
            ' estimate.
            dvSpr.RowFilter = "NomerVr=" & dvVr(0).Item("k")

        End If
        If dvSpr.Count > 0 Then
            ProcVr.Text = Val(dvSpr(0).Item("VremPr"))
        Else
            ' A code missing from the list counts as 0%.
            ProcVr.Text = 0
        End If
        ' For example, itLsm 10000 and 2.5% give SumVR 250 and TItVr 10250, which becomes
        ' LsmItog's starting base.
        SumVR.Text = Math.Round(itLsm * ProcVr.Text / 100, 0)
        TItVr.Text = itLsm + Val(SumVR.Text)
        LsmItog()
    End Sub

End Class
