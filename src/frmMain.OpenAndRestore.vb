' Handles three menu actions: opening the selected tree item with a fallback that resets the form,
' owner-drawing a shared set of menu items, and restoring items from the bin folder under fPath
' back to their own folders. The open handler passes the work to OpenSm and, only if that throws,
' puts the toolbar, bindings and panels back into tree-browsing mode. A restore works on the
' encrypted info.x indexes. The bin's index is read into a DataSet and the item's rows are taken
' out and kept aside. The files are then moved, both the bin index and the target folder's index
' are rewritten with CryptXml, and the tree is updated to match. Node tags carry the item kind and
' its file number, with an extra leading x while the item is in the bin.
Imports System.IO

Partial Public Class frmMain

    Private Sub MOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MOpen.Click
        Try
            ' Any exception thrown by OpenSm lands in the handler below, which undoes the editing
            ' layout so the user can go back to the tree.
            OpenSm()
        Catch Ex As Exception
            MessageBox.Show("Произошла ошибка чтения!" & vbCrLf & _
            "Требуется восстановление данных!", "Ошибка", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' A tag starting with O uses the PanSm editor and every other tag falls to the PanLsm
            ' editor, so each branch clears only the bindings of its own panel's controls.
            If Mid(TreeDB.SelectedNode.Tag, 1, 1) = "O" Then
                ' Clearing the bindings detaches these controls from their data source before the
                ' panel is hidden.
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
                TreeDB.ContextMenu = ContTreeDB
                PanSm.Visible = False
            Else
                ' The tree-mode tooltips are set again only on this branch; the O branch leaves
                ' them as they are.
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
                TreeDB.ContextMenu = ContTreeDB
                PanLsm.Visible = False
            End If
            ' The tree may be hidden while editing, so the toggle is pushed and TreeDB shown to
            ' make it reachable again.
            If Not BtnTree.Pushed Then
                BtnTree.Pushed = True
                TreeDB.Visible = True
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Sizes each owner-drawn item from its text in Tahoma 8, adding 3 pixels of height to match
    ''' the 3-pixel top offset used when drawing. For example, text measuring 13.4 by 60.2 gives an
    ''' item of 16 by 60 after the Single values are converted to Integer.
    ''' </summary>
    Private Sub MOpen_MeasureItem(ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs) Handles MOpen.MeasureItem, MOsmSave.MeasureItem, MLsmSave.MeasureItem, MSmSave.MeasureItem, MUnDel.MeasureItem
        Dim mi As MenuItem = CType(sender, MenuItem)
        Dim fnt As New Font("Tahoma", 8)
        Dim h As Single = e.Graphics.MeasureString(mi.Text, fnt).Height + 3
        Dim w As Single = e.Graphics.MeasureString(mi.Text, fnt).Width
        fnt.Dispose()
        e.ItemHeight = CType(h, Integer)
        e.ItemWidth = CType(w, Integer)
    End Sub

    Private Sub MOpen_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles MOpen.DrawItem, MOsmSave.DrawItem, MLsmSave.DrawItem, MSmSave.DrawItem, MUnDel.DrawItem
        Dim mi As MenuItem = CType(sender, MenuItem)
        Console.WriteLine(e.BackColor.ToString)
        Console.WriteLine(e.BackColor)
        ' States are compared for exact equality, not tested as flags, so only the listed
        ' combinations choose a branch. Any other combination, such as one that includes Focus,
        ' falls to the last branch.
        If e.State = (DrawItemState.NoAccelerator Or DrawItemState.Selected) Or e.State = (DrawItemState.Selected) Then
            e.DrawBackground()
            e.Graphics.DrawString(mi.Text, New Font("Tahoma", 8, FontStyle.Bold), New SolidBrush(e.ForeColor), e.Bounds.Left + 15, e.Bounds.Top + 3)
        ElseIf e.State = (DrawItemState.Disabled Or DrawItemState.Grayed Or DrawItemState.NoAccelerator Or DrawItemState.Selected) Or e.State = (DrawItemState.Disabled Or DrawItemState.Grayed Or DrawItemState.Selected) Then
            e.DrawBackground()
            e.Graphics.DrawString(mi.Text, New Font("Tahoma", 8), New SolidBrush(SystemColors.GrayText), e.Bounds.Left + 15, e.Bounds.Top + 3)
        ElseIf e.State = (DrawItemState.Disabled Or DrawItemState.Grayed Or DrawItemState.NoAccelerator) Or e.State = (DrawItemState.Disabled Or DrawItemState.Grayed) Then
            ' A disabled item that is not selected gets an engraved look: its text is drawn once
            ' in HighlightText one pixel right and down, then in GrayText at the usual spot.
            e.Graphics.FillRectangle(New SolidBrush(SystemColors.Menu), e.Bounds.Left, e.Bounds.Top, e.Bounds.Width, e.Bounds.Height)
            e.Graphics.DrawString(mi.Text, New Font("Tahoma", 8), New SolidBrush(SystemColors.HighlightText), e.Bounds.Left + 16, e.Bounds.Top + 4)
            e.Graphics.DrawString(mi.Text, New Font("Tahoma", 8), New SolidBrush(SystemColors.GrayText), e.Bounds.Left + 15, e.Bounds.Top + 3)
        Else
            ' This is the normal item look: menu-colored background with bold text in the
            ' foreground color.
            e.Graphics.FillRectangle(New SolidBrush(SystemColors.Menu), e.Bounds.Left, e.Bounds.Top, e.Bounds.Width, e.Bounds.Height)
            e.Graphics.DrawString(mi.Text, New Font("Tahoma", 8, FontStyle.Bold), New SolidBrush(e.ForeColor), e.Bounds.Left + 15, e.Bounds.Top + 3)
        End If
        ' DrawFocusRectangle draws only when the state includes Focus.
        e.DrawFocusRectangle()
    End Sub

    ''' <summary>
    ''' Moves one bin item back to the folder named in its index row's Folder column. Two node kinds
    ''' can be restored: an xO node with its child files and Tip=2 rows, and an xL node sitting
    ''' directly under a folder node (Tag P). Any other selection gets an error asking for the whole
    ''' parent object to be restored.
    ''' </summary>
    Private Sub MUnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MUnDel.Click
        Dim dsFol As New DataSet
        Dim dtFol As New DataTable
        Dim dv As DataView
        Dim nd As TreeNode
        Dim i As Short
        Dim ndS, ndC, ndN As TreeNode
        Dim tdr1, tdr2 As DataRow
        Dim nnm As New TreeNode
        Dim nfol As String
        Dim nm As Short
        Dim m As DialogResult

        ' The prompt names the node itself when it sits directly under a folder, and otherwise
        ' names its parent, because a child can only come back with the object that holds it.
        ndS = TreeDB.SelectedNode()
        If ndS.Parent.Tag = "P" Then
            m = MessageBox.Show("Восстановить - " & ndS.Text & " из корзины?", _
           "Восстановление", MessageBoxButtons.YesNo, _
           MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
        Else
            m = MessageBox.Show("Восстановить - " & ndS.Parent.Text & " из корзины?", _
           "Восстановление", MessageBoxButtons.YesNo, _
           MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
        End If

        If m = DialogResult.Yes Then
            dsFol.ReadXmlSchema(fPath & "\dsFol.xsd")
            ' dtFol gets the index schema with no rows and holds the child rows taken out of the
            ' bin index until they are re-added under the target folder.
            dtFol = dsFol.Tables(0).Clone
            ' Fills dsFol from the bin's index. The filters below read from it, and
            ' CryptXml writes it back without the restored rows once the item's file has left
            ' the bin.
            EncryptXml(dsFol, fPath & "\Корзина\info.x")
            ' The view over the bin index is refiltered for each lookup, and rows deleted through
            ' it drop out of the view at once.
            dv = New DataView(dsFol.Tables(0))

            If Mid(ndS.Tag, 1, 2) = "xO" Then
                ' The number after the two-letter prefix is the object's file number in the bin.
                ' nm keeps it, while i may be raised below to avoid a name clash in the target
                ' folder.
                i = Mid(ndS.Tag, 3)
                nm = i
                ' Tip=1 picks the object's own row. Its values are copied into locals before the
                ' row is deleted, because dsFol is cleared and later refilled from the target
                ' index.
                dv.RowFilter = "Tip=1" & " and Nomer=" & nm
                nfol = dv(0).Item("Folder")
                Dim tFS As String = dv(0).Item("Naim")
                Dim fopis As String = dv(0).Item("Nomm")
                Dim tSS As String = dv(0).Item("SS")
                Dim fFS As String = dv(0).Item("FS")
                Dim sR As Short = dv(0).Item("R")
                Dim sG As Short = dv(0).Item("G")
                dv(0).Delete()
                ' Child rows are Tip=2 and point to their object through Ext. Deleting dv(0)
                ' removes it from the filtered view, so the loop ends once every child row has
                ' been copied to dtFol.
                dv.RowFilter = "Tip=2" & " and Ext=" & nm
                While dv.Count > 0
                    tdr1 = dtFol.NewRow
                    tdr1("Folder") = dv(0).Item("Folder")
                    tdr1("Nomer") = dv(0).Item("Nomer")
                    tdr1("Ext") = dv(0).Item("Ext")
                    tdr1("Tip") = dv(0).Item("Tip")
                    tdr1("Naim") = dv(0).Item("Naim")
                    tdr1("Nomm") = dv(0).Item("Nomm")
                    tdr1("Vid") = dv(0).Item("Vid")
                    tdr1("S1") = dv(0).Item("S1")
                    tdr1("S2") = dv(0).Item("S2")
                    tdr1("S3") = dv(0).Item("S3")
                    tdr1("SS") = dv(0).Item("SS")
                    tdr1("FS") = dv(0).Item("FS")
                    tdr1("R") = dv(0).Item("R")
                    tdr1("G") = dv(0).Item("G")
                    dtFol.Rows.Add(tdr1)
                    dv(0).Delete()
                End While
                ' AcceptChanges commits the deletions, so the bin index is written without the
                ' restored rows, once the object's file has left the bin.
                dsFol.AcceptChanges()
                ' dsBin is a snapshot of the bin index without the restored rows, and dsFol is
                ' emptied so it can next hold the target folder's index.
                Dim dsBin As DataSet = dsFol.Copy()
                dsFol.Clear()

                Try
                    ' A missing target folder is created again as hidden, given an empty index
                    ' (dsFol has no rows at this point) and added to the tree through InsNode.
                    If Directory.Exists(fPath & "\" & nfol) = False Then
                        Directory.CreateDirectory(fPath & "\" & nfol)
                        SetAttr(fPath & "\" & nfol, FileAttribute.Hidden)
                        CryptXml(dsFol, fPath & "\" & nfol & "\info.x")
                        nd = New TreeNode
                        nd.Text = nfol
                        nd.Tag = "P"
                        nd.ImageIndex = 0
                        nd.SelectedImageIndex = 0
                        InsNode(nd)
                    End If

                    ' Finds a free file number in the target folder: if nm is 5 and 5.O and 6.O
                    ' already exist there, i becomes 7.
                    While File.Exists(fPath & "\" & nfol & "\" & i.ToString & ".O")
                        i += 1
                    End While
                    File.Move(fPath & "\Корзина\" & nm.ToString & ".O", fPath & "\" & nfol & "\" & i.ToString & ".O")
                    CryptXml(dsBin, fPath & "\Корзина\info.x")

                    ' Loads the target index into dsFol, empty if the folder was just created, so
                    ' the new rows are added to what is already there.
                    EncryptXml(dsFol, fPath & "\" & nfol & "\info.x")
                    ' The object row gets the possibly changed number i and Ext 0; its other
                    ' values come back unchanged from the bin row.
                    tdr1 = dsFol.Tables(0).NewRow
                    tdr1.Item("Folder") = nfol
                    tdr1.Item("Nomer") = i
                    tdr1.Item("Ext") = 0
                    tdr1.Item("Tip") = 1
                    tdr1.Item("Naim") = tFS
                    tdr1.Item("Nomm") = fopis
                    tdr1.Item("Vid") = 0
                    tdr1.Item("SS") = tSS
                    tdr1.Item("FS") = fFS
                    tdr1.Item("R") = sR
                    tdr1.Item("G") = sG
                    dsFol.Tables(0).Rows.Add(tdr1)
                    ' Each child keeps its own Nomer but has Ext set to i, so it follows its
                    ' object's new number. For example, a child stored with Ext 5 is written with
                    ' Ext 7 when the object moved to 7.O.
                    For Each tdr1 In dtFol.Rows
                        tdr2 = dsFol.Tables(0).NewRow
                        tdr2.Item("Folder") = nfol
                        tdr2.Item("Nomer") = tdr1.Item("Nomer")
                        tdr2.Item("Tip") = tdr1.Item("Tip")
                        tdr2.Item("Naim") = tdr1.Item("Naim")
                        tdr2.Item("Nomm") = tdr1.Item("Nomm")
                        tdr2.Item("Vid") = tdr1.Item("Vid")
                        tdr2.Item("S1") = tdr1.Item("S1")
                        tdr2.Item("S2") = tdr1.Item("S2")
                        tdr2.Item("S3") = tdr1.Item("S3")
                        tdr2.Item("SS") = tdr1.Item("SS")
                        tdr2.Item("FS") = tdr1.Item("FS")
                        tdr2.Item("Ext") = i
                        tdr2.Item("R") = tdr1.Item("R")
                        tdr2.Item("G") = tdr1.Item("G")
                        dsFol.Tables(0).Rows.Add(tdr2)
                    Next tdr1
                    dsFol.AcceptChanges()
                    CryptXml(dsFol, fPath & "\" & nfol & "\info.x")

                    ' Only top-level nodes are searched for the folder by text. The restored
                    ' object node gets a tag of O followed by the new number, with no x.
                    For Each ndC In TreeDB.Nodes
                        If ndC.Text = nfol Then
                            nnm.Text = ndS.Text
                            nnm.Tag = "O" & i.ToString
                            nnm.ImageIndex = 1
                            nnm.SelectedImageIndex = 1
                            ndC.Nodes.Add(nnm)
                            Exit For
                        End If
                    Next

                    ' Child files are named by the child number, a dot and the object number, so
                    ' each is renamed to carry i instead of nm: 3.5 in the bin becomes 3.7. Each
                    ' child node is cloned with the first character of its tag dropped, which
                    ' removes the x.
                    For Each ndC In ndS.Nodes
                        File.Move(fPath & "\Корзина\" & Mid(ndC.Tag, 3) & "." & Mid(ndS.Tag, 3), fPath & "\" & nfol & "\" & Mid(ndC.Tag, 3) & "." & i.ToString)
                        ndN = CType(ndC.Clone, TreeNode)
                        ndN.Tag = Mid(ndN.Tag, 2)
                        nnm.Nodes.Add(ndN)
                    Next ndC
                    ' The bin node is removed only after every file and index step has succeeded.
                    ' If any step throws, the error is shown and the node stays in place.
                    ndS.Remove()
                Catch ex As Exception
                    MessageBox.Show(ex.ToString)
                End Try
            ElseIf Mid(ndS.Tag, 1, 2) = "xL" And ndS.Parent.Tag = "P" Then
                ' A standalone item is restored the same way as an object, but it uses Tip=0 and
                ' files ending in .0 (zero), and it has no child rows or child files.
                i = Mid(ndS.Tag, 3)
                nm = i
                dv.RowFilter = "Tip=0" & " and Nomer=" & nm
                nfol = dv(0).Item("Folder")
                ' The Naim and Nomm values are written back below to the same columns they are
                ' read from here.
                Dim fopis As String = dv(0).Item("Naim")
                Dim tFS As String = dv(0).Item("Nomm")
                Dim TVid As Short = dv(0).Item("Vid")
                Dim ts1 As Long = dv(0).Item("S1")
                Dim ts2 As Long = dv(0).Item("S2")
                Dim ts3 As Long = dv(0).Item("S3")
                Dim tSS As String = dv(0).Item("SS")
                Dim fFS As String = dv(0).Item("FS")
                Dim sR As Short = dv(0).Item("R")
                Dim sG As Short = dv(0).Item("G")
                dv(0).Delete()
                ' Committing the single deletion leaves dsBin without this item's row when the bin
                ' index is rewritten.
                dsFol.AcceptChanges()
                Dim dsBin As DataSet = dsFol.Copy()
                dsFol.Clear()

                Try
                    If Directory.Exists(fPath & "\" & nfol) = False Then
                        Directory.CreateDirectory(fPath & "\" & nfol)
                        SetAttr(fPath & "\" & nfol, FileAttribute.Hidden)
                        CryptXml(dsFol, fPath & "\" & nfol & "\info.x")
                        nd = New TreeNode
                        nd.Text = nfol
                        nd.Tag = "P"
                        nd.ImageIndex = 0
                        nd.SelectedImageIndex = 0
                        InsNode(nd)
                    End If

                    ' The free-number search works as for objects, but checks file names ending in
                    ' .0 (zero).
                    While File.Exists(fPath & "\" & nfol & "\" & i.ToString & ".0")
                        i += 1
                    End While
                    File.Move(fPath & "\Корзина\" & nm.ToString & ".0", fPath & "\" & nfol & "\" & i.ToString & ".0")
                    CryptXml(dsBin, fPath & "\Корзина\info.x")

                    EncryptXml(dsFol, fPath & "\" & nfol & "\info.x")

                    tdr1 = dsFol.Tables(0).NewRow
                    tdr1.Item("Folder") = nfol
                    tdr1.Item("Nomer") = i
                    tdr1.Item("Ext") = 0
                    tdr1.Item("Tip") = 0
                    tdr1.Item("Naim") = fopis
                    tdr1.Item("Nomm") = tFS
                    tdr1.Item("Vid") = TVid
                    tdr1.Item("S1") = ts1
                    tdr1.Item("S2") = ts2
                    tdr1.Item("S3") = ts3
                    tdr1.Item("SS") = tSS
                    tdr1.Item("FS") = fFS
                    tdr1.Item("R") = sR
                    tdr1.Item("G") = sG
                    dsFol.Tables(0).Rows.Add(tdr1)
                    dsFol.AcceptChanges()
                    CryptXml(dsFol, fPath & "\" & nfol & "\info.x")

                    For Each ndC In TreeDB.Nodes
                        If ndC.Text = nfol Then
                            nnm.Text = ndS.Text
                            ' A tag of L followed by the new number, with image 2, marks the
                            ' restored item in the tree.
                            nnm.Tag = "L" & i.ToString
                            nnm.ImageIndex = 2
                            nnm.SelectedImageIndex = 2
                            ndC.Nodes.Add(nnm)
                            Exit For
                        End If
                    Next

                    ndS.Remove()
                Catch ex As Exception
                    MessageBox.Show(ex.ToString)
                End Try

            Else
                ' Reached for any other selection, such as a child inside an object in the bin,
                ' which can only come back together with that object.
                MessageBox.Show("Необходимо восстановить весь объект - " _
                    & ndS.Parent.Text, "Ошибка", MessageBoxButtons.OK, _
                    MessageBoxIcon.Error)
            End If

        End If

    End Sub

End Class
