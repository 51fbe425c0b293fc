' Sets up the two DataGrid table styles and a fixed three-row kind lookup, validates numeric text
' and a start/end date pair, copies an estimate or an object between folders, and runs region
' selection against a Jet database. Paste takes the node selected in TreeDB and finds its record
' in the source folder's info.x. It copies the record's numbered file, or the object's file and
' its child files, to the first number free in the target folder. It then adds matching rows to
' the target info.x and renames the copy's first row. readRF must fill Reg before
' mReg_CheckedChanged runs, because that handler casts Reg.DataSource to a DataView and filters
' it.
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Imports System.IO
Imports System.Math
Imports System.Globalization

Partial Public Class frmMain

    Private Sub makeDGStyle()
        ' Initial row-painting state; hitRow starts at -1, an index no grid row can have.
        del_poz = False
        negativeBackBrush = Brushes.MistyRose
        negativeTextBrush = Brushes.Tomato
        currentRowFont = New Font(DgLsm.Font.Name, DgLsm.Font.Size, FontStyle.Bold)
        currentRowBackBrush = Brushes.DeepSkyBlue
        hitRow = -1
        toolTip1 = New ToolTip
        toolTip1.InitialDelay = 300

        Dim cs As DataGridColumnStyle

        ' mdtvid is a fixed lookup with Vid as Byte and exactly three rows, codes 0, 1 and 2, each
        ' paired with a display name.
        Dim dc As New DataColumn
        dc.ColumnName = "Vid"
        dc.DataType = System.Type.GetType("System.Byte")
        mdtvid.Columns.Add(dc)

        dc = New DataColumn
        dc.ColumnName = "NVid"
        dc.DataType = System.Type.GetType("System.String")
        mdtvid.Columns.Add(dc)
        mdtvid.TableName = "VidLsm"

        Dim dr As DataRow
        dr = mdtvid.NewRow
        dr("Vid") = 0
        dr("NVid") = "Подрядные работы"
        mdtvid.Rows.Add(dr)
        dr = mdtvid.NewRow
        dr("Vid") = 1
        dr("NVid") = "Оборудование"
        mdtvid.Rows.Add(dr)
        dr = mdtvid.NewRow
        dr("Vid") = 2
        dr("NVid") = "Прочие работы"
        mdtvid.Rows.Add(dr)

        ' A DataGrid applies a table style only when its MappingName equals the bound table's
        ' name, so DgSmeta shows these columns only for a table named OsmStroki.
        Dim DataGridTableStyle1 As New DataGridTableStyle
        DataGridTableStyle1.MappingName = "OsmStroki"

        ' Only "nom" is left editable in this style; every other column here is ReadOnly.
        cs = New DataGridTextBoxColumn
        cs.MappingName = "nom"
        cs.HeaderText = "№"
        cs.Width = 30
        DataGridTableStyle1.GridColumnStyles.Add(cs)

        cs = New DataGridTextBoxColumn
        cs.MappingName = "Nomm"
        cs.HeaderText = "Номер"
        cs.Width = 100
        cs.ReadOnly = True
        DataGridTableStyle1.GridColumnStyles.Add(cs)

        cs = New DataGridTextBoxColumn
        cs.MappingName = "Naim"
        cs.HeaderText = "Наименование"
        cs.Width = 200
        cs.ReadOnly = True
        DataGridTableStyle1.GridColumnStyles.Add(cs)

        cs = New DataGridTextBoxColumn
        cs.MappingName = "SumSMR"
        cs.HeaderText = "Подряд    '"
        cs.Width = 90
        cs.Alignment = HorizontalAlignment.Right
        cs.ReadOnly = True
        DataGridTableStyle1.GridColumnStyles.Add(cs)

        cs = New DataGridTextBoxColumn
        cs.MappingName = "SumOB"
        cs.HeaderText = "Оборудование  '"
        cs.Width = 90
        cs.Alignment = HorizontalAlignment.Right
        cs.ReadOnly = True
        DataGridTableStyle1.GridColumnStyles.Add(cs)

        cs = New DataGridTextBoxColumn
        cs.MappingName = "SumPR"
        cs.HeaderText = "Прочие    '"
        cs.Width = 90
        cs.Alignment = HorizontalAlignment.Right
        cs.ReadOnly = True
        DataGridTableStyle1.GridColumnStyles.Add(cs)

        cs = New DataGridTextBoxColumn
        cs.MappingName = "SS"
        cs.HeaderText = "Начало"
        cs.Width = 90
        cs.Alignment = HorizontalAlignment.Center
        cs.ReadOnly = True
        DataGridTableStyle1.GridColumnStyles.Add(cs)

        cs = New DataGridTextBoxColumn
        cs.MappingName = "FS"
        cs.HeaderText = "Окончание"
        cs.Width = 90
        cs.Alignment = HorizontalAlignment.Center
        cs.ReadOnly = True
        DataGridTableStyle1.GridColumnStyles.Add(cs)

        cs = New DataGridTextBoxColumn
        cs.MappingName = "nomer"
        ' Zero width keeps "nomer" bound to the grid but invisible; it is read-only, as End in a
        ' cell moves to it.
        cs.Width = 0
        cs.ReadOnly = True
        DataGridTableStyle1.GridColumnStyles.Add(cs)

        DataGridTableStyle1.BackColor = Color.OldLace
        DataGridTableStyle1.HeaderBackColor = Color.LightSteelBlue
        DataGridTableStyle1.AllowSorting = False
        DgSmeta.TableStyles.Add(DataGridTableStyle1)


        ' These buttons and PanSm start hidden; nothing in this file shows them again.
        BtnAccept.Visible = False
        BtnFree.Visible = False
        BtnSave.Visible = False
        BtnClose.Visible = False
        BtnEdit.Visible = False
        BtnPrint.Visible = False
        BtnEx.Visible = False
        PanSm.Visible = False

        'DgLsm
        DataGridTableStyle1 = New DataGridTableStyle
        ' Style for DgLsm, used only when the bound table is named "sm".
        DataGridTableStyle1.HeaderBackColor = Color.PowderBlue
        DataGridTableStyle1.MappingName = "sm"

        cs = New DataGridTextBoxColumn
        cs.MappingName = "m"
        ' The line's kind is set by the code alone; read-only, as Home in a cell moves to it.
        cs.Width = 1
        cs.ReadOnly = True
        DataGridTableStyle1.GridColumnStyles.Add(cs)

        ' Each FormattableTextBoxColumn routes its SetCellFormat event to FormatGridRow, and its
        ' editing TextBox gets ConSm as context menu; s1 to s3 get only the format handler.
        cs = New FormattableTextBoxColumn
        cs.MappingName = "nom"
        cs.HeaderText = "№"
        cs.Width = 34
        DirectCast(cs, FormattableTextBoxColumn).TextBox.ContextMenu = ConSm
        AddHandler DirectCast(cs, FormattableTextBoxColumn).SetCellFormat, AddressOf FormatGridRow
        DataGridTableStyle1.GridColumnStyles.Add(cs)

        cs = New FormattableTextBoxColumn
        cs.MappingName = "p"
        cs.HeaderText = "Обоснование"
        cs.Width = 100
        cs.NullText = "..."
        DirectCast(cs, FormattableTextBoxColumn).TextBox.ContextMenu = ConSm
        AddHandler DirectCast(cs, FormattableTextBoxColumn).SetCellFormat, AddressOf FormatGridRow
        DataGridTableStyle1.GridColumnStyles.Add(cs)

        cs = New FormattableTextBoxColumn
        cs.MappingName = "n"
        cs.HeaderText = "Наименование"
        cs.NullText = "<пусто>"
        cs.Width = 300
        DirectCast(cs, FormattableTextBoxColumn).TextBox.ContextMenu = ConSm
        AddHandler DirectCast(cs, FormattableTextBoxColumn).SetCellFormat, AddressOf FormatGridRow
        DataGridTableStyle1.GridColumnStyles.Add(cs)

        cs = New FormattableTextBoxColumn
        cs.MappingName = "izm"
        cs.HeaderText = "Ед.изм."
        cs.Width = 60
        DirectCast(cs, FormattableTextBoxColumn).TextBox.ContextMenu = ConSm
        AddHandler DirectCast(cs, FormattableTextBoxColumn).SetCellFormat, AddressOf FormatGridRow
        DataGridTableStyle1.GridColumnStyles.Add(cs)

        ' Counting from m at index 0 (m, nom, p, n, izm, k), this column is index 5, the number
        ' kol_Validating checks before it acts.
        cs = New FormattableTextBoxColumn
        cs.MappingName = "k"
        cs.HeaderText = "Кол - во"
        cs.Width = 60
        DirectCast(cs, FormattableTextBoxColumn).TextBox.ContextMenu = ConSm
        AddHandler DirectCast(cs, FormattableTextBoxColumn).TextBox.Validating, AddressOf kol_Validating
        AddHandler DirectCast(cs, FormattableTextBoxColumn).SetCellFormat, AddressOf FormatGridRow
        DataGridTableStyle1.GridColumnStyles.Add(cs)

        ' e1 is read-only while e2 and e3 stay editable; s1 to s3 are read-only as well.
        cs = New FormattableTextBoxColumn
        cs.MappingName = "e1"
        cs.HeaderText = "Стоимость"
        cs.Width = 80
        cs.ReadOnly = True
        DirectCast(cs, FormattableTextBoxColumn).TextBox.ContextMenu = ConSm
        AddHandler DirectCast(cs, FormattableTextBoxColumn).SetCellFormat, AddressOf FormatGridRow
        DataGridTableStyle1.GridColumnStyles.Add(cs)

        cs = New FormattableTextBoxColumn
        cs.MappingName = "e2"
        cs.HeaderText = "(работа)"
        cs.Width = 72
        DirectCast(cs, FormattableTextBoxColumn).TextBox.ContextMenu = ConSm
        AddHandler DirectCast(cs, FormattableTextBoxColumn).SetCellFormat, AddressOf FormatGridRow
        DataGridTableStyle1.GridColumnStyles.Add(cs)

        cs = New FormattableTextBoxColumn
        cs.MappingName = "e3"
        cs.HeaderText = "(материалы)"
        cs.Width = 72
        DirectCast(cs, FormattableTextBoxColumn).TextBox.ContextMenu = ConSm
        AddHandler DirectCast(cs, FormattableTextBoxColumn).SetCellFormat, AddressOf FormatGridRow
        DataGridTableStyle1.GridColumnStyles.Add(cs)

        cs = New FormattableTextBoxColumn
        cs.MappingName = "s1"
        cs.HeaderText = "Всего затрат"
        cs.Width = 90
        cs.ReadOnly = True
        AddHandler DirectCast(cs, FormattableTextBoxColumn).SetCellFormat, AddressOf FormatGridRow
        DataGridTableStyle1.GridColumnStyles.Add(cs)

        cs = New FormattableTextBoxColumn
        cs.MappingName = "s2"
        cs.HeaderText = "(работа)"
        cs.Width = 72
        cs.ReadOnly = True
        AddHandler DirectCast(cs, FormattableTextBoxColumn).SetCellFormat, AddressOf FormatGridRow
        DataGridTableStyle1.GridColumnStyles.Add(cs)


        cs = New FormattableTextBoxColumn
        cs.MappingName = "s3"
        cs.HeaderText = "(материалы)"
        cs.Width = 72
        cs.ReadOnly = True
        AddHandler DirectCast(cs, FormattableTextBoxColumn).SetCellFormat, AddressOf FormatGridRow
        DataGridTableStyle1.GridColumnStyles.Add(cs)


        ' Sorting is off, so rows keep the bound table's order.
        DataGridTableStyle1.AllowSorting = False
        DgLsm.TableStyles.Add(DataGridTableStyle1)


        ' Both date pickers and the labels and panel start disabled or hidden.
        DT1R.Enabled = False
        DT2R.Enabled = False
        LRazdel.Visible = False
        LNaim.Visible = False
        PanLsm.Visible = False

    End Sub
    ''' <summary>
    ''' Closing validates only what is shown: Mono validates hidden boxes and the grid's hidden
    ''' cell editor too, whose checks would stop the close.
    ''' </summary>
    Public Overrides Function ValidateChildren() As Boolean
        Return ValidateChildren(ValidationConstraints.Visible)
    End Function

    Private Sub TKoef_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TKoef.Validating
        ' The text is first rewritten to use the current culture's decimal separator; with "," as
        ' separator, "1.25" becomes "1,25". Any other separator leaves the text as typed.
        Dim csep As String = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        If csep = "." Then
            TKoef.Text = TKoef.Text.Replace(",", ".")
        Else
            If csep = "," Then TKoef.Text = TKoef.Text.Replace(".", ",")
        End If
        ' The rewritten text stays in the box even when the check fails and focus is held by
        ' e.Cancel.
        If Not IsNumeric(TKoef.Text) Then
            MessageBox.Show("Значение коэффициента неверно." + ControlChars.NewLine + "Допускается использование символов '0123456789" + _
                csep + "'", "Ошибка!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
        End If

    End Sub
    Private Sub kol_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ' The handler is attached to the k column's editing TextBox, so sender is cast to TextBox.
        Dim t As System.Windows.Forms.TextBox = CType(sender, System.Windows.Forms.TextBox)
        ' Index 5 is the k column in the "sm" style; in any other column the handler returns
        ' without checking.
        If DgLsm.CurrentCell.ColumnNumber <> 5 Then Exit Sub

        ' Same separator normalisation as TKoef_Validating, followed by the same IsNumeric check.
        Dim csep As String = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        If csep = "." Then
            t.Text = t.Text.Replace(",", ".")
        Else
            If csep = "," Then t.Text = t.Text.Replace(".", ",")
        End If
        If Not IsNumeric(t.Text) Then
            MessageBox.Show("Значение количества неверно." + ControlChars.NewLine + "Допускается использование символов '0123456789" + _
                csep + "'", "Ошибка!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            e.Cancel = True
        End If

    End Sub
    Private Sub DT1R_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles DT1R.Validating
        ' Keeps the range ordered: a start date after the end date pulls the end date up to it.
        If DT1R.Value > DT2R.Value Then DT2R.Value = DT1R.Value
    End Sub
    Private Sub DT2R_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles DT2R.Validating
        ' Mirror rule: an end date before the start date pulls the start date down to it.
        If DT2R.Value < DT1R.Value Then DT1R.Value = DT2R.Value
    End Sub
    ''' <summary>
    ''' Copies the selected tree node's data from a project folder under Copyfolder into tekfolder.
    ''' Copyfolder is rebuilt from the node's parent, or grandparent, text. Only an "L" node under a
    ''' "P" parent, or any "O" node, is copied; any other node does nothing after the Yes.
    ''' </summary>
    Private Sub Paste(ByVal Copyfolder As String, ByVal tekfolder As String)

        Dim tNode As New TreeNode
        Dim SourceNode As System.Windows.Forms.TreeNode
        SourceNode = Me.TreeDB.SelectedNode

        Dim dr0, dr As DataRow
        Dim ds As New DataSet
        Dim dtSm As New DataTable
        Dim dv As DataView
        Dim RevNomer As Short

        Dim sNaim As String
        Dim sNomm, s_fs As String
        Dim S1, S2, S3 As Long
        Dim ss As String
        Dim Reg, Gks As Short

        Dim VidLsm As Short
        Const titmes As String = "Экспорт"


        ' A node whose parent tag starts with "P" uses the parent's text as the subfolder.
        ' Otherwise the grandparent's text is used, so the node must have both.
        If Mid(SourceNode.Parent.Tag, 1, 1) = "P" Then
            Copyfolder = Copyfolder + "\" + SourceNode.Parent.Text
        Else
            Copyfolder = Copyfolder + "\" + SourceNode.Parent.Parent.Text
        End If

        Dim m As Windows.Forms.DialogResult
        If Mid(SourceNode.Tag, 1, 1) = "L" Then
            ' Button2 is the default, so Enter answers No and nothing is copied.
            m = MessageBox.Show(titmes + " сметы - " + SourceNode.Text + "?", titmes, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
        Else
            m = MessageBox.Show(titmes + " объекта - " + SourceNode.Text + "?", titmes, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
        End If

        If m = Windows.Forms.DialogResult.Yes Then
            'подготовка dsFol
            ds.ReadXmlSchema(fPath + "\dsFol.xsd")
            dtSm = ds.Tables(0).Clone
            'Local/Object - Project
            If Mid(SourceNode.Tag, 1, 1) = "L" And Mid(SourceNode.Parent.Tag, 1, 1) = "P" Then

                Try
                    ds.ReadXml(Copyfolder + "\info.x")
                    dv = New DataView(ds.Tables(0))
                    ' The record number is the tag text after its first letter; CShort throws on a
                    ' non-numeric tag, and that lands in the Catch.
                    RevNomer = CShort(Mid(SourceNode.Tag, 2))
                    Dim Nomer As Short = RevNomer
                    dv.RowFilter = "Tip=0 and Nomer=" + Nomer.ToString

                    ' dv(0) throws when no Tip=0 row has this Nomer; the exception is shown by the
                    ' Catch.
                    sNaim = dv(0)("Naim") : sNomm = dv(0)("Nomm")
                    VidLsm = dv(0)("Vid") : S1 = dv(0)("S1") : S2 = dv(0)("S2") : S3 = dv(0)("S3")
                    ss = dv(0)("SS") : s_fs = dv(0)("FS") : Reg = dv(0)("R") : Gks = dv(0)("G")

                    ' Finds the first free number in the target and appends each number tried to
                    ' the name. With Nomer 5 and files 5.0 and 6.0 present, RevNomer ends at 7 and
                    ' the name gains "6" then "7".
                    While File.Exists(tekfolder + "\" + RevNomer.ToString + ".0")
                        RevNomer += 1
                        sNaim += RevNomer.ToString
                    End While
                    ' The source file keeps its own number; only the copy takes RevNomer.
                    File.Copy(Copyfolder + "\" + Nomer.ToString + ".0", tekfolder + "\" + RevNomer.ToString + ".0")
                    ' ds is emptied and refilled from the target folder's info.x, so the new row
                    ' is appended to that index, not the source's.
                    ds.Clear()
                    ds.ReadXml(tekfolder + "\info.x")
                    dr = ds.Tables(0).NewRow
                    dr("Folder") = tekfolder
                    dr("Nomer") = RevNomer
                    ' Ext 0 and Tip 0 mark the copy as a top-level estimate in the target index.
                    dr("Ext") = 0
                    dr("Tip") = 0
                    dr("Naim") = sNaim
                    dr("Nomm") = sNomm
                    dr("Vid") = VidLsm
                    dr("S1") = S1
                    dr("S2") = S2
                    dr("S3") = S3
                    dr("SS") = ss
                    dr("FS") = s_fs
                    dr("R") = Reg
                    dr("G") = Gks
                    ds.Tables(0).Rows.Add(dr)
                    ds.AcceptChanges()
                    ds.WriteXml(tekfolder + "\info.x")
                    'update lsm
                    mdsSm = New DataSet
                    ' The copied file is read into a fresh mdsSm through EncryptXml. Its first
                    ' row's Naim is replaced with the possibly suffixed name, and the data set
                    ' goes back to the same path through CryptXml.
                    mdsSm.ReadXmlSchema(fPath + "\dsLsm.xsd")
                    EncryptXml(mdsSm, tekfolder + "\" + RevNomer.ToString + ".0")
                    mdsSm.Tables(0).Rows(0)("Naim") = sNaim
                    mdsSm.AcceptChanges()
                    CryptXml(mdsSm, tekfolder + "\" + RevNomer.ToString + ".0")
                    MessageBox.Show(titmes + " произведен!", "Обмен данными", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Catch ex As Exception
                    MessageBox.Show(ex.ToString, "Ошибка обмена данными", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End Try
            Else

                ' Object copy: the object's own Tip=1 row plus every Tip=2 row whose Ext holds the
                ' object's number.
                If Mid(SourceNode.Tag, 1, 1) = "O" Then 'Object
                    Try
                        ds.ReadXml(Copyfolder + "\info.x")
                        dv = New DataView(ds.Tables(0))

                        RevNomer = CShort(Mid(SourceNode.Tag, 2))
                        Dim Nomer As Short = RevNomer

                        dv.RowFilter = "Tip=1 and Nomer=" + Nomer.ToString
                        sNaim = dv(0)("Naim") : sNomm = dv(0)("Nomm") : ss = dv(0)("SS")
                        s_fs = dv(0)("FS") : Reg = dv(0)("R") : Gks = dv(0)("G")

                        ' The same view is refiltered; its rows are copied into dtSm because ds is
                        ' cleared before the target index is loaded.
                        dv.RowFilter = "Tip=2 and Ext=" + Nomer.ToString
                        For i As Short = 0 To dv.Count - 1
                            dr0 = dtSm.NewRow
                            dr0("Nomer") = dv(i)("Nomer")
                            dr0("Ext") = dv(i)("Ext")
                            dr0("Tip") = dv(i)("Tip")
                            dr0("Naim") = dv(i)("Naim")
                            dr0("Nomm") = dv(i)("Nomm")
                            dr0("Vid") = dv(i)("Vid")
                            dr0("S1") = dv(i)("S1")
                            dr0("S2") = dv(i)("S2")
                            dr0("S3") = dv(i)("S3")
                            dr0("SS") = dv(i)("SS")
                            dr0("FS") = dv(i)("FS")
                            dr0("R") = dv(i)("R")
                            dr0("G") = dv(i)("G")
                            dtSm.Rows.Add(dr0)
                        Next

                        ' Same free-number search as for an estimate, but on ".O" files.
                        While File.Exists(tekfolder + "\" + RevNomer.ToString + ".O")
                            RevNomer += 1
                            sNaim += RevNomer.ToString
                        End While
                        File.Copy(Copyfolder + "\" + Nomer.ToString + ".O", tekfolder + "\" + RevNomer.ToString + ".O")

                        ds.Clear()
                        ds.ReadXml(tekfolder + "\info.x")
                        dr = ds.Tables(0).NewRow
                        dr("Folder") = tekfolder
                        dr("Nomer") = RevNomer
                        dr("Ext") = 0
                        dr("Tip") = 1
                        dr("Naim") = sNaim
                        dr("Nomm") = sNomm
                        ' The object row is written with Vid and the three sums set to zero; only
                        ' its name, number, dates, R and G come from the source.
                        dr("Vid") = 0
                        dr("S1") = 0
                        dr("S2") = 0
                        dr("S3") = 0
                        dr("SS") = ss
                        dr("FS") = s_fs
                        dr("R") = Reg
                        dr("G") = Gks
                        ds.Tables(0).Rows.Add(dr)

                        ' Child rows keep their own Nomer, but Ext is set to RevNomer so they
                        ' belong to the new object number.
                        For Each dr0 In dtSm.Rows
                            dr = ds.Tables(0).NewRow
                            dr("Folder") = tekfolder
                            dr("Nomer") = dr0("Nomer")
                            dr("Tip") = dr0("Tip")
                            dr("Naim") = dr0("Naim")
                            dr("Nomm") = dr0("Nomm")
                            dr("Vid") = dr0("Vid")
                            dr("S1") = dr0("S1")
                            dr("S2") = dr0("S2")
                            dr("S3") = dr0("S3")
                            dr("SS") = dr0("SS")
                            dr("FS") = dr0("FS")
                            dr("R") = dr0("R")
                            dr("G") = dr0("G")
                            dr("Ext") = RevNomer
                            ds.Tables(0).Rows.Add(dr)
                        Next
                        ds.AcceptChanges()
                        ds.WriteXml(tekfolder + "\info.x")
                        'update osm
                        mdsSm = New DataSet
                        mdsSm.ReadXmlSchema(fPath + "\dsOsm.xsd")
                        EncryptXml(mdsSm, tekfolder + "\" + RevNomer.ToString + ".O")
                        mdsSm.Tables(0).Rows(0)("Naim") = sNaim
                        mdsSm.AcceptChanges()
                        CryptXml(mdsSm, tekfolder + "\" + RevNomer.ToString + ".O")
                        MessageBox.Show(titmes + " произведен!", "Обмен данными", MessageBoxButtons.OK, MessageBoxIcon.Information)


                        ' Child files are named childNumber.objectNumber. With child tag "L12",
                        ' source "O3" and RevNomer 7, the file 12.3 is copied to 12.7.
                        For Each tNode In SourceNode.Nodes
                            File.Copy(Copyfolder + "\" + Mid(tNode.Tag, 2) + "." + Mid(SourceNode.Tag, 2), tekfolder + "\" + Mid(tNode.Tag, 2) + _
                                "." + RevNomer.ToString)
                        Next

                    Catch ex As Exception
                        MessageBox.Show(ex.ToString, "Ошибка обмена данными", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End Try
                End If

            End If
        End If


    End Sub
    Private Sub BtnDo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnDo.Click
        ' Unchecking mReg runs the unchecked branch of mReg_CheckedChanged before the message is
        ' shown.
        mReg.Checked = False
        MessageBox.Show("Пересчет доступен только в полной версии!", "Пересчет", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
    Private Sub readRF()
        Dim cmd As OleDbDataAdapter
        Dim dt As New DataTable
        Dim bs As DataView
        Dim dr As DataRow

        Dim s As String

        ' Jet's & operator builds display text such as "kod - naim" for each region, ordered by
        ' kod.
        s = "Select kod,kod & ' - ' & naim as name From regions Order By kod"
        cmd = New OleDbDataAdapter(s, _
            "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & rssPath)

        cmd.Fill(dt) : dr = dt.NewRow
        ' An extra row with kod "0" is added locally; the database table is not changed.
        dr("kod") = "0" : dr("name") = "0 - неизвестен"
        dt.Rows.Add(dr)
        bs = New DataView(dt)

        ' Sorting the view by kod places the added 0 row among the loaded rows; Reg binds to this
        ' view, which mReg_CheckedChanged later filters.
        bs.Sort = "kod"
        Reg.DataSource = bs
        Reg.ValueMember = "kod"
        Reg.DisplayMember = "name"
    End Sub
    Private Sub mReg_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mReg.CheckedChanged
        Dim bs As DataView = CType(Reg.DataSource, DataView)

        If mReg.Checked Then
            BtnDo.Visible = True
            lReg.Text = "Укажите регион РФ для пересчета"
            Reg.Enabled = True
            ' The selection is saved before filtering, because changing RowFilter rebuilds the
            ' list Reg shows. It is then set back by value.
            Dim Nomer As Short = Reg.SelectedValue
            ' While choosing a region for recalculation, the kod 0 entry is hidden.
            bs.RowFilter = "kod<>0"
            Reg.SelectedValue = Nomer
            Reg.Focus()
            mReg.Visible = False

        Else
            BtnDo.Visible = False
            lReg.Text = "Регион РФ"
            TNamer.Focus()
            ' Clearing the filter brings the kod 0 entry back.
            bs.RowFilter = ""
            Reg.Enabled = False
            mReg.Visible = True

            Dim SourceNode As System.Windows.Forms.TreeNode
            SourceNode = Me.TreeDB.SelectedNode
            ' After leaving region selection, ObnInf is called with the node currently selected in
            ' TreeDB.
            ObnInf(SourceNode)

        End If
    End Sub
    Private Sub Reg_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Reg.KeyPress, BtnDo.KeyPress
        ' Escape in Reg or BtnDo unchecks mReg, which restores the form through
        ' mReg_CheckedChanged.
        If e.KeyChar = ChrW(Keys.Escape) Then
            mReg.Checked = False
        End If
    End Sub
    Private Sub TNaim_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TNaim.KeyPress, TNaimSm.KeyPress, _
        TNomerSm.KeyPress, TNaimLsm.KeyPress, TNomerLsm.KeyPress, TNamer.KeyPress
        ' Undo and ClearUndo are called late-bound on sender, so each listed control must expose
        ' both at run time. Escape undoes the last edit and clears the buffer, so a second Escape
        ' does not redo it.
        If e.KeyChar = ChrW(Keys.Escape) Then sender.Undo() : sender.ClearUndo()
    End Sub

End Class
