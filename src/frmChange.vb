' Shows the estimates and objects listed in an exchange folder's info.x as a tree, imports a
' selected entry into a hidden Импорт folder under fPath, and deletes entries from the exchange
' folder. Load and BtnFolder_Click set the shared chPath and call treeObn, which builds the tree
' and sets prYes and oldSm from the year stored in the listing. MDo_Click then calls Paste, which
' copies the data files, appends rows to the local info.x and, for an import without
' recalculation, adds a node to frmM's tree. Node tags carry the kind and the number: "P" for the
' folder root, "O" plus Nomer for an object, and "L" plus Nomer for an estimate. When Paste
' throws, MDo_Click uses impNomer to remove what was already written.
Imports VB = Microsoft.VisualBasic

Public Class frmChange
    ''' <summary>
    ''' Set by treeObn. When it is true, Paste imports with recalculation: names get the "(пересчет
    ''' в 2008)" prefix, R and G become RFreg and 2008, and SS and FS come from Ndate.
    ''' </summary>
    Private prYes As Boolean
    ''' <summary>
    ''' Set by treeObn together with prYes. It is true when the first listed row has no G value or
    ''' has G equal to 2005.
    ''' </summary>
    Private oldSm As Boolean
    ''' <summary>
    ''' treeObn compares each listing's G against this date's year. Recalculated imports take their
    ''' SS and FS text from the date's "y" (year and month) format.
    ''' </summary>
    Private Ndate As Date = "#01.01.2008#"
    ''' <summary>
    ''' The local number under which Paste wrote the import's first file, "" until then: MDo_Click
    ''' rolls a failed import back under this number.
    ''' </summary>
    Private impNomer As String

    Public Sub New()
        MyBase.New()

        '¬ызов требуетс€ дизайнером форм Windows.
        InitializeComponent()

        'ƒобавьте все инициализирующие действи€ после вызова InitializeComponent()

    End Sub

    ''' <summary>
    ''' Starts with the import button disabled and the tree hidden. Both are enabled only after
    ''' treeObn reads an info.x without throwing. chPath is tried first as it stands, then through
    ''' its Обмен subfolder.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        BtnDo.Enabled = False
        TreeDB.Visible = False
        prYes = False
        oldSm = False
        If IO.File.Exists(chPath & "\info.x") Then
            Try
                treeObn(chPath)
                BtnDo.Enabled = True
                TreeDB.Visible = True
                TreeDB.Nodes(0).Expand()
            Catch
                MessageBox.Show("Сметы для импорта не найдены.", "Ошибка обмена данными", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        ElseIf IO.Directory.Exists(chPath & "\Обмен") And IO.File.Exists(chPath & "\Обмен\info.x") And Len(chPath) > 1 Then
            ' Adds the separator only when one is missing, so "D:\" becomes "D:\Обмен" and
            ' "D:\Data" becomes "D:\Data\Обмен".
            chPath = chPath & IIf(VB.Right(chPath, 1) = "\", "Обмен", "\Обмен")
            Try
                treeObn(chPath)
                BtnDo.Enabled = True
                TreeDB.Visible = True
                TreeDB.Nodes(0).Expand()
            Catch
                MessageBox.Show("Сметы для импорта не найдены.", "Ошибка обмена данными", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End If
        ' iDir shows chPath in every case, and BtnFolder_Click opens the file dialog from that
        ' folder.
        iDir.Text = chPath
    End Sub

    ''' <summary>
    ''' Lets the user pick an info.x file and rebuilds the tree from the folder that holds it.
    ''' chPath is updated even when that folder then turns out to have no usable listing.
    ''' </summary>
    Private Sub BtnFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnFolder.Click
        Dialog.InitialDirectory = iDir.Text
        Dialog.ShowDialog()
        ' An empty FileName means no file was picked, and the folder and the tree are left unchanged.
        If Dialog.FileName = "" Then Exit Sub
        chPath = Dialog.FileName
        ' Drops the last seven characters, which is the length of "\info.x". For example,
        ' "C:\Exch\info.x" becomes "C:\Exch".
        iDir.Text = Dialog.FileName.Substring(0, Len(Dialog.FileName) - 7)
        chPath = iDir.Text
        If IO.File.Exists(chPath & "\info.x") Then
            Try
                treeObn(chPath)
                BtnDo.Enabled = True
                TreeDB.Visible = True
                TreeDB.Nodes(0).Expand()
            Catch
                MessageBox.Show("Сметы для импорта не найдены.", "Ошибка обмена данными", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End Try
        Else
            MessageBox.Show("Сметы для импорта не найдены.", "Ошибка обмена данными", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds TreeDB from tekpath\info.x. The root node "P" is the folder. Tip 0 rows become "L"
    ''' leaves under the root, and Tip 1 rows become "O" nodes. Each Tip 2 row whose Ext equals an
    ''' object's Nomer becomes an "L" child of that object. Exceptions from reading the file reach
    ''' the callers, which show a warning.
    ''' </summary>
    Private Sub treeObn(ByVal tekpath As String)
        Dim dir As IO.DirectoryInfo
        Dim rowT, row1 As DataRow
        Dim ds As New DataSet
        TreeDB.Nodes.Clear()
        dir = New IO.DirectoryInfo(tekpath)
        ' The schema from fPath gives the DataSet the column layout used here and by Paste, so
        ' both read and write the same columns.
        ds.ReadXmlSchema(fPath & "\dsFol.xsd")
        Dim lastObj, rowObj As DataView
        Dim i, j As Integer
        Dim CurrentNode As TreeNode = New TreeNode(dir.Name)
        CurrentNode.ImageIndex = 0
        CurrentNode.SelectedImageIndex = 4
        CurrentNode.Tag = "P"
        TreeDB.Nodes.Add(CurrentNode)
        Dim UnderNode As TreeNode
        Dim RootNode As TreeNode = CurrentNode
        ds.Clear()
        Try
            ds.ReadXml(tekpath & "\info.x")
        Catch ex As Exception
            Dim column As DataColumn
            ds = New DataSet
            ds.ReadXml(tekpath & "\info.x")
            column = New DataColumn
            column.ColumnName = "R"
            column.DataType = System.Type.GetType("System.Int16")
            ds.Tables(0).Columns.Add(column)
            column = New DataColumn
            column.ColumnName = "G"
            column.DataType = System.Type.GetType("System.Int16")
            ds.Tables(0).Columns.Add(column)
        End Try
        ' lastObj holds the top-level rows (Tip 0 and 1), sorted so that the standalone estimates
        ' come first. rowObj is refiltered for each object to find its children.
        lastObj = New DataView(ds.Tables(0))
        rowObj = New DataView(ds.Tables(0))
        lastObj.RowFilter = "tip<2"
        lastObj.Sort = "Tip,Nomer"
        ' Only the first sorted row decides the mode for the whole listing. A null G sets both
        ' flags. A G equal to 2005 sets both flags. Any other G that differs from Ndate's year
        ' sets only prYes. A G that matches Ndate's year clears both flags. With no top-level
        ' rows, the flags keep their previous values.
        If lastObj.Count > 0 Then
            If IsDBNull(lastObj(0).Item("G")) Then
                prYes = True
                oldSm = True
            ElseIf lastObj(0).Item("G") <> Ndate.Year Then
                prYes = True
                If lastObj(0).Item("G") = 2005 Then
                    oldSm = True
                Else : oldSm = False
                End If
            Else
                prYes = False
                oldSm = False
            End If
        End If
        For i = 0 To lastObj.Count - 1
            rowT = lastObj(i).Row
            If rowT.Item("Tip") = "0" Then
                CurrentNode = New TreeNode(rowT.Item("Naim"))
                CurrentNode.ImageIndex = 2
                CurrentNode.SelectedImageIndex = 2
                CurrentNode.Tag = "L" & rowT.Item("Nomer").ToString
                RootNode.Nodes.Add(CurrentNode)
            ElseIf rowT.Item("Tip") = "1" Then
                CurrentNode = New TreeNode(rowT.Item("Naim"))
                CurrentNode.ImageIndex = 1
                CurrentNode.SelectedImageIndex = 1
                CurrentNode.Tag = "O" & rowT.Item("Nomer").ToString
                RootNode.Nodes.Add(CurrentNode)
                ' Children are linked by Ext equal to the parent object's Nomer, and their image
                ' differs from the standalone estimates' image.
                rowObj.RowFilter = "Tip=2 and Ext=" & rowT.Item("Nomer")
                rowObj.Sort = "Nomer"
                For j = 0 To rowObj.Count - 1
                    row1 = rowObj(j).Row
                    UnderNode = New TreeNode(row1.Item("Naim"))
                    UnderNode.ImageIndex = 3
                    UnderNode.SelectedImageIndex = 3
                    UnderNode.Tag = "L" & row1.Item("Nomer").ToString
                    CurrentNode.Nodes.Add(UnderNode)
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Imports the selected node into fPath\Импорт. The folder root and an empty selection are
    ''' ignored. If Paste throws, this method removes the rows and files written under impNomer.
    ''' </summary>
    Private Sub MDo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MDo.Click, BtnDo.Click
        Dim ds As New DataSet
        Dim rowObj As DataView
        Dim RootNode As TreeNode
        Dim tekkatal, clonekatal As String
        RootNode = TreeDB.SelectedNode
        If RootNode Is Nothing Then
            Exit Sub
        ElseIf Mid(RootNode.Tag, 1, 1) = "P" Then
            Exit Sub
        End If
        Dim i As Integer
        Dim Unknownnode As TreeNode
        ' On first use, this creates the hidden Импорт folder, registers a matching "P" node in
        ' frmM's tree, and writes an info.x that holds only the schema. Paste later reads that
        ' file back.
        If Not IO.Directory.Exists(fPath & "\Импорт") Then
            IO.Directory.CreateDirectory(fPath & "\Импорт")
            SetAttr(fPath & "\Импорт", vbHidden)
            ' The new node goes at the index of the "Корзина" node, which places it in front of
            ' that node. If there is no such node, i stays 0 and the new node goes first.
            For Each Unknownnode In frmM.TreeDB.Nodes
                If Unknownnode.Text = "Корзина" Then
                    i = Unknownnode.Index()
                    Exit For
                End If
            Next
            Unknownnode = New TreeNode
            Unknownnode.Text = "Импорт"
            Unknownnode.Tag = "P"
            Unknownnode.ImageIndex = 0
            frmM.TreeDB.Nodes.Insert(i, Unknownnode)
            ds.ReadXmlSchema(fPath & "\dsFol.xsd")
            ds.WriteXml(fPath & "\Импорт\info.x")
        End If
        tekkatal = fPath & "\Импорт"
        ' The source is the exchange folder that is currently shown, and the destination is always
        ' the Импорт folder.
        clonekatal = chPath
        Me.Cursor = Cursors.WaitCursor
        ' Cleared before each import, so the rollback cannot act on the number left by an earlier
        ' import.
        impNomer = ""
        Try
            Paste(clonekatal, tekkatal)
        Catch ex As Exception
            ds.Clear()
            ds.ReadXml(tekkatal & "\info.x")
            rowObj = New DataView(ds.Tables(0))
            If impNomer = "" Then
                ' Paste failed before it wrote anything, so nothing local is removed.
            ElseIf Mid(RootNode.Tag, 1, 1) = "O" Then
                ' For an object, the object row and all rows whose Ext is the new number are
                ' removed. Then the object's .O file and the child files named childNomer.impNomer
                ' are deleted. The children are found by the tags of the source tree's child
                ' nodes.
                rowObj.RowFilter = "Tip=1 and Nomer=" & impNomer
                If rowObj.Count > 0 Then rowObj(0).Delete()
                rowObj.RowFilter = "Tip=2 and Ext=" & impNomer
                While rowObj.Count > 0
                    rowObj(0).Delete()
                End While
                ds.AcceptChanges()
                ds.WriteXml(tekkatal & "\info.x")
                If IO.File.Exists(tekkatal & "\" & impNomer & ".O") Then IO.File.Delete(tekkatal & "\" & impNomer & ".O")
                IO.File.Delete(tekkatal & "\" & impNomer & ".O")
                For Each Unknownnode In RootNode.Nodes
                    If IO.File.Exists(tekkatal & "\" & Mid(Unknownnode.Tag, 2) & "." & impNomer) Then
                        IO.File.Delete(tekkatal & "\" & Mid(Unknownnode.Tag, 2) & "." & impNomer)
                    End If
                Next
            ElseIf Mid(RootNode.Tag, 1, 1) = "L" And Mid(RootNode.Parent.Tag, 1, 1) = "P" Then
                rowObj.RowFilter = "Tip=0 and Nomer=" & impNomer
                If rowObj.Count > 0 Then rowObj(0).Delete()
                ds.AcceptChanges()
                ds.WriteXml(tekkatal & "\info.x")
                If IO.File.Exists(tekkatal & "\" & impNomer & ".0") Then IO.File.Delete(tekkatal & "\" & impNomer & ".0")
            Else
                MessageBox.Show("Удаление привязанных смет не производится!", "Обмен данными", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            MessageBox.Show("Импорт отменен", "Ошибка обмена данными", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Copies one selected entry from Clonefolder into tekfolder and records it in
    ''' tekfolder\info.x. The user must confirm first, and "No" leaves everything unchanged.
    ''' Standalone estimates ("L" under the root) and whole objects ("O") are handled. Estimates
    ''' under an object are refused with a message.
    ''' </summary>
    Private Sub Paste(ByVal Clonefolder As String, ByVal tekfolder As String)
        Dim row, row1 As DataRow
        Dim ds As New DataSet
        Dim dt As New DataTable
        Dim RootNode As TreeNode
        Dim rowObj As DataView
        Dim i As Short
        Dim addNode As TreeNode = New TreeNode
        RootNode = TreeDB.SelectedNode
        ds.ReadXmlSchema(fPath & "\dsFol.xsd")
        Dim pr As DialogResult
        Dim naim, nomm, ss, fs As String
        Dim vid, r, g As Short
        Dim s1, s2, s3 As Int64
        ' Without recalculation, the source is read into the schema as it is. dt, an empty copy of
        ' the table, later stages an object's children.
        If prYes = False Then
            If Mid(RootNode.Tag, 1, 1) = "L" Then
                pr = MessageBox.Show("Импорт сметы - " & RootNode.Text & "?", "Импорт", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
            Else
                pr = MessageBox.Show("Импорт объекта - " & RootNode.Text & "?", "Импорт", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
            End If
            dt = ds.Tables(0).Clone()
            ds.ReadXml(Clonefolder & "\info.x")
        Else
            If Mid(RootNode.Tag, 1, 1) = "L" Then
                pr = MessageBox.Show("Импорт сметы (с пересчетом в 2008)" & vbCrLf & RootNode.Text & "?", "Импорт с пересчетом", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
            Else
                pr = MessageBox.Show("Импорт объекта (с пересчетом в 2008)" & vbCrLf & RootNode.Text & "?", "Импорт с пересчетом", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
            End If
            ' For recalculation, R and G are removed before the source is read and then added back
            ' as new Int16 columns. The values later written to them come from RFreg and 2008, not
            ' from the source.
            ds.Tables(0).Columns.Remove("R")
            ds.Tables(0).Columns.Remove("G")
            ds.ReadXml(Clonefolder & "\info.x")
            Dim column As New DataColumn
            column.ColumnName = "R"
            column.DataType = System.Type.GetType("System.Int16")
            ds.Tables(0).Columns.Add(column)
            column = New DataColumn
            column.ColumnName = "G"
            column.DataType = System.Type.GetType("System.Int16")
            ds.Tables(0).Columns.Add(column)
            dt = ds.Tables(0).Clone()
            dt.Clear()
        End If
        If pr = DialogResult.Yes Then
            If Mid(RootNode.Tag, 1, 1) = "L" And Mid(RootNode.Parent.Tag, 1, 1) = "P" Then
                rowObj = New DataView(ds.Tables(0))
                ' The number in the tag is the source Nomer. It is kept in j for the source lookup
                ' and file name, while i may move on to a free local number.
                i = CType(Mid(RootNode.Tag, 2), Short)
                Dim j As Short = i
                rowObj.RowFilter = "Tip=0 and Nomer=" & j
                naim = rowObj(0).Item("Naim")
                nomm = rowObj(0).Item("Nomm")
                vid = rowObj(0).Item("Vid")
                s1 = rowObj(0).Item("S1")
                s2 = rowObj(0).Item("S2")
                s3 = rowObj(0).Item("S3")
                If prYes = False Then
                    ss = rowObj(0).Item("SS")
                    fs = rowObj(0).Item("FS")
                    r = rowObj(0).Item("R")
                    g = rowObj(0).Item("G")
                Else : r = RFreg : g = 2008 : ss = Ndate.ToString("y") : fs = Ndate.ToString("y")
                End If
                ' Moves to the next free local number and appends each number tried to the name.
                ' For example, source Nomer 5 with local 5.0 and 6.0 present ends at 7, and the
                ' name gets "67" appended.
                While IO.File.Exists(tekfolder & "\" & i.ToString & ".0")
                    i = i + 1
                    naim = naim & i.ToString
                End While
                ' impNomer is set only after the copy succeeds, so a failure during the copy
                ' leaves nothing for MDo_Click to roll back.
                IO.File.Copy(Clonefolder & "\" & j.ToString & ".0", tekfolder & "\" & i.ToString & ".0")
                impNomer = i.ToString
                ' Clear keeps the column layout, so the local listing is read into the same table
                ' shape that the source used.
                ds.Clear()
                ds.ReadXml(tekfolder & "\info.x")
                row = ds.Tables(0).NewRow()
                row.Item("Folder") = "Импорт"
                row.Item("Nomer") = i
                row.Item("Ext") = 0
                row.Item("Tip") = 0
                If prYes = False Then
                    row.Item("Naim") = naim
                Else
                    row.Item("Naim") = "(пересчет в 2008) " & naim
                End If
                row.Item("Nomm") = nomm
                row.Item("Vid") = vid
                row.Item("S1") = s1
                row.Item("S2") = s2
                row.Item("S3") = s3
                row.Item("SS") = ss : row.Item("FS") = fs
                row.Item("R") = r : row.Item("G") = g
                ds.Tables(0).Rows.Add(row)
                ds.AcceptChanges()
                ds.WriteXml(tekfolder & "\info.x")
                ' Image 7 marks the source node as imported in this form's tree. This happens
                ' whether or not recalculation is used.
                RootNode.ImageIndex = 7
                RootNode.SelectedImageIndex = 7
                If prYes = False Then
                    addNode.Text = naim
                Else
                    addNode.Text = "(пересчет в 2008) " & naim
                End If
                addNode.Tag = "L" & i.ToString
                ' With recalculation, the file and the row are already saved, but the method
                ' returns here before a node is added to frmM's tree.
                If prYes Then
                    MessageBox.Show("Пересчет доступен только в полной версии!", "Пересчет", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                For Each Unknownnode As TreeNode In frmM.TreeDB.Nodes
                    If Unknownnode.Text = "Импорт" Then
                        addNode.ImageIndex = 2
                        addNode.SelectedImageIndex = 2
                        Unknownnode.Nodes.Add(addNode)
                        Exit For
                    End If
                Next
                If prYes Then
                    MessageBox.Show("Импорт с пересчетом произведен!", "Пересчет сметы в 2008", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show("Импорт произведен!", "Обмен данными", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            ElseIf Mid(RootNode.Tag, 1, 1) = "O" Then
                ' Object import: the object row's name and fields are read first, and then its Tip
                ' 2 children are staged in dt. The staging is needed because ds is cleared and
                ' reloaded with the local listing before the rows are written.
                rowObj = New DataView(ds.Tables(0))
                i = CType(Mid(RootNode.Tag, 2), Short)
                Dim j As Short = i
                rowObj.RowFilter = "Tip=1 and Nomer=" & j
                naim = rowObj(0).Item("Naim")
                nomm = rowObj(0).Item("Nomm")
                If prYes = False Then
                    ss = rowObj(0).Item("SS")
                    fs = rowObj(0).Item("FS")
                    r = rowObj(0).Item("R")
                    g = rowObj(0).Item("G")
                Else
                    ss = Ndate.ToString("y") : fs = Ndate.ToString("y")
                    r = RFreg : g = 2008
                End If
                rowObj.RowFilter = "Tip=2 and Ext=" & j
                For k As Short = 0 To rowObj.Count - 1
                    row = dt.NewRow()
                    row.Item("Nomer") = rowObj(k).Item("Nomer")
                    row.Item("Ext") = rowObj(k).Item("Ext")
                    row.Item("Tip") = rowObj(k).Item("Tip")
                    row.Item("Naim") = rowObj(k).Item("Naim")
                    row.Item("Nomm") = rowObj(k).Item("Nomm")
                    row.Item("Vid") = rowObj(k).Item("Vid")
                    row.Item("S1") = rowObj(k).Item("S1")
                    row.Item("S2") = rowObj(k).Item("S2")
                    row.Item("S3") = rowObj(k).Item("S3")
                    If prYes = False Then
                        row.Item("SS") = rowObj(k).Item("SS")
                        row.Item("FS") = rowObj(k).Item("FS")
                        row.Item("R") = rowObj(k).Item("R")
                        row.Item("G") = rowObj(k).Item("G")
                    Else
                        row.Item("SS") = Ndate.ToString("y")
                        row.Item("FS") = Ndate.ToString("y")
                        row.Item("R") = RFreg
                        row.Item("G") = 2008
                    End If
                    dt.Rows.Add(row)
                Next
                ' Only the object's .O file is checked for a free number. The children's files are
                ' named after that number, so they follow the same choice.
                While IO.File.Exists(tekfolder & "\" & i.ToString & ".O")
                    i = i + 1
                    naim = naim & i.ToString
                End While
                IO.File.Copy(Clonefolder & "\" & j.ToString & ".O", tekfolder & "\" & i.ToString & ".O")
                impNomer = i.ToString
                ds.Clear()
                ds.ReadXml(tekfolder & "\info.x")
                row = ds.Tables(0).NewRow()
                row.Item("Folder") = "Импорт"
                row.Item("Nomer") = i
                row.Item("Ext") = 0
                row.Item("Tip") = 1
                If prYes = False Then
                    row.Item("Naim") = naim
                Else
                    row.Item("Naim") = "(пересчет в 2008) " & naim
                End If
                row.Item("Nomm") = nomm
                ' The object row itself carries zero Vid and S1 to S3, and only the children keep
                ' the source amounts.
                row.Item("Vid") = 0 : row.Item("S1") = 0 : row.Item("S2") = 0 : row.Item("S3") = 0
                row.Item("SS") = ss : row.Item("FS") = fs : row.Item("R") = r : row.Item("G") = g
                ds.Tables(0).Rows.Add(row)
                ' Each child keeps its source Nomer, but Ext is set to the new object number i so
                ' that it links to the imported object.
                For Each row1 In dt.Rows
                    row = ds.Tables(0).NewRow()
                    row.Item("Folder") = "Импорт"
                    row.Item("Nomer") = row1.Item("Nomer")
                    row.Item("Tip") = row1.Item("Tip")
                    row.Item("Naim") = row1.Item("Naim")
                    row.Item("Nomm") = row1.Item("Nomm")
                    row.Item("Vid") = row1.Item("Vid")
                    row.Item("S1") = row1.Item("S1") : row.Item("S2") = row1.Item("S2")
                    row.Item("S3") = row1.Item("S3") : row.Item("SS") = row1.Item("SS")
                    row.Item("FS") = row1.Item("FS") : row.Item("Ext") = i
                    row.Item("R") = row1.Item("R") : row.Item("G") = row1.Item("G")
                    ds.Tables(0).Rows.Add(row)
                Next
                ds.AcceptChanges()
                ds.WriteXml(tekfolder & "\info.x")
                RootNode.ImageIndex = 7
                RootNode.SelectedImageIndex = 7
                If prYes = False Then
                    addNode.Text = naim
                Else
                    addNode.Text = "(пересчет в 2008) " & naim
                End If
                addNode.Tag = "O" & i.ToString
                ' Source child nodes are given image 3 and cloned under the new node. Once their
                ' files have been copied, they get image 7 as imported.
                For Each Unknownnode As TreeNode In RootNode.Nodes
                    Unknownnode.ImageIndex = 3
                    addNode.Nodes.Add(Unknownnode.Clone)
                Next
                For Each Unknownnode As TreeNode In RootNode.Nodes
                    ' Child files are named childNomer.objectNomer. They are copied from the
                    ' source object number to the new number i, for example 12.5 to 12.7.
                    IO.File.Copy(Clonefolder & "\" & Mid(Unknownnode.Tag, 2) & "." & Mid(RootNode.Tag, 2), tekfolder & "\" & Mid(Unknownnode.Tag, 2) & "." & i.ToString)
                    Unknownnode.ImageIndex = 7
                Next
                If prYes Then
                    MessageBox.Show("Пересчет доступен только в полной версии!", "Пересчет", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                For Each Unknownnode As TreeNode In frmM.TreeDB.Nodes
                    If Unknownnode.Text = "Импорт" Then
                        addNode.ImageIndex = 1
                        addNode.SelectedImageIndex = 1
                        Unknownnode.Nodes.Add(addNode)
                        Exit For
                    End If
                Next
                If prYes Then
                    MessageBox.Show("Импорт с пересчетом произведен!", "Пересчет сметы в 2008", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show("Импорт произведен!", "Обмен данными", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show("Обмен привязанными сметами не производится!", "Обмен данными", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletes the selected entry from the exchange folder (chPath), not from the Импорт folder,
    ''' after the user confirms. The listing is rewritten first. File deletion errors are swallowed,
    ''' and in that case the node stays in the tree.
    ''' </summary>
    Private Sub MDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MDel.Click
        Dim ds As New DataSet
        Dim RootNode As TreeNode
        Dim rowObj As DataView
        Dim pr As DialogResult
        RootNode = TreeDB.SelectedNode
        If RootNode Is Nothing Then Exit Sub
        pr = MessageBox.Show("Вы хотите удалить - " & RootNode.Text & vbCrLf & _
                    "Продолжить?", "Удаление", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
        If pr <> DialogResult.Yes Then Exit Sub
        ds.Clear()
        ' Filters here assume that the tag's number has a matching row. Deleting rowObj(0) when no
        ' row matches would throw.
        ds.ReadXml(chPath & "\info.x")
        rowObj = New DataView(ds.Tables(0))
        ' An object takes its Tip 1 row, every Tip 2 row whose Ext matches, its .O file, and each
        ' child file named childNomer.objectNomer with it.
        If Mid(RootNode.Tag, 1, 1) = "O" Then
            rowObj.RowFilter = "Tip=1 and Nomer=" & Mid(RootNode.Tag, 2)
            rowObj(0).Delete()
            rowObj.RowFilter = "Tip=2 and Ext=" & Mid(RootNode.Tag, 2)
            While rowObj.Count > 0
                rowObj(0).Delete()
            End While
            ds.AcceptChanges()
            ds.WriteXml(chPath & "\info.x")
            Try
                IO.File.Delete(chPath & "\" & Mid(RootNode.Tag, 2) & ".O")
                Dim Unknownnode As TreeNode
                For Each Unknownnode In RootNode.Nodes
                    IO.File.Delete(chPath & "\" & Mid(Unknownnode.Tag, 2) & "." & Mid(RootNode.Tag, 2))
                Next
                RootNode.Remove()
            Catch ex As Exception

            End Try
        ElseIf Mid(RootNode.Tag, 1, 1) = "L" AndAlso Mid(RootNode.Parent.Tag, 1, 1) = "P" Then
            rowObj.RowFilter = "Tip=0 and Nomer=" & Mid(RootNode.Tag, 2)
            rowObj(0).Delete()
            ds.AcceptChanges()
            ds.WriteXml(chPath & "\info.x")
            Try
                IO.File.Delete(chPath & "\" & Mid(RootNode.Tag, 2) & ".0")
                RootNode.Remove()
            Catch ex As Exception
            End Try
        Else
            MessageBox.Show("Удаление привязанных смет не производится!", "Обмен данными", MessageBoxButtons.OK, MessageBoxIcon.Stop)
        End If
    End Sub

End Class
