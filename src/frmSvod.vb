' Shows a read-only summary of estimate records in three grids, each grouping its rows by code and
' name, together with running totals. On load the form first adds one grid style per grid.
' LoadData then reads the shared table dn of frmM.mdsSm three times, once for each kk value 0, 1
' and 2. Each pass collapses adjacent rows with the same k and n into a single row of sums and
' stores it in the form's own table dt. Three views over dt feed the grids, and the total boxes
' combine sums from dt with totals already shown on frmM. NaimWidth looks the styles up by name,
' so it must run after they exist; it runs again when dgPr or dgDop is resized.
Imports WindowsApplication2.modPublicVar

Public Class frmSvod
    ''' <summary>
    ''' During LoadData this view points at frmM's table, and each grouping pass replaces it with a
    ''' new view that has its own filter.
    ''' </summary>
    Private dv As DataView
    ''' <summary>
    ''' One view over dt per grid, created in LoadData. Each keeps its grid in k, n order, which is
    ''' the order the rows were numbered in.
    ''' </summary>
    Private dvVr As DataView
    Private dvPr As DataView
    Private dvDop As DataView

    ''' <summary>
    ''' Local summary table named dn, rebuilt on each LoadData call. Every row carries its section
    ''' in kk and its running number within that section in kn.
    ''' </summary>
    Private dt As DataTable

    ''' <summary>
    ''' Builds three styles before LoadData binds the grids, because NaimWidth, called next, indexes
    ''' these styles by the name dn.
    ''' </summary>
    Private Sub frmSvod_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' стили таблиц
        Dim TableStyle0 As New DataGridTableStyle()
        TableStyle0.BackColor = Color.Ivory
        ' The mapping name matches dt.TableName, so the grids bound to views of dt use these
        ' columns instead of default ones.
        TableStyle0.MappingName = "dn"

        'поля таблицы Временные
        Dim dgtc10 As DataGridTextBoxColumn
        dgtc10 = New DataGridTextBoxColumn() 'счетчик строк
        dgtc10.MappingName = "kn"
        dgtc10.HeaderText = "№"
        dgtc10.Width = 30
        TableStyle0.GridColumnStyles.Add(dgtc10)

        dgtc10 = New DataGridTextBoxColumn() 'код записи Перечня
        dgtc10.MappingName = "k"
        dgtc10.HeaderText = "Код"
        dgtc10.Width = 30
        dgtc10.NullText = "<.>"
        dgtc10.ReadOnly = True
        TableStyle0.GridColumnStyles.Add(dgtc10)

        Dim tsmi20 As FormattableTextBoxColumn
        tsmi20 = New FormattableTextBoxColumn() 'наименование
        tsmi20.HeaderText = "Наименование"
        tsmi20.MappingName = "n"
        tsmi20.NullText = "<пусто>"
        tsmi20.TextBox.ScrollBars = ScrollBars.Vertical
        tsmi20.TextBox.Multiline = True
        tsmi20.TextBox.WordWrap = True
        ' The name column gets no width here; NaimWidth later sets it from the grid's width.
        TableStyle0.GridColumnStyles.Add(tsmi20)

        dgtc10 = New DataGridTextBoxColumn() 'сумма Подряд
        dgtc10.MappingName = "s0"
        dgtc10.HeaderText = "Подряд"
        dgtc10.NullText = "0"
        dgtc10.Width = 90
        TableStyle0.GridColumnStyles.Add(dgtc10)

        dgtc10 = New DataGridTextBoxColumn() 'сумма Оборудование
        dgtc10.MappingName = "s1"
        dgtc10.HeaderText = "Оборудование"
        dgtc10.NullText = "0"
        dgtc10.Width = 90
        TableStyle0.GridColumnStyles.Add(dgtc10)

        TableStyle0.PreferredRowHeight = 28
        ' With sorting off, rows stay in the view's k, n order, so the kn numbers read in
        ' sequence.
        TableStyle0.AllowSorting = False
        dgVr.TableStyles.Add(TableStyle0)


        TableStyle0 = New DataGridTableStyle()
        TableStyle0.BackColor = Color.Ivory
        TableStyle0.MappingName = "dn"

        dgtc10 = New DataGridTextBoxColumn() 'счетчик строк
        dgtc10.MappingName = "kn"
        dgtc10.HeaderText = "№"
        dgtc10.Width = 30
        TableStyle0.GridColumnStyles.Add(dgtc10)

        dgtc10 = New DataGridTextBoxColumn() 'код записи Перечня
        dgtc10.MappingName = "k"
        dgtc10.HeaderText = "Код"
        dgtc10.Width = 30
        dgtc10.NullText = "<.>"
        dgtc10.ReadOnly = True
        TableStyle0.GridColumnStyles.Add(dgtc10)

        tsmi20 = New FormattableTextBoxColumn() 'наименование
        tsmi20.HeaderText = "Наименование"
        tsmi20.MappingName = "n"
        tsmi20.NullText = "<пусто>"
        tsmi20.TextBox.ScrollBars = ScrollBars.Vertical
        tsmi20.TextBox.Multiline = True
        tsmi20.TextBox.WordWrap = True
        TableStyle0.GridColumnStyles.Add(tsmi20)

        dgtc10 = New DataGridTextBoxColumn() 'сумма Подряд
        dgtc10.MappingName = "s0"
        dgtc10.HeaderText = "Подряд"
        dgtc10.NullText = "0"
        dgtc10.Width = 90
        TableStyle0.GridColumnStyles.Add(dgtc10)

        dgtc10 = New DataGridTextBoxColumn() 'сумма Оборудование
        dgtc10.MappingName = "s1"
        dgtc10.HeaderText = "Оборудование"
        dgtc10.NullText = "0"
        dgtc10.Width = 90
        TableStyle0.GridColumnStyles.Add(dgtc10)

        TableStyle0.PreferredRowHeight = 20
        TableStyle0.AllowSorting = False
        dgPr.TableStyles.Add(TableStyle0)


        TableStyle0 = New DataGridTableStyle()
        TableStyle0.BackColor = Color.Ivory
        TableStyle0.MappingName = "dn"

        dgtc10 = New DataGridTextBoxColumn() 'счетчик строк
        dgtc10.MappingName = "kn"
        dgtc10.HeaderText = "№"
        dgtc10.Width = 30
        TableStyle0.GridColumnStyles.Add(dgtc10)

        dgtc10 = New DataGridTextBoxColumn() 'код записи Перечня
        dgtc10.MappingName = "k"
        dgtc10.HeaderText = "Код"
        dgtc10.Width = 30
        dgtc10.NullText = "<.>"
        dgtc10.ReadOnly = True
        TableStyle0.GridColumnStyles.Add(dgtc10)

        tsmi20 = New FormattableTextBoxColumn() 'наименование
        tsmi20.HeaderText = "Наименование"
        tsmi20.MappingName = "n"
        tsmi20.NullText = "<пусто>"
        tsmi20.TextBox.ScrollBars = ScrollBars.Vertical
        tsmi20.TextBox.Multiline = True
        tsmi20.TextBox.WordWrap = True
        ' Initial width only; NaimWidth replaces it with dgDop.Width minus 375.
        tsmi20.Width = 300
        TableStyle0.GridColumnStyles.Add(tsmi20)

        dgtc10 = New DataGridTextBoxColumn() 'сумма Подряд
        dgtc10.MappingName = "s0"
        dgtc10.HeaderText = "Подряд"
        dgtc10.NullText = "0"
        dgtc10.Width = 90
        TableStyle0.GridColumnStyles.Add(dgtc10)

        dgtc10 = New DataGridTextBoxColumn() 'сумма Оборудование
        dgtc10.MappingName = "s1"
        dgtc10.HeaderText = "Оборудование"
        dgtc10.NullText = "0"
        dgtc10.Width = 90
        TableStyle0.GridColumnStyles.Add(dgtc10)

        ' Only this grid shows s2, since only the kk=2 pass fills that column.
        dgtc10 = New DataGridTextBoxColumn() 'сумма Прочие
        dgtc10.MappingName = "s2"
        dgtc10.HeaderText = "Прочие"
        dgtc10.NullText = "0"
        dgtc10.Width = 90
        TableStyle0.GridColumnStyles.Add(dgtc10)

        TableStyle0.PreferredRowHeight = 28
        TableStyle0.AllowSorting = False
        dgDop.TableStyles.Add(TableStyle0)


        ' LoadData binds the grids, and only then does NaimWidth size the name columns.
        LoadData()  'загрузка данных
        NaimWidth()
    End Sub

    ''' <summary>
    ''' Fills dt in three passes, then binds the grids and computes totals. Each pass walks a view
    ''' sorted by k, n and compares every row only with the previous key. A change of k or n writes
    ''' out the finished group and opens a new one.
    ''' </summary>
    Private Sub LoadData()
        Dim dcDn As DataColumn
        Dim drDn As DataRow

        Try
            ' определение таблицы Сметных записей
            dt = New DataTable()

            ' Holds the section, 0, 1 or 2, set by the pass that wrote the row.
            dcDn = New DataColumn() 'Sdvig
            dcDn.ColumnName = "kk"
            dcDn.DataType = System.Type.GetType("System.Int16")
            dt.Columns.Add(dcDn)

            dcDn = New DataColumn() 'IdCain
            dcDn.ColumnName = "kn"
            dcDn.DataType = System.Type.GetType("System.Int16")
            dt.Columns.Add(dcDn)

            dcDn = New DataColumn() 'Id
            dcDn.ColumnName = "k"
            dcDn.DataType = System.Type.GetType("System.Int16")
            dt.Columns.Add(dcDn)

            dcDn = New DataColumn() 'Naim
            dcDn.ColumnName = "n"
            dcDn.DataType = System.Type.GetType("System.String")
            dt.Columns.Add(dcDn)

            dcDn = New DataColumn() 'Summa0 (Подряд)
            dcDn.ColumnName = "s0"
            dcDn.DataType = System.Type.GetType("System.Int64")
            ' A default of 0 leaves s2 at 0 in rows from the first two passes, which never set it,
            ' so Sum(s2) over them gives 0 rather than null.
            dcDn.DefaultValue = 0
            dt.Columns.Add(dcDn)

            dcDn = New DataColumn() 'Summa1 (Оборудование)
            dcDn.ColumnName = "s1"
            dcDn.DataType = System.Type.GetType("System.Int64")
            dcDn.DefaultValue = 0
            dt.Columns.Add(dcDn)

            dcDn = New DataColumn() 'Summa2 (Прочие)
            dcDn.ColumnName = "s2"
            dcDn.DataType = System.Type.GetType("System.Int64")
            dcDn.DefaultValue = 0
            dt.Columns.Add(dcDn)

            dt.TableName = "dn"
            ' конец определения таблицы Сметных записей

            'Заполнение Временных
            dv = New DataView(frmM.mdsSm.Tables("dn"))
            ' Keeps only section 0 rows with a positive sum. Sorting by k then n puts equal keys
            ' next to each other, which the grouping needs.
            dv.RowFilter = "kk=0 and s>0"
            dv.Sort = "k,n"
            ' переход в свой кэш - кэш не пустой
            Dim n, l As Integer
            Dim n1 As String
            Dim ss0, ss1, ss2 As Int64
            ' n = -1 means no group has been opened yet; the first row loads the key and clears
            ' the sums.
            n = -1
            n1 = -1
            ' Running number written to kn, restarted at 1 for each pass.
            l = 1
            For i As Integer = 0 To dv.Count - 1
                If n = -1 Then
                    n = dv(i)("k")
                    n1 = dv(i)("n")
                    ss0 = 0
                    ss1 = 0
                End If
                ' Example: rows (k=3,n=A,v=0,s=100), (3,A,v=1,s=40), (3,A,v=10,s=5),
                ' (5,B,v=0,s=7). The first three accumulate to s0=105, s1=40. The fourth row
                ' writes kn=1 with those sums and opens group 5,B with s0=7. The last-row block
                ' then writes it as kn=2.
                If n <> dv(i)("k") Or n1 <> dv(i)("n") Then
                    drDn = dt.NewRow
                    drDn("kn") = l
                    drDn("kk") = 0
                    drDn("k") = n
                    drDn("n") = n1
                    drDn("s0") = ss0
                    drDn("s1") = ss1
                    dt.Rows.Add(drDn)
                    n = dv(i)("k")
                    n1 = dv(i)("n")
                    ' Values of v of 0 or 10 count toward s0, and 1 or 11 toward s1. Any other v
                    ' is counted in neither.
                    If dv(i)("v") = 0 Or dv(i)("v") = 10 Then
                        ss0 = dv(i)("s")
                        ss1 = 0
                    ElseIf dv(i)("v") = 1 Or dv(i)("v") = 11 Then
                        ss0 = 0
                        ss1 = dv(i)("s")
                    Else
                        ss0 = 0
                        ss1 = 0
                    End If
                    ' l grows only when a group is written out, so kn numbers the groups, not the
                    ' source rows.
                    l = l + 1
                Else
                    ' Same key as the previous row, so the sum is added to the open group.
                    If dv(i)("v") = 0 Or dv(i)("v") = 10 Then
                        ss0 = ss0 + dv(i)("s")
                    ElseIf dv(i)("v") = 1 Or dv(i)("v") = 11 Then
                        ss1 = ss1 + dv(i)("s")
                    End If
                End If

                ' The current row is already counted when this runs, so this writes the open
                ' group. A single source row becomes kn=1 here, and an empty view writes nothing.
                ' The reassignments after Rows.Add have no effect because the loop ends.
                If i = dv.Count - 1 Then
                    drDn = dt.NewRow
                    drDn("kk") = 0
                    drDn("kn") = l
                    drDn("k") = n
                    drDn("n") = n1
                    drDn("s0") = ss0
                    drDn("s1") = ss1
                    dt.Rows.Add(drDn)
                    n = dv(i)("k")
                    n1 = dv(i)("n")
                    If dv(i)("v") = 0 Or dv(i)("v") = 10 Then
                        ss0 = dv(i)("s")
                        ss1 = 0
                    ElseIf dv(i)("v") = 1 Or dv(i)("v") = 11 Then
                        ss0 = 0
                        ss1 = dv(i)("s")
                    End If
                End If
            Next i

            'Заполнение Прочие
            dv = New DataView(frmM.mdsSm.Tables("dn"))
            ' Second pass: the same grouping for section 1, with rows marked kk=1.
            dv.RowFilter = "kk=1 and s>0"
            dv.Sort = "k,n"
            ' переход в свой кэш - кэш не пустой
            n = -1
            l = 1
            For i As Integer = 0 To dv.Count - 1
                If n = -1 Then
                    n = dv(i)("k")
                    n1 = dv(i)("n")
                    ss0 = 0
                    ss1 = 0
                End If
                If n <> dv(i)("k") Or n1 <> dv(i)("n") Then
                    drDn = dt.NewRow
                    drDn("kk") = 1
                    drDn("kn") = l
                    drDn("k") = n
                    drDn("n") = n1
                    drDn("s0") = ss0
                    drDn("s1") = ss1
                    dt.Rows.Add(drDn)
                    n = dv(i)("k")
                    n1 = dv(i)("n")
                    If dv(i)("v") = 0 Or dv(i)("v") = 10 Then
                        ss0 = dv(i)("s")
                        ss1 = 0
                    ElseIf dv(i)("v") = 1 Or dv(i)("v") = 11 Then
                        ss0 = 0
                        ss1 = dv(i)("s")
                    Else
                        ss0 = 0
                        ss1 = 0
                    End If
                    l = l + 1
                Else
                    If dv(i)("v") = 0 Or dv(i)("v") = 10 Then
                        ss0 = ss0 + dv(i)("s")
                    ElseIf dv(i)("v") = 1 Or dv(i)("v") = 11 Then
                        ss1 = ss1 + dv(i)("s")
                    End If
                End If

                If i = dv.Count - 1 Then
                    drDn = dt.NewRow
                    drDn("kk") = 1
                    drDn("kn") = l
                    drDn("k") = n
                    drDn("n") = n1
                    drDn("s0") = ss0
                    drDn("s1") = ss1
                    dt.Rows.Add(drDn)
                    n = dv(i)("k")
                    n1 = dv(i)("n")
                    If dv(i)("v") = 0 Or dv(i)("v") = 10 Then
                        ss0 = dv(i)("s")
                        ss1 = 0
                    ElseIf dv(i)("v") = 1 Or dv(i)("v") = 11 Then
                        ss0 = 0
                        ss1 = dv(i)("s")
                    End If
                End If
            Next i

            'Заполнение Доп.начислений
            dv = New DataView(frmM.mdsSm.Tables("dn"))
            ' Third pass: also routes v of 2 or 12 into s2.
            dv.RowFilter = "kk=2 and s>0"
            dv.Sort = "k,n"
            ' переход в свой кэш - кэш не пустой
            n = -1
            l = 1
            For i As Integer = 0 To dv.Count - 1
                If n = -1 Then
                    n = dv(i)("k")
                    n1 = dv(i)("n")
                    ss0 = 0
                    ss1 = 0
                    ' Only this pass clears ss2, because only this pass writes s2.
                    ss2 = 0
                End If
                If n <> dv(i)("k") Or n1 <> dv(i)("n") Then
                    drDn = dt.NewRow
                    drDn("kk") = 2
                    drDn("kn") = l
                    drDn("k") = n
                    drDn("n") = n1
                    drDn("s0") = ss0
                    drDn("s1") = ss1
                    drDn("s2") = ss2
                    dt.Rows.Add(drDn)
                    n = dv(i)("k")
                    n1 = dv(i)("n")
                    If dv(i)("v") = 0 Or dv(i)("v") = 10 Then
                        ss0 = dv(i)("s")
                        ss1 = 0
                        ss2 = 0
                    ElseIf dv(i)("v") = 1 Or dv(i)("v") = 11 Then
                        ss0 = 0
                        ss1 = dv(i)("s")
                        ss2 = 0
                    ElseIf dv(i)("v") = 2 Or dv(i)("v") = 12 Then
                        ss0 = 0
                        ss1 = 0
                        ss2 = dv(i)("s")
                    End If
                    l = l + 1
                Else
                    If dv(i)("v") = 0 Or dv(i)("v") = 10 Then
                        ss0 = ss0 + dv(i)("s")
                    ElseIf dv(i)("v") = 1 Or dv(i)("v") = 11 Then
                        ss1 = ss1 + dv(i)("s")
                    ElseIf dv(i)("v") = 2 Or dv(i)("v") = 12 Then
                        ss2 = ss2 + dv(i)("s")
                    End If
                End If

                If i = dv.Count - 1 Then
                    drDn = dt.NewRow
                    drDn("kk") = 2
                    drDn("kn") = l
                    drDn("k") = n
                    drDn("n") = n1
                    drDn("s0") = ss0
                    drDn("s1") = ss1
                    drDn("s2") = ss2
                    dt.Rows.Add(drDn)
                    n = dv(i)("k")
                    n1 = dv(i)("n")
                    If dv(i)("v") = 0 Or dv(i)("v") = 10 Then
                        ss0 = dv(i)("s")
                        ss1 = 0
                        ss2 = 0
                    ElseIf dv(i)("v") = 1 Or dv(i)("v") = 11 Then
                        ss0 = 0
                        ss1 = dv(i)("s")
                        ss2 = 0
                    ElseIf dv(i)("v") = 2 Or dv(i)("v") = 12 Then
                        ss0 = 0
                        ss1 = 0
                        ss2 = dv(i)("s")
                    End If
                End If
            Next i

            ' Views over the finished dt split the rows back out by kk for the three grids.
            dvVr = New DataView(dt)
            dvVr.RowFilter = "kk=0"
            dvVr.Sort = "k,n"
            'заполнение данными
            dgVr.DataSource = dvVr
            dgVr.ReadOnly = True

            dvPr = New DataView(dt)
            dvPr.RowFilter = "kk=1"
            dvPr.Sort = "k,n"
            'заполнение данными
            dgPr.DataSource = dvPr
            dgPr.ReadOnly = True

            dvDop = New DataView(dt)
            ' Section 2 rows with k=4 are kept out of the grid and shown only as the Tnds total.
            dvDop.RowFilter = "kk=2 and k<>4"
            dvDop.Sort = "k,n"
            'заполнение данными
            dgDop.DataSource = dvDop
            dgDop.ReadOnly = True


            'итоги
            Dim b2
            'временные
            b2 = dt.Compute("Sum(s0)", "kk=0")
            ' Example: SumSMR of 1000 and s0 sums of 200 in section 0 give 1200.
            TItVr0.Text = CLng(frmM.SumSMR.Text) + IIf(b2.ToString <> "", b2.ToString, 0)
            b2 = dt.Compute("Sum(s1)", "kk=0")
            TItVr1.Text = CLng(frmM.SumOB.Text) + IIf(b2.ToString <> "", b2.ToString, 0)
            'прочие
            b2 = dt.Compute("Sum(s0)", "kk=1")
            ' The totals are cumulative: each section adds its own sums to the previous section's
            ' box. If section 1 adds 50 to the 1200 above, TItPr0 shows 1250.
            TItPr0.Text = CLng(TItVr0.Text) + IIf(b2.ToString <> "", b2.ToString, 0)
            b2 = dt.Compute("Sum(s1)", "kk=1")
            TItPr1.Text = CLng(TItVr1.Text) + IIf(b2.ToString <> "", b2.ToString, 0)
            'дополнительные
            b2 = dt.Compute("Sum(s0)", "kk=2 and k<>4")
            TItDop0.Text = CLng(TItPr0.Text) + IIf(b2.ToString <> "", b2.ToString, 0)
            b2 = dt.Compute("Sum(s1)", "kk=2 and k<>4")
            TItDop1.Text = CLng(TItPr1.Text) + IIf(b2.ToString <> "", b2.ToString, 0)
            b2 = dt.Compute("Sum(s2)", "kk=2 and k<>4")
            ' The s2 total starts from frmM.SumPR rather than from an earlier section, since only
            ' section 2 has s2.
            TItDop2.Text = CLng(frmM.SumPR.Text) + IIf(b2.ToString <> "", b2.ToString, 0)
            ' Adds all three sum columns of section 2 rows with k=4.
            b2 = dt.Compute("Sum(s0)+Sum(s1)+Sum(s2)", "kk=2 and k=4")
            Tnds.Text = IIf(b2.ToString <> "", b2.ToString, 0)
            'всего
            TIt.Text = CLng(TItDop0.Text) + CLng(TItDop1.Text) + CLng(TItDop2.Text) + CLng(Tnds.Text)

        Catch ex As Exception
            ' Any failure ends up here, including a non-numeric total on frmM or a missing column
            ' in the source table. Grids and boxes filled before the failure keep their values.
            MessageBox.Show("Произошла ошибка." & vbLf & "Данные отсутствуют.", "Подключение к данным", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try
    End Sub

    ''' <summary>
    ''' Gives the name column whatever width the fixed columns leave. In dgVr and dgPr those columns
    ''' take 30+30+90+90=240, so 285 leaves 45 more. In dgDop they take 330, so 375 also leaves 45.
    ''' A 600-pixel dgVr gets a 315-pixel name column.
    ''' </summary>
    Private Sub NaimWidth()
        dgVr.TableStyles("dn").GridColumnStyles("n").Width = dgVr.Width - 285
        dgPr.TableStyles("dn").GridColumnStyles("n").Width = dgPr.Width - 285
        dgDop.TableStyles("dn").GridColumnStyles("n").Width = dgDop.Width - 375
    End Sub

    ''' <summary>
    ''' Resizing is skipped until LoadData has bound dgDop, which happens only after Load has added
    ''' the styles NaimWidth looks up. If LoadData fails before that binding, later resizes never
    ''' adjust the widths. Resizing dgVr alone does not trigger this.
    ''' </summary>
    Private Sub dg_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgPr.SizeChanged, dgDop.SizeChanged
        If dgDop.DataSource IsNot Nothing Then
            NaimWidth()
        End If
    End Sub

    ''' <summary>
    ''' Only closes the form; every grid is read-only, so there is nothing to save.
    ''' </summary>
    Private Sub BtnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        Me.Close()
    End Sub

End Class
