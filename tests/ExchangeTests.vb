''' <summary>
''' Drives exporting estimates into an Обмен folder and importing them back into an Импорт folder
''' through the main window's menu item, buttons and dialogs, then checks the messages shown, the
''' rows of the info.x files and the files on disk. Export answers the folder dialog with the
''' current directory and a following Yes, then clicks MExp. Import shows frmChange, lets a test act
''' on it while it is open, then closes and disposes it. Each test builds a fresh main window inside
''' UI.Run and exports before it imports, and the exported entries then appear under the first root
''' of the import dialog's tree. Rows reads an info.x through the dsFol.xsd schema into space-joined
''' strings for comparison.
''' </summary>
Public Class ExchangeTests
    ''' <summary>Exports the node with MExp into the run folder, choosing it in the folder dialog.</summary>
    Private Shared Sub Export(ByVal main As frmMain, ByVal node As TreeNode)
        ' Export works on the selected node, so the node is selected before the menu item is
        ' clicked.
        main.TreeDB.SelectedNode = node
        ' Answers are registered before MExp is clicked, in the order the dialogs appear: first
        ' the folder pick, then a Yes.
        UI.Answer(Sub(f)
                      Dim tree As TreeView = f.Controls.OfType(Of TreeView)().First()
                      ' The folder dialog's tree view keeps its dialog in a private parentDialog
                      ' field. Reading it by reflection lets the test set SelectedPath to the run
                      ' directory and press OK, so the export lands in an Обмен folder there.
                      Dim dialog As Object = tree.GetType().GetField("parentDialog", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(tree)
                      CType(dialog, FolderBrowserDialog).SelectedPath = Environment.CurrentDirectory
                      f.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
                  End Sub)
        ' The second answer is the Yes to the question the export asks after the folder is chosen.
        UI.Answer(DialogResult.Yes)
        main.MExp.PerformClick()
    End Sub

    ''' <summary>Opens the import dialog with BtnImp and hands it to body, then closes and disposes it.</summary>
    Private Shared Sub Import(ByVal main As frmMain, ByVal body As Action(Of frmChange))
        ' This is filled in from inside the answer so the dialog can still be disposed after
        ' BtnImp's press returns. If the dialog never shows, it stays Nothing and the Dispose
        ' below throws.
        Dim change As frmChange = Nothing
        UI.Answer(Sub(f)
                      change = CType(f, frmChange)
                      body(change)
                      ' body runs while the dialog is still open. Closing the dialog afterwards
                      ' ends it so that the press of BtnImp can return.
                      f.Close()
                  End Sub)
        UI.Press(main.tBar, main.BtnImp)
        change.Dispose()
    End Sub

    ''' <summary>
    ''' Reads the schema before the data so the table and its Tip, Ext and Naim columns exist. Then
    ''' returns one space-joined string per row of the first table. For example, a row with Tip 2,
    ''' Ext 1 and Naim "Оборудование школы" becomes "2 1 Оборудование школы".
    ''' </summary>
    Private Shared Function Rows(ByVal file As String) As String()
        Dim ds As New DataSet
        ds.ReadXmlSchema("Est/dsFol.xsd")
        ds.ReadXml(file)
        Return ds.Tables(0).Rows.Cast(Of DataRow).Select(Function(r) String.Join(" ", r("Tip"), r("Ext"), r("Naim"))).ToArray()
    End Function

    <Fact>
    Public Sub ExportCopiesAnObjectWithItsEstimatesIntoObmen()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Export(main, Estimates.ObjectWithTwoEstimates(main))
                   Assert.Equal("Экспорт произведен!", UI.Messages.Last())
                   ' The object's row comes first, then its two estimates in the order they were
                   ' created.
                   Assert.Equal({"1 0 Школа", "2 1 Общестроительные работы", "2 1 Оборудование школы"}, Rows("Обмен/info.x"))
                   Dim files As String() = Directory.GetFiles("Обмен").Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray()
                   ' Sorting keeps the comparison independent of the order Directory.GetFiles
                   ' returns. Exactly four files are expected, one of them info.x.
                   Assert.Equal({"1.1", "1.O", "2.1", "info.x"}, files)
               End Sub)
    End Sub

    <Fact>
    Public Sub ImportCopiesAnExportedEstimateIntoImport()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Export(main, Estimates.Create(main, main.TreeDB.Nodes(0), "rbLs", "Ремонт кровли"))
                   Import(main, Sub(change)
                                    ' The first node under the import dialog's first root is the
                                    ' one exported estimate. The Yes answers the import question
                                    ' that BtnDo asks.
                                    change.TreeDB.SelectedNode = change.TreeDB.Nodes(0).Nodes(0)
                                    UI.Answer(DialogResult.Yes)
                                    change.BtnDo.PerformClick()
                                End Sub)
                   Assert.Equal("Импорт произведен!", UI.Messages.Last())
                   ' Single requires exactly one Импорт node at the top level of the main tree,
                   ' and it must hold only the imported estimate.
                   Dim imported As TreeNode = main.TreeDB.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "Импорт")
                   Assert.Equal({"Ремонт кровли"}, imported.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
                   ' The import folder's info.x gets one row for the estimate with Tip and Ext
                   ' both 0, and its data is written to 1.0.
                   Assert.Equal({"0 0 Ремонт кровли"}, Rows("Est/Импорт/info.x"))
                   Assert.True(File.Exists("Est/Импорт/1.0"))
               End Sub)
    End Sub

    <Fact>
    Public Sub EstimatesOfAnObjectAreNeitherImportedNorDeletedAlone()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Export(main, Estimates.ObjectWithTwoEstimates(main))
                   UI.Messages.Clear()
                   Import(main, Sub(change)
                                    ' obj is the exported object, and obj.Nodes(0) is its first
                                    ' attached estimate. Both import and deletion of that estimate
                                    ' alone must be refused.
                                    Dim obj As TreeNode = change.TreeDB.Nodes(0).Nodes(0)
                                    change.TreeDB.SelectedNode = obj.Nodes(0)
                                    UI.Answer(DialogResult.Yes)
                                    change.BtnDo.PerformClick()
                                    UI.Answer(DialogResult.Yes)
                                    change.MDel.PerformClick()
                                    ' Deleting the object itself is allowed, and afterwards the
                                    ' dialog's first root has no children.
                                    change.TreeDB.SelectedNode = obj
                                    UI.Answer(DialogResult.Yes)
                                    change.MDel.PerformClick()
                                    Assert.Equal(0, change.TreeDB.Nodes(0).Nodes.Count)
                                End Sub)
                   ' Each attempt on the attached estimate is asked first and then refused. Only
                   ' the object's deletion is asked without a refusal following it.
                   Assert.Equal({"Импорт сметы - Общестроительные работы?", "Обмен привязанными сметами не производится!",
                                 "Вы хотите удалить - Общестроительные работы" & vbCrLf & "Продолжить?", "Удаление привязанных смет не производится!",
                                 "Вы хотите удалить - Школа" & vbCrLf & "Продолжить?"}, UI.Messages.ToArray())
                   ' Deleting the object in the dialog also removed its three exported files from
                   ' Обмен, leaving only info.x.
                   Assert.Equal({"info.x"}, Directory.GetFiles("Обмен").Select(Function(f) Path.GetFileName(f)).ToArray())
               End Sub)
    End Sub

    <Fact>
    Public Sub EstimatesOfAnotherYearAreNotRecalculated()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Export(main, Estimates.Create(main, main.TreeDB.Nodes(0), "rbLs", "Ремонт кровли"))
                   ' Changing the G value in the exported info.x makes the estimate look like it
                   ' is from another year before the import dialog reads it.
                   File.WriteAllText("Обмен/info.x", File.ReadAllText("Обмен/info.x").Replace("<G>2008</G>", "<G>2007</G>"))
                   Import(main, Sub(change)
                                    change.TreeDB.SelectedNode = change.TreeDB.Nodes(0).Nodes(0)
                                    UI.Answer(DialogResult.Yes)
                                    change.BtnDo.PerformClick()
                                End Sub)
                   ' The import ends with this message instead of the success message, and nothing
                   ' is added to Импорт.
                   Assert.Equal("Пересчет доступен только в полной версии!", UI.Messages.Last())
                   Dim imported As TreeNode = main.TreeDB.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "Импорт")
                   Assert.Equal(0, imported.Nodes.Count)
               End Sub)
    End Sub
    <Fact>
    Public Sub CancelledFolderPickKeepsTheFolderAndTheEarlierImport()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Export(main, Estimates.Create(main, main.TreeDB.Nodes(0), "rbLs", "Ремонт кровли"))
                   ' This uses the same selection as the other tests, but the answer to the import
                   ' question is passed in. That lets one dialog session decline and then accept.
                   Dim importFirst As Action(Of frmChange, DialogResult) = Sub(change, answer)
                                                                               change.TreeDB.SelectedNode = change.TreeDB.Nodes(0).Nodes(0)
                                                                               UI.Answer(answer)
                                                                               change.BtnDo.PerformClick()
                                                                           End Sub
                   Import(main, Sub(change) importFirst(change, DialogResult.Yes))
                   ' The folder button, then Cancel in the file dialog: No changes nothing, Yes imports again.
                   Import(main, Sub(change)
                                    ' The folder text is kept so the test can check that
                                    ' cancelling the folder pick leaves it as it was.
                                    Dim folder As String = change.iDir.Text
                                    UI.Answer(DialogResult.Cancel)
                                    change.BtnFolder.PerformClick()
                                    Assert.Equal(folder, change.iDir.Text)
                                    ' Clearing here means the final message check sees only the
                                    ' two import questions and the one success that follow.
                                    UI.Messages.Clear()
                                    importFirst(change, DialogResult.No)
                                    ' Declining leaves the first import's single row untouched.
                                    Assert.Equal({"0 0 Ремонт кровли"}, Rows("Est/Импорт/info.x"))
                                    importFirst(change, DialogResult.Yes)
                                End Sub)
                   Assert.Equal({"Импорт сметы - Ремонт кровли?", "Импорт сметы - Ремонт кровли?", "Импорт произведен!"}, UI.Messages.ToArray())
                   ' The accepted second import adds a second row beside the first, and the first
                   ' import's 1.0 file stays.
                   Assert.Equal(2, Rows("Est/Импорт/info.x").Length)
                   Assert.True(File.Exists("Est/Импорт/1.0"))
               End Sub)
    End Sub

    <Fact>
    Public Sub FailedImportUnderANewNumberKeepsTheEarlierImport()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Export(main, Estimates.Create(main, main.TreeDB.Nodes(0), "rbLs", "Ремонт кровли"))
                   Dim importFirst As Action(Of frmChange) = Sub(change)
                                                                 change.TreeDB.SelectedNode = change.TreeDB.Nodes(0).Nodes(0)
                                                                 UI.Answer(DialogResult.Yes)
                                                                 change.BtnDo.PerformClick()
                                                             End Sub
                   Import(main, importFirst)
                   ' The exported file is gone: the second import, under number 2, fails and is rolled back.
                   File.Delete("Обмен/1.0")
                   ' Clearing here leaves only this second import's question and its cancel
                   ' message to compare.
                   UI.Messages.Clear()
                   Import(main, importFirst)
                   Assert.Equal({"Импорт сметы - Ремонт кровли?", "Импорт отменен"}, UI.Messages.ToArray())
                   ' The rollback keeps the first import's row and its 1.0 file as they were.
                   Assert.Equal({"0 0 Ремонт кровли"}, Rows("Est/Импорт/info.x"))
                   Assert.True(File.Exists("Est/Импорт/1.0"))
               End Sub)
    End Sub
End Class
