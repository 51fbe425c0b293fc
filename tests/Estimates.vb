''' <summary>Steps a user takes in the main window, through its own buttons and dialogs.</summary>
Public Module Estimates
    ''' <summary>Creates a folder (rbP), object (rbOb) or estimate (rbLs) through BtnNew and frmIns.</summary>
    Public Function Create(ByVal main As frmMain, ByVal parent As TreeNode, ByVal kind As String, ByVal name As String, Optional ByVal vid As Integer = 0) As TreeNode
        main.TreeDB.SelectedNode = parent
        UI.Answer(Sub(f)
                      Dim ins As frmIns = CType(f, frmIns)
                      CType(ins.Controls.Find(kind, True)(0), RadioButton).Checked = True
                      ins.TNaim.Text = name
                      If kind = "rbLs" Then ins.VidLsm.SelectedIndex = vid
                      ins.BtnOkIns.PerformClick()
                  End Sub)
        UI.Press(main.tBar, main.BtnNew)
        Dim nodes As TreeNodeCollection = If(kind = "rbP", main.TreeDB.Nodes, parent.Nodes)
        Return nodes.Cast(Of TreeNode).Last(Function(n) n.Text = name)
    End Function

    ''' <summary>Opens the node's object or estimate with BtnOpen.</summary>
    Public Sub Open(ByVal main As frmMain, ByVal node As TreeNode)
        main.TreeDB.SelectedNode = node
        UI.Press(main.tBar, main.BtnOpen)
    End Sub

    ''' <summary>An object in "Мои сметы" with two estimates of different kinds attached and saved.</summary>
    Public Function ObjectWithTwoEstimates(ByVal main As frmMain, Optional ByVal secondVid As Integer = 1) As TreeNode
        Dim folder As TreeNode = main.TreeDB.Nodes(0)
        Dim obj As TreeNode = Create(main, folder, "rbOb", "Школа")
        Create(main, folder, "rbLs", "Общестроительные работы", 0)
        Create(main, folder, "rbLs", "Оборудование школы", secondVid)
        Open(main, obj)
        UI.Answer(Sub(f)
                      Dim add As frmAddSm = CType(f, frmAddSm)
                      For i As Integer = 0 To add.ChLB.Items.Count - 1
                          add.ChLB.SelectedIndex = i
                          add.ChLB.SetItemChecked(i, True)
                      Next
                      add.BtnOkAdd.PerformClick()
                  End Sub)
        UI.Press(main.tBar, main.BtnAccept)
        UI.Press(main.tBar, main.BtnSave)
        Return main.TreeDB.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Школа")
    End Function

    ''' <summary>What the program printed while body ran.</summary>
    Public Function Output(ByVal body As Action) As String
        Dim old As TextWriter = Console.Out
        Dim sw As New StringWriter
        Console.SetOut(sw)
        Try
            body()
        Finally
            Console.SetOut(old)
        End Try
        Return sw.ToString
    End Function
End Module
