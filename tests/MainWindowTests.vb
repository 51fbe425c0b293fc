''' <summary>
''' Checks the main window's start-up state and a few user interactions: the tree roots and files it
''' creates on load, the questions asked when closing and when leaving a renamed estimate, where
''' estimate details sit on their tab, and opening an estimate by double-click. Each test builds a
''' fresh window with UI.NewMain inside UI.Run. It registers dialog answers before the action that
''' shows them, then reads the questions back from UI.Messages in the order they were asked.
''' </summary>
Public Class MainWindowTests
    <Fact>
    Public Sub MainWindowLoadsWithFoldersAndRegion()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   ' A fresh window has exactly these two roots, in this order.
                   Assert.Equal({"Мои сметы", "Корзина"}, main.TreeDB.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
                   Assert.EndsWith("(регион: 65 - Сахалинская область)", main.Text)
                   ' Loading also creates these entries under Est on disk.
                   Assert.True(Directory.Exists("Est/Корзина"))
                   Assert.True(File.Exists("Est/Мои сметы/info.x"))
                   Assert.True(File.Exists("Est/SprKoef.x"))
               End Sub)
    End Sub

    <Fact>
    Public Sub ClosingAsksOnceAndYesCloses()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   ' The Yes is registered before Close so that the closing question is answered.
                   ' Only that one question is expected.
                   UI.Answer(DialogResult.Yes)
                   main.Close()
                   Assert.Equal({"Завершить работу?"}, UI.Messages.ToArray())
                   Assert.True(main.IsDisposed)
                   ' With an estimate open and changed, it offers to save it.
                   main = UI.NewMain()
                   Estimates.Open(main, Estimates.Create(main, main.TreeDB.Nodes(0), "rbLs", "Смета"))
                   ' The name box is focused and typed into so that the open estimate counts as
                   ' changed.
                   main.TNaimLsm.Focus()
                   UI.Type(main.TNaimLsm, "2")
                   ' There are two answers, in the order of the questions asserted below: first
                   ' the closing question, then the save question.
                   UI.Answer(DialogResult.Yes)
                   UI.Answer(DialogResult.Yes)
                   main.Close()
                   Assert.Equal({"Завершить работу?", "Сохранить изменения в смете?"}, UI.Messages.ToArray())
                   Assert.True(main.IsDisposed)
                   Dim ds As New DataSet
                   ' The saved estimate's Lsm table holds the typed name, which shows that the Yes
                   ' to saving wrote the file.
                   ds.ReadXml("Est/Мои сметы/1.0")
                   Assert.Equal("2", ds.Tables("Lsm").Rows(0)("Naim"))
               End Sub)
    End Sub

    <Fact>
    Public Sub RenameRefusedIsNotAskedAgain()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim est As TreeNode = Estimates.Create(main, main.TreeDB.Nodes(0), "rbLs", "Смета")
                   main.TreeDB.SelectedNode = est
                   main.TNaim.Focus()
                   UI.Type(main.TNaim, "2")
                   ' The No refuses the rename that is asked when the selection moves away from
                   ' the edited estimate.
                   UI.Answer(DialogResult.No)
                   main.TreeDB.SelectedNode = main.TreeDB.Nodes(0)
                   Assert.Equal({"Переименовать смету?"}, UI.Messages.ToArray())
                   ' Leaving the estimate and returning to it does not ask again, and the node
                   ' keeps its old text.
                   main.TreeDB.SelectedNode = main.TreeDB.Nodes(1)
                   main.TreeDB.SelectedNode = est
                   Assert.Equal({"Переименовать смету?"}, UI.Messages.ToArray())
                   Assert.Equal("Смета", est.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub DetailsOfAnEstimateLieInsideTheTab()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   main.TreeDB.SelectedNode = Estimates.Create(main, main.TreeDB.Nodes(0), "rbLs", "Смета")
                   ' Right edges of controls on the tab are measured against the page's client
                   ' width.
                   Dim page As Integer = main.TabParam.ClientSize.Width
                   ' Each keeps its distance from the page's right edge that the designer gives it.
                   Assert.Equal({page - 7, page - 15, page - 15}, {main.BtnOk.Right, main.VidLsm.Right, main.DT2.Right})
               End Sub)
    End Sub

    <Fact>
    Public Sub DoubleClickOpensAnEstimate()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   main.TreeDB.SelectedNode = Estimates.Create(main, main.TreeDB.Nodes(0), "rbLs", "Смета")
                   ' With the estimate selected, a double-click on the tree shows the estimate
                   ' panel with its name loaded.
                   UI.DoubleClick(main.TreeDB)
                   Assert.True(main.PanLsm.Visible)
                   Assert.Equal("Смета", main.TNaimLsm.Text)
               End Sub)
    End Sub



End Class
