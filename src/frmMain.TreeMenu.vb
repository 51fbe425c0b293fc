' Handles the tree context menu of the main form: copy, paste and delete of tree items, plus find,
' create and export. Copy only records a clone of the selected node, its folder name and its
' parent's tag in form fields, and paste reads those fields, so copy must run first. Paste loads
' the source folder's info.x index and copies the item's data file under the first free number in
' the target folder. It then adds a matching index row, retitles the copy and hangs a new node
' under the target folder's root node. Tags start with P for folders, L for items stored as
' "<n>.0" and O for objects stored as "<n>.O", whose children are stored as "<child>.<n>".
Imports System.IO

Partial Public Class frmMain

#Region " Клиппборд "

    ''' <summary>
    ''' Pastes the node saved by MCopy_Click into the folder of the current selection; the three
    ''' branches cover an L item in a folder, an O object in a folder, and a child item inside an
    ''' object.
    ''' </summary>
    Private Sub MPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MPaste.Click
        Dim dr, drr As DataRow
        Dim ds As DataSet
        Dim dt As DataTable
        Dim dv As DataView
        Dim Nt As Short
        Dim dtr As TreeNode
        Dim tr As New TreeNode

        ds = New DataSet
        dt = New DataTable

        Dim Ns As Short
        Dim v As DialogResult
        Dim tv As TreeNode = TreeDB.SelectedNode
        Dim nn As String = ""

        ' The target folder is the selected node, its parent or its grandparent, whichever is
        ' reached first with a tag starting with "P"; if none matches, nn stays empty.
        If Mid(tv.Tag, 1, 1) = "P" Then
            nn = tv.Text
        ElseIf Mid(tv.Parent.Tag, 1, 1) = "P" Then
            nn = tv.Parent.Text
        ElseIf Mid(tv.Parent.Parent.Tag, 1, 1) = "P" Then
            nn = tv.Parent.Parent.Text
        End If

        ' Button2 is the default, so pressing Enter answers No and nothing is pasted.
        If Mid(CloneNode.Tag, 1, 1) = "L" Then
            v = MessageBox.Show("Вставить смету - " & CloneNode.Text & " в папку - " & nn & "?", "Вставка", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
        Else
            v = MessageBox.Show("Вставить объект - " & CloneNode.Text & " в папку - " & nn & "?", "Вставка", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
        End If

        If v = DialogResult.Yes Then
            ds.ReadXmlSchema(fPath & "\dsFol.xsd")
            ' Clone copies only the structure, so dt starts empty and is used to hold child rows
            ' in the object branch.
            dt = ds.Tables(0).Clone

            If Mid(CloneBoss, 1, 1) = "P" And Mid(CloneNode.Tag, 1, 1) = "L" Then
                Try
                    ' The rows read right after this call show that it fills ds from the source
                    ' folder's info.x.
                    EncryptXml(ds, fPath & "\" & CloneFolder & "\info.x")
                    dv = New DataView(ds.Tables(0))
                    Nt = CShort(Mid(CloneNode.Tag, 2))
                    Ns = Nt
                    ' If no row matches, dv(0) throws and the Catch below reports the node as
                    ' moved.
                    dv.RowFilter = "Tip=0 and Nomer=" & Ns
                    Dim tName As String = dv(0)("Naim")
                    Dim nName As String = dv(0)("Nomm")
                    Dim tVid As Short = dv(0)("Vid")
                    Dim tS1 As Long = dv(0)("S1")
                    Dim tS2 As Long = dv(0)("S2")
                    Dim tS3 As Long = dv(0)("S3")
                    Dim tSS As String = dv(0)("SS")
                    Dim tFS As String = dv(0)("FS")
                    Dim tRv As Short = dv(0)("R")
                    Dim tG As Short = dv(0)("G")

                    ' Finds the first free number in the target folder, e.g. copying 5 where 5.0
                    ' and 6.0 exist gives Nt = 7.
                    While File.Exists(fPath & "\" & nn & "\" & Nt.ToString & ".0")
                        Nt += 1
                    End While
                    File.Copy(fPath & "\" & CloneFolder & "\" & Ns.ToString & ".0", fPath & "\" & nn & "\" & Nt.ToString & ".0")
                    ' Clear empties ds so that the target folder's index loads into an empty set
                    ' and is not mixed with the source rows.
                    ds.Clear()
                    EncryptXml(ds, fPath & "\" & nn & "\info.x")
                    dr = ds.Tables(0).NewRow
                    dr("Folder") = nn
                    dr("Nomer") = Nt
                    dr("Ext") = 0
                    dr("Tip") = 0
                    ' The copy is titled with its new number, e.g. "(копия) Смета7" for source
                    ' "Смета" and Nt = 7.
                    dr("Naim") = "(копия) " & tName & Nt.ToString
                    dr("Nomm") = nName
                    dr("Vid") = tVid
                    dr("S1") = tS1
                    dr("S2") = tS2
                    dr("S3") = tS3
                    dr("SS") = tSS
                    dr("FS") = tFS
                    dr("R") = tRv
                    dr("G") = tG
                    ds.Tables(0).Rows.Add(dr)
                    ds.AcceptChanges()
                    CryptXml(ds, fPath & "\" & nn & "\info.x")

                    ' Opens the copied file with the item schema and renames its first row so the
                    ' title inside the file matches the new index row.
                    mdsSm = New DataSet
                    mdsSm.ReadXmlSchema(fPath & "\dsLsm.xsd")
                    EncryptXml(mdsSm, fPath & "\" & nn & "\" & Nt.ToString & ".0")
                    mdsSm.Tables(0).Rows(0)("Naim") = "(копия) " & tName & Nt.ToString
                    mdsSm.AcceptChanges()
                    CryptXml(mdsSm, fPath & "\" & nn & "\" & Nt.ToString & ".0")

                    ' Only top-level nodes are searched, since folder nodes are roots; Exit Sub
                    ' ends the paste once the node is added.
                    For Each dtr In TreeDB.Nodes
                        If dtr.Text = nn Then
                            tr.Text = "(копия) " & tName & Nt.ToString
                            tr.Tag = "L" & Nt.ToString
                            tr.ImageIndex = 2
                            tr.SelectedImageIndex = 2
                            dtr.Nodes.Add(tr)
                            Exit Sub
                        End If
                    Next
                Catch ex As Exception
                    ' Any failure clears the saved node, so a further paste needs a new copy.
                    CloneNode = Nothing
                    MessageBox.Show("Узел перемещен - вставка невозможна!", "Ошибка вставки", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End Try
            ElseIf Mid(CloneBoss, 1, 1) = "P" And Mid(CloneNode.Tag, 1, 1) = "O" Then
                Try
                    EncryptXml(ds, fPath & "\" & CloneFolder & "\info.x")
                    dv = New DataView(ds.Tables(0))
                    Nt = CShort(Mid(CloneNode.Tag, 2))     ' N Сметы
                    Ns = Nt
                    dv.RowFilter = "Tip=1 and Nomer=" & Ns
                    Dim tName As String = dv(0)("Naim")
                    Dim nName As String = dv(0)("Nomm")
                    Dim tSS As String = dv(0)("SS")
                    Dim tFS As String = dv(0)("FS")
                    Dim tRv As Short = dv(0)("R")
                    Dim tG As Short = dv(0)("G")

                    ' Child rows are copied into dt now because ds.Clear below would discard them
                    ' before they are written to the target index.
                    dv.RowFilter = "Tip=2 and Ext=" & Ns
                    For i As Short = 0 To dv.Count - 1
                        dr = dt.NewRow
                        dr("Nomer") = dv(i)("Nomer")
                        dr("Ext") = dv(i)("Ext")
                        dr("Tip") = dv(i)("Tip")
                        dr("Naim") = dv(i)("Naim")
                        dr("Nomm") = dv(i)("Nomm")
                        dr("Vid") = dv(i)("Vid")
                        dr("S1") = dv(i)("S1")
                        dr("S2") = dv(i)("S2")
                        dr("S3") = dv(i)("S3")
                        dr("SS") = dv(i)("SS")
                        dr("FS") = dv(i)("FS")
                        dr("R") = dv(i)("R")
                        dr("G") = dv(i)("G")
                        dt.Rows.Add(dr)
                    Next
                    ' Object files end in the letter O, not the digit zero used for items.
                    While File.Exists(fPath & "\" & nn & "\" & Nt.ToString & ".O")
                        Nt += 1
                    End While
                    File.Copy(fPath & "\" & CloneFolder & "\" & Ns.ToString & ".O", fPath & "\" & nn & "\" & Nt.ToString & ".O")
                    ds.Clear()

                    EncryptXml(ds, fPath & "\" & nn & "\info.x")
                    dr = ds.Tables(0).NewRow
                    dr("Folder") = nn
                    dr("Nomer") = Nt
                    dr("Ext") = 0
                    dr("Tip") = 1
                    dr("Naim") = "(копия) " & tName & Nt.ToString
                    dr("Nomm") = nName
                    ' The object row gets zero for Vid, S1, S2 and S3 instead of the source
                    ' values.
                    dr("Vid") = 0
                    dr("S1") = 0
                    dr("S2") = 0
                    dr("S3") = 0
                    dr("SS") = tSS
                    dr("FS") = tFS
                    dr("R") = tRv
                    dr("G") = tG
                    ds.Tables(0).Rows.Add(dr)

                    ' Each child row keeps its own Nomer and Tip but gets Ext = Nt, linking it to
                    ' the new object number.
                    For Each drr In dt.Rows
                        Dim odr As DataRow = ds.Tables(0).NewRow
                        odr("Folder") = nn
                        odr("Nomer") = drr("Nomer")
                        odr("Tip") = drr("Tip")
                        odr("Naim") = drr("Naim")
                        odr("Nomm") = drr("Nomm")
                        odr("Vid") = drr("Vid")
                        odr("S1") = drr("S1")
                        odr("S2") = drr("S2")
                        odr("S3") = drr("S3")
                        odr("SS") = drr("SS")
                        odr("FS") = drr("FS")
                        odr("Ext") = Nt
                        odr("R") = drr("R")
                        odr("G") = drr("G")
                        ds.Tables(0).Rows.Add(odr)
                    Next
                    ds.AcceptChanges()
                    CryptXml(ds, fPath & "\" & nn & "\info.x")

                    mdsSm = New DataSet
                    mdsSm.ReadXmlSchema(fPath & "\dsOsm.xsd")
                    EncryptXml(mdsSm, fPath & "\" & nn & "\" & Nt.ToString & ".O")
                    mdsSm.Tables(0).Rows(0)("Naim") = "(копия) " & tName & Nt.ToString
                    mdsSm.AcceptChanges()
                    CryptXml(mdsSm, fPath & "\" & nn & "\" & Nt.ToString & ".O")

                    For Each dtr In TreeDB.Nodes
                        If dtr.Text = nn Then
                            tr.Text = "(копия) " & tName & Nt.ToString
                            tr.Tag = "O" & Nt.ToString
                            tr.ImageIndex = 1
                            tr.SelectedImageIndex = 1
                            dtr.Nodes.Add(tr)
                            ' Exit For instead of Exit Sub, because the child files and nodes
                            ' still have to be copied under tr.
                            Exit For
                        End If
                    Next
                    ' Child files are named "<child>.<object>", e.g. child "L3" of "O5" pasted as
                    ' object 7 copies 3.5 to 3.7.
                    For Each dtr In CloneNode.Nodes
                        File.Copy(fPath & "\" & CloneFolder & "\" & Mid(dtr.Tag, 2) & "." & Mid(CloneNode.Tag, 2), fPath & "\" & nn & "\" & Mid(dtr.Tag, 2) & "." & Nt.ToString)
                        tr.Nodes.Add(dtr.Clone)
                    Next
                Catch ex As Exception
                    CloneNode = Nothing
                    MessageBox.Show("Узел перемещен - вставка невозможна!", "Ошибка вставки", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End Try
            ElseIf Mid(CloneBoss, 1, 1) <> "P" Then
                Try
                    EncryptXml(ds, fPath & "\" & CloneFolder & "\info.x")
                    dv = New DataView(ds.Tables(0))
                    Nt = CShort(Mid(CloneNode.Tag, 2))
                    Ns = Nt
                    ' The row is matched by its own number together with the owning object's
                    ' number taken from CloneBoss.
                    dv.RowFilter = "Tip=2 and Nomer=" & Ns & " and Ext=" & CShort(Mid(CloneBoss, 2))
                    Dim tName As String = dv(0)("Naim")
                    Dim nName As String = dv(0)("Nomm")
                    Dim tVid As Short = dv(0)("Vid")
                    Dim tS1 As Long = dv(0)("S1")
                    Dim tS2 As Long = dv(0)("S2")
                    Dim tS3 As Long = dv(0)("S3")
                    Dim tSS As String = dv(0)("SS")
                    Dim tFS As String = dv(0)("FS")
                    Dim tRv As Short = dv(0)("R")
                    Dim tG As Short = dv(0)("G")

                    ' The free-number search uses item names ("<n>.0") because the pasted child
                    ' becomes an ordinary item.
                    While File.Exists(fPath & "\" & nn & "\" & Nt.ToString & ".0")
                        Nt += 1
                    End While
                    ' The source file is "<child>.<object>"; the copy is stored as "<Nt>.0".
                    File.Copy(fPath & "\" & CloneFolder & "\" & Ns.ToString & "." & Mid(CloneBoss, 2), fPath & "\" & nn & "\" & Nt.ToString & ".0")
                    ds.Clear()

                    EncryptXml(ds, fPath & "\" & nn & "\info.x")
                    dr = ds.Tables(0).NewRow
                    dr("Folder") = nn
                    dr("Nomer") = Nt
                    dr("Ext") = 0
                    dr("Tip") = 0
                    dr("Naim") = "(копия) " & tName & Nt.ToString
                    dr("Nomm") = nName
                    dr("Vid") = tVid
                    dr("S1") = tS1
                    dr("S2") = tS2
                    dr("S3") = tS3
                    dr("SS") = tSS
                    dr("FS") = tFS
                    dr("R") = tRv
                    dr("G") = tG
                    ds.Tables(0).Rows.Add(dr)
                    ds.AcceptChanges()
                    CryptXml(ds, fPath & "\" & nn & "\info.x")

                    mdsSm = New DataSet
                    mdsSm.ReadXmlSchema(fPath & "\dsLsm.xsd")
                    EncryptXml(mdsSm, fPath & "\" & nn & "\" & Nt.ToString & ".0")
                    mdsSm.Tables(0).Rows(0)("Naim") = "(копия) " & tName & Nt.ToString
                    mdsSm.AcceptChanges()
                    CryptXml(mdsSm, fPath & "\" & nn & "\" & Nt.ToString & ".0")

                    For Each dtr In TreeDB.Nodes
                        If dtr.Text = nn Then
                            tr.Text = "(копия) " & tName & Nt.ToString
                            tr.Tag = "L" & Nt.ToString
                            tr.ImageIndex = 2
                            tr.SelectedImageIndex = 2
                            dtr.Nodes.Add(tr)
                            Exit Sub
                        End If
                    Next
                Catch ex As Exception
                    CloneNode = Nothing
                    MessageBox.Show("Узел перемещен - вставка невозможна!", "Ошибка вставки", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves a clone of the selected node and where it came from; MPaste_Click reads CloneNode,
    ''' CloneFolder and CloneBoss.
    ''' </summary>
    Private Sub MCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MCopy.Click
        CloneNode = TreeDB.SelectedNode.Clone

        ' CloneFolder is the nearest folder ancestor: the parent for a top-level item, the
        ' grandparent for a child of an object.
        If Mid(TreeDB.SelectedNode.Parent.Tag, 1, 1) = "P" Then
            CloneFolder = TreeDB.SelectedNode.Parent.Text
        ElseIf Mid(TreeDB.SelectedNode.Parent.Parent.Tag, 1, 1) = "P" Then
            CloneFolder = TreeDB.SelectedNode.Parent.Parent.Text
        End If
        ' The parent's tag is kept so paste can tell whether the node sat directly in a folder
        ' ("P…") or inside an object.
        CloneBoss = TreeDB.SelectedNode.Parent.Tag
    End Sub

    Private Sub MDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MDel.Click
        ' Deletes the selected node through DelNode.
        DelNode(TreeDB.SelectedNode)
    End Sub

#End Region

#Region " Прочее "

    Private Sub MFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MFind.Click
        ' Switches the tab control to the page at index 1 of its controls.
        Tab.SelectedTab = CType(Tab.Controls(1), TabPage)
    End Sub

    Private Sub MCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MCreate.Click
        Dim ni As New frmIns

        ' InsNode runs only on OK; the dialog is closed whatever the result.
        If ni.ShowDialog = DialogResult.OK Then
            InsNode(ni.ResultValue)
        End If
        ni.Close()
    End Sub

    ''' <summary>
    ''' Exports to an "Обмен" subfolder of a chosen directory, creating it with an empty index when
    ''' absent, then hands source and destination to Paste.
    ''' </summary>
    Private Sub MExp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MExp.Click
        Dim Mm As New folderBrowser
        Dim sExp As New DataSet
        Dim v As DialogResult
        Dim sSour As String
        Dim sDest As String
        Dim tr As TreeNode

        tr = TreeDB.SelectedNode
        ' An empty result means the folder dialog was cancelled.
        chPath = Mm.getFolder
        If chPath = "" Then Exit Sub
        ' If the chosen path already ends in the exchange folder, the last six characters
        ' (separator and name) are dropped, e.g. "D:\Data\Обмен" becomes "D:\Data".
        If Len(chPath) > 5 Then chPath = IIf(Microsoft.VisualBasic.Right(chPath, 5) = "Обмен", Mid(chPath, 1, Len(chPath) - 6), chPath)

        ' The loop retries creating the folder until it succeeds or the user answers No.
        Do
            Try
                If Not Directory.Exists(chPath & "\Обмен") Then
                    Directory.CreateDirectory(chPath & "\Обмен")
                    sExp.ReadXmlSchema(fPath & "\dsFol.xsd")
                    ' A new exchange folder gets an info.x holding only the folder schema and no
                    ' rows.
                    sExp.WriteXml(chPath & "\Обмен\info.x")
                End If
            Catch ex As Exception
                v = MessageBox.Show("Нет доступа к каталогу -" & ControlChars.NewLine & chPath & ControlChars.NewLine & "Продолжить экспорт?", "Экспорт смет", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
                If v = DialogResult.No Then Exit Sub
                ' Jumping to CR reaches Loop and repeats the Try; Exit Do below runs only when no
                ' exception occurred.
                GoTo CR
            End Try
            Exit Do
CR:
        Loop

        sDest = chPath & "\Обмен"
        sSour = fPath
        Cursor = Cursors.WaitCursor
        ' The wait cursor is shown only while Paste runs.
        Paste(sSour, sDest)
        Cursor = Cursors.Default
    End Sub

#End Region

End Class
