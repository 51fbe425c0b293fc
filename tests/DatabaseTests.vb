''' <summary>
''' Checks the program's data layer against its database file. One test reads the region list that
''' frmMain binds to Reg. The other sends SQL, written the way the forms write it, through the data
''' adapter type the forms use, and checks the rows returned.
''' </summary>
Public Class DatabaseTests
    Private Function Query(ByVal sql As String) As DataTable
        Dim dt As New DataTable
        ' The stand-in compiled into the program, as the program's forms see it.
        Dim adapter As Type = GetType(frmMain).Assembly.GetType("System.Data.OleDb.OleDbDataAdapter")
        ' The adapter is built by reflection and held as Object, so Fill is bound at run time; it
        ' opens the database at modPublicVar.rssPath through the Jet provider.
        Dim da As Object = Activator.CreateInstance(adapter, sql, "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & modPublicVar.rssPath)
        da.Fill(dt)
        Return dt
    End Function

    <Fact>
    Public Sub RegionsListHoldsUnknownAndTheProgramsRegionSelected()
        UI.Run(Sub()
                   Dim main As frmMain = UI.NewMain()
                   Dim names As String() = CType(main.Reg.DataSource, DataView).Cast(Of DataRowView).Select(Function(r) r("name").ToString).ToArray()
                   ' Index 0 must be the unknown entry, and Reg.Text shows the region the form
                   ' selects on start.
                   Assert.Equal("0 - неизвестен", names(0))
                   Assert.Contains("65 - Сахалинская область", names)
                   Assert.Equal("65 - Сахалинская область", main.Reg.Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub JetSyntaxReturnsTheRowsJetWould()
        UI.Run(Sub()
                   UI.NewMain()
                   ' frmBook writes a number run into the next keyword.
                   Dim dt As DataTable = Query("Select nomer as kkey,n_nomer as txt from structura where part=1 and shifr=2and nomer=1 group by nomer,n_nomer")
                   ' Single also fails if the grouped query returns more than one row.
                   Assert.Equal("Фундаменты", dt.Rows.Cast(Of DataRow).Single()("txt"))
                   ' LIKE ignores case, Cyrillic included; & joins strings.
                   dt = Query("Select distinct sl & '!' as w from slova where sl like '%ГРУН%'")
                   Assert.Equal("грунт!", dt.Rows.Cast(Of DataRow).Single()("w"))
               End Sub)
    End Sub
End Class
