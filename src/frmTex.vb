''' <summary>
''' Shows HTML pages from the xml folder under the current directory in the Web1 browser, chosen
''' from the node selected in a tree on the owning form. On load, the first letter of the selected
''' node's tag gives its depth. The code walks up to the top "P" ancestor and builds the file paths
''' for a part page and a sub-page, disabling choices that have no page. Toolbar buttons and menu
''' items then switch among four pages and keep pushed and checked states in step, one at a time.
''' The two paths filled on load are read by both click handlers.
''' </summary>
Public Class frmTex

    ''' <summary>
    ''' Fixed pages, resolved from the current directory when the form is constructed, not when it
    ''' loads.
    ''' </summary>
    Dim VvedPath As String = System.Environment.CurrentDirectory + "\xml\o1.htm"
    Dim SprPath As String = System.Environment.CurrentDirectory + "\xml\o4.htm"
    ''' <summary>
    ''' These hold only the folder until the load handler appends a file name; a disabled button or
    ''' menu item keeps its path unused.
    ''' </summary>
    Dim ShifrPath As String = System.Environment.CurrentDirectory + "\xml\"
    Dim SbPath As String = System.Environment.CurrentDirectory + "\xml\"

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Requires Owner to be set and a node to be selected. An owner named frmBook reads
    ''' frmBB.TreeBB, and any other owner reads frmBBF.TreeBBF.
    ''' </summary>
    Private Sub frmTex_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim nodeCur As TreeNode
        If Me.Owner.Name = "frmBook" Then
            nodeCur = frmBB.TreeBB.SelectedNode
        Else
            nodeCur = frmBBF.TreeBBF.SelectedNode
        End If
        ' Tag letters mark depth: P is a part, then H, S, O and R each one level lower, and any
        ' other letter one level below R. Mid(tag, 2) strips the letter to get the number used in
        ' file names and captions.
        If Mid(nodeCur.Tag, 1, 1) = "P" Then
            ' P1 gets no part page, so with the sub-page also disabled the final block falls back
            ' to VvedPath.
            If nodeCur.Tag = "P1" Then
                BtnShifr.Enabled = False
                MShifr.Enabled = False
            Else
                ' For tag "P2" this gives xml\o2.htm and the caption "Часть 2. Общие положения".
                ShifrPath = ShifrPath + "o" + Mid(nodeCur.Tag, 2) + ".htm"
                MShifr.Text = "Часть " + Mid(nodeCur.Tag, 2) + ". Общие положения"
                BtnShifr.Text = "Часть " + Mid(nodeCur.Tag, 2)
                BtnShifr.ToolTipText = "Часть " + Mid(nodeCur.Tag, 2) + ". Общие положения"
            End If
            BtnSb.Enabled = False
            MSb.Enabled = False
        ElseIf Mid(nodeCur.Tag, 1, 1) = "H" Then
            ' Under P1 the file is named by the H number with no "o" prefix, and the button
            ' caption is left as designed; only the menu text and tooltip change.
            If nodeCur.Parent.Tag = "P1" Then
                ShifrPath = ShifrPath + Mid(nodeCur.Tag, 2) + ".htm"
                MShifr.Text = nodeCur.Text
                BtnShifr.ToolTipText = nodeCur.Text
            Else
                ShifrPath = ShifrPath + "o" + Mid(nodeCur.Parent.Tag, 2) + ".htm"
                MShifr.Text = "Часть " + Mid(nodeCur.Parent.Tag, 2) + ". Общие положения"
                BtnShifr.Text = "Часть " + Mid(nodeCur.Parent.Tag, 2)
                BtnShifr.ToolTipText = "Часть " + Mid(nodeCur.Parent.Tag, 2) + ". Общие положения"
            End If
            BtnSb.Enabled = False
            MSb.Enabled = False
        ElseIf Mid(nodeCur.Tag, 1, 1) = "S" Then
            ' From S downward, the same P1 test decides the layout. Under P1 both pages exist;
            ' under another part only the part page "o" + number exists.
            If nodeCur.Parent.Parent.Tag = "P1" Then
                ShifrPath = ShifrPath + Mid(nodeCur.Parent.Tag, 2) + ".htm"
                MShifr.Text = nodeCur.Parent.Text
                BtnShifr.ToolTipText = nodeCur.Parent.Text
                SbPath = SbPath + Mid(nodeCur.Parent.Tag, 2) + "_" + Mid(nodeCur.Tag, 2) + ".htm"
                MSb.Text = Mid(nodeCur.Tag, 2) + "-" + nodeCur.Text
                BtnSb.ToolTipText = Mid(nodeCur.Tag, 2) + "-" + nodeCur.Text
            Else
                ShifrPath = ShifrPath + "o" + Mid(nodeCur.Parent.Parent.Tag, 2) + ".htm"
                MShifr.Text = "Часть " + Mid(nodeCur.Parent.Parent.Tag, 2) + ". Общие положения"
                BtnShifr.Text = "Часть " + Mid(nodeCur.Parent.Parent.Tag, 2)
                BtnShifr.ToolTipText = "Часть " + Mid(nodeCur.Parent.Parent.Tag, 2) + ". Общие положения"
                BtnSb.Enabled = False
                MSb.Enabled = False
            End If
        ElseIf Mid(nodeCur.Tag, 1, 1) = "O" Then
            ' An O node points to the same pages as its S parent, so each name here comes from one
            ' level higher than in the S branch.
            If nodeCur.Parent.Parent.Parent.Tag = "P1" Then
                ShifrPath = ShifrPath + Mid(nodeCur.Parent.Parent.Tag, 2) + ".htm"
                MShifr.Text = nodeCur.Parent.Parent.Text
                BtnShifr.ToolTipText = nodeCur.Parent.Parent.Text
                SbPath = SbPath + Mid(nodeCur.Parent.Parent.Tag, 2) + "_" + Mid(nodeCur.Parent.Tag, 2) + ".htm"
                MSb.Text = Mid(nodeCur.Parent.Tag, 2) + "-" + nodeCur.Parent.Text
                BtnSb.ToolTipText = Mid(nodeCur.Parent.Tag, 2) + "-" + nodeCur.Parent.Text
            Else
                ShifrPath = ShifrPath + "o" + Mid(nodeCur.Parent.Parent.Parent.Tag, 2) + ".htm"
                MShifr.Text = "Часть " + Mid(nodeCur.Parent.Parent.Parent.Tag, 2) + ". Общие положения"
                BtnShifr.Text = "Часть " + Mid(nodeCur.Parent.Parent.Parent.Tag, 2)
                BtnShifr.ToolTipText = "Часть " + Mid(nodeCur.Parent.Parent.Parent.Tag, 2) + ". Общие положения"
                BtnSb.Enabled = False
                MSb.Enabled = False
            End If
        ElseIf Mid(nodeCur.Tag, 1, 1) = "R" Then
            ' An R node resolves to its S grandparent's pages, one level higher again.
            If nodeCur.Parent.Parent.Parent.Parent.Tag = "P1" Then
                ShifrPath = ShifrPath + Mid(nodeCur.Parent.Parent.Parent.Tag, 2) + ".htm"
                MShifr.Text = nodeCur.Parent.Parent.Parent.Text
                BtnShifr.ToolTipText = nodeCur.Parent.Parent.Parent.Text
                SbPath = SbPath + Mid(nodeCur.Parent.Parent.Parent.Tag, 2) + "_" + Mid(nodeCur.Parent.Parent.Tag, 2) + ".htm"
                MSb.Text = Mid(nodeCur.Parent.Parent.Tag, 2) + "-" + nodeCur.Parent.Parent.Text
                BtnSb.ToolTipText = Mid(nodeCur.Parent.Parent.Tag, 2) + "-" + nodeCur.Parent.Parent.Text
            Else
                ShifrPath = ShifrPath + "o" + Mid(nodeCur.Parent.Parent.Parent.Parent.Tag, 2) + ".htm"
                MShifr.Text = "Часть " + Mid(nodeCur.Parent.Parent.Parent.Parent.Tag, 2) + ". Общие положения"
                BtnShifr.Text = "Часть " + Mid(nodeCur.Parent.Parent.Parent.Parent.Tag, 2)
                BtnShifr.ToolTipText = "Часть " + Mid(nodeCur.Parent.Parent.Parent.Parent.Tag, 2) + ". Общие положения"
                BtnSb.Enabled = False
                MSb.Enabled = False
            End If
        Else
            ' A direct child of P3 is treated as a part-level page. Otherwise the node must sit
            ' five levels below its part node, because the ElseIf walks Parent five times.
            If nodeCur.Parent.Tag = "P3" Then
                ShifrPath = ShifrPath + "o" + Mid(nodeCur.Parent.Tag, 2) + ".htm"
                MShifr.Text = "Часть " + Mid(nodeCur.Parent.Tag, 2) + ". Общие положения"
                BtnShifr.Text = "Часть " + Mid(nodeCur.Parent.Tag, 2)
                BtnShifr.ToolTipText = "Часть " + Mid(nodeCur.Parent.Tag, 2) + ". Общие положения"
                BtnSb.Enabled = False
                MSb.Enabled = False
            ElseIf nodeCur.Parent.Parent.Parent.Parent.Parent.Tag = "P1" Then
                ShifrPath = ShifrPath + Mid(nodeCur.Parent.Parent.Parent.Parent.Tag, 2) + ".htm"
                MShifr.Text = nodeCur.Parent.Parent.Parent.Parent.Text
                BtnShifr.ToolTipText = nodeCur.Parent.Parent.Parent.Parent.Text
                SbPath = SbPath + Mid(nodeCur.Parent.Parent.Parent.Parent.Tag, 2) + "_" + Mid(nodeCur.Parent.Parent.Parent.Tag, 2) + ".htm"
                MSb.Text = Mid(nodeCur.Parent.Parent.Parent.Tag, 2) + "-" + nodeCur.Parent.Parent.Parent.Text
                BtnSb.ToolTipText = Mid(nodeCur.Parent.Parent.Parent.Tag, 2) + "-" + nodeCur.Parent.Parent.Parent.Text
            Else
                ShifrPath = ShifrPath + "o" + Mid(nodeCur.Parent.Parent.Parent.Parent.Parent.Tag, 2) + ".htm"
                MShifr.Text = "Часть " + Mid(nodeCur.Parent.Parent.Parent.Parent.Parent.Tag, 2) + ". Общие положения"
                BtnShifr.Text = "Часть " + Mid(nodeCur.Parent.Parent.Parent.Parent.Parent.Tag, 2)
                BtnShifr.ToolTipText = "Часть " + Mid(nodeCur.Parent.Parent.Parent.Parent.Parent.Tag, 2) + ". Общие положения"
                BtnSb.Enabled = False
                MSb.Enabled = False
            End If

        End If

        ' The most specific enabled page opens first: the sub-page, then the part page, then
        ' VvedPath. Buttons are addressed by index (3, 2, 0), so those positions must match BtnSb,
        ' BtnShifr and BtnVved in the toolbar's collection.
        If BtnSb.Enabled Then
            Web1.Navigate(SbPath)
            TBar.Buttons.Item(3).Pushed = True
            MSb.Checked = True

        ElseIf BtnShifr.Enabled Then
            Web1.Navigate(ShifrPath)
            TBar.Buttons.Item(2).Pushed = True
            MShifr.Checked = True
        Else
            Web1.Navigate(VvedPath)
            TBar.Buttons.Item(0).Pushed = True
            mVved.Checked = True
        End If

    End Sub

    ''' <summary>
    ''' Each page button navigates and leaves exactly one of the four buttons pushed, with its
    ''' matching menu item checked. This logic is duplicated in MVved_Click, so a change to one
    ''' handler must be made in both.
    ''' </summary>
    Private Sub TBar_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles TBar.ButtonClick
        If e.Button Is BtnVved Then
            Web1.Navigate(VvedPath)
            BtnVved.Pushed = True
            BtnShifr.Pushed = False
            BtnSb.Pushed = False
            BtnInf.Pushed = False
            mVved.Checked = True
            MShifr.Checked = False
            MSb.Checked = False
            MInf.Checked = False
        ElseIf e.Button Is BtnShifr Then
            Web1.Navigate(ShifrPath)
            BtnVved.Pushed = False
            BtnShifr.Pushed = True
            BtnSb.Pushed = False
            BtnInf.Pushed = False
            mVved.Checked = False
            MShifr.Checked = True
            MSb.Checked = False
            MInf.Checked = False
        ElseIf e.Button Is BtnSb Then
            Web1.Navigate(SbPath)
            BtnVved.Pushed = False
            BtnShifr.Pushed = False
            BtnSb.Pushed = True
            BtnInf.Pushed = False
            mVved.Checked = False
            MShifr.Checked = False
            MSb.Checked = True
            MInf.Checked = False
        ElseIf e.Button Is BtnInf Then
            Web1.Navigate(SprPath)
            BtnVved.Pushed = False
            BtnShifr.Pushed = False
            BtnSb.Pushed = False
            BtnInf.Pushed = True
            mVved.Checked = False
            MShifr.Checked = False
            MSb.Checked = False
            MInf.Checked = True
        ElseIf e.Button Is BtnPrint Then
            ' Print does not change which page is selected; it opens the print dialog for whatever
            ' Web1 currently shows.
            Web1.ShowPrintDialog()
        End If
    End Sub

    ''' <summary>
    ''' One handler serves all four menu items and mirrors TBar_ButtonClick. The sender is converted
    ''' implicitly to ToolStripMenuItem, so only menu items may be wired to it.
    ''' </summary>
    Private Sub MVved_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mVved.Click, MShifr.Click, MSb.Click, MInf.Click
        Dim CS As ToolStripMenuItem
        CS = sender
        ' Disabled menu items raise no Click, so the branches for MShifr and MSb are reached only
        ' when the load handler built their paths.
        If CS Is mVved Then
            Web1.Navigate(VvedPath)
            BtnVved.Pushed = True
            BtnShifr.Pushed = False
            BtnSb.Pushed = False
            BtnInf.Pushed = False
            mVved.Checked = True
            MShifr.Checked = False
            MSb.Checked = False
            MInf.Checked = False
        ElseIf CS Is MShifr Then
            Web1.Navigate(ShifrPath)
            BtnVved.Pushed = False
            BtnShifr.Pushed = True
            BtnSb.Pushed = False
            BtnInf.Pushed = False
            mVved.Checked = False
            MShifr.Checked = True
            MSb.Checked = False
            MInf.Checked = False
        ElseIf CS Is MSb Then
            Web1.Navigate(SbPath)
            BtnVved.Pushed = False
            BtnShifr.Pushed = False
            BtnSb.Pushed = True
            BtnInf.Pushed = False
            mVved.Checked = False
            MShifr.Checked = False
            MSb.Checked = True
            MInf.Checked = False
        ElseIf CS Is MInf Then
            Web1.Navigate(SprPath)
            BtnVved.Pushed = False
            BtnShifr.Pushed = False
            BtnSb.Pushed = False
            BtnInf.Pushed = True
            mVved.Checked = False
            MShifr.Checked = False
            MSb.Checked = False
            MInf.Checked = True
        End If
    End Sub
End Class
