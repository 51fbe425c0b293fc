''' <summary>
''' Edits one of five reference tables in a data grid, chosen by the shared value tip (1 to 5), and
''' saves it to that table's file when the form closes. Load builds a grid style for each of the
''' five tables. LoadData then reads the schema, passes dsSpr and the tip's file to EncryptXml, and
''' binds the grid to a view over the table at index tip - 1. It also hooks the currency manager, so
''' that Position_Changed fills in the key of each new row. Keys come from a counter in the sixth
''' table, which soxr writes back along with the data; kol_Validating checks number entries, and
''' NaimWidth stretches the name column to the grid width.
''' </summary>
Public Class frmSpr

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' WithEvents lets dg_SizeChanged handle this grid's resizes, including the one caused by
    ''' setting Size below, which runs before any data is bound.
    ''' </summary>
    Friend WithEvents dg As New CustDataGrid
    Dim dsSpr As New System.Data.DataSet
    Dim mdv As DataView        'dataview для табличных данных
    Dim xDt As DataTable       'таблица
    ''' <summary>
    ''' Last key handed to a new row. It is read from column "i" of the sixth table on load and
    ''' written back there by soxr, so numbering continues across sessions.
    ''' </summary>
    Dim uniq As Integer        'уникальное значение ключевого поля
    ''' <summary>
    ''' Currency manager of the bound view; its PositionChanged event is the only route by which new
    ''' rows receive keys.
    ''' </summary>
    Dim cm As CurrencyManager   'currency manager, управляющий всеми связаными данными

    Private Sub frmSpr_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        dg.Location = New System.Drawing.Point(8, 8)
        dg.Size = New System.Drawing.Size(460, 310)
        dg.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or _
            System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        dg.CaptionVisible = False
        Me.Controls.Add(dg)

        'Разделы-------------------------------------------------------------------------------- 
        Dim tablestyle1 As New System.Windows.Forms.DataGridTableStyle
        tablestyle1.BackColor = System.Drawing.Color.LightGoldenrodYellow
        ' The grid shows the style whose MappingName equals the bound table's name, so of the five
        ' styles built here only the one for the current tip is used.
        tablestyle1.MappingName = "SprRazdel"

        Dim ColoumntextboxNomerR As New System.Windows.Forms.DataGridTextBoxColumn
        ColoumntextboxNomerR.MappingName = "NomerR"
        ' Width 0 hides the key column, but it must stay the first column added: other code
        ' addresses it as dg(row, 0). It is read-only, as Home in a cell moves to it.
        ColoumntextboxNomerR.Width = 0
        ColoumntextboxNomerR.ReadOnly = True
        tablestyle1.GridColumnStyles.Add(ColoumntextboxNomerR)

        Dim ColoumntextboxNamR As New FormattableTextBoxColumn
        ColoumntextboxNamR.HeaderText = "Наименование"
        ColoumntextboxNamR.MappingName = "NaimR"
        ColoumntextboxNamR.NullText = "<пусто>"
        ColoumntextboxNamR.Width = 270
        ColoumntextboxNamR.TextBox.Multiline = True
        ColoumntextboxNamR.TextBox.WordWrap = True
        tablestyle1.GridColumnStyles.Add(ColoumntextboxNamR)
        tablestyle1.PreferredRowHeight = 20

        dg.TableStyles.Add(tablestyle1)

        'ВременныеЗдания Сооружения--------------------------------------------------------------------- 
        Dim tablestyle2 As New System.Windows.Forms.DataGridTableStyle
        tablestyle2.BackColor = System.Drawing.Color.Beige
        tablestyle2.MappingName = "SprVrem"

        Dim ColoumntextboxNomerVr As New System.Windows.Forms.DataGridTextBoxColumn
        ColoumntextboxNomerVr.MappingName = "NomerVr"
        ' Hidden, read-only key column at index 0, kept in that place for the same reasons as the
        ' key column of the first style.
        ColoumntextboxNomerVr.Width = 0
        ColoumntextboxNomerVr.ReadOnly = True
        tablestyle2.GridColumnStyles.Add(ColoumntextboxNomerVr)

        Dim ColoumntextboxNamVr As New FormattableTextBoxColumn
        ColoumntextboxNamVr.HeaderText = "Наименование"
        ColoumntextboxNamVr.MappingName = "NaimVr"
        ColoumntextboxNamVr.NullText = "<пусто>"
        ColoumntextboxNamVr.Width = 350
        ColoumntextboxNamVr.TextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        ColoumntextboxNamVr.TextBox.Multiline = True
        ColoumntextboxNamVr.TextBox.WordWrap = True
        tablestyle2.GridColumnStyles.Add(ColoumntextboxNamVr)

        Dim TextBoxColumn As FormattableTextBoxColumn
        TextBoxColumn = New FormattableTextBoxColumn
        TextBoxColumn.HeaderText = "%"
        TextBoxColumn.MappingName = "VremPr"
        ' A new row shows this text until a value is entered, since the cell holds no value yet.
        TextBoxColumn.NullText = "0,00"
        TextBoxColumn.Width = 50
        ' Every numeric column routes its editor's Validating event to kol_Validating; the name
        ' columns have no such check.
        AddHandler TextBoxColumn.TextBox.Validating, AddressOf Me.kol_Validating
        tablestyle2.GridColumnStyles.Add(TextBoxColumn)

        tablestyle2.PreferredRowHeight = 28

        dg.TableStyles.Add(tablestyle2)

        'Резервный фонд --------------------------------------------------------------------- 
        Dim tablestyle3 As New System.Windows.Forms.DataGridTableStyle
        tablestyle3.BackColor = System.Drawing.Color.Ivory
        tablestyle3.MappingName = "SprRezerv"

        Dim ColoumntextboxNomerRezerv As New System.Windows.Forms.DataGridTextBoxColumn
        ColoumntextboxNomerRezerv.MappingName = "NomerRezerv"
        ColoumntextboxNomerRezerv.Width = 0
        ColoumntextboxNomerRezerv.ReadOnly = True
        tablestyle3.GridColumnStyles.Add(ColoumntextboxNomerRezerv)

        Dim ColoumntextboxNamRezerv As New FormattableTextBoxColumn
        ColoumntextboxNamRezerv.HeaderText = "Наименование"
        ColoumntextboxNamRezerv.MappingName = "NaimRezerv"
        ColoumntextboxNamRezerv.NullText = "<пусто>"
        ColoumntextboxNamRezerv.Width = 350
        ColoumntextboxNamRezerv.TextBox.Multiline = True
        ColoumntextboxNamRezerv.TextBox.WordWrap = True
        ' Both visible columns of this style raise SetCellFormat, so FormatGridRow can colour the
        ' whole row and not just one cell.
        AddHandler ColoumntextboxNamRezerv.SetCellFormat, AddressOf Me.FormatGridRow
        tablestyle3.GridColumnStyles.Add(ColoumntextboxNamRezerv)

        Dim TextBoxColumnRezerv As New FormattableTextBoxColumn
        TextBoxColumnRezerv.HeaderText = "%"
        TextBoxColumnRezerv.MappingName = "RezervPr"
        TextBoxColumnRezerv.NullText = "0,00"
        TextBoxColumnRezerv.Width = 50
        AddHandler TextBoxColumnRezerv.TextBox.Validating, AddressOf Me.kol_Validating
        AddHandler TextBoxColumnRezerv.SetCellFormat, AddressOf Me.FormatGridRow
        tablestyle3.GridColumnStyles.Add(TextBoxColumnRezerv)

        tablestyle3.PreferredRowHeight = 28

        dg.TableStyles.Add(tablestyle3)

        'Прогнозные индексы-------------------------------------------------------------------------------- 
        Dim tablestyle4 As New System.Windows.Forms.DataGridTableStyle
        tablestyle4.BackColor = System.Drawing.Color.FloralWhite
        tablestyle4.MappingName = "SprKoef"

        ' Not hidden, but still column 0 of this style: Position_Changed writes a new row's month
        ' into it, and the user cannot edit it.
        Dim ColoumntextboxMes As New System.Windows.Forms.DataGridTextBoxColumn
        ColoumntextboxMes.HeaderText = "Месяц"
        ColoumntextboxMes.MappingName = "mes"
        ColoumntextboxMes.NullText = "————>"
        ColoumntextboxMes.ReadOnly = True
        ColoumntextboxMes.Width = 160
        tablestyle4.GridColumnStyles.Add(ColoumntextboxMes)

        Dim TextBoxColumnKoef As New FormattableTextBoxColumn
        TextBoxColumnKoef.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        TextBoxColumnKoef.HeaderText = "Коэффициент"
        TextBoxColumnKoef.MappingName = "koef"
        TextBoxColumnKoef.NullText = "1.0"
        TextBoxColumnKoef.Width = 90
        AddHandler TextBoxColumnKoef.TextBox.Validating, AddressOf Me.kol_Validating
        tablestyle4.GridColumnStyles.Add(TextBoxColumnKoef)

        dg.TableStyles.Add(tablestyle4)

        'Дополнительно-------------------------------------------------------------------------------- 
        Dim tablestyle5 As New System.Windows.Forms.DataGridTableStyle
        tablestyle5.BackColor = System.Drawing.Color.LightGoldenrodYellow
        tablestyle5.MappingName = "SprDop"

        Dim ColoumntextboxKod As New System.Windows.Forms.DataGridTextBoxColumn
        ColoumntextboxKod.MappingName = "Kod"
        ColoumntextboxKod.Width = 0
        ColoumntextboxKod.ReadOnly = True
        tablestyle5.GridColumnStyles.Add(ColoumntextboxKod)

        Dim ColoumntextboxNaimDop As New FormattableTextBoxColumn
        ColoumntextboxNaimDop.HeaderText = "Наименование"
        ColoumntextboxNaimDop.MappingName = "NaimDop"
        ColoumntextboxNaimDop.NullText = "<пусто>"
        ColoumntextboxNaimDop.Width = 270
        ColoumntextboxNaimDop.TextBox.Multiline = True
        ColoumntextboxNaimDop.TextBox.WordWrap = True
        tablestyle5.GridColumnStyles.Add(ColoumntextboxNaimDop)
        tablestyle5.PreferredRowHeight = 28

        dg.TableStyles.Add(tablestyle5)

        LoadData()

        ' Runs after LoadData, once the grid is bound and every style exists, because NaimWidth
        ' looks up styles and columns by name.
        NaimWidth()
    End Sub

    Private Sub LoadData()
        Try
            ' Clearing first drops any earlier rows. The schema then sets the table order that the
            ' indices below depend on: 0 to 4 are the reference tables, one per tip, and 5 holds
            ' the key counter.
            dsSpr.Clear()
            dsSpr.ReadXmlSchema(fPath & "\dsSpr.xsd")
            If tip = 1 Then
                EncryptXml(dsSpr, fPath & "\SprRazdel.x")
                Me.Text = " Наименования разделов"
            ElseIf tip = 2 Then
                EncryptXml(dsSpr, fPath & "\SprVrem.x")
                Me.Text = " Временные здания и сооружения"
            ElseIf tip = 3 Then
                EncryptXml(dsSpr, fPath & "\SprRezerv.x")
                Me.Text = " Дополнительные начисления"
            ElseIf tip = 4 Then
                EncryptXml(dsSpr, fPath & "\SprKoef.x")
                Me.Text = " Прогнозные коэффициенты инфляции"
                ' Only this table has fixed column widths (160 + 90), so the form is narrowed to
                ' fit them; NaimWidth leaves tip 4 alone.
                Me.Width = 330
            ElseIf tip = 5 Then
                EncryptXml(dsSpr, fPath & "\SprDop.x")
                Me.Text = " Прочие работы и затраты"
            End If

            ' The view wraps table index tip - 1, so tip 3 shows Tables(2).
            If tip = 1 Then
                mdv = New DataView(dsSpr.Tables(0))
            ElseIf tip = 2 Then
                mdv = New DataView(dsSpr.Tables(1))
            ElseIf tip = 3 Then
                mdv = New DataView(dsSpr.Tables(2))
            ElseIf tip = 4 Then
                mdv = New DataView(dsSpr.Tables(3))
            ElseIf tip = 5 Then
                mdv = New DataView(dsSpr.Tables(4))
            End If
            ' The counter sits in the first row of the sixth table; if that row is missing, the
            ' error goes to the Catch below before the grid is bound.
            uniq = CInt(dsSpr.Tables(5).Rows(0)("i"))
            dg.DataSource = mdv

            ' Taken from the same data source object as the grid, so its position follows the
            ' grid's current row, including moves onto the new row.
            cm = CType(Me.BindingContext(dg.DataSource), CurrencyManager)
            AddHandler cm.PositionChanged, AddressOf Position_Changed

        Catch ex As Exception
            ' After a failure mdv can stay Nothing, which is why the Closing handler checks it
            ' before touching the data.
            MessageBox.Show("Произошла ошибка." & vbLf & "Данные отсутствуют.", "Подключение к данным", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

    Private Sub frmSpr_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Nothing was loaded, so there is nothing to commit or save.
        If mdv Is Nothing Then
            Exit Sub
        End If

        If mdv.Count > 0 Then
            ' Ends any open cell edit, keeping what was typed, so the last entry reaches the row
            ' before changes are collected.
            dg.EndEdit(CurrentColumn(dg), dg.CurrentRowIndex, False)
            ' Assigning the current row to itself ends the row edit and pushes the pending values
            ' into the DataTable, so GetChanges below sees them.
            dg.CurrentRowIndex = dg.CurrentRowIndex
        End If

        ' GetChanges returns Nothing when no row was added, edited or deleted, and then the file
        ' is not rewritten.
        xDt = mdv.Table.GetChanges()  'change-таблица
        If Not xDt Is Nothing Then
            Try
                ' soxr shows its own message on failure; this outer Catch discards anything that
                ' still escapes, so closing is never stopped.
                soxr()
            Catch
            End Try
        End If
    End Sub

    Private Sub FormatGridRow(ByVal sender As Object, ByVal e As DataGridFormatCellEventArgs)
        ' Selected rows keep the grid's selection colours.
        If dg.IsSelected(e.Row) Then
            Return
        End If

        ' A row whose hidden key column holds 4 is drawn in white on blue, in every column that
        ' raises this event.
        If dg(e.Row, 0) = 4 Then
            e.BackBrush = Brushes.DeepSkyBlue
            e.ForeBrush = Brushes.GhostWhite
        End If


    End Sub

    Private Sub Position_Changed(ByVal sender As Object, ByVal E As System.EventArgs)
        ' Fires on every move of the current row, but only a row the user has just started adding
        ' (IsNew) gets a value here.
        Dim drv As DataRowView = CType(CType(sender, BindingManagerBase).Current, DataRowView)
        If drv.IsNew Then
            If tip <> 4 Then
                ' The counter is raised before use, so if the stored value is 10 the new row gets
                ' key 10 + 1 = 11, and 11 is saved as the new counter.
                uniq += 1
                dg(dg.CurrentRowIndex, 0) = uniq
            Else
                Dim dr As DataRow
                Dim mDate As Date
                ' Scans the underlying table, not the view, for the latest month. IIf evaluates
                ' both branches, so every "mes" value must convert to a date.
                For Each dr In dsSpr.Tables(3).Rows
                    mDate = CType(IIf(mDate > CDate(dr.Item("mes")), mDate, CDate(dr.Item("mes"))), Date)
                Next
                ' mDate starts at Date's default value, so with no rows this gives the month after
                ' that value. Otherwise, if the latest month is the third month of a year, the new
                ' row gets the fourth.
                mDate = mDate.AddMonths(1)

                ' Stored as text in the year-month pattern ("y") of the current culture, which is
                ' also how later scans read it back through CDate.
                dg(dg.CurrentRowIndex, 0) = mDate.ToString("y")
            End If
        End If
    End Sub

    ''' <summary>Closing validates only what is shown: Mono validates the hidden cell editors too.</summary>
    Public Overrides Function ValidateChildren() As Boolean
        Return ValidateChildren(ValidationConstraints.Visible)
    End Function

    Private Sub kol_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim tb As TextBox = CType(sender, TextBox)
        ' An editor with nothing typed into it holds the cell's value or its NullText, such as the
        ' "1.0" of a new coefficient, which the comma below would make a typed value.
        If CType(tb, DataGridTextBox).IsInEditOrNavigateMode Then Exit Sub

        ' A point typed as a decimal separator becomes a comma before the check, so 1.5 is tested
        ' as 1,5, and the converted text stays in the editor.
        tb.Text = tb.Text.Replace(".", ",")
        If Not IsNumeric(tb.Text) Then
            MessageBox.Show("Значение неверно." & vbCrLf & "Допускается использование символов '0123456789,'", "Ошибка!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Cancelling keeps focus in the editor, so the cell cannot be left until its text
            ' passes IsNumeric.
            e.Cancel = True
        End If
    End Sub

    Private Sub soxr()
        Try
            ' The counter is stored before AcceptChanges, so the saved file holds both the new
            ' rows and the key that comes after them.
            dsSpr.Tables(5).Rows(0)("i") = uniq
            ' Marks every row as unchanged in memory; the file is written by CryptXml just below.
            dsSpr.AcceptChanges()

            ' Starts with the SprDop file as a default, which stays in use if tip is outside 1 to
            ' 5.
            Dim xPath As String = fPath & "\SprDop.x"
            If tip = 1 Then
                xPath = fPath & "\SprRazdel.x"
            ElseIf tip = 2 Then
                xPath = fPath & "\SprVrem.x"
            ElseIf tip = 3 Then
                xPath = fPath & "\SprRezerv.x"
            ElseIf tip = 4 Then
                xPath = fPath & "\SprKoef.x"
            ElseIf tip = 5 Then
                xPath = fPath & "\SprDop.x"
            End If

            CryptXml(dsSpr, xPath)
        Catch ex As Exception
            MessageBox.Show("Произошла ошибка." & vbLf & "Данные утеряны.", "Сохранение", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Stretches the name column to fill the grid. The amount taken off covers the other columns:
    ''' 60 where the name is the only visible column, 105 where a 50-wide % column sits beside it.
    ''' With a 460-wide grid, tip 1 gets 400 and tip 2 gets 355.
    ''' </summary>
    Private Sub NaimWidth()
        If tip = 1 Then
            dg.TableStyles("SprRazdel").GridColumnStyles("NaimR").Width = dg.Width - 60
        ElseIf tip = 2 Then
            dg.TableStyles("SprVrem").GridColumnStyles("NaimVr").Width = dg.Width - 105
        ElseIf tip = 3 Then
            dg.TableStyles("SprRezerv").GridColumnStyles("NaimRezerv").Width = dg.Width - 105
        ElseIf tip = 5 Then
            dg.TableStyles("SprDop").GridColumnStyles("NaimDop").Width = dg.Width - 60
        End If

    End Sub

    Private Sub dg_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dg.SizeChanged
        ' The first resize happens in Load before the styles are added, when looking them up by
        ' name would fail; a grid that was never bound is skipped the same way.
        If dg.DataSource Is Nothing Then
            Exit Sub
        End If
        NaimWidth()
    End Sub


    Private Sub BtnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        ' Closing runs the Closing handler above, so the OK button saves any changes too.
        Me.Close()
    End Sub
End Class
