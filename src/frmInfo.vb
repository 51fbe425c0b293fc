''' <summary>
''' Shows details for the row currently selected in one of two grids reached through modPublicVar:
''' frmBBF if it is set, otherwise frmBB. On load it reads that row's columns 2 and 3 as nomer and
''' n_tab. It then runs one of two Jet queries against the database at modPublicVar.rssPath and
''' shows or hides labels, text boxes and the grid dg to match. FormatGridRow colours cells of the
''' grid columns built on load. dg_SizeChanged keeps the description column sized to the grid.
''' </summary>
Public Class frmInfo

#Region " Код, автоматически создаваемый конструктором форм Windows "

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#End Region

    Private Sub frmInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim nomer, n_tab As Short
        Dim ds As New DataTable("analo")
        Dim dv As DataView
        Dim flg As Boolean = False

        ' flg picks the branch: true for any frmBBF row, or for a frmBB row whose column 0 equals
        ' 2, and then only the work description text from u_opis is shown.
        If modPublicVar.frmBBF IsNot Nothing Then
            nomer = modPublicVar.frmBBF.DgBBF(modPublicVar.frmBBF.DgBBF.CurrentRowIndex, 2)
            n_tab = modPublicVar.frmBBF.DgBBF(modPublicVar.frmBBF.DgBBF.CurrentRowIndex, 3)
            flg = True
        Else
            If modPublicVar.frmBB.DgBB(modPublicVar.frmBB.DgBB.CurrentRowIndex, 0) = 2 Then flg = True
            nomer = modPublicVar.frmBB.DgBB(modPublicVar.frmBB.DgBB.CurrentRowIndex, 2)
            n_tab = modPublicVar.frmBB.DgBB(modPublicVar.frmBB.DgBB.CurrentRowIndex, 3)
        End If

        If Not flg Then
            ' The left join keeps the analogi row even without description rows; its npp is then
            ' DBNull, which decides below whether the grid is shown. nomer and n_tab are
            ' concatenated into the SQL text.
            Dim myAdapter As New OleDb.OleDbDataAdapter("Select aa.opis_plos,aa.poset,aa.objem,aa.plos,ao.npp,ao.n_opis,ao.opis,aa.tip From analogi aa" & _
                " Left Join analogi_opis ao On aa.nomer=ao.nomer and aa.kod_analog=ao.kod_analog Where aa.nomer=" & nomer & " and aa.kod_analog=" & n_tab & _
                " Order by ao.npp", "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & modPublicVar.rssPath)
            Try
                myAdapter.Fill(ds)
            Catch
                MessageBox.Show("Произошла ошибка." & vbLf & "Данные отсутствуют.", "Подключение к данным", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try

            dv = New DataView(ds)

            LOpis.Text = "Основные объемно-планировочные показатели"
            TOpis.Visible = False
            ' The header fields come from the first row only, since the join repeats the analogi
            ' values on every description row; an empty result makes Item(0) fail here.
            TM.Text = dv.Item(0).Item("opis_plos").ToString & ": " & dv.Item(0).Item("poset").ToString
            TObjem.Text = dv.Item(0).Item("objem").ToString
            TPlos.Text = dv.Item(0).Item("plos").ToString

            ' Rows with tip equal to 2 hide the volume and area fields.
            If dv.Item(0).Item("tip") = 2 Then
                LO.Visible = False
                TObjem.Visible = False
                LP.Visible = False
                TPlos.Visible = False
            End If

            If Not IsDBNull(dv.Item(0).Item("npp")) Then
                Dim dgs As New DataGridTableStyle
                ' This must equal the DataTable name given when ds was created, or the grid
                ' ignores the style; dg_SizeChanged also finds the style by this name.
                dgs.MappingName = "analo"
                Dim csClm As FormattableTextBoxColumn = New FormattableTextBoxColumn
                csClm.MappingName = "npp"
                csClm.HeaderText = "№"
                csClm.Width = 20
                ' Each column raises SetCellFormat per cell, so FormatGridRow decides every cell's
                ' colours.
                AddHandler csClm.SetCellFormat, AddressOf FormatGridRow
                dgs.GridColumnStyles.Add(csClm)

                csClm = New FormattableTextBoxColumn
                csClm.MappingName = "n_opis"
                csClm.HeaderText = "Конструктивный элемент"
                csClm.Width = 170
                AddHandler csClm.SetCellFormat, AddressOf FormatGridRow
                dgs.GridColumnStyles.Add(csClm)

                csClm = New FormattableTextBoxColumn
                csClm.MappingName = "opis"
                csClm.HeaderText = "Описание"
                csClm.Width = 370
                csClm.TextBox.ScrollBars = ScrollBars.Vertical
                AddHandler csClm.SetCellFormat, AddressOf FormatGridRow
                ' With widths 20 and 170 before it, this column is resized to dg.Width - 245, so a
                ' 615-wide grid gives the initial 370.
                dgs.GridColumnStyles.Add(csClm)
                dgs.HeaderForeColor = SystemColors.Desktop
                dgs.PreferredRowHeight = 35
                dgs.HeaderFont = New System.Drawing.Font("Microsoft Sans Serif", 9)
                dg.TableStyles.Add(dgs)
                ' The grid is a read-only view: no edits, new rows or deletes.
                dv.AllowEdit = False
                dv.AllowNew = False
                dv.AllowDelete = False
                dg.DataSource = dv
                dg.Visible = True
            Else
                dg.Visible = False
            End If

        Else
            Dim myAdapter As New OleDb.OleDbDataAdapter("Select opis From u_opis Where nomer=" & nomer & " and n_tab=" & n_tab, _
                "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & modPublicVar.rssPath)
            Try
                myAdapter.Fill(ds)
            Catch
                MessageBox.Show("Произошла ошибка." & vbLf & "Данные отсутствуют.", "Подключение к данным", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
            ' Only the first returned row's text is shown.
            TOpis.Text = ds.Rows(0).Item("opis").ToString
            LOpis.Text = "Описание комплекса работ"
            TOpis.Visible = True
            LM.Visible = False
            TM.Visible = False
            LO.Visible = False
            TObjem.Visible = False
            LP.Visible = False
            TPlos.Visible = False
            dg.Visible = False
        End If
    End Sub

    Private Sub FormatGridRow(ByVal sender As Object, ByVal e As DataGridFormatCellEventArgs)
        ' Selected rows keep the grid's own selection colours.
        If dg.IsSelected(e.Row) Then Exit Sub
        ' On the current row the number and description cells turn beige with steel-blue text; on
        ' other rows only the description cell turns beige, and the element name cell is never
        ' recoloured.
        If (e.Column = 0 Or e.Column = 2) And e.Row = dg.CurrentRowIndex Then
            e.BackBrush = Brushes.Beige
            e.ForeBrush = Brushes.SteelBlue
        ElseIf e.Column = 2 Then
            e.BackBrush = Brushes.Beige
        End If
    End Sub

    Private Sub dg_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dg.SizeChanged
        ' The style exists only after the analogi branch has built it, so resizes before that, or
        ' in the text branch, do nothing.
        If dg.TableStyles("analo") Is Nothing Then Exit Sub
        dg.TableStyles("analo").GridColumnStyles("opis").Width = dg.Width - 245
    End Sub
End Class
