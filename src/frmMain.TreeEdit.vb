' Renames nodes in the tree and keeps the data files behind them in step. A rename is committed
' either by the OK button or by the BeforeSelect handler, just before the selection moves. Both
' run the same steps: ask the user, fill a schema-typed DataSet from the folder's info.x through
' EncryptXml, update the matching rows and the node's own data file, then store each dataset back
' with CryptXml. TNaim's undo buffer is the shared flag that a name was edited. ObnInf is called
' with the node whenever an edit is dropped or fails, and after every new selection.
#Region " Imports "

Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO

#End Region

Partial Public Class frmMain

#Region " Edit Tree "

    ''' <summary>
    ''' Commits the name typed into TNaim for the selected node. The node's tag picks the case: "P"
    ''' is a folder, and a tag starting with "O" or "L" directly under a folder is an object or an
    ''' estimate, with the rest of the tag as its number. A node two levels below a folder is an
    ''' estimate inside an object.
    ''' </summary>
    Private Sub BtnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        Dim ds As DataSet = New DataSet
        Dim drx As DataRow

        ' CanUndo is true only after the text box was edited since the last ClearUndo, so a click
        ' with no pending edit does nothing.
        If Not TNaim.CanUndo Then Exit Sub
        With TreeDB
            Dim CurrentNode As TreeNode = .SelectedNode
            ' An empty name is never written; ObnInf is called with the node instead and nothing
            ' on disk changes.
            If TNaim.Text = "" Then
                ObnInf(CurrentNode)
                Exit Sub
            End If

            Dim rez As DialogResult
            Dim NamePapka As String = ""

            ' NamePapka always gets the folder name as it was before the rename, because the
            ' info.x read below still lives under that old directory.
            If CurrentNode.Tag = "P" Then
                NamePapka = CurrentNode.Text
                rez = MessageBox.Show("Переименовать папку?" _
                  , "Редактирование", MessageBoxButtons.YesNo _
                  , MessageBoxIcon.Question _
                  , MessageBoxDefaultButton.Button2)

            ElseIf CurrentNode.Parent.Tag = "P" Then
                NamePapka = CurrentNode.Parent.Text
                If Mid(CurrentNode.Tag, 1, 1) = "O" Then
                    rez = MessageBox.Show("Переименовать объект?" _
                      , "Редактирование", MessageBoxButtons.YesNo _
                      , MessageBoxIcon.Question _
                      , MessageBoxDefaultButton.Button2)
                Else
                    rez = MessageBox.Show("Переименовать смету?" _
                      , "Редактирование", MessageBoxButtons.YesNo _
                      , MessageBoxIcon.Question _
                      , MessageBoxDefaultButton.Button2)

                End If
            ElseIf CurrentNode.Parent.Parent.Tag = "P" Then
                NamePapka = CurrentNode.Parent.Parent.Text
                rez = MessageBox.Show("Переименовать смету?" _
                  , "Редактирование", MessageBoxButtons.YesNo _
                  , MessageBoxIcon.Question _
                  , MessageBoxDefaultButton.Button2)
            End If
            If rez = vbNo Then
                ObnInf(CurrentNode)
                Exit Sub
            End If
            Try
                ' The schema is loaded first so the dataset has its tables and columns before rows
                ' are filled from the folder's info.x.
                ds.ReadXmlSchema(fPath + "\dsFol.xsd")

                ' The dataset is new and holds only the schema, so the rows that the loops below
                ' edit come from this call on the folder's info.x.
                EncryptXml(ds, fPath + "\" + NamePapka + "\info.x")
                If CurrentNode.Tag = "P" Then
                    ' Runs after info.x was read from the old path; every row's Folder column then
                    ' takes the new name.
                    Directory.Move(fPath + "\" + CurrentNode.Text, fPath + "\" + TNaim.Text) 'P
                    For Each drx In ds.Tables(0).Rows
                        drx("Folder") = TNaim.Text
                    Next
                ElseIf (CurrentNode.Parent.Tag = "P") And (Mid(CurrentNode.Tag, 1, 1) = "O") Then
                    ' Objects are rows with Tip 1 and Ext 0, matched by number: for tag "O5" the
                    ' row with Nomer 5 is renamed, and then the object's own file "5.O" in the
                    ' folder.
                    For Each drx In ds.Tables(0).Rows
                        If drx("Tip") = 1 And drx("Nomer") = Mid(CurrentNode.Tag, 2) And drx("Ext") = 0 Then
                            drx("Naim") = TNaim.Text  'Osm
                        End If
                    Next
                    mdsSm = New DataSet
                    mdsSm.ReadXmlSchema(fPath + "\dsOsm.xsd")

                    EncryptXml(mdsSm, fPath + "\" + NamePapka + "\" + Mid(CurrentNode.Tag, 2) + ".O")
                    ' In the object's file, the name is held in the first row of the first table.
                    mdsSm.Tables(0).Rows(0)("Naim") = TNaim.Text
                    mdsSm.AcceptChanges()
                    CryptXml(mdsSm, fPath + "\" + NamePapka + "\" + Mid(CurrentNode.Tag, 2) + ".O")
                ElseIf (CurrentNode.Parent.Tag = "P") And Mid(CurrentNode.Tag, 1, 1) = "L" Then
                    ' Estimates directly in a folder are rows with Tip 0 and Ext 0. Tag "L3"
                    ' updates Nomer 3 and the file "3.0", whose extension is the digit zero, not
                    ' the letter O used for objects.
                    For Each drx In ds.Tables(0).Rows
                        If drx("Tip") = 0 And drx("Nomer") = Mid(CurrentNode.Tag, 2) And drx("Ext") = 0 Then
                            drx("Naim") = TNaim.Text
                        End If
                    Next
                    mdsSm = New DataSet
                    mdsSm.ReadXmlSchema(fPath + "\dsLsm.xsd")

                    EncryptXml(mdsSm, fPath + "\" + NamePapka + "\" + Mid(CurrentNode.Tag, 2) + ".0")
                    mdsSm.Tables(0).Rows(0)("Naim") = TNaim.Text
                    mdsSm.AcceptChanges()
                    CryptXml(mdsSm, fPath + "\" + NamePapka + "\" + Mid(CurrentNode.Tag, 2) + ".0")
                ElseIf CurrentNode.Parent.Parent.Tag = "P" Then
                    ' An estimate inside an object matches Tip 2, with Ext equal to the object's
                    ' number. Estimate "L7" under object "O5" updates the row with Nomer 7 and Ext
                    ' 5, then the file "7.5", then the object file "5.O".
                    For Each drx In ds.Tables(0).Rows
                        If drx("Tip") = 2 And drx("Nomer") = Mid(CurrentNode.Tag, 2) And drx("Ext") = Mid(CurrentNode.Parent.Tag, 2) Then
                            drx("Naim") = TNaim.Text
                        End If
                    Next
                    mdsSm = New DataSet
                    mdsSm.ReadXmlSchema(fPath + "\dsLsm.xsd")

                    EncryptXml(mdsSm, fPath + "\" + NamePapka + "\" + Mid(CurrentNode.Tag, 2) + "." + Mid(CurrentNode.Parent.Tag, 2))
                    mdsSm.Tables(0).Rows(0)("Naim") = TNaim.Text
                    mdsSm.AcceptChanges()
                    CryptXml(mdsSm, fPath + "\" + NamePapka + "\" + Mid(CurrentNode.Tag, 2) + "." + Mid(CurrentNode.Parent.Tag, 2))
                    mdsSm = New DataSet
                    mdsSm.ReadXmlSchema(fPath + "\dsOsm.xsd")

                    EncryptXml(mdsSm, fPath + "\" + NamePapka + "\" + Mid(CurrentNode.Parent.Tag, 2) + ".O")
                    Dim dw As DataView = New DataView(mdsSm.Tables("OsmStroki"))
                    ' The object's file lists its estimates in OsmStroki as rows with Tip 2. For
                    ' the example above the filter is "Tip=2 and Nomer=7", and the first matching
                    ' row is renamed.
                    dw.RowFilter = "Tip=2 and Nomer=" _
                       + Mid(CurrentNode.Tag, 2)
                    dw.Item(0).BeginEdit()
                    dw.Item(0)("Naim") = TNaim.Text
                    dw.Item(0).EndEdit()
                    mdsSm.AcceptChanges()
                    CryptXml(mdsSm, fPath + "\" + NamePapka + "\" + Mid(CurrentNode.Parent.Tag, 2) + ".O")
                End If
                ' The node text changes only after every data file above was written, so an
                ' exception before this point leaves the tree showing the old name.
                CurrentNode.Text = TNaim.Text
                ds.AcceptChanges()
                ' After a folder rename the old directory no longer exists, so info.x is written
                ' under the new folder name.
                If CurrentNode.Tag = "P" Then
                    CryptXml(ds, fPath + "\" + TNaim.Text + "\info.x")
                Else
                    CryptXml(ds, fPath + "\" + NamePapka + "\info.x")
                End If
                ' Clearing the undo buffer marks the edit as committed, so BeforeSelect will not
                ' prompt for it again.
                TNaim.ClearUndo()
            Catch ex As Exception
                ' Every exception in the steps above ends here with the same message, including a
                ' Directory.Move refused for the new name, and ObnInf is called for the node.
                MessageBox.Show("Неразрешенные символы в наименовании папки", "Ошибка", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ObnInf(CurrentNode)
            End Try
        End With
    End Sub

#End Region

    ''' <summary>
    ''' Double-clicking a node opens it only when it is an estimate, or an object with no nodes
    ''' under it.
    ''' </summary>
    Private Sub TreeDB_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeDB.DoubleClick
        With TreeDB
            Dim CurrentNode As TreeNode = .SelectedNode

            ' And binds tighter than Or, so this reads as: any "L" node, or an "O" node with no
            ' child nodes; an object with estimates under it is not opened.
            If Mid(CurrentNode.Tag, 1, 1) = "L" Or _
                            Mid(CurrentNode.Tag, 1, 1) = "O" And CurrentNode.FirstNode Is Nothing Then
                ' The toolbar's open button opens it.
                tBar_ButtonClick(tBar, New ToolBarButtonClickEventArgs(BtnOpen))
            End If
        End With
    End Sub


    ''' <summary>
    ''' Handles collapse, expand and select, whose event args all carry a Cancel flag. While PanSm
    ''' or PanLsm is shown the tree stays frozen unless obnTree is set. Otherwise a pending rename
    ''' is committed before the tree changes.
    ''' </summary>
    Private Sub TreeDB_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeDB.BeforeCollapse, TreeDB.BeforeExpand, TreeDB.BeforeSelect
        If PanSm.Visible Or PanLsm.Visible Then
            If Not obnTree Then e.Cancel = True
        Else
            With TreeDB
                ' During these events SelectedNode is still the node being left, not e.Node, so
                ' the pending name goes to the node it was typed for.
                If TNaim.CanUndo Then
                    Dim ds As DataSet = New DataSet
                    Dim drx As DataRow

                    Dim CurrentNode As TreeNode = .SelectedNode
                    If TNaim.Text = "" Then
                        ObnInf(CurrentNode)
                        Exit Sub
                    End If

                    Dim rez As DialogResult
                    Dim NamePapka As String = ""

                    If CurrentNode.Tag = "P" Then
                        NamePapka = CurrentNode.Text
                        rez = MessageBox.Show("Переименовать папку?" _
                          , "Редактирование", MessageBoxButtons.YesNo _
                          , MessageBoxIcon.Question _
                          , MessageBoxDefaultButton.Button2)

                    ElseIf CurrentNode.Parent.Tag = "P" Then
                        NamePapka = CurrentNode.Parent.Text
                        If Mid(CurrentNode.Tag, 1, 1) = "O" Then
                            rez = MessageBox.Show("Переименовать объект?" _
                              , "Редактирование", MessageBoxButtons.YesNo _
                              , MessageBoxIcon.Question _
                              , MessageBoxDefaultButton.Button2)
                        Else
                            rez = MessageBox.Show("Переименовать смету?" _
                              , "Редактирование", MessageBoxButtons.YesNo _
                              , MessageBoxIcon.Question _
                              , MessageBoxDefaultButton.Button2)
                        End If
                    ElseIf CurrentNode.Parent.Parent.Tag = "P" Then
                        NamePapka = CurrentNode.Parent.Parent.Text
                        rez = MessageBox.Show("Переименовать смету?" _
                          , "Редактирование", MessageBoxButtons.YesNo _
                          , MessageBoxIcon.Question _
                          , MessageBoxDefaultButton.Button2)
                    End If
                    If rez = vbNo Then
                        ObnInf(CurrentNode)
                        Exit Sub
                    End If
                    ' From here the steps match BtnOk_Click case by case, so any change to file
                    ' names or row matching has to be made in both handlers.
                    Try
                        ds.ReadXmlSchema(fPath + "\dsFol.xsd")

                        EncryptXml(ds, fPath + "\" + NamePapka + "\info.x")
                        If CurrentNode.Tag = "P" Then
                            Directory.Move(fPath + "\" + CurrentNode.Text, fPath + "\" + TNaim.Text) 'P
                            For Each drx In ds.Tables(0).Rows
                                drx("Folder") = TNaim.Text
                            Next
                        ElseIf (CurrentNode.Parent.Tag = "P") And (Mid(CurrentNode.Tag, 1, 1) = "O") Then
                            For Each drx In ds.Tables(0).Rows
                                If drx("Tip") = 1 And drx("Nomer") = Mid(CurrentNode.Tag, 2) And drx("Ext") = 0 Then
                                    drx("Naim") = TNaim.Text  'Osm
                                End If
                            Next
                            mdsSm = New DataSet
                            mdsSm.ReadXmlSchema(fPath + "\dsOsm.xsd")

                            EncryptXml(mdsSm, fPath + "\" + NamePapka + "\" + Mid(CurrentNode.Tag, 2) + ".O")
                            mdsSm.Tables(0).Rows(0)("Naim") = TNaim.Text
                            mdsSm.AcceptChanges()
                            CryptXml(mdsSm, fPath + "\" + NamePapka + "\" + Mid(CurrentNode.Tag, 2) + ".O")
                        ElseIf (CurrentNode.Parent.Tag = "P") And Mid(CurrentNode.Tag, 1, 1) = "L" Then
                            For Each drx In ds.Tables(0).Rows
                                If drx("Tip") = 0 And drx("Nomer") = Mid(CurrentNode.Tag, 2) And drx("Ext") = 0 Then
                                    drx("Naim") = TNaim.Text
                                End If
                            Next
                            mdsSm = New DataSet
                            mdsSm.ReadXmlSchema(fPath + "\dsLsm.xsd")

                            EncryptXml(mdsSm, fPath + "\" + NamePapka + "\" + Mid(CurrentNode.Tag, 2) + ".0")
                            mdsSm.Tables(0).Rows(0)("Naim") = TNaim.Text
                            mdsSm.AcceptChanges()
                            CryptXml(mdsSm, fPath + "\" + NamePapka + "\" + Mid(CurrentNode.Tag, 2) + ".0")
                        ElseIf CurrentNode.Parent.Parent.Tag = "P" Then
                            For Each drx In ds.Tables(0).Rows
                                If drx("Tip") = 2 And drx("Nomer") = Mid(CurrentNode.Tag, 2) And drx("Ext") = Mid(CurrentNode.Parent.Tag, 2) Then
                                    drx("Naim") = TNaim.Text
                                End If
                            Next
                            mdsSm = New DataSet
                            mdsSm.ReadXmlSchema(fPath + "\dsLsm.xsd")

                            EncryptXml(mdsSm, fPath + "\" + NamePapka + "\" + Mid(CurrentNode.Tag, 2) + "." + Mid(CurrentNode.Parent.Tag, 2))
                            mdsSm.Tables(0).Rows(0)("Naim") = TNaim.Text
                            mdsSm.AcceptChanges()
                            CryptXml(mdsSm, fPath + "\" + NamePapka + "\" + Mid(CurrentNode.Tag, 2) + "." + Mid(CurrentNode.Parent.Tag, 2))
                            mdsSm = New DataSet
                            mdsSm.ReadXmlSchema(fPath + "\dsOsm.xsd")

                            EncryptXml(mdsSm, fPath + "\" + NamePapka + "\" + Mid(CurrentNode.Parent.Tag, 2) + ".O")
                            Dim dw As DataView = New DataView(mdsSm.Tables("OsmStroki"))
                            dw.RowFilter = "Tip=2 and Nomer=" _
                               + Mid(CurrentNode.Tag, 2)
                            dw.Item(0).BeginEdit()
                            dw.Item(0)("Naim") = TNaim.Text
                            dw.Item(0).EndEdit()
                            mdsSm.AcceptChanges()
                            CryptXml(mdsSm, fPath + "\" + NamePapka + "\" + Mid(CurrentNode.Parent.Tag, 2) + ".O")
                        End If
                        CurrentNode.Text = TNaim.Text
                        TNaim.ClearUndo()
                        ds.AcceptChanges()
                        If CurrentNode.Tag = "P" Then
                            CryptXml(ds, fPath + "\" + TNaim.Text + "\info.x")
                        Else
                            CryptXml(ds, fPath + "\" + NamePapka + "\info.x")
                        End If
                    Catch ex As Exception
                        MessageBox.Show("Неразрешенные символы в наименовании папки", "Ошибка", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        ObnInf(CurrentNode)
                    End Try
                End If
            End With
        End If
    End Sub


    ''' <summary>
    ''' Runs after every selection change; a null node is skipped.
    ''' </summary>
    Private Sub TreeDB_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeDB.AfterSelect
        If e.Node Is Nothing Then Exit Sub
        ' ObnInf gets the newly selected node, which is the one the next rename in TNaim will
        ' apply to.
        ObnInf(e.Node)
    End Sub

End Class
