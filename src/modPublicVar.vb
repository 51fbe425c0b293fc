''' <summary>
''' Holds the program's shared state (the open forms, folder paths, a report number and the object
''' name used for printing) together with small helpers that load or save a DataSet as XML, find the
''' grid column being edited, print, and build a summary table. PrintSm passes the object name to
''' the report form through NaimObject and then resets the main form's print button and cursor, so
''' frmM must be set before it runs. LoadData reads the "dn" table of frmM.mdsSm and fills the
''' module's dt, a table named "dnsum". It makes three passes, one each for kk = 0, 1 and 2. Each
''' pass groups rows by (k, n) and sums s into separate columns according to v.
''' </summary>
Module modPublicVar
  ''' <summary>
  ''' PrintSm writes this just before it creates the report form.
  ''' </summary>
  Public NaimObject As String
  ''' <summary>
  ''' PrintSm and LoadData both dereference this, so it must be assigned before either runs.
  ''' </summary>
  Public frmM As frmMain
  Public frmBB As frmBook
  Public frmBBF As frmBBFin
  Public frmFindBB As frmFind
  Public frmK As frmItog
  ''' <summary>
  ''' As a module field with an initializer, this form is created when the module is first accessed,
  ''' not when the program starts.
  ''' </summary>
  Public RC As New frmRepeatCall("B2008.est")
  Public tip As Byte
  Public uFind As String
  Public fPath As String     'FolderKNDPath
  Public rssPath As String
  Public chPath As String
  Public RFreg As String
  Public bpath As String
  Public n_otch As Short
  Public nom_otch As String   '№ отчета
  ''' <summary>
  ''' Loads the XML at path fp into ds; ReadXml merges the file's schema and rows into whatever ds
  ''' already holds.
  ''' </summary>
  Public Sub EncryptXml(ByVal ds As DataSet, ByVal fp As String)
    ds.ReadXml(fp)
  End Sub
  ''' <summary>
  ''' Writes the contents of ds to path fp as XML.
  ''' </summary>
  Public Sub CryptXml(ByVal ds As DataSet, ByVal fp As String)
    ds.WriteXml(fp)
  End Sub
  ''' <summary>
  ''' The column style of the grid's current cell, to end its edit with EndEdit: Mono's DataGrid
  ''' needs the column, where .NET's ends whatever is being edited when it is given Nothing.
  ''' </summary>
  Public Function CurrentColumn(ByVal dg As DataGrid) As DataGridColumnStyle
    ' The CurrencyManager's list reports its name through ITypedList, and that name selects the
    ' table style whose MappingName matches. So a table style must exist for the bound list, or
    ' the lookup fails. The current cell's column number then indexes that style's column styles.
    Dim cm As CurrencyManager = dg.BindingContext(dg.DataSource, dg.DataMember)
    Return dg.TableStyles(CType(cm.List, ComponentModel.ITypedList).GetListName(Nothing)).GridColumnStyles(dg.CurrentCell.ColumnNumber)
  End Function
  ''' <summary>
  ''' The report form is held as Object, so ShowStiReport is bound late and is only checked at run
  ''' time. The print button and the cursor are reset once that call returns.
  ''' </summary>
  Public Sub PrintSm(ByVal ds As DataSet, ByVal no As String)
      NaimObject = no
      Dim frm As Object = New frmPrintStiReport
      frm.ShowStiReport()
      frmM.BtnPrint.Enabled = True
      frmM.Cursor = Cursors.Default
  End Sub
  ''' <summary>
  ''' Module-level: LoadData replaces dt on every call, and dv is rebuilt for each of the three
  ''' passes.
  ''' </summary>
  Private dt As DataTable
  Private dv As DataView
  Private Sub LoadData()
    Try
                dt = New System.Data.DataTable()

                Dim c As DataColumn = New DataColumn
                c.ColumnName = "kk"
                ' kk, kn and k are Int16 columns. A group counter kn above 32767 cannot be stored
                ' and ends up in the Catch.
                c.DataType = System.Type.GetType("System.Int16")
                dt.Columns.Add(c)

                c = New DataColumn
                c.ColumnName = "kn"
                c.DataType = System.Type.GetType("System.Int16")
                dt.Columns.Add(c)

                c = New DataColumn
                c.ColumnName = "k"
                c.DataType = System.Type.GetType("System.Int16")
                dt.Columns.Add(c)

                c = New DataColumn
                c.ColumnName = "n"
                c.DataType = System.Type.GetType("System.String")
                dt.Columns.Add(c)

                c = New DataColumn
                c.ColumnName = "s0"
                c.DataType = System.Type.GetType("System.Int64")
                ' s0, s1 and s2 default to 0, so s2 stays 0 on rows from the kk = 0 and kk = 1
                ' passes, which never assign it.
                c.DefaultValue = 0
                dt.Columns.Add(c)

                c = New DataColumn
                c.ColumnName = "s1"
                c.DataType = System.Type.GetType("System.Int64")
                c.DefaultValue = 0
                dt.Columns.Add(c)

                c = New DataColumn
                c.ColumnName = "s2"
                c.DataType = System.Type.GetType("System.Int64")
                c.DefaultValue = 0
                dt.Columns.Add(c)

                ' The first pass takes kk = 0 rows that have a positive s. Sorting by k then n
                ' puts rows with equal (k, n) next to each other, which the grouping below relies
                ' on.
                dt.TableName = "dnsum"
                dv = New DataView(frmM.mdsSm.Tables("dn"))
                dv.RowFilter = "kk=0 and s>0"
                dv.Sort = "k,n"
                Dim kn As Integer
                ' -1 marks "no row read yet", so the first row sets up the group without writing
                ' anything.
                Dim k1 As Integer = -1
                Dim n1 As String = -1
                Dim s As Long
                Dim s1 As Long
                Dim s2 As Long
                kn = 1
                ' Example: the sorted rows (k=1,n=A,v=0,s=5), (1,A,v=1,s=3), (1,A,v=10,s=2),
                ' (2,B,v=0,s=4) give s0=5, then s1=3, then s0=7. The fourth row changes the key,
                ' so (kn=1,1,A,s0=7,s1=3) is written and a new group starts at s0=4. As the last
                ' row it is then written as (kn=2,2,B,s0=4,s1=0). An empty view writes nothing.
                For i As Integer = 0 To dv.Count - 1
                    If k1 = -1 Then 'первая строка
                        k1 = dv(i)("k")
                        n1 = dv(i)("n")
                        s = 0
                        s1 = 0
                    End If
                    ' A change in k or n closes the previous group. Its totals are written, and
                    ' the current row becomes the first of a new group. The Or evaluates both
                    ' comparisons.
                    If (k1 <> dv(i)("k") Or n1 <> dv(i)("n")) Then
                        Dim dr As DataRow = dt.NewRow()
                        dr("kn") = kn
                        dr("kk") = 0
                        dr("k") = k1
                        dr("n") = n1
                        dr("s0") = s
                        dr("s1") = s1
                        dt.Rows.Add(dr)
                        'и берем новые значения
                        k1 = dv(i)("k")
                        n1 = dv(i)("n")
                        ' v values 0 and 10 go to s0, 1 and 11 to s1. Any other v starts the group
                        ' at zero.
                        If dv(i)("v") = 0 Or dv(i)("v") = 10 Then
                            s = dv(i)("s")
                            s1 = 0
                        ElseIf dv(i)("v") = 1 Or dv(i)("v") = 11 Then
                            s = 0
                            s1 = dv(i)("s")
                        Else
                            s = 0
                            s1 = 0
                        End If
                        kn = kn + 1
                    Else
                        ' Rows in the same group add to the running totals. Here a v outside 0, 1,
                        ' 10 and 11 adds nothing.
                        If dv(i)("v") = 0 Or dv(i)("v") = 10 Then
                            s = s + dv(i)("s")
                        ElseIf dv(i)("v") = 1 Or dv(i)("v") = 11 Then
                            s1 = s1 + dv(i)("s")
                        End If
                    End If
                    ' The loop writes a group only when the key changes, so the last row has to
                    ' write the open group itself. A single-row view both opens and writes its
                    ' only group here.
                    If i = dv.Count - 1 Then
                        Dim dr As DataRow = dt.NewRow()
                        dr("kk") = 0
                        dr("kn") = kn
                        dr("k") = k1
                        dr("n") = n1
                        dr("s0") = s
                        dr("s1") = s1
                        dt.Rows.Add(dr)
                        'и берем новые значения
                        k1 = dv(i)("k")
                        n1 = dv(i)("n")
                        If dv(i)("v") = 0 Or dv(i)("v") = 10 Then
                            s = dv(i)("s")
                            s1 = 0
                        ElseIf dv(i)("v") = 1 Or dv(i)("v") = 11 Then
                            s = 0
                            s1 = dv(i)("s")
                        End If
                    End If
                Next
                ' The second pass repeats the same grouping for kk = 1. Resetting k1 to -1 starts
                ' it again from a first row, and kn counts from 1 again.
                dv = New DataView(frmM.mdsSm.Tables("dn"))
                dv.RowFilter = "kk=1 and s>0"
                dv.Sort = "k,n"
                kn = 1
                k1 = -1
                For i As Integer = 0 To dv.Count - 1
                    If k1 = -1 Then 'первая строка
                        k1 = dv(i)("k")
                        n1 = dv(i)("n")
                        s = 0
                        s1 = 0
                    End If
                    If (k1 <> dv(i)("k") Or n1 <> dv(i)("n")) Then
                        Dim dr As DataRow = dt.NewRow()
                        dr("kk") = 1
                        dr("kn") = kn
                        dr("k") = k1
                        dr("n") = n1
                        dr("s0") = s
                        dr("s1") = s1
                        dt.Rows.Add(dr)
                        'и берем новые значения
                        k1 = dv(i)("k")
                        n1 = dv(i)("n")
                        If dv(i)("v") = 0 Or dv(i)("v") = 10 Then
                            s = dv(i)("s")
                            s1 = 0
                        ElseIf dv(i)("v") = 1 Or dv(i)("v") = 11 Then
                            s = 0
                            s1 = dv(i)("s")
                        Else
                            s = 0
                            s1 = 0
                        End If
                        kn = kn + 1
                    Else
                        If dv(i)("v") = 0 Or dv(i)("v") = 10 Then
                            s = s + dv(i)("s")
                        ElseIf dv(i)("v") = 1 Or dv(i)("v") = 11 Then
                            s1 = s1 + dv(i)("s")
                        End If
                    End If
                    If i = dv.Count - 1 Then
                        Dim dr As DataRow = dt.NewRow()
                        dr("kk") = 1
                        dr("kn") = kn
                        dr("k") = k1
                        dr("n") = n1
                        dr("s0") = s
                        dr("s1") = s1
                        dt.Rows.Add(dr)
                        'и берем новые значения
                        k1 = dv(i)("k")
                        n1 = dv(i)("n")
                        If dv(i)("v") = 0 Or dv(i)("v") = 10 Then
                            s = dv(i)("s")
                            s1 = 0
                        ElseIf dv(i)("v") = 1 Or dv(i)("v") = 11 Then
                            s = 0
                            s1 = dv(i)("s")
                        End If
                    End If
                Next
                ' The third pass, for kk = 2, also tracks a third total: v values 2 and 12 go to
                ' s2.
                dv = New DataView(frmM.mdsSm.Tables("dn"))
                dv.RowFilter = "kk=2 and s>0"
                dv.Sort = "k,n"
                kn = 1
                k1 = -1
                For i As Integer = 0 To dv.Count - 1
                    If k1 = -1 Then 'первая строка
                        k1 = dv(i)("k")
                        n1 = dv(i)("n")
                        s = 0
                        s1 = 0
                        s2 = 0
                    End If
                    If (k1 <> dv(i)("k") Or n1 <> dv(i)("n")) Then
                        Dim dr As DataRow = dt.NewRow()
                        dr("kk") = 2
                        dr("kn") = kn
                        dr("k") = k1
                        dr("n") = n1
                        dr("s0") = s
                        dr("s1") = s1
                        dr("s2") = s2
                        dt.Rows.Add(dr)
                        'и берем новые значения
                        k1 = dv(i)("k")
                        n1 = dv(i)("n")
                        ' Unlike the first two passes there is no final Else here, so a new group
                        ' whose first v is outside the listed values keeps the totals it held
                        ' before.
                        If dv(i)("v") = 0 Or dv(i)("v") = 10 Then
                            s = dv(i)("s")
                            s1 = 0
                            s2 = 0
                        ElseIf dv(i)("v") = 1 Or dv(i)("v") = 11 Then
                            s = 0
                            s1 = dv(i)("s")
                            s2 = 0
                        ElseIf dv(i)("v") = 2 Or dv(i)("v") = 12 Then
                            s = 0
                            s1 = 0
                            s2 = dv(i)("s")
                        End If
                        kn = kn + 1
                    Else
                        If dv(i)("v") = 0 Or dv(i)("v") = 10 Then
                            s = s + dv(i)("s")
                        ElseIf dv(i)("v") = 1 Or dv(i)("v") = 11 Then
                            s1 = s1 + dv(i)("s")
                        ElseIf dv(i)("v") = 2 Or dv(i)("v") = 12 Then
                            s2 = s2 + dv(i)("s")
                        End If
                    End If
                    If i = dv.Count - 1 Then
                        Dim dr As DataRow = dt.NewRow()
                        dr("kk") = 2
                        dr("kn") = kn
                        dr("k") = k1
                        dr("n") = n1
                        dr("s0") = s
                        dr("s1") = s1
                        dr("s2") = s2
                        dt.Rows.Add(dr)
                        'и берем новые значения
                        k1 = dv(i)("k")
                        n1 = dv(i)("n")
                        If dv(i)("v") = 0 Or dv(i)("v") = 10 Then
                            s = dv(i)("s")
                            s1 = 0
                            s2 = 0
                        ElseIf dv(i)("v") = 1 Or dv(i)("v") = 11 Then
                            s = 0
                            s1 = dv(i)("s")
                            s2 = 0
                        ElseIf dv(i)("v") = 2 Or dv(i)("v") = 12 Then
                            s = 0
                            s1 = 0
                            s2 = dv(i)("s")
                        End If
                    End If
                Next
    Catch ex As System.Exception
      ' Any failure in any pass lands here, such as a missing "dn" table, a missing column, or
      ' frmM not being set. Rows already added stay in dt.
      MessageBox.Show("Произошла ошибка." & vbLf & "Данные отсутствуют.", "Подключение к данным", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Try
  End Sub
End Module
