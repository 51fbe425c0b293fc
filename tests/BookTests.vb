''' <summary>
''' Drives the book window (frmBook), its search dialog (frmFind) and the search results window
''' (frmBBFin) through simulated presses, clicks, typing and dialog answers. Each test checks the
''' trees, lists and grids, and the lines added to the open estimate's sm table. Each test runs
''' inside UI.Run on a new main form. Browse opens the book and walks its tree by child indexes,
''' Search fills the find dialog and presses the book's find button, and FirstGroup follows first
''' children in the results tree down to a leaf. Dialogs are answered by handlers registered before
''' the press that opens them, and the message boxes shown are read back from UI.Messages. The forms
''' are reached through modPublicVar.frmBB and frmBBF, so several tests also check those references
''' once windows close or reopen.
''' </summary>
Public Class BookTests
    ''' <summary>Opens the book and selects the path of node texts' indexes from the part down.</summary>
    Private Function Browse(ByVal main As frmMain, ByVal ParamArray path As Integer()) As frmBook
        ' The press does not return the book form, so it is read back from modPublicVar.frmBB; a
        ' later test shows a second press keeps the same instance, which is why repeated Browse
        ' calls in one test act on one book.
        UI.Press(main.tBar, main.BtnBook)
        Dim book As frmBook = modPublicVar.frmBB
        Dim nodes As TreeNodeCollection = book.TreeBB.Nodes
        For Each i As Integer In path
            ' Selecting the node lets the form's selection handlers fill the list and grids for
            ' it. For example, Browse(main, 0, 1, 0, 0) selects the first part, then its second
            ' child, then first children twice.
            book.TreeBB.SelectedNode = nodes(i)
            nodes(i).Expand()
            ' DoEvents lets the queued selection and expansion messages run before the next
            ' level's children are read.
            Application.DoEvents()
            ' Each later index counts among the children of the node just selected, so path
            ' entries are relative to their parent; an empty path only opens the book.
            nodes = nodes(i).Nodes
        Next
        Return book
    End Function

    ''' <summary>Searches the book through frmFind by a code, or else by two words with И.</summary>
    Private Function Search(ByVal book As frmBook, ByVal code As String, Optional ByVal word1 As String = "", Optional ByVal word2 As String = "", Optional ByVal eitherWord As Boolean = False) As frmBBFin
        ' The answer is registered before the find button is pressed, because frmFind is opened by
        ' that press and must be filled while it shows.
        UI.Answer(Sub(f)
                      Dim find As frmFind = CType(f, frmFind)
                      ' A non-empty code picks the code search; otherwise the name search with the
                      ' two words is picked.
                      find.rbShifr.Checked = code <> ""
                      find.rbNaim.Checked = code = ""
                      find.tShifr.Text = code
                      find.tNaim1.Text = word1
                      find.tNaim2.Text = word2
                      ' Index 0 of usl is the default; eitherWord picks index 1, which the
                      ' either-word tests use.
                      find.usl.SelectedIndex = If(eitherWord, 1, 0)
                      find.BtnOk.PerformClick()
                      f.Close()
                  End Sub)
        UI.Press(book.TBarBB, book.BtnFindBB)
        ' The results window is read from modPublicVar.frmBBF; callers of a refused search ignore
        ' this value.
        Return modPublicVar.frmBBF
    End Function

    ''' <summary>Opens the search window's first branch, or that of another part, down to its group.</summary>
    Private Function FirstGroup(ByVal found As frmBBFin, Optional ByVal part As Integer = 0) As TreeNode
        ' Starts at the root node of the given part, 0 by default; the second part's branch is
        ' reached with 1.
        Dim node As TreeNode = found.TreeBBF.Nodes(part)
        Do
            found.TreeBBF.SelectedNode = node
            node.Expand()
            Application.DoEvents()
            ' The loop ends only at a node without children, selecting and expanding one level per
            ' pass, so the leaf returned is the one whose grids the results window fills.
            If node.Nodes.Count = 0 Then Return node
            node = node.Nodes(0)
        Loop
    End Function

    <Fact>
    Public Sub BrowsingAPartGrowsTheTreeAndListsChildren()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   ' Path 0, 1, 0, 0 goes through the first part's second child down to a level
                   ' whose list holds a single entry.
                   Dim book As frmBook = Browse(main, 0, 1, 0, 0)
                   Assert.Equal({"Ленточные фундаменты"}, book.ListBB.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
                   Assert.Equal({"Земляные работы", "Бетонные работы"}, book.TreeBB.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
                   ' Part 3 lists its analogue groups directly.
                   book.TreeBB.SelectedNode = book.TreeBB.Nodes(2)
                   ' The analogue groups are compared by their Tag values, which carry the codes,
                   ' not by their display texts.
                   Assert.Equal({"T1.1", "T2.1", "T3.2"}, book.ListBB.Items.Cast(Of ListViewItem).Select(Function(i) CStr(i.Tag)).ToArray())
               End Sub)
    End Sub

    <Fact>
    Public Sub IndicatorWithACheckedCorrectionIsInsertedIntoTheOpenEstimate()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   ' A local estimate (the rbLs choice) is created under the first database node
                   ' and opened, so inserts have a target.
                   Dim est As TreeNode = Estimates.Create(main, main.TreeDB.Nodes(0), "rbLs", "Смета")
                   Estimates.Open(main, est)
                   ' Six levels down the first part is a group with three indicators in DgBB and
                   ' their corrections in the lower grid DgP.
                   Dim book As frmBook = Browse(main, 0, 0, 0, 0, 0, 0)
                   Assert.Equal(3, CType(book.DgBB.DataSource, DataTable).Rows.Count)
                   Assert.True(book.DgP.Visible)
                   ' The user picks the first indicator, then clicks the first correction's check box.
                   UI.Click(book.DgBB, 0, 6)
                   UI.Click(book.DgP, 0, 0)
                   ' DgP(0, 0) reads the check box cell itself, which must hold True before the
                   ' insert.
                   Assert.Equal(True, book.DgP(0, 0))
                   UI.Press(book.TBarBB, book.BtnInsBB)
                   Assert.Equal("Выбранная позиция вставлена!", UI.Messages.Last())
                   ' Sorting by nom puts the indicator's line before its correction's line.
                   Dim lines As DataRow() = main.mdsSm.Tables("sm").Select("", "nom")
                   Assert.Equal({"1.0101001-01", "1.0101001-01/1"}, lines.Select(Function(r) CStr(r("p"))).ToArray())
                   ' Column m holds Short values, 1 for the indicator and 2 for its correction;
                   ' CObj on the first element makes the array an Object array to match the boxed
                   ' row values.
                   Assert.Equal({CObj(1S), 2S}, lines.Select(Function(r) r("m")).ToArray())
                   Assert.Equal(120.0, lines(0)("e2"))
               End Sub)
    End Sub

    <Fact>
    Public Sub ClickedIndicatorShowsItsCorrectionsAndBothCheckedOnesAreInserted()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Estimates.Open(main, Estimates.Create(main, main.TreeDB.Nodes(0), "rbLs", "Смета"))
                   Dim book As frmBook = Browse(main, 0, 0, 0, 0, 0, 0)
                   ' Row 1, column 6 moves to the second indicator; DgP(0, 1) is row 0, column 1,
                   ' the code of that indicator's first correction.
                   UI.Click(book.DgBB, 1, 6)
                   Assert.Equal("1.0101001-02/1", book.DgP(0, 1))
                   UI.Click(book.DgP, 0, 0)
                   ' With both boxes checked the insert adds three lines: the indicator and both
                   ' corrections.
                   UI.Click(book.DgP, 1, 0)
                   UI.Press(book.TBarBB, book.BtnInsBB)
                   Dim lines As DataRow() = main.mdsSm.Tables("sm").Select("", "nom")
                   Assert.Equal({"1.0101001-02", "1.0101001-02/1", "1.0101001-02/2"}, lines.Select(Function(r) CStr(r("p"))).ToArray())
               End Sub)
    End Sub

    <Fact>
    Public Sub DeletingAnIndicatorLineTakesItsCorrectionLines()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim est As TreeNode = Estimates.Create(main, main.TreeDB.Nodes(0), "rbLs", "Смета")
                   Estimates.Open(main, est)
                   Dim book As frmBook = Browse(main, 0, 0, 0, 0, 0, 0)
                   ' Only the first correction is checked before the first insert.
                   UI.Click(book.DgP, 0, 0)
                   UI.Press(book.TBarBB, book.BtnInsBB)
                   ' Moving the binding position selects the second indicator without a click, for
                   ' a second insert.
                   book.BindingContext(book.DgBB.DataSource).Position = 1
                   UI.Press(book.TBarBB, book.BtnInsBB)
                   ' The first line is made current and Yes is registered before Delete, so the
                   ' confirmation box is answered.
                   main.DgLsm.CurrentRowIndex = 0
                   UI.Answer(DialogResult.Yes)
                   UI.Press(main.tBar, main.BtnDel)
                   Assert.Equal("Удалить выделенные записи?", UI.Messages.Last())
                   Dim lines As DataRow() = main.mdsSm.Tables("sm").Select("", "nom")
                   ' Only the second indicator's line remains, so deleting the first indicator
                   ' also took its correction line.
                   Assert.Equal({"1.0101001-02"}, lines.Select(Function(r) CStr(r("p"))).ToArray())
               End Sub)
    End Sub

    <Fact>
    Public Sub QuantityOfAnIndicatorLineGoesToItsCorrectionLines()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Estimates.Open(main, Estimates.Create(main, main.TreeDB.Nodes(0), "rbLs", "Смета"))
                   Dim book As frmBook = Browse(main, 0, 0, 0, 0, 0, 0)
                   UI.Click(book.DgP, 0, 0)
                   UI.Press(book.TBarBB, book.BtnInsBB)
                   ' Column 5 of the first line takes the quantity; EndCurrentEdit pushes the
                   ' typed 3 into the row, and both k values then read 3.
                   main.DgLsm.CurrentCell = New DataGridCell(0, 5)
                   main.DgLsm(0, 5) = 3
                   main.BindingContext(main.DgLsm.DataSource).EndCurrentEdit()
                   Dim lines As DataRow() = main.mdsSm.Tables("sm").Select("", "nom")
                   Assert.Equal({3.0, 3.0}, lines.Select(Function(r) CDbl(r("k"))).ToArray())
               End Sub)
    End Sub

    <Fact>
    Public Sub AnalogueWithACheckedElementIsInsertedWithItsReplacement()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Estimates.Open(main, Estimates.Create(main, main.TreeDB.Nodes(0), "rbLs", "Смета"))
                   ' Path 2, 0 is part three's first analogue, whose lower grid lists its
                   ' elements.
                   Dim book As frmBook = Browse(main, 2, 0)
                   Assert.True(book.DgP.Visible)
                   UI.Click(book.DgP, 0, 0)
                   UI.Press(book.TBarBB, book.BtnInsBB)
                   Dim lines As DataRow() = main.mdsSm.Tables("sm").Select("", "nom")
                   ' Each line is shown as m and p joined by a space: the analogue with m 1, the
                   ' checked element with m 2, and a line with m 0 whose code starts with a plus
                   ' sign.
                   Assert.Equal({"1 3.0101001-01", "2 3.0101001/01", "0 +3.0101001/01"}, lines.Select(Function(r) String.Join(" ", r("m"), r("p"))).ToArray())
                   Assert.Equal(-900.0, CDbl(lines(1)("e1")))
               End Sub)
    End Sub

    <Fact>
    Public Sub InsertWithoutAnOpenEstimateIsRefused()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim book As frmBook = Browse(main, 0, 0, 0, 0, 0, 0)
                   ' No estimate is open, so the insert is refused with a message instead of
                   ' adding lines.
                   UI.Press(book.TBarBB, book.BtnInsBB)
                   Assert.Equal("Для вставки позиций откройте смету!", UI.Messages.Last())
               End Sub)
    End Sub

    <Fact>
    Public Sub TechnicalPartOpensTheSectionsPageFirst()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   ' Path 0, 0, 0 stops three levels down; the technical part window opens from
                   ' there.
                   Dim book As frmBook = Browse(main, 0, 0, 0)
                   Dim pages As New List(Of String)
                   UI.Answer(Sub(f)
                                 Dim tex As frmTex = CType(f, frmTex)
                                 Assert.True(tex.MSb.Checked)
                                 For Each name As String In {"SbPath", "ShifrPath", "VvedPath"}
                                     ' The three page paths are private fields of frmTex, so they
                                     ' are read by reflection.
                                     pages.Add(CStr(GetType(frmTex).GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(tex)))
                                 Next
                                 f.Close()
                             End Sub)
                   UI.Press(book.TBarBB, book.BtnTex)
                   ' Only the text after the last backslash is compared, so the folder part of
                   ' each path does not matter.
                   Assert.Equal({"1_1.htm", "1.htm", "o1.htm"}, pages.Select(Function(p) p.Substring(p.LastIndexOf("\") + 1)).ToArray())
                   ' The pages lie in Xml; the file system here tells the case of letters apart.
                   Assert.All(pages, Sub(p) Assert.True(File.Exists(p.Replace("\xml\", "\Xml\"))))
               End Sub)
    End Sub

    <Fact>
    Public Sub InformationShowsTheAnaloguesFigures()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim book As frmBook = Browse(main, 2, 0)
                   Dim figures As String = Nothing
                   UI.Answer(Sub(f)
                                 figures = CType(f, frmInfo).TM.Text
                                 f.Close()
                             End Sub)
                   UI.Press(book.TBarBB, book.BtnInfo)
                   Assert.Equal("Общая площадь, м2: 4000", figures)
               End Sub)
    End Sub

    <Fact>
    Public Sub InformationWithADamagedDatabaseSaysSoForAnAnalogueAndAComplex()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   ' The database bytes are kept so the file can be restored before each browse,
                   ' since each pass damages it afterwards.
                   Dim db As Byte() = File.ReadAllBytes("Bdemo3.est")
                   For Each path As Integer() In {New Integer() {2, 0}, New Integer() {1, 0, 0, 0, 0, 0}}
                       ' Restoring first lets the tree and grids load from an intact database.
                       File.WriteAllBytes("Bdemo3.est", db)
                       Dim book As frmBook = Browse(main, path)
                       ' Overwriting the file with text after browsing makes only the Info request
                       ' meet an unreadable database.
                       File.WriteAllText("Bdemo3.est", "повреждена")
                       ' OK is registered for the error message box, and a closing answer for a
                       ' form that may open.
                       UI.Answer(DialogResult.OK)
                       UI.Answer(Sub(f) f.Close())
                       UI.Press(book.TBarBB, book.BtnInfo)
                       book.Close()
                   Next
                   ' Exactly two identical messages means each path, analogue and complex,
                   ' reported the error once.
                   Assert.Equal({"Произошла ошибка." & vbLf & "Данные отсутствуют.", "Произошла ошибка." & vbLf & "Данные отсутствуют."}, UI.Messages.ToArray())
               End Sub)
    End Sub

    <Fact>
    Public Sub SearchByWordsShowsOnlyTheMatchingBranch()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim book As frmBook = Browse(main)
                   ' The upper-case word still matches, so the word search ignores case in the
                   ' Cyrillic alphabet too.
                   Dim found As frmBBFin = Search(book, "", "ГРУНТ", "экскаватор")
                   Assert.True(found.Visible)
                   Assert.Equal({"Земляные работы"}, found.TreeBBF.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
               End Sub)
    End Sub

    <Fact>
    Public Sub SearchByEitherOfTwoWordsWithOneTypedShowsOnlyItsBranch()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim book As frmBook = Browse(main)
                   Dim found As frmBBFin = Search(book, "", "", "экскаватор", True)
                   ' SelectMany gathers the second-level nodes under every root, so a branch of
                   ' any other part would show up here.
                   Assert.Equal({"Земляные работы"}, found.TreeBBF.Nodes.Cast(Of TreeNode).SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)).Select(Function(n) n.Text).ToArray())
               End Sub)
    End Sub

    <Fact>
    Public Sub SearchByAShortCodeIsRefused()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim book As frmBook = Browse(main)
                   ' A three-character code is refused with a message; the returned window is not
                   ' used.
                   Search(book, "1.0")
                   Assert.Equal("Уточните шифр поиска!", UI.Messages.Last())
               End Sub)
    End Sub
    <Fact>
    Public Sub InformationOnAComplexShowsItsDescription()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   ' Path 1, 0, 0, 0, 0, 0 reaches a complex of the second part, whose description
                   ' shows in TOpis.
                   Dim book As frmBook = Browse(main, 1, 0, 0, 0, 0, 0)
                   Dim text As String = Nothing
                   UI.Answer(Sub(f)
                                 text = CType(f, frmInfo).TOpis.Text
                                 f.Close()
                             End Sub)
                   UI.Press(book.TBarBB, book.BtnInfo)
                   Assert.StartsWith("Комплекс включает кладку стен", text)
               End Sub)
    End Sub

    <Fact>
    Public Sub SearchByCodeShowsTheGroupToInsertFromAndDescribe()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Estimates.Open(main, Estimates.Create(main, main.TreeDB.Nodes(0), "rbLs", "Смета"))
                   Dim book As frmBook = Browse(main)
                   Dim found As frmBBFin = Search(book, "1.0101001")
                   ' The first branch of the code search is followed to its leaf, the group that
                   ' insert, Tex and Dop then act on.
                   Dim node As TreeNode = FirstGroup(found)
                   Assert.Equal("Разработка грунта экскаватором в отвал", node.Text)
                   UI.Press(found.TBarBBF, found.BtnInsBBF)
                   Assert.Equal("Выбранная позиция вставлена!", UI.Messages.Last())
                   ' Select("") returns every row, so exactly one line must have been inserted.
                   Assert.Equal({"1.0101001-01"}, main.mdsSm.Tables("sm").Select("").Select(Function(r) CStr(r("p"))).ToArray())
                   Dim pages As New List(Of String)
                   UI.Answer(Sub(f)
                                 pages.Add(CStr(GetType(frmTex).GetField("SbPath", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                                 f.Close()
                             End Sub)
                   UI.Press(found.TBarBBF, found.BtnTexBBF)
                   ' Single also checks that exactly one frmTex opened.
                   Assert.EndsWith("\1_1.htm", pages.Single())
                   Dim text As String = Nothing
                   UI.Answer(Sub(f)
                                 text = CType(f, frmInfo).TOpis.Text
                                 f.Close()
                             End Sub)
                   ' The Dop button opens frmInfo, whose description is read by the answer.
                   UI.Press(found.TBarBBF, found.BtnDop)
                   Assert.StartsWith("Комплекс включает", text)
               End Sub)
    End Sub

    <Fact>
    Public Sub CodeSearchOfPartThreeFindsNoLineOfAnotherPart()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Estimates.Open(main, Estimates.Create(main, main.TreeDB.Nodes(0), "rbLs", "Смета"))
                   Dim found As frmBBFin = Search(Browse(main), "3.01")
                   ' A part three code finds nothing, so the results tree stays empty.
                   Assert.Empty(found.TreeBBF.Nodes)
                   Assert.EndsWith("(Поиск не дал результатов.)", found.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub SearchWindowsGridsFollowClicks()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Estimates.Open(main, Estimates.Create(main, main.TreeDB.Nodes(0), "rbLs", "Смета"))
                   Dim found As frmBBFin = Search(Browse(main), "1.0101001")
                   FirstGroup(found)
                   ' Row 1, column 6 picks the second indicator, as in the book, and its
                   ' corrections fill DgPF.
                   UI.Click(found.DgBBF, 1, 6)
                   Assert.Equal("1.0101001-02/1", found.DgPF(0, 1))
                   UI.Click(found.DgPF, 1, 0)
                   UI.Press(found.TBarBBF, found.BtnInsBBF)
                   ' Only the second correction is checked, so the insert adds the indicator and
                   ' that one correction.
                   Assert.Equal({"1.0101001-02", "1.0101001-02/2"}, main.mdsSm.Tables("sm").Select("", "nom").Select(Function(r) CStr(r("p"))).ToArray())
               End Sub)
    End Sub

    <Fact>
    Public Sub AnotherIndicatorAfterAnInsertReloadsItsCorrections()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Estimates.Open(main, Estimates.Create(main, main.TreeDB.Nodes(0), "rbLs", "Смета"))
                   ' Inserted with no box checked, so the filter of checked corrections empties the grid.
                   Dim book As frmBook = Browse(main, 0, 0, 0, 0, 0, 0)
                   UI.Press(book.TBarBB, book.BtnInsBB)
                   ' Even after the insert's filter emptied DgP, choosing another indicator
                   ' reloads its corrections.
                   UI.Click(book.DgBB, 1, 6)
                   Assert.Equal("1.0101001-02/1", book.DgP(0, 1))
                   Dim found As frmBBFin = Search(book, "1.0101001")
                   FirstGroup(found)
                   ' The same holds in the results window after an insert made there.
                   UI.Press(found.TBarBBF, found.BtnInsBBF)
                   UI.Click(found.DgBBF, 1, 6)
                   Assert.Equal("1.0101001-02/1", found.DgPF(0, 1))
               End Sub)
    End Sub

    <Fact>
    Public Sub SearchWindowShowsAndInsertsNoCorrectionsForPartTwo()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Estimates.Open(main, Estimates.Create(main, main.TreeDB.Nodes(0), "rbLs", "Смета"))
                   ' Either word finds branches in parts 1 and 2, and FirstGroup with 1 goes down
                   ' the second root.
                   Dim found As frmBBFin = Search(Browse(main, 0, 0, 0, 0, 0, 0), "", "грунт", "кирпич", True)
                   Assert.Equal("Стены кирпичные с утеплением", FirstGroup(found, 1).Text)
                   UI.Click(found.DgBBF, 1, 6)
                   ' The correction grid stays hidden for a part 2 group, so the insert adds only
                   ' the indicator.
                   Assert.False(found.DgPF.Visible)
                   UI.Press(found.TBarBBF, found.BtnInsBBF)
                   Assert.Equal({"2.0101001-02"}, main.mdsSm.Tables("sm").Select("").Select(Function(r) CStr(r("p"))).ToArray())
                   ' Through part 1's node to its group, no cell editor is left over the grid.
                   FirstGroup(found)
                   ' Going back to the part 1 group must leave no cell editor showing other than
                   ' the current cell's.
                   Assert.Empty(StaleEditors(found.DgBBF))
               End Sub)
    End Sub

    ''' <summary>Texts of the grid's cell editors that show, other than the current cell's.</summary>
    Private Function StaleEditors(ByVal grid As DataGrid) As String()
        ' An editor counts only when it is visible and its text differs from the current cell's
        ' value, which leaves out the current cell's own editor.
        Return grid.Controls.OfType(Of DataGridTextBox).Where(Function(t) t.Visible AndAlso t.Text <> CStr(grid(grid.CurrentCell))).Select(Function(t) t.Text).ToArray()
    End Function

    <Fact>
    Public Sub NoCellEditorIsLeftOverTheGridsAfterANodeThatIsNotAGroup()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim book As frmBook = Browse(main, 1, 0, 0, 0, 0, 0)
                   ' The click opens a cell editor in DgBB; the test then leaves for a part 3
                   ' analogue by tree and list.
                   UI.Click(book.DgBB, 1, 6)
                   ClickNode(book.TreeBB.Nodes(2))
                   ' The third list item under part 3 is the analogue whose name is checked next.
                   DoubleClick(book.ListBB, 2)
                   Assert.Equal("Котельная", book.TreeBB.SelectedNode.Text)
                   Assert.Empty(StaleEditors(book.DgBB))
                   ' The lower grid's editor likewise, from a part 1 group to an analogue.
                   Browse(main, 0, 1, 0, 0, 0, 1)
                   UI.Click(book.DgP, 1, 1)
                   ClickNode(book.TreeBB.Nodes(2))
                   DoubleClick(book.ListBB, 0)
                   Assert.Equal("Жилой дом 5 этажей", book.TreeBB.SelectedNode.Text)
                   Assert.Empty(StaleEditors(book.DgP))
               End Sub)
    End Sub

    ''' <summary>A click on the node, scrolled into view, as the user clicks it.</summary>
    Private Sub ClickNode(ByVal node As TreeNode)
        ' EnsureVisible scrolls the node into view first, because a click can only land on a node
        ' that is on screen.
        node.EnsureVisible()
        ' DoEvents lets the scroll finish before the bounds are read.
        Application.DoEvents()
        Dim r As Drawing.Rectangle = node.Bounds
        ' Bounds covers the node's label, so a point 5 pixels inside its corner hits the text as a
        ' user's click does.
        UI.ClickAt(node.TreeView, r.X + 5, r.Y + 5)
    End Sub

    <Fact>
    Public Sub NoCellEditorIsLeftOverTheLowerGridAfterAPartTwoGroup()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim book As frmBook = Browse(main, 1, 0, 0, 0, 0, 0)
                   ' Both nodes are kept so that ClickNode can return to them; the second Browse
                   ' runs on the same book.
                   Dim walls As TreeNode = book.TreeBB.SelectedNode
                   Dim foundations As TreeNode = Browse(main, 0, 1, 0, 0, 0, 1).TreeBB.SelectedNode
                   ' A part 1 correction, the part 2 group, then an analogue with its elements.
                   UI.Click(book.DgP, 1, 1)
                   ClickNode(walls)
                   ClickNode(book.TreeBB.Nodes(2))
                   DoubleClick(book.ListBB, 0)
                   Assert.Equal("Жилой дом 5 этажей", book.TreeBB.SelectedNode.Text)
                   Assert.Empty(StaleEditors(book.DgP))
                   ' The other way round: the analogue's element, the part 2 group, the part 1 group.
                   ClickNode(walls)
                   ClickNode(foundations)
                   ' The part 1 group shows its correction grid again after the part 2 group hid
                   ' it.
                   Assert.True(book.DgP.Visible)
                   Assert.Empty(StaleEditors(book.DgP))
               End Sub)
    End Sub

    <Fact>
    Public Sub EstimateTakesTypingAndSavesWhileSearchResultsAreOpen()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim est As TreeNode = Estimates.Create(main, main.TreeDB.Nodes(0), "rbLs", "Смета")
                   Estimates.Open(main, est)
                   ' The search dialog is left to the program, as the user leaves it after Ok.
                   Dim search As Action(Of Form) = Sub(f)
                                                       CType(f, frmFind).tNaim1.Text = "грунт"
                                                       CType(f, frmFind).BtnOk.PerformClick()
                                                   End Sub
                   UI.Answer(search)
                   ' Browse with no path only opens the book; the find button is reached through
                   ' frmBB, the same form.
                   UI.Press(Browse(main).TBarBB, modPublicVar.frmBB.BtnFindBB)
                   ' In the first search, and in one made again after the results window is closed.
                   For Each name As String In {"Смета 2", "Смета 3"}
                       If name = "Смета 3" Then
                           ' Closing the results brings the search dialog back, so the answer is
                           ' registered first and runs a new search.
                           UI.Answer(search)
                           modPublicVar.frmBBF.Close()
                           ' The new search made a new results window, so frmBBF is set again.
                           Assert.NotNull(modPublicVar.frmBBF)
                       End If
                       main.TNaimLsm.Focus()
                       ' Typing and saving renames the estimate's tree node, which shows the main
                       ' form still takes input.
                       UI.Type(main.TNaimLsm, name)
                       UI.Click(main.tBar, main.BtnSave)
                       Assert.Equal(name, est.Text)
                   Next
               End Sub)
    End Sub

    <Fact>
    Public Sub SearchWithoutMatchesSaysSoAndClosingReturnsToTheBook()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim book As frmBook = Browse(main)
                   ' This word matches nothing, so the window's title carries the no-results note.
                   Dim found As frmBBFin = Search(book, "", "асфальт")
                   Assert.EndsWith("(Поиск не дал результатов.)", found.Text)
                   ' Closing it shows the book and the search dialog again.
                   UI.Answer(Sub(f) f.Close())
                   found.Close()
                   ' Closing the results window clears modPublicVar.frmBBF.
                   Assert.Null(modPublicVar.frmBBF)
                   Assert.True(book.Visible)
               End Sub)
    End Sub

    <Fact>
    Public Sub CancelInTheSearchDialogReturnsToTheBookAndTheEstimate()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim est As TreeNode = Estimates.Create(main, main.TreeDB.Nodes(0), "rbLs", "Смета")
                   Estimates.Open(main, est)
                   Dim book As frmBook = Browse(main)
                   ' The cancel answer clicks the find dialog's Esc button.
                   Dim cancel As Action(Of Form) = Sub(f) CType(f, frmFind).BtnEsc.PerformClick()
                   UI.Answer(cancel)
                   UI.Press(book.TBarBB, book.BtnFindBB)
                   ' Again in the dialog that comes back after a results window is closed.
                   UI.Answer(Sub(f)
                                 CType(f, frmFind).tNaim1.Text = "грунт"
                                 CType(f, frmFind).BtnOk.PerformClick()
                             End Sub)
                   UI.Press(book.TBarBB, book.BtnFindBB)
                   ' The cancel is registered before the results window closes, for the find
                   ' dialog that comes back.
                   UI.Answer(cancel)
                   modPublicVar.frmBBF.Close()
                   ' And evaluates all three conditions: the book is shown and enabled, and the
                   ' main form is enabled.
                   Assert.True(book.Visible And book.Enabled And main.Enabled)
                   main.TNaimLsm.Focus()
                   UI.Type(main.TNaimLsm, "Смета 2")
                   UI.Click(main.tBar, main.BtnSave)
                   Assert.Equal("Смета 2", est.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub RefusedSearchLeavesNoResultsWindowForInformationAndTheToolbar()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim book As frmBook = Browse(main, 2, 0)
                   ' The code 12 is refused; Info must then still answer for the book's analogue
                   ' with its figures.
                   Search(book, "12")
                   Dim figures As String = Nothing
                   UI.Answer(Sub(f)
                                 figures = CType(f, frmInfo).TM.Text
                                 f.Close()
                             End Sub)
                   UI.Press(book.TBarBB, book.BtnInfo)
                   Assert.Equal("Общая площадь, м2: 4000", figures)
                   UI.Press(main.tBar, main.BtnBook)
                   Assert.True(book.Visible)
                   ' No results window may remain open after the refused search.
                   Assert.Empty(Application.OpenForms.OfType(Of frmBBFin)())
               End Sub)
    End Sub
    ''' <summary>A double click on a list's item: the item is selected, then the list's DoubleClick.</summary>
    Private Sub DoubleClick(ByVal list As ListView, ByVal item As Integer)
        ' The item is selected first, because the double-click handler acts on the selected item.
        list.Items(item).Selected = True
        UI.DoubleClick(list)
    End Sub

    ''' <summary>Whether the grid draws the column: a cell of it has a width and a click there hits it.</summary>
    Private Function Shown(ByVal grid As DataGrid, ByVal column As Integer) As Boolean
        ' A hidden column gives a cell with no width in row 0.
        Dim cell As Drawing.Rectangle = grid.GetCellBounds(0, column)
        ' A click at the cell's middle must hit the same column, which fails when the column has
        ' width but lies under another part of the grid.
        Return cell.Width > 0 AndAlso grid.HitTest(cell.X + cell.Width \ 2, cell.Y + cell.Height \ 2).Column = column
    End Function

    <Fact>
    Public Sub TotalColumnsShowAfterAnyOrderOfVisits()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim book As frmBook = Browse(main, 2, 0)
                   Assert.True(Shown(book.DgBB, 8))
                   ' Column 8 of the analogue's first row reads 9000.
                   Assert.Equal(9000.0, CDbl(book.DgBB(0, 8)))
                   ' Then down part 2 by double clicks on the list, as a user goes.
                   book.TreeBB.SelectedNode = book.TreeBB.Nodes(1)
                   ' Five double clicks on the first list item go five levels down from the part 2
                   ' root, one level each.
                   For i As Integer = 1 To 5
                       DoubleClick(book.ListBB, 0)
                   Next
                   ' The three columns read 4300, 1500 and 2800; 4300 equals 1500 plus 2800.
                   Assert.Equal({4300.0, 1500.0, 2800.0}, {8, 9, 10}.Select(Function(c) CDbl(book.DgBB(0, c))).ToArray())
                   Assert.All({8, 9, 10}, Sub(c) Assert.True(Shown(book.DgBB, c)))
               End Sub)
    End Sub

    <Fact>
    Public Sub DoubleClickUnderACollapsedNodeOpensTheChild()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim book As frmBook = Browse(main)
                   ' The root is collapsed before it is selected, so the double click must open a
                   ' child whose parent node is closed.
                   book.TreeBB.Nodes(0).Collapse()
                   book.TreeBB.SelectedNode = book.TreeBB.Nodes(0)
                   DoubleClick(book.ListBB, 1)
                   Assert.Equal("Бетонные работы", book.TreeBB.SelectedNode.Text)
                   Assert.Equal({"Фундаменты"}, book.ListBB.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
               End Sub)
    End Sub

    <Fact>
    Public Sub DoubleClickInTheSearchListUnderACollapsedNodeOpensTheChild()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim found As frmBBFin = Search(Browse(main), "", "ГРУНТ", "экскаватор")
                   ' The same collapsed-parent case, in the results window's tree and list.
                   found.TreeBBF.Nodes(0).Collapse()
                   found.TreeBBF.SelectedNode = found.TreeBBF.Nodes(0)
                   DoubleClick(found.ListBBF, 0)
                   Assert.Equal("Земляные работы", found.TreeBBF.SelectedNode.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub DoubleClickInTheListOpensTheChildAndTheBookStaysOne()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim book As frmBook = Browse(main, 0)
                   book.ListBB.Items(1).Selected = True
                   ' The form's ListBB_DoubleClick handler is run by name rather than through a
                   ' simulated double click.
                   UI.Handle(book, "ListBB_DoubleClick")
                   Assert.Equal("Бетонные работы", book.TreeBB.SelectedNode.Text)
                   Assert.Equal({"Фундаменты"}, book.ListBB.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
                   ' Pressing the book button again must reuse the open form, not make a second
                   ' one.
                   UI.Press(main.tBar, main.BtnBook)
                   Assert.Same(book, modPublicVar.frmBB)
                   Assert.Equal(1, Application.OpenForms.OfType(Of frmBook)().Count())
               End Sub)
    End Sub
End Class
