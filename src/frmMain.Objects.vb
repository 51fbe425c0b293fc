' Opens and saves the tree's two kinds of documents: objects, whose node tags start with "O", and
' estimates, tagged "L". It keeps the folder index info.x, the estimate files and the tree nodes
' in step. OpenSm loads the selected node's file into mdsSm, binds it to the object grid or the
' estimate grid, and switches the toolbar to edit mode. SaveOsm writes an edited object back,
' renaming estimate files between the loose "<number>.0" form and the object's "<number>.<object
' number>" form, then rebuilds the folder's nodes. OsmItog and LsmItog fill the total boxes,
' LsmKol sets a factor on a section's lines, and NotSaveSm rolls mdsSm back; all of them expect
' mdsSm to hold the tables OpenSm loads.
Imports System.IO
Imports System.Data
Imports System.Data.OleDb
Imports System.Runtime.InteropServices


Partial Public Class frmMain

#Region " Хранимые процедуры "
    ''' <summary>
    ''' Writes the open object back. Estimates dropped from its lines return to the folder as loose
    ''' ".0" files, and estimates added to its lines are renamed into the object; then the object
    ''' file, info.x and the folder's tree nodes are rewritten. selnode is the object's node, whose
    ''' Tag is "O" followed by the object number, and tekfolder is the folder's directory under
    ''' fPath.
    ''' </summary>
    Private Sub SaveOsm(ByVal selnode As TreeNode, ByVal tekfolder As String)
        Dim nsm As Short
        Dim l As Short
        Dim okt, i As Integer
        Dim mdsOsm As New DataSet
        mdsSm.AcceptChanges()
        Me.DgSmeta.Focus()
        mdsOsm.ReadXmlSchema(fPath + "\dsFol.xsd")
        ' In mdsOsm, Tip=1 rows are objects, Tip=0 rows are loose estimates, and Tip=2 rows are
        ' estimates inside the object whose number is in Ext, as the tree rebuild at the end
        ' shows.
        EncryptXml(mdsOsm, fPath + "\" + tekfolder + "\info.x")
        selnode.Text = TNaimSm.Text
        Dim mdvOsm As New DataView(mdsOsm.Tables(0))
        Dim mdvOsmStrok As DataView
        Dim mdvOsmStrok1 As DataView
        mdvOsmStrok = CType(DgSmeta.DataSource, DataView)
        ' Row filters on the grid's view are changed below. The "nom" sort is restored once
        ' renumbering ends, and the grid is bound again then: Mono's grid fails when its emptied
        ' list gets a first row.
        DgSmeta.DataSource = Nothing
        mdvOsmStrok.Sort = ""
        ' First pass: an estimate of this object that has no Tip=2 line with the same Nomer among
        ' the object's lines has been taken out of the object.
        mdvOsm.RowFilter = "Tip=2 and Ext=" + Mid(CStr(selnode.Tag), 2)
        Do
            For okt = 0 To mdvOsm.Count - 1
                mdvOsmStrok.RowFilter = "Tip=2 and Nomer=" & mdvOsm.Item(okt)("Nomer")
                If mdvOsmStrok.Count = 0 Then
                    l = mdvOsm.Item(okt)("Nomer")
                    nsm = l
                    Try
                        ' The loose name counts up from the old number until it is free, e.g. with
                        ' 4.0 and 5.0 taken, estimate 4 becomes 6.0.
                        While (File.Exists(fPath + "\" + tekfolder + "\" + nsm.ToString + ".0"))
                            nsm = nsm + 1
                        End While
                        File.Move(fPath + "\" + tekfolder + "\" + l.ToString + "." + Mid(CStr(selnode.Tag), 2), fPath + "\" + tekfolder + "\" + nsm.ToString + ".0")
                    Catch ex As Exception
                        ' On a failed rename nothing is written, and the form returns to the tree
                        ' view with the browsing toolbar.
                        MessageBox.Show("Сохранение объекта невозможно." & vbLf & _
                        "Необходимо восстановление данных!", "Ошибка", MessageBoxButtons.OK, MessageBoxIcon.Error)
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
                        Me.TreeDB.ContextMenu = Me.ContTreeDB

                        PanSm.Visible = False
                        Exit Sub
                    End Try
                    '-----------------------------------------------------------------------
                    mdvOsm.Item(okt).BeginEdit()
                    mdvOsm.Item(okt)("Nomer") = nsm
                    mdvOsm.Item(okt)("Ext") = 0
                    ' Setting Tip to 0 drops the row from mdvOsm's filter and shifts the indices,
                    ' so Continue Do restarts the scan; Exit Do is reached only after a full pass
                    ' finds nothing left to move.
                    mdvOsm.Item(okt)("Tip") = 0
                    mdvOsm.Item(okt).EndEdit()
                    Continue Do
                End If
            Next
            Exit Do
        Loop
        ' Second pass: Tip=0 lines are loose estimates added to the object. Each is handled at
        ' Item(0), and setting its Tip to 2 below removes it from the filter, so the While ends
        ' once all are done.
        mdvOsmStrok.RowFilter = "Tip=0"
        While (mdvOsmStrok.Count > 0)
            mdvOsm.RowFilter = "Tip=0 and Nomer=" & mdvOsmStrok.Item(0)("Nomer")
            If (mdvOsm.Count > 0) Then
                l = mdvOsm.Item(0)("Nomer")
                nsm = l
                Try
                    ' The new name counts up from the old number, now with the object's extension,
                    ' as in the first pass.
                    While (File.Exists(fPath + "\" + tekfolder + "\" + nsm.ToString + "." + Mid(CStr(selnode.Tag), 2)))
                        nsm = nsm + 1
                    End While
                    File.Move(fPath + "\" + tekfolder + "\" + l.ToString + ".0", fPath + "\" + tekfolder + "\" + nsm.ToString + "." + Mid(CStr(selnode.Tag), 2))
                Catch ex As Exception
                    MessageBox.Show("Сохранение объекта невозможно." & vbLf & _
                    "Необходимо восстановление данных!", "Ошибка", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    PanSm.Visible = False
                    Exit Sub
                End Try
                '-----------------------------------------------------------------------
                mdvOsm.Item(0).BeginEdit()
                mdvOsm.Item(0)("Nomer") = nsm
                mdvOsm.Item(0)("Tip") = 2
                ' Ext takes the object number, which is selnode.Tag without its first character.
                mdvOsm.Item(0)("Ext") = Mid(CStr(selnode.Tag), 2)
                mdvOsm.Item(0).EndEdit()
            End If
            mdvOsmStrok.Item(0).BeginEdit()
            ' The object's line keeps pointing at the estimate under its possibly new number.
            mdvOsmStrok.Item(0)("Nomer") = nsm
            mdvOsmStrok.Item(0)("Tip") = 2
            mdvOsmStrok.Item(0).EndEdit()
            ' Rows of "dn" that carry the old number with v above 9 get the new number and v
            ' lowered by 10, e.g. v=12, nsm 4 becomes v=2, nsm 6. When the number changes, each
            ' edit drops the row from the filter, so Item(0) is always the next one.
            mdvOsmStrok1 = New DataView(mdsSm.Tables("dn"))
            mdvOsmStrok1.RowFilter = "v>9 and nsm=" & l
            For okt = 0 To mdvOsmStrok1.Count - 1
                mdvOsmStrok1.Item(0).BeginEdit()
                mdvOsmStrok1.Item(0)("nsm") = nsm
                mdvOsmStrok1.Item(0)("v") = mdvOsmStrok1.Item(0)("v") - 10
                mdvOsmStrok1.Item(0).EndEdit()
            Next
        End While
        mdvOsmStrok.RowFilter = ""
        mdvOsmStrok.Sort = "nom"
        DgSmeta.DataSource = mdvOsmStrok
        mdvOsm.RowFilter = "Tip=2 and Ext=" + Mid(CStr(selnode.Tag), 2)
        ' v becomes the R shared by all the object's estimates, or 0 when they differ or there are
        ' none. For example, R values 3,3 give 3 and values 3,5 give 0; 99 only marks that no row
        ' has been seen yet.
        Dim v As Short = 99
        For okt = 0 To mdvOsm.Count - 1
            If mdvOsm.Item(okt)("R") <> v Then
                If v = 99 Then
                    v = mdvOsm.Item(okt)("R")
                Else
                    v = 0
                End If
            End If
        Next
        If v = 99 Then v = 0

        ' The object's own row (Tip=1, Nomer equal to the object number) takes the header fields
        ' and the combined R; Item(0) expects that row to exist.
        mdvOsm.RowFilter = "Tip=1 and Nomer=" + Mid(CStr(selnode.Tag), 2)
        mdvOsm.Item(0).BeginEdit()
        mdvOsm.Item(0)("Naim") = TNaimSm.Text
        mdvOsm.Item(0)("Nomm") = TNomerSm.Text
        mdvOsm.Item(0)("SS") = DTSm1.Text
        mdvOsm.Item(0)("FS") = DTSm2.Text
        mdvOsm.Item(0)("R") = v
        mdvOsm.Item(0).EndEdit()

        ' The same R goes into the first row of the object file's first table, so the object file
        ' and info.x agree.
        mdsSm.Tables(0).Rows(0).BeginEdit()
        mdsSm.Tables(0).Rows(0)("R") = v
        mdsSm.Tables(0).Rows(0).EndEdit()
        mdsSm.AcceptChanges()
        ' "<object number>.O" in the folder is the same name that OpenSm reads.
        CryptXml(mdsSm, fPath + "\" + tekfolder + "\" + Mid(CStr(selnode.Tag), 2) + ".O")

        mdsOsm.AcceptChanges()
        CryptXml(mdsOsm, fPath + "\" + tekfolder + "\info.x")

        obnTree = True
        ' rn is the top-level node at the parent's index, so the object node is expected to sit
        ' directly under a root folder node.
        Dim root As Integer = Me.TreeDB.SelectedNode.Parent.Index
        Dim rn As TreeNode
        rn = TreeDB.Nodes(root)
        ' The expanded state is read before the nodes are cleared, and at the end it is applied to
        ' the new node that replaces the selected one.
        Dim nde_on As Boolean = Me.TreeDB.SelectedNode.IsExpanded
        Me.TreeDB.SelectedNode.Parent.Nodes.Clear()
        Dim mdvnode1 As DataView
        mdvnode1 = New DataView(mdsOsm.Tables(0))
        mdvOsm.RowFilter = "tip<2"
        ' Sorting by Tip puts loose estimates (Tip 0, image 2) before objects (Tip 1, image 1),
        ' each group in Nomer order.
        mdvOsm.Sort = "Tip,Nomer"
        Dim nsk As Integer
        For i = 0 To mdvOsm.Count - 1
            If mdvOsm.Item(i)("Tip") = "0" Then
                Dim tnd As New TreeNode(mdvOsm.Item(i)("Naim"))
                tnd.ImageIndex = 2
                tnd.SelectedImageIndex = 2
                tnd.Tag = "L" & mdvOsm.Item(i)("Nomer").ToString
                rn.Nodes.Add(tnd)
            ElseIf mdvOsm.Item(i)("Tip") = "1" Then
                Dim tnd As New TreeNode(mdvOsm.Item(i)("Naim"))
                tnd.ImageIndex = 1
                tnd.SelectedImageIndex = 1
                tnd.Tag = "O" & mdvOsm.Item(i)("Nomer").ToString
                rn.Nodes.Add(tnd)
                ' The rebuilt node with the saved object's tag becomes the selected node again.
                If selnode.Tag = tnd.Tag Then
                    Me.TreeDB.SelectedNode = Me.TreeDB.Nodes(tnd.Parent.Index).Nodes(tnd.Index)
                End If
                ' Each object node gets its estimates (Tip=2 with Ext equal to its Nomer) as
                ' children with image 3, tagged "L" like loose ones.
                mdvnode1.RowFilter = "Tip=2 and Ext=" & mdvOsm.Item(i)("Nomer")
                mdvnode1.Sort = "Nomer"
                For nsk = 0 To mdvnode1.Count - 1
                    Dim tnd1 As New TreeNode(mdvnode1.Item(nsk)("Naim"))
                    tnd1.ImageIndex = 3
                    tnd1.SelectedImageIndex = 3
                    tnd1.Tag = "L" & mdvnode1.Item(nsk)("Nomer").ToString
                    tnd.Nodes.Add(tnd1)
                Next
            End If
        Next
        If nde_on Then Me.TreeDB.SelectedNode.Expand()
        obnTree = False
    End Sub
    ''' <summary>
    ''' Fills the three column totals of the object's lines and their sum. Compute over no rows
    ''' gives DBNull, whose text is empty, so an empty table shows 0; e.g. sums of 1000, 250 and
    ''' nothing give 1250.
    ''' </summary>
    Private Sub OsmItog()
        Dim dr As Object = mdsSm.Tables("OsmStroki").Compute("Sum(SumSMR)", "")
        SumSMR.Text = IIf(dr.ToString <> "", dr.ToString, 0)
        dr = mdsSm.Tables("OsmStroki").Compute("Sum(SumOB)", "")
        SumOB.Text = IIf(dr.ToString <> "", dr.ToString, 0)
        dr = mdsSm.Tables("OsmStroki").Compute("Sum(SumPR)", "")
        SumPR.Text = IIf(dr.ToString <> "", dr.ToString, 0)
        TIt.Text = CLng(SumSMR.Text) + CLng(SumOB.Text) + CLng(SumPR.Text)
    End Sub
    ''' <summary>
    ''' The clicked control stays disabled while the frmSvod dialog is open and is enabled again
    ''' once ShowDialog returns.
    ''' </summary>
    Private Sub BtnKf_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnKf.Click
        Dim formS As New frmSvod
        sender.Enabled = False
        formS.ShowDialog()
        sender.Enabled = True
    End Sub
#End Region

    '----------------------------------------------------------------------------------------
#Region " Открытие объектов и разделов "
    ''' <summary>
    ''' Opens the selected node by the first letter of its Tag: "O" loads an object into the object
    ''' panel, "L" loads an estimate into the estimate panel, and any other tag does nothing.
    ''' </summary>
    Private Sub OpenSm()
        Dim rw As DataRow
        Dim mdvOsm As DataView
        Dim ndt As Date = "#01.01.2008#"
        Dim nds As TreeNode
        Dim colNaim As DataColumn

        nds = Me.TreeDB.SelectedNode
        If Mid(CStr(nds.Tag), 1, 1) = "O" Then
            Tab.Visible = False
            BtnOpen.Visible = False
            BtnNew.Visible = False
            BtnDel.Visible = False
            BtnFind.Visible = False
            BtnServis.Visible = False
            BtnImp.Visible = False
            Me.TreeDB.ContextMenu = Nothing
            BtnAccept.Visible = True
            BtnFree.Visible = True
            Sep2.Visible = False
            BtnSave.Visible = True
            BtnSave.ToolTipText = "Сохранить объект"
            BtnClose.Visible = True
            BtnPrint.Visible = True
            BtnEx.Visible = True

            mdsSm = New DataSet
            mdsSpr = New DataSet
            mdsSm.ReadXmlSchema(fPath + "\dsOsm.xsd")
            mdsSpr.ReadXmlSchema(fPath + "\dsSpr.xsd")

            ' The object file is "<object number>.O" in the folder named by the parent node's
            ' text, the name SaveOsm writes.
            EncryptXml(mdsSm, fPath + "\" + nds.Parent.Text + "\" + Mid(CStr(nds.Tag), 2) + ".O")
            mdvOsm = New DataView(mdsSm.Tables("OsmStroki"))
            ' Object lines can be edited in the grid, but not added or deleted there.
            mdvOsm.AllowNew = False
            mdvOsm.AllowDelete = False
            mdvOsm.Sort = "nom"
            ' Accepting right after loading marks the loaded rows as unchanged, which is the state
            ' that NotSaveSm's RejectChanges returns to.
            mdsSm.AcceptChanges()
            Me.DgSmeta.DataSource = mdvOsm
            OsmItog()
            ' The boxes only show the name and number: ZapGL writes them once edited. Mono's binding
            ' would write them back, unchanged, at every focus change, which counts as a change.
            TNaimSm.DataBindings.Add(New Binding("Text", mdsSm.Tables(0), "Naim", False, DataSourceUpdateMode.Never))
            TNomerSm.DataBindings.Add(New Binding("Text", mdsSm.Tables(0), "Nomer", False, DataSourceUpdateMode.Never))
            DTSm1.DataBindings.Add(New Binding("Text", mdsSm.Tables(0), "SS"))
            DTSm2.DataBindings.Add(New Binding("Text", mdsSm.Tables(0), "FS"))
            Me.RegOsm.Text = Me.Reg.Text
            PanSm.Visible = True

            Me.DgSmeta.TableStyles("OsmStroki").GridColumnStyles("Naim").Width = Me.DgSmeta.Width - 440
        ElseIf Mid(CStr(nds.Tag), 1, 1) = "L" Then

            Tab.Visible = False
            Me.BtnNew.ToolTipText = "Добавление нового раздела в смету"
            Me.BtnDel.ToolTipText = "Удалить строки"
            Me.TreeDB.ContextMenu = Nothing
            BtnOpen.Visible = False
            BtnFind.Visible = False
            BtnServis.Visible = False
            BtnImp.Visible = False
            BtnEdit.Visible = True
            BtnSave.Visible = True
            BtnSave.ToolTipText = "Сохранить смету"
            BtnClose.Visible = True
            BtnPrint.Visible = True
            BtnEx.Visible = True
            BtnYes.Visible = False
            BtnNo.Visible = False
            Me.RNaim.Visible = False
            Me.RNomer.Visible = False
            TKoef.Visible = False
            LKoef.Visible = False
            DT1R.Enabled = False
            DT2R.Enabled = False

            mdsSm = New DataSet
            mdsSpr = New DataSet
            mdsSm.ReadXmlSchema(fPath + "\dsLsm.xsd")
            mdsSpr.ReadXmlSchema(fPath + "\dsSpr.xsd")
            EncryptXml(mdsSpr, fPath + "\SprKoef.x")
            ' ndt becomes the latest "mes" date in the fourth table of mdsSpr, unless none is
            ' later than its starting value.
            For Each rw In mdsSpr.Tables(3).Rows
                ndt = IIf(ndt > CDate(rw("mes")), ndt, CDate(rw("mes")))
            Next
            ' Adding the month's day count less one moves a first-of-month date to the last day of
            ' that month, e.g. 1 March becomes 31 March; this bounds both section date pickers.
            ndt = ndt.AddDays(DateTime.DaysInMonth(ndt.Year, ndt.Month) - 1)

            DT1R.MaxDate = ndt
            DT2R.MaxDate = ndt
            EncryptXml(mdsSpr, fPath + "\SprRazdel.x")

            ' A parent tag starting with "P" means a loose estimate, stored as "<number>.0" in the
            ' parent's folder. Otherwise the parent is an object, and the file is
            ' "<number>.<object number>" in the grandparent's folder; these are the two names
            ' SaveOsm renames between.
            If Mid(CStr(nds.Parent.Tag), 1, 1) = "P" Then
                EncryptXml(mdsSm, fPath + "\" + nds.Parent.Text + _
                "\" + Mid(CStr(nds.Tag), 2) + ".0")
            Else
                EncryptXml(mdsSm, fPath + "\" + nds.Parent.Parent.Text + _
                "\" + Mid(CStr(nds.Tag), 2) + "." + Mid(CStr(nds.Parent.Tag), 2))
            End If
            colNaim = mdsSm.Tables("sm").Columns("izm")
            ' Lines added later get "шт." as their unit.
            colNaim.DefaultValue = "шт."

            mdvOsm = New DataView(mdsSm.Tables("sm"))
            mdvOsm.Sort = "nom"
            mdsSm.AcceptChanges()
            Me.DgLsm.DataSource = mdvOsm
            ' cm follows the grid's current line; Position_Changed runs on each move, and the
            ' table events report edits and deletions.
            cm = Me.BindingContext(DgLsm.DataSource)
            AddHandler cm.PositionChanged, AddressOf Me.Position_Changed
            AddHandler mdvOsm.Table.ColumnChanged, AddressOf Me.Col_Changed
            AddHandler mdvOsm.Table.RowDeleted, AddressOf Me.Row_Deleted
            ' A line typed into the grid's new row counts once it reaches the table.
            AddHandler mdvOsm.Table.RowChanged, AddressOf Me.Row_Deleted
            ' The boxes only show the name and number: ZapGL writes them once edited. Mono's binding
            ' would write them back, unchanged, at every focus change, which counts as a change.
            TNaimLsm.DataBindings.Add(New Binding("Text", mdsSm.Tables(0), "Naim", False, DataSourceUpdateMode.Never))
            TNomerLsm.DataBindings.Add(New Binding("Text", mdsSm.Tables(0), "Nomer", False, DataSourceUpdateMode.Never))
            DT1Lsm.DataBindings.Add(New Binding("Text", mdsSm.Tables(0), "SS"))
            DT2Lsm.DataBindings.Add(New Binding("Text", mdsSm.Tables(0), "FS"))
            ' Vid lists the kinds from mdtvid and writes the chosen kind into the estimate
            ' header's Vid column.
            Vid.DataSource = mdtvid
            Vid.DisplayMember = "NVid"
            Vid.ValueMember = "Vid"
            Vid.DataBindings.Add(New Binding("SelectedValue", mdsSm.Tables(0), "Vid"))
            St1.DataBindings.Add(New Binding("Text", mdvOsm, "s1"))
            St2.DataBindings.Add(New Binding("Text", mdvOsm, "s2"))
            St3.DataBindings.Add(New Binding("Text", mdvOsm, "s3"))
            ' Mono's binding leaves the box as it was while the estimate has no lines.
            TNamer.Clear()
            TNamer.DataBindings.Add(New Binding("Text", mdvOsm, "n"))
            TNamer.Visible = True
            ' mdvR lists the sections of table "rr" by R, and Razdel shows their names starting
            ' from the first one.
            mdvR = New DataView(mdsSm.Tables("rr"))
            mdvR.Sort = "R"
            Me.Razdel.DataSource = mdvR
            Me.Razdel.ValueMember = "R"
            Me.Razdel.DisplayMember = "Rn"
            Me.Razdel.Visible = True
            Me.Razdel.ForeColor = Color.Black
            Me.Razdel.SelectedIndex = 0
            ' The handler is called directly, so it runs for the first section even when setting
            ' the index to 0 changed nothing.
            Razdel_SelectedValueChanged(Razdel, EventArgs.Empty)
            Me.RNaim.Items.Clear()
            For Each rw In mdsSpr.Tables(0).Rows
                Me.RNaim.Items.Add(rw("NaimR"))
            Next
            ' These pickers share mdvR with Razdel, so they show the dates of the section chosen
            ' there.
            DT1R.DataBindings.Add(New Binding("Value", mdvR, "SS"))
            DT2R.DataBindings.Add(New Binding("Value", mdvR, "FS"))
            RNomer.Tag = ""
            ' A pushed tree button is released and the tree hidden, which leaves the form to the
            ' estimate panel.
            If BtnTree.Pushed Then
                BtnTree.Pushed = False
                TreeDB.Visible = False
            End If
            Me.RegSm.Text = Me.Reg.Text

            PanLsm.Visible = True
            Me.DgLsm.TableStyles("sm").GridColumnStyles("n").Width = Me.DgLsm.Width - 605


        End If
    End Sub
#End Region
    '----------------------------------------------------------------------------------------
#Region " Информация при создании объектов и работ "

    ''' <summary>
    ''' Sets the factor k to kol on each line of section filtr with m=2 whose p starts with ob; e.g.
    ''' with ob "1.2", LIKE '1.2%' matches p values "1.2", "1.25" and "1.2.1".
    ''' </summary>
    Private Sub LsmKol(ByVal filtr As Short, ByVal ob As String, ByVal kol As Single)
        Dim okt As Short
        Dim mdvLsm As New DataView(mdsSm.Tables("sm"))
        mdvLsm.RowFilter = "R=" + CStr(filtr) + " and m=2 and p like '" + ob + "%'"
        For okt = 0 To mdvLsm.Count - 1
            mdvLsm.Item(okt).BeginEdit()
            mdvLsm.Item(okt)("k") = kol
            mdvLsm.Item(okt).EndEdit()
        Next
    End Sub

    ''' <summary>
    ''' Shows the current line's three values, the three sums over section filtr, and the three sums
    ''' over all lines. With no current row the line values show 0, and a sum over no rows shows 0
    ''' because DBNull's text is empty.
    ''' </summary>
    Private Sub LsmItog(ByVal filtr As Short)
        Dim dr As Object
        If DgLsm.CurrentRowIndex <> -1 Then
            ' The values are read by grid column positions 9, 10 and 11, so they depend on the
            ' column order of the grid's table style.
            St1.Text = DgLsm.Item(DgLsm.CurrentRowIndex, 9)
            St2.Text = DgLsm.Item(DgLsm.CurrentRowIndex, 10)
            St3.Text = DgLsm.Item(DgLsm.CurrentRowIndex, 11)
        Else
            St1.Text = 0
            St2.Text = 0
            St3.Text = 0
        End If
        dr = mdsSm.Tables("sm").Compute("Sum(S1)", "R=" & filtr)
        S1.Text = IIf(dr.ToString <> "", dr.ToString, 0)
        dr = mdsSm.Tables("sm").Compute("Sum(S2)", "R=" & filtr)
        S2.Text = IIf(dr.ToString <> "", dr.ToString, 0)
        dr = mdsSm.Tables("sm").Compute("Sum(S3)", "R=" & filtr)
        S3.Text = IIf(dr.ToString <> "", dr.ToString, 0)

        dr = mdsSm.Tables("sm").Compute("Sum(S1)", "")
        Sum1.Text = IIf(dr.ToString <> "", dr.ToString, 0)
        dr = mdsSm.Tables("sm").Compute("Sum(S2)", "")
        Sum2.Text = IIf(dr.ToString <> "", dr.ToString, 0)
        dr = mdsSm.Tables("sm").Compute("Sum(S3)", "")
        Sum3.Text = IIf(dr.ToString <> "", dr.ToString, 0)

    End Sub

    ''' <summary>
    ''' Drops every edit made to mdsSm since its last AcceptChanges. Unless reg is 1, a disabled
    ''' line grid is enabled again, together with the toolbar and menu commands for adding, editing
    ''' and deleting.
    ''' </summary>
    Private Sub NotSaveSm(ByVal reg As Byte)
        mdsSm.RejectChanges()
        If reg <> 1 Then
            If Not DgLsm.Enabled Then
                DgLsm.Enabled = True
                BtnDel.Enabled = True
                MDelR.Enabled = True
                MSmDelR.Enabled = True
                BtnNew.Enabled = True
                MNewR.Enabled = True
                MSmNewR.Enabled = True
                BtnEdit.Enabled = True
                MEditR.Enabled = True
                MSmEditR.Enabled = True
            End If
        End If
    End Sub


#End Region

End Class
