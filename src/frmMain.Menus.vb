' Menu handlers of the main form that work on the estimate data set mdsSm. They open reference
' dialogs, save, export and print the summary and local estimates, put section editing into its
' input mode, insert, delete and renumber local estimate rows, and release or add estimates in the
' summary grid. Save, export and print read the selected TreeDB node, call ZapGL first, and use
' the parent node's Tag and Text to choose the target. Releasing and adding estimates keep the SS
' and FS of the first row of mdsSm's first table in step with the earliest start and latest finish
' of the listed estimates, then call OsmItog.
Partial Public Class frmMain

    Private Sub MenuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAbout.Click
        Dim formA As New frmAbout
        formA.ShowDialog()
    End Sub
    Private Sub MenuRazd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuRazd.Click
        ' Each of these five handlers sets the field tip to its own code from 1 to 5 before
        ' opening the same frmSpr dialog, so tip is the only thing that differs between them.
        tip = 1
        Dim formS As New frmSpr
        formS.ShowDialog()
    End Sub
    Private Sub MenuVrem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuVrem.Click
        tip = 2
        Dim formS As New frmSpr
        formS.ShowDialog()
    End Sub
    Private Sub MenuDop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuDop.Click
        tip = 5
        Dim formS As New frmSpr
        formS.ShowDialog()
    End Sub
    Private Sub MenuRezerv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuRezerv.Click
        tip = 3
        Dim formS As New frmSpr
        formS.ShowDialog()
    End Sub
    Private Sub MenuKoef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuKoef.Click
        tip = 4
        Dim formS As New frmSpr
        formS.ShowDialog()
    End Sub

    Private Sub MOsmSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MOsmSave.Click
        'Сохранение данных в смете
        Dim nt As TreeNode
        ' ZapGL runs before the HasChanges test, so anything it writes into mdsSm counts toward
        ' deciding whether a save is needed.
        ZapGL()
        If mdsSm.HasChanges Then
            Cursor = Cursors.WaitCursor
            nt = TreeDB.SelectedNode
            ' A selected node with a parent is required here; the parent's text is passed as the
            ' name for SaveOsm.
            SaveOsm(nt, nt.Parent.Text)
            TNaimSm.Focus()
            Cursor = Cursors.Default
        End If
    End Sub
    Private Sub MOsmExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MOsmExport.Click
        'Выгрузка сметы в Excel
        BtnEx.Enabled = False
        Cursor = Cursors.WaitCursor
        ExportSm(mdsSm, "")
        Cursor = Cursors.Default
        BtnEx.Enabled = True
    End Sub
    Private Sub MOsmPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MOsmPrint.Click
        'Печать сметы
        BtnPrint.Enabled = False
        Cursor = Cursors.WaitCursor
        PrintSm(mdsSm, "")
        Cursor = Cursors.Default
        BtnPrint.Enabled = True
    End Sub
    Private Sub MOsmDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MOsmDel.Click
        'Освобождение смет
        FreeSm(DgSmeta.DataSource)
    End Sub

    Private Sub MOsmAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MOsmAdd.Click
        'Добавление смет
        AddSm(DgSmeta.DataSource)
    End Sub

    Private Sub MLsmSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MLsmSave.Click, MSmSave.Click
        'Сохранение данных в локальной смете
        Dim nt As TreeNode
        ZapGL()
        If mdsSm.HasChanges Then
            Cursor = Cursors.WaitCursor
            nt = TreeDB.SelectedNode
            ' A parent Tag not starting with "P" carries a number after its first character, e.g.
            ' Tag "S12" gives 12. The name then comes from the grandparent, and SumOsm is called
            ' for the parent node. A "P" Tag takes the parent's text and number 0 and skips
            ' SumOsm.
            If Mid(CType(nt.Parent.Tag, String), 1, 1) <> "P" Then
                SaveLsm(nt, nt.Parent.Parent.Text, CType(Mid(CType(nt.Parent.Tag, String), 2), Short))
                SumOsm(nt.Parent, nt.Parent.Parent.Text)
            Else
                SaveLsm(nt, nt.Parent.Text, 0)
            End If
            TNaimLsm.Focus()
            Cursor = Cursors.Default
        End If
    End Sub
    Private Sub MLsmExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MLsmExport.Click, MSmExport.Click
        'Выгрузка сметы в Excel
        Dim ns As String = ""
        Dim nt As TreeNode
        BtnEx.Enabled = False
        Cursor = Cursors.WaitCursor
        nt = TreeDB.SelectedNode
        ZapGL()
        ' ns stays empty for a "P" parent, which is the same empty name the summary export passes.
        If Mid(CType(nt.Parent.Tag, String), 1, 1) <> "P" Then 'общий для всех смет
            ns = nt.Parent.Text
        End If
        ExportSm(mdsSm, ns)
        Cursor = Cursors.Default
        BtnEx.Enabled = True
    End Sub
    Private Sub MLsmPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MLsmPrint.Click, MSmPrint.Click
        'Печать сметы
        Dim ns As String = ""
        Dim nt As TreeNode
        BtnPrint.Enabled = False
        Cursor = Cursors.WaitCursor
        nt = TreeDB.SelectedNode
        ZapGL()
        ' Same naming rule as the export handler: the parent's text only when its Tag does not
        ' start with "P".
        If Mid(CType(nt.Parent.Tag, String), 1, 1) <> "P" Then 'общий для всех смет
            ns = nt.Parent.Text
        End If
        PrintSm(mdsSm, ns)
        Cursor = Cursors.Default
        BtnPrint.Enabled = True
    End Sub

    Private Sub MNewR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MNewR.Click, MSmNewR.Click
        'Новый раздел
        DgLsm.Enabled = False
        ' Sorting descending puts the highest section number at index 0, so the new number is max
        ' + 1, e.g. sections 1, 2, 5 give 6. An empty view keeps 1, and the sort is then restored
        ' to ascending.
        mdvR.Sort = "R Desc"
        RNomer.Text = CType(1, Byte)
        If mdvR.Count > 0 Then
            RNomer.Text = mdvR(0)("R") + 1
        End If
        mdvR.Sort = "R"
        ' RNomer.Tag gets a marker string in this handler; MEditR leaves the Tag untouched.
        RNomer.Tag = "Sponser"
        RNaim.SelectedIndex = 0
        TKoef.Text = CType(1, Byte)
        BtnYes.Visible = True
        BtnNo.Visible = True
        RNaim.Visible = True
        RNomer.Visible = True
        TKoef.Visible = True
        LKoef.Visible = True
        LRazdel.Visible = True
        LNaim.Visible = True
        TNamer.Visible = False
        Razdel.Visible = False
        DT1R.Enabled = True
        DT2R.Enabled = True
        ' Clearing the bindings stops edits in the date pickers from writing into the row that is
        ' currently bound.
        DT1R.DataBindings.Clear()
        DT2R.DataBindings.Clear()
        ' New, edit and delete are disabled in the toolbar and both menus, so only one section
        ' edit can be open at a time.
        BtnDel.Enabled = False
        MDelR.Enabled = False
        MSmDelR.Enabled = False
        BtnNew.Enabled = False
        MNewR.Enabled = False
        MSmNewR.Enabled = False
        BtnEdit.Enabled = False
        MEditR.Enabled = False
        MSmEditR.Enabled = False
    End Sub
    Private Sub MEditR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MEditR.Click, MSmEditR.Click
        'Изменение раздела
        Dim dr As DataRowView
        Dim currman As BindingManagerBase
        ' The section being edited is the current row of Razdel's data source, and its R, Rn and
        ' kr fields are copied into the editors.
        currman = Me.BindingContext(Razdel.DataSource)
        dr = currman.Current
        DgLsm.Enabled = False
        BtnYes.Visible = True
        BtnNo.Visible = True
        RNaim.Visible = True
        RNomer.Text = CType(dr("R"), String)
        RNaim.Text = CType(dr("Rn"), String)
        TKoef.Text = dr("kr")
        RNomer.Visible = True
        TKoef.Visible = True
        LKoef.Visible = True
        LRazdel.Visible = True
        LNaim.Visible = True
        TNamer.Visible = False
        Razdel.Visible = False
        DT1R.Enabled = True
        DT2R.Enabled = True
        DT1R.DataBindings.Clear()
        DT2R.DataBindings.Clear()
        BtnDel.Enabled = False
        MDelR.Enabled = False
        MSmDelR.Enabled = False
        BtnNew.Enabled = False
        MNewR.Enabled = False
        MSmNewR.Enabled = False
        BtnEdit.Enabled = False
        MEditR.Enabled = False
        MSmEditR.Enabled = False
    End Sub
    Private Sub MDelR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MDelR.Click, MSmDelR.Click
        'Удаление раздела
        Dim mR As DialogResult = MessageBox.Show("Удалить раздел?", "Удаление", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
        If mR = DialogResult.Yes Then
            delRazdel()
        End If
    End Sub
    Private Sub MSmDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MSmDel.Click
        'Удаление строки локальной сметы
        If DgLsm.CurrentRowIndex <> -1 Then
            DgLsm.Select(DgLsm.CurrentRowIndex)
            ' The Delete keystroke is handed to the grid, whose own Delete handling removes the row.
            DgLsm.SendDelete()
        End If
    End Sub
    Private Sub MSmIns_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MSmIns.Click
        'Добавление строки локальной сметы
        Dim rv As DataRowView
        Dim i As Single
        Dim k As Single
        Dim a As Short
        Dim CC As DataView
        Dim ii As Short
        Dim kk As Short
        Dim cur As Integer
        Dim curt As Integer
        Dim nom() As Short
        Dim r As Byte
        ' The new row takes the selected section number and copies that section's i and kr values.
        r = Razdel.SelectedValue
        rv = DirectCast(BindingContext(Razdel.DataSource).Current, DataRowView)
        i = rv("i")
        k = rv("kr")
        CC = DirectCast(DgLsm.DataSource, DataView)
        If DgLsm.CurrentRowIndex <> -1 Then
            ' cur is the value in grid column 1 of the current row, and curt is that row's index.
            ' With no current row the new row gets nom 1 and goes to index 0.
            cur = CType(DgLsm(DgLsm.CurrentRowIndex, 1), Integer)
            curt = DgLsm.CurrentRowIndex
        Else
            cur = 0
            curt = -1
        End If
        ReDim nom(CC.Count)
        kk = 0
        a = 0

        ' This loop walks rows in view order and stops at the first gap in the nom sequence.
        ' nom(ii) stays 0 while numbers run consecutively, and tlsm ends as the index of the last
        ' row before the gap. Example: nom values 1, 2, 3, 7 give a gap at 7 (7 − 3 − 1 = 3), so
        ' tlsm = 2.
        Dim tlsm As Integer = 0 'Кол-во строк в таблице смет до редактируемого раздела
        For ii = a To CC.Count - 1
            nom(ii) = CType(CC(ii)("nom") - tlsm - 1 + kk, Short)
            tlsm = CType(CC(ii)("nom"), Integer)
            kk = nom(ii)
            If kk >= 1 Then
                tlsm = ii - 1
                Exit For
            End If
        Next
        ' When no gap is found the For loop leaves ii at CC.Count, and every row is eligible for
        ' shifting.
        If ii >= CC.Count Then
            tlsm = CC.Count - 1
        End If

        ' Rows up to the gap whose nom exceeds cur move up by one, since nom(ii) is 0 there. With
        ' 1, 2, 3, 7 and cur 2, the row with 3 becomes 4, giving 1, 2, 4, 7 plus the new row 3.
        ' The gap absorbs the shift, so rows after it keep their numbers.
        For ii = tlsm To 0 Step -1
            If CC(ii)("nom") > cur Then
                CC(ii).BeginEdit()
                CC(ii)("nom") = CC(ii)("nom") + 1 - nom(ii)
                CC(ii).EndEdit()
            End If
        Next

        ' The new row is numbered directly after the current row.
        cur += 1
        rv = CC.AddNew()
        rv.BeginEdit()
        rv.Item("R") = r
        rv("nom") = cur
        rv("i") = i
        rv("kr") = k
        rv.EndEdit()
        ' The grid cursor moves to the index after the previous current row, or to 0 when there
        ' was none.
        DgLsm.CurrentCell = New DataGridCell(curt + 1, 1)
        DgLsm.CurrentRowIndex = curt + 1
    End Sub
    Private Sub MSmNom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MSmNom.Click
        'Перенумерация
        Dim CC As DataView
        Dim i As Short
        ' Numbers are reassigned 1..n in the grid view's current order, closing every gap left by
        ' inserts and deletes.
        CC = DirectCast(DgLsm.DataSource, DataView)
        For i = 0 To CC.Count - 1
            CC(i).BeginEdit()
            CC(i).Item("nom") = i + 1
            CC(i).EndEdit()
        Next
    End Sub

    Private Sub FreeSm(ByRef dv As DataView)
        'Освобождение сметы
        Dim currman As BindingManagerBase = DgSmeta.BindingContext(DgSmeta.DataSource)
        Dim mR As DialogResult = MessageBox.Show("Освободить текущую смету?", "Освободить смету", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
        ' Nothing happens unless the user confirms and the grid holds at least one estimate.
        ' AllowDelete is switched on only around the single delete.
        If mR = DialogResult.Yes AndAlso dv.Count > 0 Then
            dv.AllowDelete = True
            Dim dr As DataRowView
            dr = currman.Current
            ' The estimate number is read before deletion because its local estimate rows are
            ' removed by this number afterwards.
            Dim ns As Short = CType(dr.Item("Nomer"), Short)
            ' Mono's grid keeps a current row past the shortened list: it is bound again after.
            DgSmeta.DataSource = Nothing
            dr.Delete()
            dv.AllowDelete = False
            DgSmeta.DataSource = dv
            Dim k As Integer
            ' Start and finish are recomputed as the minimum SS and maximum FS of the remaining
            ' estimates, parsing the text values as dates. An empty list falls back to a fixed
            ' text for both.
            If dv.Count > 0 Then
                DTSm1.Text = CType(dv(0)("SS"), String)
                DTSm2.Text = CType(dv(0)("FS"), String)
                For k = 0 To dv.Count - 1
                    If CType(dv(k)("SS"), Date) < CType(DTSm1.Text, Date) Then
                        DTSm1.Text = CType(dv(k)("SS"), String)
                    End If
                    If CType(dv(k)("FS"), Date) > CType(DTSm2.Text, Date) Then
                        DTSm2.Text = CType(dv(k)("FS"), String)
                    End If
                Next
            Else
                DTSm1.Text = "Январь 2008 г."
                DTSm2.Text = "Январь 2008 г."
            End If
            mdsSm.Tables(0).Rows(0).BeginEdit()
            mdsSm.Tables(0).Rows(0).Item("SS") = DTSm1.Text
            mdsSm.Tables(0).Rows(0).Item("FS") = DTSm2.Text
            mdsSm.Tables(0).Rows(0).EndEdit()

            OsmItog()

            'Освобождение локальных смет
            Dim CC As DataView
            ' Deleted rows drop out of a view with the default row-state filter, so deleting index
            ' 0 repeatedly removes every "dn" row of this estimate.
            CC = New DataView(mdsSm.Tables("dn"))
            CC.RowFilter = "nsm=" & CType(ns, String)
            Do While CC.Count > 0
                CC(0).Delete()
            Loop
        End If
    End Sub
    Private Sub AddSm(ByRef dv As DataView)
        'Добавление сметы
        Dim FAS As New frmAddSm
        If FAS.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim dva As DataView = DirectCast(FAS.ResultValue, DataView)
            ' Only offered rows whose v is '0' are added.
            dva.RowFilter = "v='0'"
            Dim dr As DataRowView
            Dim ds As DataSet
            Dim i As Integer
            Dim dvc As DataView
            Dim k As Integer
            Dim nms As Short
            Dim nReg As Short
            Dim dvt As DataView
            dv.AllowNew = True
            ' nms becomes the largest existing nom, and new estimates are numbered from nms + 1
            ' upward.
            For i = 0 To dv.Count - 1
                If nms < dv(i)("nom") Then
                    nms = dv(i)("nom")
                End If
            Next
            ' 99 marks "no region yet" when no existing row has a nom above 0; otherwise the
            ' current Reg selection is the starting region.
            If nms = 0 Then
                nReg = 99
            Else
                nReg = CType(Me.Reg.SelectedValue, Short)
            End If
            nms = nms + 1
            For i = 0 To dva.Count - 1
                dr = dv.AddNew
                dr.Item("nom") = nms
                nms = nms + 1
                dr.Item("Nomer") = dva(i)("Nomer")
                dr.Item("Nomm") = dva(i)("Nomm")
                dr.Item("Naim") = dva(i)("Naim")
                dr.Item("Vid") = dva(i)("Vid")
                dr.Item("SumSMR") = dva(i)("S1")
                dr.Item("SumOB") = dva(i)("S2")
                dr.Item("SumPR") = dva(i)("S3")
                dr.Item("SS") = dva(i)("SS")
                dr.Item("FS") = dva(i)("FS")
                dr.Item("Tip") = dva(i)("Tip")
                dr.EndEdit()
                ' Each added estimate widens the displayed start/finish range when it begins
                ' earlier or ends later.
                If CType(dr.Item("SS"), Date) < CType(Me.DTSm1.Text, Date) Then
                    Me.DTSm1.Text = CType(dr.Item("SS"), String)
                End If
                If CType(dr("FS"), Date) > CType(Me.DTSm2.Text, Date) Then
                    Me.DTSm2.Text = CType(dr.Item("FS"), String)
                End If
                ' Region merge: the first estimate replaces the 99 marker, and any later mismatch
                ' sets 0. Example: an empty list plus regions 5, 5 gives 5; regions 5, 7 give 0.
                If dva(i)("R") <> nReg Then
                    If nReg = 99 Then
                        nReg = dva(i)("R")
                    Else
                        nReg = 0
                    End If
                End If
                ' Загрузка локальных смет
                dvc = New DataView(mdsSm.Tables("dn"))
                ds = New DataSet
                ' The schema is loaded before EncryptXml is handed ds and the estimate file path.
                ' ds is then read as filled, so the file must exist under the parent node's
                ' folder.
                ds.ReadXmlSchema(fPath & "\dsLsm.xsd")
                EncryptXml(ds, fPath & "\" & TreeDB.SelectedNode.Parent.Text & "\" & dva(i)("Nomer") & ".0")
                dvt = New DataView(ds.Tables("dn"))
                For k = 0 To dvt.Count - 1
                    dr = dvc.AddNew
                    dr.Item("nsm") = dva(i)("Nomer")
                    ' Every copied row is tagged with the owning estimate number and with v set to
                    ' the loaded estimate's Vid plus 10.
                    dr.Item("v") = ds.Tables(0).Rows(0).Item("Vid") + 10
                    dr.Item("kk") = dvt(k)("kk")
                    dr.Item("kn") = dvt(k)("kn")
                    dr.Item("k") = dvt(k)("k")
                    dr.Item("n") = dvt(k)("n")
                    dr.Item("pr") = dvt(k)("pr")
                    dr.Item("s") = dvt(k)("s")
                    dr.EndEdit()
                Next

            Next
            ' A marker still at 99 means nothing was added, and it is stored as 0.
            If nReg = 99 Then
                nReg = 0
            End If
            ' With exactly one estimate its own dates are used, overriding a range that began from
            ' the earlier displayed text.
            If dv.Count = 1 Then
                Me.DTSm1.Text = dv(0)("SS")
                Me.DTSm2.Text = dv(0)("FS")
            End If
            dv.AllowNew = False
            mdsSm.Tables(0).Rows(0).BeginEdit()
            mdsSm.Tables(0).Rows(0).Item("SS") = Me.DTSm1.Text
            mdsSm.Tables(0).Rows(0).Item("FS") = Me.DTSm2.Text
            mdsSm.Tables(0).Rows(0).Item("R") = nReg
            mdsSm.Tables(0).Rows(0).EndEdit()

            OsmItog()

            ' The Reg selection and RegOsm are set from the merged region so the display matches
            ' the stored value.
            Me.Reg.SelectedValue = nReg
            Me.RegOsm.Text = Reg.Text
        End If
        ' The dialog is closed whether or not it returned OK.
        FAS.Close()
    End Sub

End Class
