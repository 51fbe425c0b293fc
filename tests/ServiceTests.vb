''' <summary>
''' Checks the reference lists that open from the main menu in frmSpr, and the About window's region
''' line. Each list test passes UI.Answer a handler that receives the opened form and edits its grid
''' dg through clicks, keys and typed text, then presses BtnOk or closes the form. After the menu
''' click returns, SavedList reads the list's .x file under Est with the shared dsSpr schema. The
''' checks cover keys for new rows, refused deletes and values, deleting the last row, and new or
''' touched rows that must not change what is saved.
''' </summary>
Public Class ServiceTests
    ''' <summary>The service lists' data set as the file of the list named holds it.</summary>
    Private Function SavedList(ByVal name As String) As DataSet
        Dim ds As New DataSet
        ' The schema is read first so that the columns carry their declared types before the XML
        ' rows load. The assertions below compare typed values such as 6 and 2.5.
        ds.ReadXmlSchema("Est/dsSpr.xsd")
        ds.ReadXml("Est/" & name & ".x")
        Return ds
    End Function

    <Fact>
    Public Sub AboutShowsTheProgramsRegion()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim region As String = Nothing
                   UI.Answer(Sub(f)
                                 ' LReg is read and the window is closed inside the handler,
                                 ' before MenuAbout's click returns.
                                 region = CType(f, frmAbout).LReg.Text
                                 f.Close()
                             End Sub)
                   main.MenuAbout.PerformClick()
                   Assert.Equal("Регион РФ: 65 - Сахалинская область", region)
               End Sub)
    End Sub

    <Fact>
    Public Sub NewRowOfAListGetsTheNextKeyAndIsWrittenOnClosing()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   UI.Answer(Sub(f)
                                 Dim spr As frmSpr = CType(f, frmSpr)
                                 Dim rows As Integer = CType(spr.dg.DataSource, DataView).Count
                                 ' A row index equal to the view's Count is the empty new row
                                 ' under the last one.
                                 spr.dg.CurrentCell = New DataGridCell(rows, 1)
                                 ' DoEvents pumps pending messages, so the grid has moved to the
                                 ' new row before the cell is set.
                                 Application.DoEvents()
                                 spr.dg(rows, 1) = "Кровельные работы"
                                 spr.Close()
                             End Sub)
                   main.MenuRazd.PerformClick()
                   Dim ds As DataSet = SavedList("SprRazdel")
                   Dim added As DataRow = ds.Tables("SprRazdel").Rows.Cast(Of DataRow).Last()
                   ' The new row gets key 6, and the first row of the data set's sixth table holds
                   ' the same 6 in i.
                   Assert.Equal({CObj(6), "Кровельные работы"}, added.ItemArray)
                   Assert.Equal(6, ds.Tables(5).Rows(0)("i"))
               End Sub)
    End Sub

    <Fact>
    Public Sub VatAndCoefficientsOf2008CannotBeDeleted()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   For Each item As MenuItem In {main.MenuRezerv, main.MenuKoef}
                       UI.Answer(Sub(f)
                                     Dim spr As frmSpr = CType(f, frmSpr)
                                     Dim view As DataView = CType(spr.dg.DataSource, DataView)
                                     ' For the reserves list the last row is tried and for the
                                     ' coefficients the first. Each Delete must be refused with
                                     ' its own message, in this order.
                                     Dim row As Integer = If(item Is main.MenuRezerv, view.Count - 1, 0)
                                     spr.dg.Select(row)
                                     ' The Delete key is given to the grid through
                                     ' PreProcessMessage rather than typed.
                                     spr.dg.PreProcessMessage(New Message() With {.Msg = &H100, .WParam = New IntPtr(Keys.Delete)})
                                     spr.Close()
                                 End Sub)
                       item.PerformClick()
                   Next
                   Assert.Equal({"НДС удалять нельзя!", "Коэффициенты на 2008 г. удалять нельзя!"}, UI.Messages.ToArray())
               End Sub)
    End Sub

    <Fact>
    Public Sub WrongPercentIsRefusedAndAPointStandsForTheComma()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   UI.Answer(Sub(f)
                                 Dim spr As frmSpr = CType(f, frmSpr)
                                 UI.Click(spr.dg, 0, 2)
                                 ' The editor box of the VremPr column is reached through the
                                 ' SprVrem table style.
                                 Dim box As TextBox = CType(spr.dg.TableStyles("SprVrem").GridColumnStyles("VremPr"), DataGridTextBoxColumn).TextBox
                                 UI.Type(box, "abc")
                                 ' Leaving the cell with "abc" raises the one refusal message.
                                 ' "2.5" is then accepted and saved as 2.5, so a point is read
                                 ' like the comma the message allows.
                                 UI.Key(box, Keys.Tab)
                                 UI.Click(spr.dg, 0, 2)
                                 UI.Type(box, "2.5")
                                 spr.BtnOk.Focus()
                                 spr.BtnOk.PerformClick()
                             End Sub)
                   main.MenuVrem.PerformClick()
                   Assert.Equal({"Значение неверно." & vbCrLf & "Допускается использование символов '0123456789,'"}, UI.Messages.ToArray())
                   Dim ds As DataSet = SavedList("SprVrem")
                   Assert.Equal(2.5, CDbl(ds.Tables("SprVrem").Rows(0)("VremPr")))
               End Sub)
    End Sub

    <Fact>
    Public Sub DeletingTheLastRowOfAListLeavesNoRowBehind()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   UI.Answer(Sub(f)
                                 Dim spr As frmSpr = CType(f, frmSpr)
                                 Dim rows As Integer = CType(spr.dg.DataSource, DataView).Count
                                 ' A click on the last row's header selects it; then Delete and Ok.
                                 Dim header As Drawing.Rectangle = spr.dg.GetCellBounds(rows - 1, 1)
                                 ' An x of 5 falls in the row header. The y is the middle of the
                                 ' last row, taken from the bounds of that row's cell in column 1.
                                 UI.ClickAt(spr.dg, 5, header.Y + header.Height \ 2)
                                 ' Yes answers the delete confirmation that the key raises.
                                 UI.Answer(DialogResult.Yes)
                                 UI.Key(spr.dg, Keys.Delete)
                                 spr.BtnOk.Focus()
                                 spr.BtnOk.PerformClick()
                             End Sub)
                   main.MenuDop.PerformClick()
                   Dim ds As DataSet = SavedList("SprDop")
                   ' Only the first two entries remain in SprDop, so no empty row is saved in
                   ' place of the deleted one.
                   Assert.Equal({"Проектные и изыскательские работы", "Технический надзор"}, ds.Tables("SprDop").Rows.Cast(Of DataRow).Select(Function(r) CStr(r("NaimDop"))).ToArray())
               End Sub)
    End Sub

    <Fact>
    Public Sub ClickAfterARefusedValueKeepsTheClickedRowsOwnName()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim shown As String = Nothing
                   Dim held As Boolean
                   UI.Answer(Sub(f)
                                 Dim spr As frmSpr = CType(f, frmSpr)
                                 Dim percent As TextBox = CType(spr.dg.TableStyles("SprRezerv").GridColumnStyles("RezervPr"), DataGridTextBoxColumn).TextBox
                                 Dim name As TextBox = CType(spr.dg.TableStyles("SprRezerv").GridColumnStyles("NaimRezerv"), DataGridTextBoxColumn).TextBox
                                 UI.Click(spr.dg, 3, 1)
                                 ' Row 3 is the new row below the three saved reserves, and
                                 ' "Страхование" with 0,8 is added there.
                                 UI.Type(name, "Страхование")
                                 ' The key's character goes to the box that had the key, as Mono's message loop hands it on.
                                 UI.Key(name, Keys.Tab)
                                 UI.Type(name, vbTab)
                                 UI.Type(percent, "0,8")
                                 UI.Key(percent, Keys.Enter)
                                 UI.Click(spr.dg, 1, 2)
                                 ' A word typed into row 1's percent is refused when row 2 is
                                 ' pressed. There is exactly one message, the name box shows row
                                 ' 2's "НДС", and the grid no longer captures the mouse.
                                 UI.Type(percent, "ноль")
                                 UI.PressOn(spr.dg, 2, 1)
                                 shown = name.Text
                                 held = spr.dg.Capture
                                 spr.BtnOk.Focus()
                                 spr.BtnOk.PerformClick()
                             End Sub)
                   main.MenuRezerv.PerformClick()
                   Assert.Equal(1, UI.Messages.Count)
                   Assert.Equal("НДС", shown)
                   ' The message took the button's release: the grid holds the mouse no longer.
                   Assert.False(held)
                   Dim ds As DataSet = SavedList("SprRezerv")
                   ' The refused word leaves row 1 at 1,5, and the added row is saved after the
                   ' three others.
                   Assert.Equal({"Непредвиденные работы и затраты 2", "Зимнее удорожание 1,5", "НДС 18", "Страхование 0,8"}, ds.Tables("SprRezerv").Rows.Cast(Of DataRow).Select(Function(r) r("NaimRezerv") & " " & r("RezervPr")).ToArray())
               End Sub)
    End Sub

    <Fact>
    Public Sub HomeAndADigitInAListChangeNoRowsHiddenCode()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim ds As DataSet = SavedList("SprRezerv")
                   ' The hidden NomerRezerv codes are kept so they can be compared after the edit.
                   Dim codes As Object() = ds.Tables("SprRezerv").Rows.Cast(Of DataRow).Select(Function(r) r("NomerRezerv")).ToArray()
                   UI.Answer(Sub(f)
                                 Dim spr As frmSpr = CType(f, frmSpr)
                                 UI.Click(spr.dg, 1, 2)
                                 ' Home and then a 4 edit row 1's cell in column 2. The saved
                                 ' codes must still match those read before.
                                 UI.Key(spr.ActiveControl, Keys.Home)
                                 UI.Type(spr.ActiveControl, "4")
                                 UI.Click(spr.dg, 2, 1)
                                 spr.BtnOk.Focus()
                                 spr.BtnOk.PerformClick()
                             End Sub)
                   main.MenuRezerv.PerformClick()
                   ds = SavedList("SprRezerv")
                   Assert.Equal(codes, ds.Tables("SprRezerv").Rows.Cast(Of DataRow).Select(Function(r) r("NomerRezerv")).ToArray())
               End Sub)
    End Sub

    <Fact>
    Public Sub NewRowOfAListLeftWithNothingTypedIsNotSaved()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   ' The file's text is taken before the edit to show that nothing is written for
                   ' an untouched new row.
                   Dim before As String = File.ReadAllText("Est/SprKoef.x")
                   ' Tab moves from the new month to its coefficient, which shows "1.0" until something
                   ' is typed; the key's character goes to that cell's editor, as Mono hands it on.
                   UI.Answer(Sub(f)
                                 Dim spr As frmSpr = CType(f, frmSpr)
                                 Dim rows As Integer = CType(spr.dg.DataSource, DataView).Count
                                 ' The new row is clicked in column 0 and then left for row 0.
                                 ' SprKoef.x must stay exactly as it was.
                                 UI.Click(spr.dg, rows, 0)
                                 UI.Key(spr.ActiveControl, Keys.Tab)
                                 UI.Type(spr.ActiveControl, vbTab)
                                 UI.Click(spr.dg, 0, 1)
                                 spr.BtnOk.Focus()
                                 spr.BtnOk.PerformClick()
                             End Sub)
                   main.MenuKoef.PerformClick()
                   Assert.Equal(before, File.ReadAllText("Est/SprKoef.x"))
                   ' Home moves within the new row, which is dropped when left; a new row typed into
                   ' after a click on another of its cells is saved with the next code.
                   UI.Answer(Sub(f)
                                 Dim spr As frmSpr = CType(f, frmSpr)
                                 ' Row 3 is again the new row of the reserves list.
                                 UI.Click(spr.dg, 3, 2)
                                 UI.Key(spr.ActiveControl, Keys.Home)
                                 UI.Click(spr.dg, 1, 1)
                                 UI.Click(spr.dg, 3, 2)
                                 UI.Click(spr.dg, 3, 1)
                                 UI.Type(spr.ActiveControl, "Страхование")
                                 UI.Click(spr.dg, 0, 1)
                                 spr.BtnOk.Focus()
                                 spr.BtnOk.PerformClick()
                             End Sub)
                   main.MenuRezerv.PerformClick()
                   Dim ds As DataSet = SavedList("SprRezerv")
                   ' The added row gets 6 after the existing 4, so its code is not the largest one
                   ' present plus one.
                   Assert.Equal({"1 Непредвиденные работы и затраты", "2 Зимнее удорожание", "4 НДС", "6 Страхование"}, ds.Tables("SprRezerv").Rows.Cast(Of DataRow).Select(Function(r) r("NomerRezerv") & " " & r("NaimRezerv")).ToArray())
               End Sub)
    End Sub

End Class
