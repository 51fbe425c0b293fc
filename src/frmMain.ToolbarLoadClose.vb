' Handles the main form's toolbar, its startup and its shutdown for a tree of folders, objects and
' estimates kept as files under an Est directory beside the working directory. On load the form
' prepares that directory and its reference files, then builds TreeDB from each folder's info.x,
' putting each node's kind and number into its Tag. The toolbar handler reads those tags to decide
' what to open, which save routine to call and with which arguments. Most branches depend on
' whether the object panel PanSm or the estimate panel PanLsm is visible. Edits live in the shared
' dataset mdsSm, and ZapGL is always called before its HasChanges is read. Saving goes through
' SaveOsm for objects, or through SaveLsm followed by SumOsm for an estimate that sits inside an
' object.
Imports System.Data
Imports System.Data.OleDb
Imports System.Math
Imports System.ComponentModel
Imports System.IO
Imports Stimulsoft.Base.Utils
Imports System.Xml
Partial Public Class frmMain

    ''' <summary>
    ''' Dispatches every toolbar button through Select Case True, so the first Case whose button
    ''' matches e.Button runs and the rest are skipped. With an estimate open (PanLsm visible),
    ''' BtnNew, BtnEdit and BtnDel act on the estimate's sections in DgLsm. Otherwise they act on
    ''' the tree.
    ''' </summary>
    Private Sub tBar_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles tBar.ButtonClick
        Select Case True
            Case e.Button Is BtnNew
                ' With the estimate panel open, "New" starts a new section rather than a new tree
                ' node. It locks the grid, shows the section entry controls, and disables New,
                ' Edit and Delete on the toolbar and in both menus until BtnYes or BtnNo is used.
                If PanLsm.Visible = True Then
                    DgLsm.Enabled = False
                    ' The view is sorted descending only so that index 0 holds the largest R. The
                    ' next section number is that value plus one, or 1 if there are no sections.
                    ' For example, sections numbered 1, 2 and 7 give 8.
                    mdvR.Sort = "R Desc"
                    RNomer.Text = 1
                    If mdvR.Count > 0 Then
                        RNomer.Text = mdvR(0).Item("R") + 1
                    End If
                    ' Restores ascending order so that everything else bound to mdvR sees sections
                    ' by number again.
                    mdvR.Sort = "R"
                    ' RNomer.Tag is given a marker value only in this branch. The BtnEdit branch
                    ' leaves it as it is.
                    RNomer.Tag = "Sponser"
                    RNaim.SelectedIndex = 0
                    TKoef.Text = 1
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
                    ' The date pickers are unbound so that typing a new section's dates does not
                    ' write into the row currently bound to them.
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
                Else
                    ' Outside the estimate panel, a dialog collects the new tree node. InsNode
                    ' receives it only when the dialog returns OK. Any exception is shown as a
                    ' message, and the form stays as it was.
                    Dim FI As frmIns
                    Try
                        FI = New frmIns
                        If FI.ShowDialog() = DialogResult.OK Then
                            InsNode(CType(FI.ResultValue, TreeNode))
                        End If
                        FI.Close()
                        FI.Dispose()
                    Catch ex As Exception
                        MessageBox.Show(ex.Message)
                    End Try
                End If

            Case e.Button Is BtnOpen
                ' Tags beginning with "P" mark folders, which are only expanded. Any other tag is
                ' handed to OpenSm.
                If Mid(CType(TreeDB.SelectedNode.Tag, String), 1, 1) = "P" Then
                    TreeDB.SelectedNode.Expand()
                Else
                    Try
                        OpenSm()
                    Catch EX As Exception
                        MessageBox.Show("Произошла ошибка чтения!" & ControlChars.CrLf & "Требуется восстановление данных!", "Ошибка", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        If Mid(CType(TreeDB.SelectedNode.Tag, String), 1, 1) = "O" Then
                            TNaimSm.DataBindings.Clear()
                            TNomerSm.DataBindings.Clear()
                            DTSm1.DataBindings.Clear()
                            DTSm2.DataBindings.Clear()
                            Tab.Visible = True
                            BtnOpen.Visible = True
                            BtnNew.Visible = True
                            BtnDel.Visible = True
                            BtnFind.Visible = True
                            BtnServis.Visible = True
                            BtnImp.Visible = True
                            BtnAccept.Visible = False
                            BtnFree.Visible = False
                            Sep2.Visible = True
                            BtnSave.Visible = False
                            BtnClose.Visible = False
                            BtnPrint.Visible = False
                            BtnEx.Visible = False
                            TreeDB.ContextMenu = ContTreeDB 'СМ.Управл
                            PanSm.Visible = False
                        Else
                            BtnNew.ToolTipText = "Создание новой папки, сметы или нового объекта"
                            BtnDel.ToolTipText = "Удаление узла"
                            BtnOpen.Visible = True
                            BtnFind.Visible = True
                            BtnServis.Visible = True
                            BtnImp.Visible = True
                            BtnEdit.Visible = False
                            BtnSave.Visible = False
                            BtnClose.Visible = False
                            BtnPrint.Visible = False
                            BtnEx.Visible = False
                            TNaimLsm.DataBindings.Clear()
                            TNomerLsm.DataBindings.Clear()
                            DT1Lsm.DataBindings.Clear()
                            DT2Lsm.DataBindings.Clear()
                            Vid.DataBindings.Clear()
                            DT1R.DataBindings.Clear()
                            DT2R.DataBindings.Clear()
                            St1.DataBindings.Clear()
                            St2.DataBindings.Clear()
                            St3.DataBindings.Clear()
                            TNamer.DataBindings.Clear()
                            Tab.Visible = True
                            TreeDB.ContextMenu = ContTreeDB 'СМ.Управл
                            PanLsm.Visible = False
                        End If

                        ' The tree is forced back into view, with its toggle pushed, so the user
                        ' can pick another node after the failure.
                        If BtnTree.Pushed = False Then
                            BtnTree.Pushed = True
                            TreeDB.Visible = True
                        End If
                    End Try

                End If

            Case e.Button Is BtnEdit
                ' Takes the row under Razdel's own currency manager, which is the section
                ' currently shown, and copies its R, Rn and kr into the edit controls. The rest
                ' mirrors the "New" section branch but keeps the existing number.
                Dim CurrencyManage1 As BindingManagerBase = Me.BindingContext(Razdel.DataSource)
                Dim RowView As DataRowView = CType(CurrencyManage1.Current, DataRowView)

                DgLsm.Enabled = False
                BtnYes.Visible = True
                BtnNo.Visible = True
                RNaim.Visible = True
                RNomer.Text = RowView.Item("R")
                RNaim.Text = RowView.Item("Rn")
                TKoef.Text = RowView.Item("kr")

                RNomer.Visible = True
                TKoef.Visible = True
                LKoef.Visible = True
                LRazdel.Visible = True
                LNaim.Visible = True
                TNamer.Visible = False
                Razdel.Visible = False
                DT1R.Enabled = True
                DT2R.Enabled = True
                ' Unbinding the date pickers keeps edits away from the bound row until the edit is
                ' confirmed or cancelled.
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

            Case e.Button Is BtnTree
                ' BtnTree is a toggle, so its Pushed state after the click directly sets the
                ' tree's visibility.
                If BtnTree.Pushed = True Then
                    TreeDB.Visible = True
                Else
                    TreeDB.Visible = False
                End If
            Case e.Button Is BtnFind
                ' Switches to the second tab page, by its position in Tab.Controls.
                Tab.SelectedTab = CType(Tab.Controls(1), TabPage)

            Case e.Button Is BtnBook
                Try
                    ' If frmBBF exists it is brought forward instead. Otherwise a single frmBook
                    ' is created on first use and stored in frmBB, and later clicks reuse and
                    ' activate it.
                    If frmBBF Is Nothing Then
                        If frmBB Is Nothing Then
                            frmBB = New frmBook
                            frmBB.Show()
                        Else
                            frmBB.Show()
                            frmBB.Activate()
                        End If
                    Else
                        frmBBF.Show()
                        frmBBF.Activate()
                    End If

                Catch EX As Exception
                    MessageBox.Show(EX.ToString)
                End Try

            Case e.Button Is BtnDel
                If PanLsm.Visible = True Then
                    ' In the estimate panel, Delete removes the grid's current row.
                    ' CurrentRowIndex is -1 when no row is current, and then nothing happens.
                    ' Outside the panel, the selected tree node goes to DelNode.
                    If DgLsm.CurrentRowIndex <> -1 Then
                        DgLsm.Select(DgLsm.CurrentRowIndex)
                        DgLsm.SendDelete()
                    End If
                Else
                    DelNode(TreeDB.SelectedNode)
                End If
            Case e.Button Is BtnEx
                ' NameR stays empty unless an estimate is open whose parent node is an object, not
                ' a folder. In that case it carries the object's name, the parent node's text,
                ' into ExportSm.
                Dim NameR As String = ""
                Dim tNode As TreeNode = TreeDB.SelectedNode
                If PanLsm.Visible = True Then
                    ZapGL()
                    If Mid(CType(tNode.Parent.Tag, String), 1, 1) <> "P" Then NameR = tNode.Parent.Text

                End If
                ' The button is disabled and the wait cursor is shown for the duration of the
                ' export, so that repeated clicks are not processed while it runs.
                BtnEx.Enabled = False
                Me.Cursor = Cursors.WaitCursor
                ExportSm(mdsSm, NameR)
                Me.Cursor = Cursors.Default
                BtnEx.Enabled = True
            Case e.Button Is BtnPrint
                ' Same as export: for an estimate inside an object, the object's name goes to
                ' PrintSm. For an object sheet or a folder-level estimate, an empty string is
                ' passed.
                Dim NameR As String = ""
                Dim tNode As TreeNode = TreeDB.SelectedNode
                If PanLsm.Visible = True Then
                    ZapGL()
                    If Mid(CType(tNode.Parent.Tag, String), 1, 1) <> "P" Then NameR = tNode.Parent.Text

                End If
                BtnPrint.Enabled = False
                Me.Cursor = Cursors.WaitCursor
                PrintSm(mdsSm, NameR)
                Me.Cursor = Cursors.Default
                BtnPrint.Enabled = True
            Case e.Button Is BtnClose
                Dim tNode As TreeNode = TreeDB.SelectedNode
                Dim TR As DialogResult
                Dim TytleMB As String = "Сохранение"
                ' ZapGL runs before HasChanges is checked, so whatever it writes into mdsSm counts
                ' as a change.
                ZapGL()
                ' When there is nothing to save, the panel closes without a prompt. NotSaveSm gets
                ' 1 for the object panel and 0 for the estimate panel, and ObnInf is called only
                ' for an estimate. Exit Sub then skips the prompt paths below; the cursor was
                ' never changed on this path.
                If mdsSm.HasChanges = False Then
                    If PanSm.Visible = True Then
                        NotSaveSm(1)
                        PanSm.Visible = False
                        TNaimSm.DataBindings.Clear()
                        TNomerSm.DataBindings.Clear()
                        DTSm1.DataBindings.Clear()
                        DTSm2.DataBindings.Clear()
                        BtnNew.Visible = True
                        BtnDel.Visible = True
                        BtnAccept.Visible = False
                        BtnFree.Visible = False
                        Sep2.Visible = True
                    Else
                        NotSaveSm(0)
                        PanLsm.Visible = False
                        BtnNew.ToolTipText = "Создание новой папки, сметы или нового объекта"
                        BtnDel.ToolTipText = "Удаление узла"
                        BtnEdit.Visible = False
                        TNaimLsm.DataBindings.Clear()
                        TNomerLsm.DataBindings.Clear()
                        DT1Lsm.DataBindings.Clear()
                        DT2Lsm.DataBindings.Clear()
                        Vid.DataBindings.Clear()
                        DT1R.DataBindings.Clear()
                        DT2R.DataBindings.Clear()
                        St1.DataBindings.Clear()
                        St2.DataBindings.Clear()
                        St3.DataBindings.Clear()
                        TNamer.DataBindings.Clear()
                        ObnInf(tNode)
                    End If
                    BtnOpen.Visible = True
                    BtnFind.Visible = True
                    BtnServis.Visible = True
                    BtnImp.Visible = True
                    BtnSave.Visible = False
                    BtnPrint.Visible = False
                    BtnEx.Visible = False
                    BtnClose.Visible = False
                    Tab.Visible = True
                    TreeDB.ContextMenu = ContTreeDB 'СМ.Управл

                    If BtnTree.Pushed = False Then
                        BtnTree.Pushed = True
                        TreeDB.Visible = True
                    End If
                    Exit Sub
                End If
                ' There are pending changes, so a Yes/No/Cancel prompt appears with Cancel as the
                ' default button. Cancel leaves the panel open and puts focus back on the name
                ' field. Yes saves and No discards through NotSaveSm, and both then close the
                ' panel.
                If PanSm.Visible = True Then
                    TR = MessageBox.Show("Сохранить изменения в объекте?", TytleMB, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button3)
                    Cursor = Cursors.WaitCursor
                    If TR = DialogResult.Cancel Then
                        TNaimSm.Focus()
                    Else
                        If TR = DialogResult.Yes Then
                            ' The object's parent node is its folder, so the folder name is passed
                            ' as the parent's text.
                            SaveOsm(tNode, tNode.Parent.Text)
                        ElseIf TR = DialogResult.No Then
                            NotSaveSm(1)
                        End If

                        PanSm.Visible = False
                        TNaimSm.DataBindings.Clear()
                        TNomerSm.DataBindings.Clear()
                        DTSm1.DataBindings.Clear()
                        DTSm2.DataBindings.Clear()

                        BtnOpen.Visible = True
                        BtnNew.Visible = True
                        BtnDel.Visible = True
                        BtnFind.Visible = True
                        BtnServis.Visible = True
                        BtnImp.Visible = True
                        BtnAccept.Visible = False
                        BtnFree.Visible = False
                        Sep2.Visible = True
                        BtnSave.Visible = False
                        BtnClose.Visible = False
                        BtnPrint.Visible = False
                        BtnEx.Visible = False
                        Tab.Visible = True
                        TreeDB.ContextMenu = ContTreeDB 'СМ.Управл

                        If BtnTree.Pushed = False Then
                            BtnTree.Pushed = True
                            TreeDB.Visible = True
                        End If
                    End If

                Else
                    ' The estimate prompt behaves like the object prompt, but a save needs the
                    ' estimate's location, which is worked out from the parent node's tag.
                    TR = MessageBox.Show("Сохранить изменения в смете?", TytleMB, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button3)
                    Cursor = Cursors.WaitCursor
                    If TR = DialogResult.Cancel Then
                        TNaimLsm.Focus()
                    Else
                        If TR = DialogResult.Yes Then
                            ' If the parent is an object, its tag is "O" plus its number. For
                            ' example, "O12" gives Mid(...,2) = "12", and CShort makes it 12. The
                            ' folder name is then the grandparent's text. SumOsm runs on the
                            ' object only after the estimate has been saved. An estimate lying
                            ' directly in a folder passes the folder's text and 0.
                            If Mid(CType(tNode.Parent.Tag, String), 1, 1) <> "P" Then
                                SaveLsm(tNode, tNode.Parent.Parent.Text, CShort(Mid(CType(tNode.Parent.Tag, String), 2)))
                                SumOsm(tNode.Parent, tNode.Parent.Parent.Text)
                            Else
                                SaveLsm(tNode, tNode.Parent.Text, 0)
                            End If

                        Else
                            NotSaveSm(0)
                        End If
                        PanLsm.Visible = False
                        BtnNew.ToolTipText = "Создание новой папки, сметы или нового объекта"
                        BtnDel.ToolTipText = "Удаление узла"
                        BtnOpen.Visible = True
                        BtnFind.Visible = True
                        BtnServis.Visible = True
                        BtnImp.Visible = True
                        BtnEdit.Visible = False
                        BtnSave.Visible = False
                        BtnClose.Visible = False
                        BtnPrint.Visible = False
                        BtnEx.Visible = False
                        TNaimLsm.DataBindings.Clear()
                        TNomerLsm.DataBindings.Clear()
                        DT1Lsm.DataBindings.Clear()
                        DT2Lsm.DataBindings.Clear()
                        Vid.DataBindings.Clear()
                        DT1R.DataBindings.Clear()
                        DT2R.DataBindings.Clear()
                        St1.DataBindings.Clear()
                        St2.DataBindings.Clear()
                        St3.DataBindings.Clear()
                        TNamer.DataBindings.Clear()
                        Tab.Visible = True
                        TreeDB.ContextMenu = ContTreeDB 'СМ.Управл

                        If BtnTree.Pushed = False Then
                            BtnTree.Pushed = True
                            TreeDB.Visible = True
                        End If

                        ' ObnInf runs with the estimate node after the panel has closed, on both
                        ' the Yes and No paths.
                        ObnInf(tNode)
                    End If
                End If
                ' Every path that reaches this point after a prompt, including Cancel, restores
                ' the default cursor here.
                Me.Cursor = Cursors.Default
            Case e.Button Is BtnSave
                ZapGL()
                ' Leaves before the wait cursor is set, so a save with no changes needs no cursor
                ' reset.
                If mdsSm.HasChanges = False Then Exit Sub
                Me.Cursor = Cursors.WaitCursor
                Dim tNode As TreeNode = TreeDB.SelectedNode
                ' Saves the same way as the close prompt's Yes path, but keeps the panel open and
                ' returns focus to the name field.
                If PanSm.Visible = True Then
                    SaveOsm(tNode, tNode.Parent.Text)
                    TNaimSm.Focus()
                Else
                    If Mid(CType(tNode.Parent.Tag, String), 1, 1) <> "P" Then
                        SaveLsm(tNode, tNode.Parent.Parent.Text, CShort(Mid(CType(tNode.Parent.Tag, String), 2)))
                        SumOsm(tNode.Parent, tNode.Parent.Parent.Text)
                    Else
                        SaveLsm(tNode, tNode.Parent.Text, 0)
                    End If
                    TNaimLsm.Focus()
                End If

                Me.Cursor = Cursors.Default
            Case e.Button Is BtnAccept
                ' BtnAccept and BtnFree each pass DgSmeta's current data source to their routine.
                AddSm(DgSmeta.DataSource)
            Case e.Button Is BtnFree
                FreeSm(DgSmeta.DataSource)
            Case e.Button Is BtnImp
                ' frmChange is shown modally, so the main form waits until it closes.
                Dim FC As New frmChange
                FC.ShowDialog()
        End Select
    End Sub

    ''' <summary>
    ''' Attached to the CollectionChanging event of the bindings of each listed control.
    ''' DataBindings.Clear raises that event with the Refresh action, while adding or removing a
    ''' single binding raises other actions and is ignored here. Both update modes are set to Never
    ''' before the bindings are dropped.
    ''' </summary>
    Private Sub Bindings_Clearing(ByVal sender As Object, ByVal e As System.ComponentModel.CollectionChangeEventArgs)
        If e.Action <> System.ComponentModel.CollectionChangeAction.Refresh Then Exit Sub
        For Each b As Binding In CType(sender, ControlBindingsCollection)
            b.DataSourceUpdateMode = DataSourceUpdateMode.Never
            b.ControlUpdateMode = ControlUpdateMode.Never
        Next
    End Sub

    ''' <summary>
    ''' Sets up the form in a fixed order. It wires the binding guard, prepares the Est directory
    ''' and its reference files, and builds the tree with the "Корзина" folder last. Only then does
    ''' it style the grids and read the region setting, whose value selects Reg and is appended to
    ''' the window title.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Df As DirectoryInfo
        Dim TDelete As Boolean = False
        Dim TdeleteNode As New DataSet
        Dim Ds2 As New DataSet

        ' Stores this form in frmM, so other code can reach the main form through it.
        frmM = Me
        ' Mono keeps a cleared binding writing into its old row and reading from it: each one is
        ' stopped as the code clears it.
        For Each c As Control In New Control() {TNaimSm, TNomerSm, DTSm1, DTSm2, TNaimLsm, TNomerLsm, DT1Lsm, DT2Lsm, Vid, DT1R, DT2R, St1, St2, St3, TNamer}
            ' The handler must be attached before any DataBindings.Clear call on these controls,
            ' and each toolbar branch clears some of them.
            AddHandler c.DataBindings.CollectionChanging, AddressOf Bindings_Clearing
        Next
        Try
            ' RFreg is assigned to Reg after readRF, converted with CShort like the regions' kod
            ' and the estimates' R.
            RFreg = "65"
            ' Both paths are built from the current working directory, not from the executable's
            ' location.
            fPath = Environment.CurrentDirectory & "\Est"
            rssPath = Environment.CurrentDirectory & "\Bdemo3.est"
            ' Ds2 gets its tables from the schema once and is reused for all five reference files
            ' below.
            Ds2.ReadXmlSchema(fPath & "\dsSpr.xsd")
            ' кодировка SprRazdel.x
            If Not File.Exists(fPath & "\SprRazdel.x") Then
                Ds2.Clear()
                EncryptXml(Ds2, Environment.CurrentDirectory & "\SprRazdel.x")
                CryptXml(Ds2, fPath & "\SprRazdel.x")
            End If
            ' кодировка SprVrem.x
            If Not File.Exists(fPath & "\SprVrem.x") Then
                Ds2.Clear()
                EncryptXml(Ds2, Environment.CurrentDirectory & "\SprVrem.x")
                CryptXml(Ds2, fPath & "\SprVrem.x")
            End If
            ' кодировка SprRezerv.x
            If Not File.Exists(fPath & "\SprRezerv.x") Then
                Ds2.Clear()
                EncryptXml(Ds2, Environment.CurrentDirectory & "\SprRezerv.x")
                CryptXml(Ds2, fPath & "\SprRezerv.x")
            End If
            ' кодировка SprDop.x
            If Not File.Exists(fPath & "\SprDop.x") Then
                Ds2.Clear()
                EncryptXml(Ds2, Environment.CurrentDirectory & "\SprDop.x")
                CryptXml(Ds2, fPath & "\SprDop.x")
            End If
            ' кодировка SprKoef.x
            If Not File.Exists(fPath & "\SprKoef.x") Then
                Ds2.Clear()
                EncryptXml(Ds2, Environment.CurrentDirectory & "\SprKoef.x")
                CryptXml(Ds2, fPath & "\SprKoef.x")
            End If
            usl.SelectedIndex = 0
            ' TdeleteNode holds only the folder schema at this point, with no rows. It serves as
            ' the template for the empty info.x files created below and is then reused for loading
            ' each folder's index.
            TdeleteNode.ReadXmlSchema(fPath & "\dsFol.xsd")
            ' The first-run setup depends only on "Корзина" being absent. It hides Est and Xml,
            ' and creates the "Корзина" folder with an empty info.x. "Мои сметы" is checked only
            ' inside this block, so it is not recreated later if it alone goes missing.
            If Directory.Exists(fPath & "\Корзина") = False Then
                SetAttr(fPath, FileAttribute.Hidden)
                SetAttr(Environment.CurrentDirectory & "\Xml", FileAttribute.Hidden)
                Directory.CreateDirectory(fPath & "\Корзина")
                SetAttr(fPath & "\Корзина", FileAttribute.Hidden)
                CryptXml(TdeleteNode, fPath & "\Корзина\info.x")

                If Directory.Exists(fPath & "\Мои сметы") = False Then
                    Directory.CreateDirectory(fPath & "\Мои сметы")
                    SetAttr(fPath & "\Мои сметы", FileAttribute.Hidden)
                    CryptXml(TdeleteNode, fPath & "\Мои сметы\info.x")
                End If
            End If

        Catch EX As Exception
            MessageBox.Show(EX.ToString)
            ' Any failure in setup shows the full exception text and ends the process with exit
            ' code 13, before the tree is built.
            Environment.Exit(13)
        End Try

        Dim St As TreeNode
        Dim Std As TreeNode

        Df = New DirectoryInfo(fPath)
        Dim d1 As DirectoryInfo
        ' Every subdirectory of Est except "Корзина" becomes a top-level folder node tagged "P".
        ' "Корзина" is only remembered through TDelete, so that it can be added after all the
        ' others.
        For Each d1 In Df.GetDirectories
            If d1.Name <> "Корзина" Then
                St = New TreeNode(d1.Name)
                St.ImageIndex = 0
                St.SelectedImageIndex = 4
                St.Tag = "P"
                TreeDB.Nodes.Add(St)
                Dim NodeI As TreeNode = St
                Dim d As DataRow
                Dim Dr2 As DataRow
                ' Cleared before each folder so that one folder's rows never show up under the
                ' next.
                TdeleteNode.Clear()
                EncryptXml(TdeleteNode, fPath & "\" & d1.Name & "\info.x")
                ' Both views share the one loaded table. DV lists the top-level entries, and DVd
                ' is refiltered for each object to list that object's estimates.
                Dim DV As New DataView(TdeleteNode.Tables(0))
                Dim DVd As New DataView(TdeleteNode.Tables(0))

                ' Rows with Tip below 2 are direct children of the folder. Sorting by Tip then
                ' Nomer puts all Tip 0 estimates before all Tip 1 objects, each group in number
                ' order.
                DV.RowFilter = "tip<2"
                DV.Sort = "Tip,Nomer"
                Dim i As Integer
                Dim j As Integer
                For i = 0 To DV.Count - 1
                    d = DV(i).Row
                    If d("Tip") = "0" Then
                        St = New TreeNode(d("Naim"))
                        St.ImageIndex = 2
                        St.SelectedImageIndex = 2
                        St.Tag = "L" & d("Nomer").ToString
                        NodeI.Nodes.Add(St)
                    ElseIf d("Tip") = "1" Then
                        St = New TreeNode(d("Naim"))
                        St.ImageIndex = 1
                        St.SelectedImageIndex = 1
                        St.Tag = "O" & d("Nomer").ToString
                        NodeI.Nodes.Add(St)
                        ' Tip 2 rows belong to the object whose Nomer matches their Ext. For
                        ' example, object row Nomer=3 becomes node "O3", and rows with Tip=2 and
                        ' Ext=3 become its "L" children.
                        DVd.RowFilter = "Tip=2 and Ext=" & d("Nomer")
                        DVd.Sort = "Nomer"
                        For j = 0 To DVd.Count - 1
                            Dr2 = DVd(j).Row
                            Std = New TreeNode(Dr2("Naim"))
                            Std.ImageIndex = 3
                            Std.SelectedImageIndex = 3
                            Std.Tag = "L" & Dr2("Nomer").ToString
                            St.Nodes.Add(Std)
                        Next
                    End If
                Next
            Else
                TDelete = True
            End If
        Next
        ' "Корзина" is built the same way, but its tags carry an "x" prefix ("xL", "xO"). Their
        ' first character is therefore neither "L" nor "O".
        If TDelete Then
            St = New TreeNode("Корзина")
            St.ImageIndex = 6
            St.SelectedImageIndex = 6
            St.Tag = "P"
            TreeDB.Nodes.Add(St)
            Dim NodeI As TreeNode = St
            Dim d As DataRow
            Dim Dr2 As DataRow
            TdeleteNode.Clear()
            EncryptXml(TdeleteNode, fPath & "\Корзина\info.x")
            Dim DV As New DataView(TdeleteNode.Tables(0))
            Dim DVd As New DataView(TdeleteNode.Tables(0))

            DV.RowFilter = "tip<2"
            DV.Sort = "Tip,Nomer"
            Dim i As Integer
            Dim j As Integer
            For i = 0 To DV.Count - 1
                d = DV(i).Row
                If d("Tip") = "0" Then
                    St = New TreeNode(d("Naim"))
                    St.ImageIndex = 2
                    St.SelectedImageIndex = 2
                    St.Tag = "xL" & d("Nomer").ToString
                    NodeI.Nodes.Add(St)
                ElseIf d("Tip") = "1" Then
                    St = New TreeNode(d("Naim"))
                    St.ImageIndex = 1
                    St.SelectedImageIndex = 1
                    St.Tag = "xO" & d("Nomer").ToString
                    NodeI.Nodes.Add(St)
                    DVd.RowFilter = "Tip=2 and Ext=" & d("Nomer")
                    DVd.Sort = "Nomer"
                    For j = 0 To DVd.Count - 1
                        Dr2 = DVd(j).Row
                        Std = New TreeNode(Dr2("Naim"))
                        Std.ImageIndex = 3
                        Std.SelectedImageIndex = 3
                        Std.Tag = "xL" & Dr2("Nomer").ToString
                        St.Nodes.Add(Std)
                    Next
                End If
            Next
            TDelete = False
        End If
        ' makeDGStyle and readRF run only after the tree is complete. Reg is then set from RFreg,
        ' and the title uses the text Reg shows after that selection.
        makeDGStyle()
        readRF()
        Me.Reg.SelectedValue = CShort(RFreg)
        Me.Text = Me.Text & "  (регион: " & Me.Reg.Text & ")"

    End Sub

    ''' <summary>
    ''' Asks for confirmation first, with No as the default button. No sets e.Cancel and keeps the
    ''' form open. After Yes, the form closes whatever is answered to the save prompt.
    ''' </summary>
    Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim ret As DialogResult = MessageBox.Show("Завершить работу?", "Выход", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
        If ret = DialogResult.No Then
            e.Cancel = True
            Exit Sub
        End If
        ' ZapGL runs only while a sheet panel is open, and before HasChanges is read, so its
        ' writes count as changes.
        If PanSm.Visible = True Or PanLsm.Visible = True Then
            ZapGL()
        End If
        ' mdsSm is Nothing when no sheet has been opened yet.
        If Not mdsSm Is Nothing Then
            If mdsSm.HasChanges = True Then
                Dim tNode As TreeNode = TreeDB.SelectedNode
                If PanSm.Visible = True Then
                    ' The save prompts here offer only Yes or No, with Yes as the default. No
                    ' simply skips saving, and nothing calls NotSaveSm here.
                    ret = MessageBox.Show("Сохранить изменения в объекте?", "Сохранение", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                    If ret = DialogResult.Yes Then
                        SaveOsm(tNode, tNode.Parent.Text)
                    End If
                ElseIf PanLsm.Visible = True Then
                    ret = MessageBox.Show("Сохранить изменения в смете?", "Сохранение", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                    If ret = DialogResult.Yes Then
                        ' Uses the same parent-tag rule as the toolbar's save. An "O" parent gives
                        ' the object number and the grandparent folder name, followed by SumOsm. A
                        ' "P" parent gives the folder name and 0.
                        If Mid(CType(tNode.Parent.Tag, String), 1, 1) <> "P" Then
                            SaveLsm(tNode, tNode.Parent.Parent.Text, CShort(Mid(CType(tNode.Parent.Tag, String), 2)))
                            SumOsm(tNode.Parent, tNode.Parent.Parent.Text)
                        Else
                            SaveLsm(tNode, tNode.Parent.Text, 0)
                        End If

                    End If
                End If
            End If
        End If

    End Sub

End Class
