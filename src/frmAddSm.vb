''' <summary>
''' A dialog for choosing rows from the parent folder's table that are not already listed in the
''' main form's grid. On load it builds a three-row kind lookup and prepares the folder dataset with
''' an extra "v" column. It drops rows that match grid entries and binds what remains to a checked
''' list and to editors for the current row. Checking an item marks its row's "v" column. OK hands
''' the filtered view back through ResultValue and hides the form.
''' </summary>
Public Class frmAddSm

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Dim moResultValue As Object
    Dim dsFolder As New DataSet
    ''' <summary>
    ''' The view is shared by loading, item checking and OK, and it becomes the dialog's result.
    ''' </summary>
    Dim dv As DataView
    Dim selnode As TreeNode
    Dim mdtvid As New DataTable
    Public Property ResultValue() As Object
        Get
            ResultValue = moResultValue
        End Get
        Set(ByVal Value As Object)
            moResultValue = Value
        End Set
    End Property


    Private Sub BtnEscAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnEscAdd.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub BtnOkAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOkAdd.Click
        ' With nothing checked, OK behaves like Cancel and returns no view.
        If ChLB.CheckedItems.Count > 0 Then
            Me.DialogResult = DialogResult.OK
            Me.ResultValue = dv
            ' The form is hidden instead of closed, so the caller can still read ResultValue
            ' afterwards.
            Me.Hide()
        Else
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        End If
    End Sub

#Region "Loading"
    Private Sub frmAddSm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim DCol As DataColumn
        Dim DRow As DataRow
        DCol = New DataColumn
        DCol.ColumnName = "Vid"
        DCol.DataType = System.Type.GetType("System.Byte")
        mdtvid.Columns.Add(DCol)
        DCol = New DataColumn
        DCol.ColumnName = "NVid"
        DCol.DataType = System.Type.GetType("System.String")
        mdtvid.TableName = "VidLsm"
        mdtvid.Columns.Add(DCol)
        DRow = mdtvid.NewRow()
        DRow("Vid") = 0
        DRow("NVid") = "Подрядные работы(СМР)"
        mdtvid.Rows.Add(DRow)
        DRow = mdtvid.NewRow()
        DRow("Vid") = 1
        DRow("NVid") = "Оборудование"
        mdtvid.Rows.Add(DRow)
        DRow = mdtvid.NewRow()
        DRow("Vid") = 2
        DRow("NVid") = "Прочие работы"
        mdtvid.Rows.Add(DRow)

        selnode = frmM.TreeDB.SelectedNode
        dsFolder.ReadXmlSchema(fPath + "\dsFol.xsd")
        EncryptXml(dsFolder, fPath + "\" + selnode.Parent.Text + "\info.x")

        ' The "v" column holds the check marks written by ChLB_ItemCheck.
        DCol = New DataColumn
        DCol.ColumnName = "v"
        DCol.DataType = System.Type.GetType("System.String")
        dsFolder.Tables(0).Columns.Add(DCol)

        dv = New DataView(dsFolder.Tables(0))
        Dim dvw As DataView = frmM.DgSmeta.DataSource
        Dim i As Integer
        ' A grid row of Tip 2 matches on Nomer and on Ext, which is the node tag without its first
        ' character; for tag "K5" Ext is 5. A grid row of Tip 0 matches on Nomer alone. The first
        ' match is deleted so that it is not offered again.
        For i = 0 To dvw.Count - 1
            If dvw(i).Item("Tip") = 2 Then
                dv.RowFilter = "Tip=2 and Nomer=" & dvw(i).Item("Nomer") & " and Ext=" & Mid(selnode.Tag, 2)
                If dv.Count > 0 Then dv.Item(0).Delete()
            ElseIf dvw(i).Item("Tip") = 0 Then
                dv.RowFilter = "Tip=0 and Nomer=" & dvw(i).Item("Nomer")
                If dv.Count > 0 Then dv.Item(0).Delete()
            End If
        Next
        ' Deleted rows drop out of the view, and the list shows the remaining Tip 0 rows plus the
        ' Tip 2 rows for this node, sorted by Tip and then Nomer.
        dv.RowFilter = "Tip=0 or (Tip=2 and Ext=" & Mid(selnode.Tag, 2) & ")"
        dv.Sort = "Tip,Nomer"
        VidLsm.DataSource = mdtvid
        VidLsm.DisplayMember = "NVid"
        VidLsm.ValueMember = "Vid"
        ChLB.DataSource = dv
        ChLB.DisplayMember = "Naim"
        ChLB.ValueMember = "Nomer"

        ' These bindings follow the view's current position, so the editors always show the row
        ' selected in the list.
        TNomm.DataBindings.Add(New Binding("Text", dv, "Nomm"))
        VidLsm.DataBindings.Add(New Binding("SelectedValue", dv, "Vid"))


        DTSm1.DataBindings.Add(New Binding("Text", dv, "SS"))
        DTSm2.DataBindings.Add(New Binding("Text", dv, "FS"))
        Reg.DataSource = frmM.Reg.DataSource
        Reg.ValueMember = "kod"
        Reg.DisplayMember = "name"
        Reg.SelectedIndex = 0
        Reg.DataBindings.Add(New Binding("SelectedValue", dv, "R"))
    End Sub
#End Region

    Private Sub ChLB_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles ChLB.ItemCheck
        ' Marks the binding manager's current row: "0" when checked, empty when unchecked.
        Dim cm As BindingManagerBase = ChLB.BindingContext(ChLB.DataSource)
        Dim rview As DataRowView = cm.Current
        rview.BeginEdit()
        If e.NewValue = CheckState.Checked Then
            rview("v") = "0"
        Else
            rview("v") = ""
        End If
        rview.EndEdit()

    End Sub

End Class
