' Builds and shows a Stimulsoft report over a copy of the main form's dataset, and separately
' adjusts rows of a data table in place according to the table's name. When the dataset's first
' table is not named Lsm, ShowStiReport first calls LoadData, which condenses the dn table into
' one summary row per (k, n) group for each kk value of 0, 1 and 2. ShowStiReport then swaps that
' summary in for the original dn in the copy. The form-level dt and dv fields carry the summary
' from LoadData to ShowStiReport, so LoadData must run before the swap. MSmNewR_Click in the
' second class works independently of the report path.
Option Strict Off
Option Explicit On 
Imports stimulsoft.report
''' <summary>
''' Form that shows one of two Stimulsoft reports, taking its data and header values from frmM.
''' </summary>
Public Class frmPrintStiReport

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Shared between LoadData, which fills dt and reuses dv for each kk pass, and ShowStiReport,
    ''' which adds dt to the report's dataset; each LoadData call replaces dt with a new table.
    ''' </summary>
    Dim dt As DataTable, dv As DataView

    ''' <summary>
    ''' Reads frmM.mdsSm's dn table three times, once for each kk value 0, 1 and 2, keeping only
    ''' rows with s &gt; 0. Each run of rows sharing k and n becomes one output row whose s0, s1 and
    ''' s2 hold the s totals split by v. Sorting by k,n makes equal keys adjacent, so a change of
    ''' key marks the end of a group.
    ''' </summary>
    Private Sub LoadData()
        Try
            Dim dc As DataColumn, drNew As DataRow
            Dim i As Integer, Nn As Integer
            Dim s0 As Long, s1 As Long, s2 As Long
            dt = New DataTable
            dc = New DataColumn
            dc.ColumnName = "kk"
            dc.DataType = System.Type.GetType("System.Int16")
            dt.Columns.Add(dc)
            dc = New DataColumn
            dc.ColumnName = "kn"
            dc.DataType = System.Type.GetType("System.Int16")
            dt.Columns.Add(dc)
            dc = New DataColumn
            dc.ColumnName = "k"
            dc.DataType = System.Type.GetType("System.Int16")
            dt.Columns.Add(dc)
            dc = New DataColumn
            dc.ColumnName = "n"
            dc.DataType = System.Type.GetType("System.String")
            dt.Columns.Add(dc)
            dc = New DataColumn
            dc.ColumnName = "s0"
            dc.DataType = System.Type.GetType("System.Int64")
            ' Zero defaults leave s2 at 0 on the kk 0 and kk 1 rows, which never set it.
            dc.DefaultValue = 0
            dt.Columns.Add(dc)
            dc = New DataColumn
            dc.ColumnName = "s1"
            dc.DataType = System.Type.GetType("System.Int64")
            dc.DefaultValue = 0
            dt.Columns.Add(dc)
            dc = New DataColumn
            dc.ColumnName = "s2"
            dc.DataType = System.Type.GetType("System.Int64")
            dc.DefaultValue = 0
            dt.Columns.Add(dc)
            ' The name matches the source table so the report, bound to dn, reads this summary
            ' once ShowStiReport swaps it in.
            dt.TableName = "dn"

            dv = New DataView(frmM.mdsSm.Tables("dn"))
            dv.RowFilter = "kk=0 and s>0"
            dv.Sort = "k,n"
            ' kkOld = -1 marks that no group has started yet; nnOld is a String, so under Option
            ' Strict Off the -1 becomes "-1", and the first row overwrites it.
            Dim kkOld As Integer = -1, nnOld As String = -1

            Nn = 1
            ' Example: sorted rows (k 1, n a, v 0, s 5), (1, a, v 1, s 3), (1, a, v 10, s 2), (2,
            ' b, v 1, s 4) build s0 5, then s1 3, then s0 7. The key change at the fourth row
            ' writes kn 1 with s0 7 and s1 3, then restarts with s0 0 and s1 4. Because that row
            ' is also the last, it writes kn 2 with s0 0 and s1 4. An empty view writes no rows.
            For i = 0 To dv.Count - 1
                ' Runs only on the first row: it starts the first group with zero totals, so the
                ' comparison below finds no change and the row's s is added in the Else branch.
                If kkOld = -1 Then
                    kkOld = dv(i)("k")
                    nnOld = dv(i)("n")
                    s0 = 0
                    s1 = 0
                End If
                ' A new key closes the previous group. Its totals are written with the running
                ' number Nn, and the totals then restart from this row's s alone.
                If kkOld <> dv(i)("k") Or nnOld <> dv(i)("n") Then
                    drNew = dt.NewRow
                    drNew("kn") = Nn
                    drNew("kk") = 0
                    drNew("k") = kkOld
                    drNew("n") = nnOld
                    drNew("s0") = s0
                    drNew("s1") = s1
                    dt.Rows.Add(drNew)

                    kkOld = dv(i)("k")
                    nnOld = dv(i)("n")
                    ' v 0 or 10 goes to s0 and v 1 or 11 goes to s1; any other v contributes
                    ' nothing.
                    If dv(i)("v") = 0 Or dv(i)("v") = 10 Then
                        s0 = dv(i)("s")
                        s1 = 0
                    ElseIf dv(i)("v") = 1 Or dv(i)("v") = 11 Then
                        s0 = 0
                        s1 = dv(i)("s")
                    Else
                        s0 = 0
                        s1 = 0
                    End If
                    Nn = Nn + 1
                Else
                    If dv(i)("v") = 0 Or dv(i)("v") = 10 Then
                        s0 = s0 + dv(i)("s")
                    ElseIf dv(i)("v") = 1 Or dv(i)("v") = 11 Then
                        s1 = s1 + dv(i)("s")
                    End If
                End If
                ' The last row has no following key change, so the open group is written here
                ' whether it began on this row or earlier. The resets after it have no effect
                ' because the loop ends.
                If i = dv.Count - 1 Then
                    drNew = dt.NewRow
                    drNew("kk") = 0
                    drNew("kn") = Nn
                    drNew("k") = kkOld
                    drNew("n") = nnOld
                    drNew("s0") = s0
                    drNew("s1") = s1
                    dt.Rows.Add(drNew)

                    kkOld = dv(i)("k")
                    nnOld = dv(i)("n")
                    If dv(i)("v") = 0 Or dv(i)("v") = 10 Then
                        s0 = dv(i)("s")
                        s1 = 0
                    ElseIf dv(i)("v") = 1 Or dv(i)("v") = 11 Then
                        s0 = 0
                        s1 = dv(i)("s")
                    End If
                End If
            Next

            ' Second pass for kk = 1 uses the same grouping; kn numbering restarts at 1, and
            ' resetting kkOld makes the first row start a fresh group.
            dv = New DataView(frmM.mdsSm.Tables("dn"))
            dv.RowFilter = "kk=1 and s>0"
            dv.Sort = "k,n"
            kkOld = -1
            Nn = 1
            For i = 0 To dv.Count - 1
                If kkOld = -1 Then
                    kkOld = dv(i)("k")
                    nnOld = dv(i)("n")
                    s0 = 0
                    s1 = 0
                End If
                If kkOld <> dv(i)("k") Or nnOld <> dv(i)("n") Then
                    drNew = dt.NewRow
                    drNew("kk") = 1
                    drNew("kn") = Nn
                    drNew("k") = kkOld
                    drNew("n") = nnOld
                    drNew("s0") = s0
                    drNew("s1") = s1
                    dt.Rows.Add(drNew)

                    kkOld = dv(i)("k")
                    nnOld = dv(i)("n")
                    If dv(i)("v") = 0 Or dv(i)("v") = 10 Then
                        s0 = dv(i)("s")
                        s1 = 0
                    ElseIf dv(i)("v") = 1 Or dv(i)("v") = 11 Then
                        s0 = 0
                        s1 = dv(i)("s")
                    Else
                        s0 = 0
                        s1 = 0
                    End If
                    Nn = Nn + 1
                Else
                    If dv(i)("v") = 0 Or dv(i)("v") = 10 Then
                        s0 = s0 + dv(i)("s")
                    ElseIf dv(i)("v") = 1 Or dv(i)("v") = 11 Then
                        s1 = s1 + dv(i)("s")
                    End If
                End If
                If i = dv.Count - 1 Then
                    drNew = dt.NewRow
                    drNew("kk") = 1
                    drNew("kn") = Nn
                    drNew("k") = kkOld
                    drNew("n") = nnOld
                    drNew("s0") = s0
                    drNew("s1") = s1
                    dt.Rows.Add(drNew)

                    kkOld = dv(i)("k")
                    nnOld = dv(i)("n")
                    If dv(i)("v") = 0 Or dv(i)("v") = 10 Then
                        s0 = dv(i)("s")
                        s1 = 0
                    ElseIf dv(i)("v") = 1 Or dv(i)("v") = 11 Then
                        s0 = 0
                        s1 = dv(i)("s")
                    End If
                End If
            Next

            ' Third pass for kk = 2 also totals v 2 or 12 into s2, and it is the only pass that
            ' writes s2.
            dv = New DataView(frmM.mdsSm.Tables("dn"))
            dv.RowFilter = "kk=2 and s>0"
            dv.Sort = "k,n"
            kkOld = -1
            Nn = 1
            For i = 0 To dv.Count - 1
                If kkOld = -1 Then
                    kkOld = dv(i)("k")
                    nnOld = dv(i)("n")
                    s0 = 0
                    s1 = 0
                    s2 = 0
                End If
                If kkOld <> dv(i)("k") Or nnOld <> dv(i)("n") Then
                    drNew = dt.NewRow
                    drNew("kk") = 2
                    drNew("kn") = Nn
                    drNew("k") = kkOld
                    drNew("n") = nnOld
                    drNew("s0") = s0
                    drNew("s1") = s1
                    drNew("s2") = s2
                    dt.Rows.Add(drNew)

                    kkOld = dv(i)("k")
                    nnOld = dv(i)("n")
                    If dv(i)("v") = 0 Or dv(i)("v") = 10 Then
                        s0 = dv(i)("s")
                        s1 = 0
                        s2 = 0
                    ElseIf dv(i)("v") = 1 Or dv(i)("v") = 11 Then
                        s0 = 0
                        s1 = dv(i)("s")
                        s2 = 0
                    ElseIf dv(i)("v") = 2 Or dv(i)("v") = 12 Then
                        s0 = 0
                        s1 = 0
                        s2 = dv(i)("s")
                    End If
                    Nn = Nn + 1
                Else
                    If dv(i)("v") = 0 Or dv(i)("v") = 10 Then
                        s0 = s0 + dv(i)("s")
                    ElseIf dv(i)("v") = 1 Or dv(i)("v") = 11 Then
                        s1 = s1 + dv(i)("s")
                    ElseIf dv(i)("v") = 2 Or dv(i)("v") = 12 Then
                        s2 = s2 + dv(i)("s")
                    End If
                End If
                If i = dv.Count - 1 Then
                    drNew = dt.NewRow
                    drNew("kk") = 2
                    drNew("kn") = Nn
                    drNew("k") = kkOld
                    drNew("n") = nnOld
                    drNew("s0") = s0
                    drNew("s1") = s1
                    drNew("s2") = s2
                    dt.Rows.Add(drNew)

                    kkOld = dv(i)("k")
                    nnOld = dv(i)("n")
                    If dv(i)("v") = 0 Or dv(i)("v") = 10 Then
                        s0 = dv(i)("s")
                        s1 = 0
                        s2 = 0
                    ElseIf dv(i)("v") = 1 Or dv(i)("v") = 11 Then
                        s0 = 0
                        s1 = dv(i)("s")
                        s2 = 0
                    ElseIf dv(i)("v") = 2 Or dv(i)("v") = 12 Then
                        s0 = 0
                        s1 = 0
                        s2 = dv(i)("s")
                    End If
                End If
            Next

        Catch ex As Exception
            ' Any exception in the passes ends LoadData with an error message box; rows already
            ' added stay in dt.
            MessageBox.Show("Произошла ошибка." & vbLf & "Данные отсутствуют.", "Подключение к данным", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Chooses the report by the name of the dataset's first table: Lsm uses StiReport1 with four
    ''' header texts, and any other name uses StiRepOsm with the summary from LoadData. Both
    ''' branches read Rows(0) of the first table, so an empty first table throws here.
    ''' </summary>
    Public Sub ShowStiReport()
        Dim mds As DataSet, stiVal As Stimulsoft.Report.Components.StiText
        Dim stiPr As Stimulsoft.Report.Render.StiPreviewConfigService
        ' The report gets a copy, so swapping dn below leaves frmM.mdsSm unchanged for LoadData
        ' and later calls. AcceptChanges marks the copied rows as unchanged.
        mds = frmM.mdsSm.Copy
        mds.AcceptChanges()
        ' These preview buttons are switched off through the global Stimulsoft preview
        ' configuration service, not on a single report object.
        stiPr = TryCast(Stimulsoft.Report.StiConfig.Services.GetService(GetType(Stimulsoft.Report.Render.StiPreviewConfigService)), Stimulsoft.Report.Render.StiPreviewConfigService)
        With stiPr
            .PageNewEnabled = False
            .SendEMailEnabled = False
            .PageDesignEnabled = False
            .PageDeleteEnabled = False
            .OpenEnabled = False
            .SaveEnabled = False
        End With
        If mds.Tables(0).TableName = "Lsm" Then
            With StiReport1
                .RegData(mds)
                StiConfig.LoadLocalization("ru.xml")
                ' Each named text component is looked up in the report and its text is
                ' overwritten. Option Strict Off lets the returned component be assigned to the
                ' StiText variable without a cast.
                stiVal = .GetComponents("VerRss")
                stiVal.Text = "РСС-" & mds.Tables(0).Rows(0)("G").ToString
                stiVal = .GetComponents("Region")
                stiVal.Text = "Регион РФ: " & frmM.RegSm.Text
                stiVal = .GetComponents("NameOb")
                stiVal.Text = "Наименование объекта: " & NaimObject
                stiVal = .GetComponents("VidSm")
                stiVal.Text = "Вид сметы: " & frmM.Vid.Text
                ' The report name is cut to the first 100 characters of naim in the first row.
                .ReportName = Strings.Left(mds.Tables(0).Rows(0)("naim"), 100)
                .Show()
                ' The form is hidden, not closed, once the report is shown.
                Me.Visible = False
            End With
        Else
            With StiRepOsm
                LoadData()
                ' dn must be removed before the summary, also named dn, is added, since a DataSet
                ' cannot hold two tables with the same name.
                mds.Tables.Remove("dn")
                mds.Tables.Add(dt)
                .RegData(mds)
                StiConfig.LoadLocalization("ru.xml")
                stiVal = .GetComponents("Region")
                stiVal.Text = "Регион РФ: " & frmM.RegOsm.Text
                .ReportName = Strings.Left(mds.Tables(0).Rows(0)("naim"), 100)
                .Show()
                Me.Visible = False
            End With
        End If

    End Sub

End Class

Public Class frmRepeatCall
    Public Sub New(ByVal bpath As String)
        Dim StrSql As String = "Select"
    End Sub

    ''' <summary>
    ''' Walks every row of dt and changes it in place according to the table's name; tables with any
    ''' other name are left untouched. Rows are edited directly, so the caller sees the changes even
    ''' though dt itself is never reassigned.
    ''' </summary>
    Public Sub MSmNewR_Click(ByRef dt As DataTable, ByVal kod As String)
        Dim s1 As String, s2 As String
        Dim cnt As Integer
        Dim Rw As DataRow
        For cnt = 0 To dt.Rows.Count - 1
            Rw = dt.Rows(cnt)
            If dt.TableName = "obosn" Then
                ' CInt rounds each value to an integer before adding, and throws for values that
                ' cannot convert, such as DBNull.
                Rw("itogo") = CInt(Rw("rab")) + CInt(Rw("mat"))
            ElseIf dt.TableName = "poprav_analog" Then
                ' Keeps characters 1-8 and 11-12 of obosn (Mid is 1-based), drops characters 9-10
                ' and anything after 12, and puts kod and a slash between the two parts. Example:
                ' "12345678ab34" with kod "K" becomes "12345678K/34".
                s1 = Mid(Rw("obosn"), 1, 8)
                s2 = Mid(Rw("obosn"), 11, 2)
                Rw("obosn") = s1 & kod & "/" & s2
            End If
        Next
    End Sub
End Class
