' Deletes nodes from the main form's database tree and searches that tree by name. DelNode reads a
' node's Tag: "P" marks a folder directory under fPath, a leading "O" or "L" marks an item whose
' number follows the letter, and a leading "x" marks an item already in the Корзина folder. Each
' folder keeps its records in an info.x file. The code passes that file to EncryptXml before
' reading the dataset and to CryptXml after editing it, and each item's data sits in files named
' by its number. BtnStart_Click steps through the tree in preorder to the next name match, and the
' povtor flag makes a fresh search start from the top.
Imports System.Data
Imports System.IO
Imports System.Math

Partial Public Class frmMain

#Region " Удаление узла  "
    ''' <summary>
    ''' Does one of three things, chosen by the Tag prefix and by whether Shift is held: it removes
    ''' an empty folder, erases an item for good, or moves an O or L item into Корзина. In every
    ''' case the info.x rows, the data files and the tree node are changed together.
    ''' </summary>
    Private Sub DelNode(ByVal selnode As TreeNode)
        Dim Tbl As New DataTable
        Dim ds As New DataSet
        Dim dv As DataView, nud As Boolean
        Dim rowfrom As DataRow, rowto As DataRow
        Dim nodf As TreeNode
        Dim tnode As New TreeNode

        nud = False
        ' Only the schema is loaded here, so the cloned Tbl has the info.x columns but no rows; it
        ' is used later to hold child rows while an O item is moved.
        ds.ReadXmlSchema(fPath & "\dsFol.xsd")
        Tbl = ds.Tables(0).Clone
        ' The Корзина folder node itself can never be deleted.
        If selnode.Text = "Корзина" And selnode.Tag = "P" Then Exit Sub

        Dim rez As DialogResult
        ' Items already in Корзина ("x" prefix) are offered only permanent deletion; a folder is
        ' offered deletion only when it has no child nodes.
        If Mid(selnode.Tag, 1, 1) = "x" Then
            rez = MessageBox.Show("Вы хотите удалить - " & selnode.Text & " из корзины." & vbLf & "Продолжить?", "Удаление", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)
        ElseIf selnode.Tag = "P" Then
            If selnode.FirstNode Is Nothing Then
                rez = MessageBox.Show("Вы хотите удалить - " & selnode.Text & vbLf & "Продолжить?", "Удаление", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)
            Else
                MessageBox.Show("Удаление папки - " & selnode.Text & " невозможно." & vbLf & "Папка содержит данные!", "Ошибка", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
        ElseIf Control.ModifierKeys = Keys.Shift Then
            rez = MessageBox.Show("Вы хотите удалить - " & selnode.Text & vbLf & "Продолжить?", "Удаление", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)
            nud = True
        Else
            rez = MessageBox.Show("Поместить - " & selnode.Text & " в корзину?", "Удаление", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
        End If
        If rez = DialogResult.Yes Then
            ' A folder is removed by deleting its info.x and then its directory; any failure is
            ' swallowed, and the node stays in the tree because Remove is skipped.
            If selnode.Tag = "P" Then
                Try
                    File.Delete(fPath & "\" & selnode.Text & "\info.x")
                    Directory.Delete(fPath & "\" & selnode.Text)
                    selnode.Remove()
                Catch ex As Exception
                End Try
            ElseIf Mid(selnode.Tag, 1, 2) = "xO" Then
                ' The dataset is cleared first so that rows from an earlier load cannot mix with
                ' the ones read from Корзина\info.x.
                ds.Clear()
                EncryptXml(ds, fPath & "\Корзина\info.x")
                dv = New DataView(ds.Tables(0))
                ' Mid(Tag, 3) skips the "xO" prefix, so Tag "xO12" selects Nomer=12; a matching
                ' Tip=1 row must exist, because Item(0) on an empty view throws outside the Try.
                dv.RowFilter = "Tip=1 and Nomer=" & Mid(selnode.Tag, 3)
                dv.Item(0).Delete()
                dv.RowFilter = "Tip=2 and Ext=" & Mid(selnode.Tag, 3)
                ' Deleted rows drop out of the filtered view, so Item(0) moves to the next Tip=2
                ' row whose Ext points at this object until none remain.
                While dv.Count > 0
                    dv.Item(0).Delete()
                End While
                ' AcceptChanges commits the deletions so the saved dataset no longer carries those
                ' rows.
                ds.AcceptChanges()
                CryptXml(ds, fPath & "\Корзина\info.x")
                Try
                    ' An O item is stored as <Nomer>.O, and each child is stored as
                    ' <childNomer>.<objectNomer>. Child tags in Корзина begin with "x" plus a
                    ' letter, so Mid(Tag, 3) gives the child number.
                    File.Delete(fPath & "\Корзина\" & Mid(selnode.Tag, 3) & ".O")
                    For Each nodf In selnode.Nodes
                        File.Delete(fPath & "\Корзина\" & (Mid(nodf.Tag, 3) & "." & Mid(selnode.Tag, 3)))
                    Next
                    selnode.Remove()
                Catch ex As Exception
                    MessageBox.Show(ex.ToString)
                End Try
            ElseIf Mid(selnode.Tag, 1, 2) = "xL" And selnode.Parent.Tag = "P" Then
                ds.Clear()
                EncryptXml(ds, fPath & "\Корзина\info.x")
                dv = New DataView(ds.Tables(0))
                dv.RowFilter = "Tip=0 and Nomer=" & Mid(selnode.Tag, 3)
                dv.Item(0).Delete()
                ds.AcceptChanges()
                CryptXml(ds, fPath & "\Корзина\info.x")
                Try
                    ' L items use the extension ".0" (zero), not ".O" as for objects.
                    File.Delete(fPath & "\Корзина\" & Mid(selnode.Tag, 3) & ".0")
                    selnode.Remove()
                Catch ex As Exception
                    MessageBox.Show(ex.ToString)
                End Try
            ElseIf nud And Mid(selnode.Tag, 1, 1) = "O" Then
                ds.Clear()
                ' Permanent deletion outside Корзина uses the parent folder's own info.x and
                ' directory, and the prefix is one letter, so the number starts at character 2.
                EncryptXml(ds, fPath & "\" & selnode.Parent.Text & "\info.x")
                dv = New DataView(ds.Tables(0))
                dv.RowFilter = "Tip=1 and Nomer=" & Mid(selnode.Tag, 2)
                dv.Item(0).Delete()
                dv.RowFilter = "Tip=2 and Ext=" & Mid(selnode.Tag, 2)
                While dv.Count > 0
                    dv.Item(0).Delete()
                End While
                ds.AcceptChanges()
                CryptXml(ds, fPath & "\" & selnode.Parent.Text & "\info.x")
                Try
                    File.Delete(fPath & "\" & selnode.Parent.Text & "\" & Mid(selnode.Tag, 2) & ".O")
                    For Each nodf In selnode.Nodes
                        File.Delete(fPath & "\" & selnode.Parent.Text & "\" & Mid(nodf.Tag, 2) & "." & Mid(selnode.Tag, 2))
                    Next
                    selnode.Remove()
                Catch ex As Exception
                    MessageBox.Show(ex.ToString)
                End Try
            ElseIf nud And Mid(selnode.Tag, 1, 1) = "L" And selnode.Parent.Tag = "P" Then
                ds.Clear()
                EncryptXml(ds, fPath & "\" & selnode.Parent.Text & "\info.x")
                dv = New DataView(ds.Tables(0))
                dv.RowFilter = "Tip=0 and Nomer=" & Mid(selnode.Tag, 2)
                dv.Item(0).Delete()
                ds.AcceptChanges()
                CryptXml(ds, fPath & "\" & selnode.Parent.Text & "\info.x")
                Try
                    File.Delete(fPath & "\" & selnode.Parent.Text & "\" & Mid(selnode.Tag, 2) & ".0")
                    selnode.Remove()
                Catch ex As Exception
                    MessageBox.Show(ex.ToString)
                End Try
            ElseIf Not nud And Mid(selnode.Tag, 1, 1) = "O" Then
                Dim selnomer As Short
                Dim ssnimi As String, snimi As String, nomer As String, rrr, ggg As Short
                Dim naim, nomm As String
                ' Converting through Short normalises the number text, so Tag "O007" gives nomer
                ' "7". A number above 32767 throws here, outside the Try.
                selnomer = CType(Mid(selnode.Tag, 2), Short)
                nomer = selnomer.ToString
                ds.Clear()
                EncryptXml(ds, fPath & "\" & selnode.Parent.Text & "\info.x")
                dv = New DataView(ds.Tables(0))
                dv.RowFilter = "Tip=1 and Nomer=" & nomer
                ' The object's fields are kept before its row is deleted, because they are needed
                ' to rebuild the row in Корзина\info.x.
                naim = dv.Item(0).Item("Naim")
                nomm = dv.Item(0).Item("Nomm")
                ssnimi = dv.Item(0).Item("SS")
                snimi = dv.Item(0).Item("FS")
                rrr = dv.Item(0).Item("R")
                ggg = dv.Item(0).Item("G")
                dv.Item(0).Delete()
                dv.RowFilter = "Tip=2 and Ext=" & nomer
                While dv.Count > 0
                    ' Each child row is copied into Tbl before deletion; after AcceptChanges the
                    ' deleted rows can no longer be read from ds.
                    rowfrom = Tbl.NewRow()
                    rowfrom.Item("Folder") = dv.Item(0).Item("Folder")
                    rowfrom.Item("Nomer") = dv.Item(0).Item("Nomer")
                    rowfrom.Item("Ext") = dv.Item(0).Item("Ext")
                    rowfrom.Item("Tip") = dv.Item(0).Item("Tip")
                    rowfrom.Item("Naim") = dv.Item(0).Item("Naim")
                    rowfrom.Item("Nomm") = dv.Item(0).Item("Nomm")
                    rowfrom.Item("Vid") = dv.Item(0).Item("Vid")
                    rowfrom.Item("S1") = dv.Item(0).Item("S1")
                    rowfrom.Item("S2") = dv.Item(0).Item("S2")
                    rowfrom.Item("S3") = dv.Item(0).Item("S3")
                    rowfrom.Item("SS") = dv.Item(0).Item("SS")
                    rowfrom.Item("FS") = dv.Item(0).Item("FS")
                    rowfrom.Item("R") = dv.Item(0).Item("R")
                    rowfrom.Item("G") = dv.Item(0).Item("G")
                    Tbl.Rows.Add(rowfrom)
                    dv.Item(0).Delete()
                End While
                ds.AcceptChanges()

                ' The source folder is saved before the file move, so its info.x no longer lists
                ' the object even if the move below fails.
                CryptXml(ds, fPath & "\" & selnode.Parent.Text & "\info.x")

                Try
                    ' nomer is a String, and += 1 adds numerically and stores the result back as
                    ' text. If 7.O and 8.O already exist in Корзина, the object is filed as 9.O.
                    While File.Exists(fPath & "\Корзина\" & nomer.ToString & ".O")
                        nomer += 1
                    End While
                    File.Move(fPath & "\" & selnode.Parent.Text & "\" & Mid(selnode.Tag, 2) & ".O", fPath & "\Корзина\" & nomer.ToString & ".O")
                    ds.Clear()
                    EncryptXml(ds, fPath & "\Корзина\info.x")
                    rowfrom = ds.Tables(0).NewRow
                    ' Folder records the source folder name on each row added to Корзина\info.x.
                    rowfrom.Item("Folder") = selnode.Parent.Text
                    rowfrom.Item("Nomer") = nomer
                    rowfrom.Item("Ext") = 0
                    rowfrom.Item("Tip") = 1
                    rowfrom.Item("Vid") = 0
                    rowfrom.Item("Naim") = naim
                    rowfrom.Item("Nomm") = nomm
                    rowfrom.Item("SS") = ssnimi
                    rowfrom.Item("FS") = snimi
                    rowfrom.Item("R") = rrr
                    rowfrom.Item("G") = ggg
                    ds.Tables(0).Rows.Add(rowfrom)
                    ' Child rows keep their own Nomer but get Ext set to the object's new number,
                    ' so they stay linked to the renumbered object.
                    For Each rowto In Tbl.Rows
                        rowfrom = ds.Tables(0).NewRow
                        rowfrom.Item("Folder") = selnode.Parent.Text
                        rowfrom.Item("Nomer") = rowto.Item("Nomer")
                        rowfrom.Item("Tip") = rowto.Item("Tip")
                        rowfrom.Item("Naim") = rowto.Item("Naim")
                        rowfrom.Item("Nomm") = rowto.Item("Nomm")
                        rowfrom.Item("Vid") = rowto.Item("Vid")
                        rowfrom.Item("S1") = rowto.Item("S1")
                        rowfrom.Item("S2") = rowto.Item("S2")
                        rowfrom.Item("S3") = rowto.Item("S3")
                        rowfrom.Item("SS") = rowto.Item("SS")
                        rowfrom.Item("FS") = rowto.Item("FS")
                        rowfrom.Item("Ext") = nomer
                        rowfrom.Item("R") = rowto.Item("R")
                        rowfrom.Item("G") = rowto.Item("G")
                        ds.Tables(0).Rows.Add(rowfrom)
                    Next
                    ds.AcceptChanges()
                    CryptXml(ds, fPath & "\Корзина\info.x")
                    For Each nodf In TreeDB.Nodes
                        If nodf.Text = "Корзина" Then
                            ' tnode is the single node created at the top of the method; it is
                            ' added under the first root node named Корзина with Tag "xO" plus the
                            ' new number.
                            tnode.Text = selnode.Text
                            tnode.Tag = "xO" & nomer.ToString
                            tnode.ImageIndex = 1
                            tnode.SelectedImageIndex = 1
                            nodf.Nodes.Add(tnode)
                            Exit For
                        End If
                    Next
                    For Each nodf In selnode.Nodes
                        ' Child files are renamed to the new object number, for example 3.7
                        ' becomes 3.9. Each cloned child node gets an "x" prefix, so "L3" becomes
                        ' "xL3", which matches the Mid(Tag, 3) parsing used for Корзина items.
                        File.Move(fPath & "\" & selnode.Parent.Text & "\" & Mid(nodf.Tag, 2) & "." & Mid(selnode.Tag, 2), fPath & "\Корзина\" & Mid(nodf.Tag, 2) & "." & nomer.ToString)
                        Dim ssn As TreeNode = nodf.Clone
                        ssn.Tag = "x" & ssn.Tag
                        tnode.Nodes.Add(ssn)
                    Next
                    selnode.Remove()
                Catch ex As Exception
                    MessageBox.Show(ex.ToString)
                End Try
            ElseIf Not nud And Mid(selnode.Tag, 1, 1) = "L" And selnode.Parent.Tag = "P" Then
                Dim selnomer As Short
                Dim ssnimi As String, snimi As String, nomer As String, rrr, ggg As Short
                Dim nvid As Short, s1s, s2s, s3s As Long, naim, nomm As String
                selnomer = CType(Mid(selnode.Tag, 2), Short)
                nomer = selnomer.ToString
                ds.Clear()
                EncryptXml(ds, fPath & "\" & selnode.Parent.Text & "\info.x")
                dv = New DataView(ds.Tables(0))
                dv.RowFilter = "Tip=0 and Nomer=" & nomer
                naim = dv.Item(0).Item("Naim")
                nomm = dv.Item(0).Item("Nomm")
                nvid = dv.Item(0).Item("Vid")
                s1s = dv.Item(0).Item("S1")
                s2s = dv.Item(0).Item("S2")
                s3s = dv.Item(0).Item("S3")
                ssnimi = dv.Item(0).Item("SS")
                snimi = dv.Item(0).Item("FS")
                rrr = dv.Item(0).Item("R")
                ggg = dv.Item(0).Item("G")
                dv.Item(0).Delete()
                ds.AcceptChanges()
                CryptXml(ds, fPath & "\" & selnode.Parent.Text & "\info.x")

                Try
                    ' The free-number probe checks ".0" files, since L items use that extension;
                    ' the row keeps all of its own fields and gets Ext=0.
                    While File.Exists(fPath & "\Корзина\" & nomer.ToString & ".0")
                        nomer += 1
                    End While
                    File.Move(fPath & "\" & selnode.Parent.Text & "\" & Mid(selnode.Tag, 2) & ".0", fPath & "\Корзина\" & nomer.ToString & ".0")
                    ds.Clear()
                    EncryptXml(ds, fPath & "\Корзина\info.x")
                    rowfrom = ds.Tables(0).NewRow
                    rowfrom.Item("Folder") = selnode.Parent.Text
                    rowfrom.Item("Nomer") = nomer
                    rowfrom.Item("Ext") = 0
                    rowfrom.Item("Tip") = 0
                    rowfrom.Item("Naim") = naim
                    rowfrom.Item("Nomm") = nomm
                    rowfrom.Item("Vid") = nvid
                    rowfrom.Item("S1") = s1s
                    rowfrom.Item("S2") = s2s
                    rowfrom.Item("S3") = s3s
                    rowfrom.Item("SS") = ssnimi
                    rowfrom.Item("FS") = snimi
                    rowfrom.Item("R") = rrr
                    rowfrom.Item("G") = ggg
                    ds.Tables(0).Rows.Add(rowfrom)
                    ds.AcceptChanges()
                    CryptXml(ds, fPath & "\Корзина\info.x")
                    For Each nodf In TreeDB.Nodes
                        If nodf.Text = "Корзина" Then
                            tnode.Text = selnode.Text
                            tnode.Tag = "xL" & nomer.ToString
                            tnode.ImageIndex = 2
                            tnode.SelectedImageIndex = 2
                            nodf.Nodes.Add(tnode)
                            Exit For
                        End If
                    Next
                    selnode.Remove()
                Catch ex As Exception
                    MessageBox.Show(ex.ToString)
                End Try
            Else
                ' This branch is reached for an L node that is a child of an object, and for
                ' Корзина nodes that are neither "xO" nor an "xL" directly under a folder.
                MessageBox.Show("Удаление сметы - " & selnode.Text & " невозможно." & vbLf & "Смета используется в объекте", "Ошибка", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' The first search after a reset starts from the root's first node; after that it continues
    ''' from the current selection, so pressing the button again finds the next match.
    ''' </summary>
    Private Sub BtnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnStart.Click
        Dim selnode As TreeNode
        If Not povtor Then
            povtor = True
            selnode = TreeDB.Nodes(0)
        Else
            selnode = TreeDB.SelectedNode
        End If
        ' Preorder step: go to the first child, else to the next sibling, else climb until an
        ' ancestor has a next sibling. Past the last node, Parent becomes Nothing and reading
        ' NextNode throws, which the Catch reports as the end of the list.
        While True
            Try
                If Not selnode.FirstNode Is Nothing Then
                    selnode = selnode.FirstNode
                ElseIf Not selnode.NextNode Is Nothing Then
                    selnode = selnode.NextNode
                Else
                    Do While selnode.NextNode Is Nothing
                        selnode = selnode.Parent
                    Loop
                    selnode = selnode.NextNode
                End If
                ' With condition 0 both boxes must occur in the node text; otherwise either one is
                ' enough. Matching ignores case, and an empty box matches any text because InStr
                ' returns the start position for an empty search string.
                If usl.SelectedIndex = 0 Then
                    If InStr(1, selnode.Text, tNaim1.Text, CompareMethod.Text) > 0 And InStr(1, selnode.Text, tNaim2.Text, CompareMethod.Text) > 0 Then
                        selnode.EnsureVisible()
                        TreeDB.SelectedNode = selnode
                        Exit While
                    End If
                Else
                    If InStr(1, selnode.Text, tNaim1.Text, CompareMethod.Text) > 0 Or InStr(1, selnode.Text, tNaim2.Text, CompareMethod.Text) > 0 Then
                        selnode.EnsureVisible()
                        TreeDB.SelectedNode = selnode
                        Exit While
                    End If
                End If
            Catch
                MessageBox.Show("Достигнут конец списка.", "Поиск", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit While
            End Try
        End While
    End Sub

    ''' <summary>
    ''' Any change to either search box or to the condition clears povtor, so the next search starts
    ''' again from the top of the tree.
    ''' </summary>
    Private Sub tNaim1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles usl.SelectedIndexChanged, tNaim2.TextChanged, tNaim1.TextChanged
        povtor = False
    End Sub
End Class
