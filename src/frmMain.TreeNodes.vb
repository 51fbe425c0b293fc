' Context menu, detail panel and node insertion for a three-level tree: top nodes tagged "P",
' child nodes whose tags begin with O, L, xO or xL plus a number, and grandchild nodes below them.
' Depth is found by checking whether the node's own tag, its parent's tag or its grandparent's tag
' is "P". The same test, together with whether that top node is the "Корзина" node, decides which
' menu items and fields are shown. ObnInf turns a node's tags into a type, number and parent
' number and looks up the matching row in the top folder's info.x data.
Imports System.IO.File
Imports System.Security.Cryptography
Imports System.Data.OleDb

Partial Public Class frmMain

    Private Sub TreeDB_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeDB.MouseDown
        Dim n As TreeNode = TreeDB.GetNodeAt(e.X, e.Y)

        ' The click re-selects only when PanSm is hidden and the pointer is on a node; otherwise
        ' the current selection is kept.
        If PanSm.Visible = False AndAlso Not n Is Nothing = True Then
            TreeDB.SelectedNode = n
        End If
        ' Reading SelectedNode back means a click on empty space configures the menu for the node
        ' already selected.
        n = TreeDB.SelectedNode
        MOpen.Enabled = True
        MUnDel.Enabled = True
        MSep1.Visible = True
        MCopy.Enabled = True
        ' MExp starts disabled and is enabled only for a child node under a top node other than
        ' "Корзина".
        MExp.Enabled = False
        ' Paste is offered only once CloneNode holds a node.
        If CloneNode Is Nothing = True Then
            MPaste.Enabled = False
        Else
            MPaste.Enabled = True
        End If

        If n.Tag = "P" And Not n.Text = "Корзина" Then
            MUnDel.Visible = False
            MCopy.Visible = True
            MCopy.Enabled = False
            MPaste.Visible = True
            MOpen.Visible = True
            MOpen.Enabled = False
        ElseIf n.Tag = "P" And n.Text = "Корзина" Then
            MUnDel.Visible = True
            MUnDel.Enabled = False
            MCopy.Visible = False
            MPaste.Visible = False
            MOpen.Visible = False
            MSep1.Visible = False
        ElseIf n.Parent.Tag = "P" Then
            If n.Parent.Text = "Корзина" Then
                MUnDel.Visible = True
                MCopy.Visible = False
                MPaste.Visible = False
                MOpen.Visible = False
                MSep1.Visible = False
            Else
                MUnDel.Visible = False
                MCopy.Visible = True
                MPaste.Visible = True
                MOpen.Visible = True
                MExp.Enabled = True
            End If
        ElseIf n.Parent.Parent.Tag = "P" Then
            If n.Parent.Parent.Text = "Корзина" Then
                MUnDel.Visible = True
                MCopy.Visible = False
                MPaste.Visible = False
                MOpen.Visible = False
                MSep1.Visible = False
            Else
                MUnDel.Visible = False
                MCopy.Visible = True
                MPaste.Visible = True
                MOpen.Visible = True
            End If
        End If
    End Sub

    Private Sub ObnInf(ByVal selnode As TreeNode)

        ' The schema is read first so that table 0 and its Tip, Nomer and Ext columns exist before
        ' any rows are filtered.
        Dim l As DataSet = New DataSet()
        l.ReadXmlSchema(fPath + "\dsFol.xsd")
        Dim dv As DataView
        Dim pn As String = ""
        Dim vv As Int16, nn As Int16
        Dim tt As Byte

        If BtnDo.Visible = True Then
            mReg.Checked = False
        End If
        TNaim.Enabled = True
        ' The name shown here is no edit: Mono keeps the undo buffer when Text is set from code.
        TNaim.ClearUndo()
        LNomer.Visible = True
        TNomer.Visible = True
        BtnOk.Visible = True
        LVidLsm.Visible = False
        VidLsm.Visible = False
        Ldt.Visible = False
        Ldt1.Visible = False
        Ldt2.Visible = False
        DT1.Visible = False
        DT2.Visible = False
        ' Top nodes show only their name; they have no number, dates or record to look up.
        If selnode.Tag = "P" Then
            If selnode.Text = "Корзина" Then
                BtnOk.Visible = False
                TNaim.Enabled = False
            End If
            TNaim.Text = selnode.Text
            LNomer.Visible = False
            TNomer.Visible = False
            mReg.Visible = False
            lReg.Visible = False
            Reg.Visible = False
            Exit Sub
        End If

        If selnode.Parent.Tag = "P" Then
            pn = selnode.Parent.Text
            mReg.Visible = True
            lReg.Visible = True
            Reg.Visible = True
            If pn = "Корзина" Then
                BtnOk.Visible = False
                TNaim.Enabled = False
                mReg.Visible = False
            End If
            Ldt.Visible = True
            Ldt1.Visible = True
            Ldt2.Visible = True
            DT1.Visible = True
            DT2.Visible = True
            ' tt is 1 for tags starting with O or xO and 0 for L or xL.
            If Mid(selnode.Tag, 1, 1) = "O" Or Mid(selnode.Tag, 1, 2) = "xO" Then
                tt = 1
            ElseIf Mid(selnode.Tag, 1, 1) = "L" Or Mid(selnode.Tag, 1, 2) = "xL" Then
                tt = 0
                LVidLsm.Visible = True
                VidLsm.Visible = True
            End If
            ' nn is the number after the prefix: a tag of "O12" gives 12, and "xL7" gives 7.
            nn = IIf(Mid(selnode.Tag, 1, 1) = "O" Or Mid(selnode.Tag, 1, 1) = "L", Mid(selnode.Tag, 2), Mid(selnode.Tag, 3))
            vv = 0
        ElseIf selnode.Parent.Parent.Tag = "P" Then
            pn = selnode.Parent.Parent.Text
            If pn = "Корзина" Then
                BtnOk.Visible = False
                TNaim.Enabled = False
            End If
            tt = 2
            LVidLsm.Visible = True
            VidLsm.Visible = True
            Ldt.Visible = True
            Ldt1.Visible = True
            Ldt2.Visible = True
            DT1.Visible = True
            DT2.Visible = True
            mReg.Visible = False
            lReg.Visible = False
            Reg.Visible = False
            vv = IIf(Mid(selnode.Parent.Tag, 1, 1) = "O", Mid(selnode.Parent.Tag, 2), Mid(selnode.Parent.Tag, 3))
            nn = IIf(Mid(selnode.Tag, 1, 1) = "L", Mid(selnode.Tag, 2), Mid(selnode.Tag, 3))
        End If
        ' Data is read from info.x inside a subfolder of fPath named after the top node's text.
        EncryptXml(l, fPath + "\" + pn + "\info.x")

        dv = New DataView(l.Tables(0))
        ' Example: a grandchild tagged "L4" under "O5" gives the filter "Tip=2 and Nomer=4 and
        ' Ext=5". Child nodes always use Ext=0.
        dv.RowFilter = "Tip=" & tt & " and Nomer=" & nn & " and Ext=" & vv
        ' When no row matches, the fields keep whatever values they held before.
        If dv.Count > 0 Then
            TNaim.Text = dv(0)("Naim")
            TNomer.Text = dv(0)("Nomm")
            ' Vid is used as an index into VidLsm.Items, not as the displayed text.
            VidLsm.Text = VidLsm.Items(dv(0)("Vid"))
            DT1.Text = dv(0)("SS")
            DT2.Text = dv(0)("FS")
            Reg.SelectedValue = dv(0)("R")

        End If

    End Sub


    Private Sub InsNode(ByVal newnode As TreeNode)
        Dim i As Integer
        ' A new top node goes in at the index of "Корзина", which places it just before that node.
        ' If no such node is found, i stays 0 and the node goes first.
        If (newnode.Tag = "P") Then
            Dim tn As TreeNode
            For Each tn In TreeDB.Nodes
                If tn.Text = "Корзина" Then
                    i = tn.Index
                    Exit For
                End If
            Next
            TreeDB.Nodes.Insert(i, newnode)
        ElseIf TreeDB.SelectedNode.Tag = "P" Then
            TreeDB.SelectedNode.Nodes.Add(newnode)
        ElseIf TreeDB.SelectedNode.Parent.Tag = "P" Then
            TreeDB.SelectedNode.Parent.Nodes.Add(newnode)
        Else
            TreeDB.SelectedNode.Parent.Parent.Nodes.Add(newnode)
        End If
    End Sub

End Class
