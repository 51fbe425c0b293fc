' Runs a dialog that creates a folder, an object or an estimate under the node selected in
' frmM.TreeDB and hands the new TreeNode back through ResultValue. On load it finds the enclosing
' "P" folder and passes its info.x, with dsFolder, to EncryptXml, along with a second dataset for
' SprKoef.x. The radio handler uses the sorted view of dsFolder to propose the next number. On OK,
' a row is added to dsFolder, info.x is written again through CryptXml, and a per-item file is
' written beside it.
Imports System.IO
Public Class frmIns

    ''' <summary>
    ''' Holds the TreeNode built on OK; it stays Nothing on cancel or rejection.
    ''' </summary>
    Private moResultValue As Object
    Public Property ResultValue() As Object
        Get
            ResultValue = moResultValue
        End Get
        Set(ByVal Value As Object)
            moResultValue = Value
        End Set
    End Property
    Dim dsFolder As New DataSet
    Dim dsSpr As New DataSet
    ''' <summary>
    ''' View over the dsFolder table sorted by Tip, then Nomer descending, so after a Tip filter the
    ''' first row has the largest number.
    ''' </summary>
    Dim dv As DataView
    Dim dr As DataRow
    Dim selnode As TreeNode
    ''' <summary>
    ''' Name of the folder the new item goes into, taken from the tree in Load; when a folder is
    ''' created it becomes the new folder's name.
    ''' </summary>
    Dim newfolder As String
    ''' <summary>
    ''' Lower bound for the latest month found in dsSpr table 3; it becomes the DT1/DT2 MaxDate.
    ''' </summary>
    Dim tekdate As Date = "#01.01.2008#"

    Private Sub BtnEscIns_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnEscIns.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Builds the node for the checked kind, writes its files and ends with OK. Some cases return
    ''' No instead: a non-folder under the "Корзина" folder, a non-folder under a node whose tag
    ''' starts with "x", or a folder named "Корзина". The form is hidden rather than closed in every
    ''' case.
    ''' </summary>
    Private Sub BtnOkIns_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOkIns.Click
        Dim newnode As New TreeNode
        newnode.Text = TNaim.Text
        If selnode.Tag = "P" And selnode.Text = "Корзина" And Not rbP.Checked Then
            DialogResult = Windows.Forms.DialogResult.No
            Me.Hide()
            Exit Sub
        End If
        If Mid(selnode.Tag, 1, 1) = "x" And Not rbP.Checked Then
            DialogResult = Windows.Forms.DialogResult.No
            Me.Hide()
            Exit Sub
        End If
        If rbP.Checked And TNaim.Text = "Корзина" Then
            DialogResult = Windows.Forms.DialogResult.No
            Me.Hide()
            Exit Sub
        End If
        If rbP.Checked And TNaim.Text <> "Корзина" Then
            If TNaim.Text = "" Then newnode.Text = "Новая папка"
            newfolder = newnode.Text
            Dim n As Short = 1
            Try
                ' Suffixes are appended to the already-suffixed name: if "Новая папка" and "Новая
                ' папка1" both exist, the result is "Новая папка12".
                Do While Directory.Exists(fPath & "\" & newfolder)
                    newfolder = newfolder + n.ToString
                    n = n + 1
                Loop
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
            End Try
            Directory.CreateDirectory(fPath & "\" & newfolder)
            SetAttr(fPath & "\" & newfolder, FileAttribute.Hidden)
            ' Clears the rows loaded from the parent folder, so the new folder's info.x is written
            ' from an empty table that keeps the schema.
            dsFolder.Clear()
            CryptXml(dsFolder, fPath & "\" & newfolder & "\info.x")
            newnode.Text = newfolder
            newnode.Tag = "P"
            newnode.ImageIndex = 0
            newnode.SelectedImageIndex = 0
            '
        ElseIf rbOb.Checked Then
            If TNaim.Text = "" Then newnode.Text = "Новый объект"
            If TNomm.Text = "" Then TNomm.Text = "без номера"
            Dim num As Short
            If TNomer.Text = "" Then
                num = 1
            Else
                num = CShort(TNomer.Text)
            End If
            Try
                ' Starts from the proposed number and steps up until no file with that number
                ' exists in the folder; for example, 3 becomes 4 when 3.O is already there.
                Do While File.Exists(fPath & "\" & newfolder & "\" & num.ToString & ".O")
                    num += 1
                Loop
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
            End Try

            ' The folder's index row mirrors the item: Tip 1 marks an object, and SS/FS store the
            ' months as "y" (year-month) strings.
            dr = dsFolder.Tables(0).NewRow
            dr("Folder") = newfolder
            dr("Nomer") = num
            dr("Ext") = 0
            dr("Tip") = 1
            dr("Vid") = 0
            dr("SS") = DT1.Value.ToString("y")
            dr("FS") = DT2.Value.ToString("y")
            dr("Naim") = newnode.Text.ToString : dr("Nomm") = TNomm.Text
            dr("R") = Val(RFreg) : dr("G") = 2008
            dsFolder.Tables(0).Rows.Add(dr)

            CryptXml(dsFolder, fPath & "\" & newfolder & "\info.x")

            ' Loads only a schema, so the object file holds just this one header row.
            Dim dsOsm As New DataSet
            dsOsm.ReadXmlSchema(fPath & "\dsOsm.xsd")
            dr = dsOsm.Tables(0).NewRow : dr("Nomer") = TNomm.Text
            dr("Naim") = newnode.Text.ToString
            dr("SS") = DT1.Value.ToString("y") : dr("FS") = DT2.Value.ToString("y")
            dr("R") = Val(RFreg) : dr("G") = 2008
            dsOsm.Tables(0).Rows.Add(dr)

            CryptXml(dsOsm, fPath & "\" & newfolder & "\" & num.ToString & ".O")
            newnode.Tag = "O" & num.ToString
            newnode.ImageIndex = 1
            newnode.SelectedImageIndex = 1

        ElseIf rbLs.Checked Then
            If TNaim.Text = "" Then newnode.Text = "Новая смета"
            If TNomm.Text = "" Then TNomm.Text = "без номера"
            Dim num As Short
            If TNomer.Text = "" Then
                num = 1
            Else
                num = CShort(TNomer.Text)
            End If
            Try
                Do While File.Exists(fPath & "\" & newfolder & "\" & num.ToString & ".0")
                    num += 1
                Loop
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
            End Try
            Dim k1, k2 As Single
            k1 = 1.0 : k2 = 1.0
            ' Looks up the month coefficients by matching the "mes" column against the same "y"
            ' strings; an unmatched month keeps 1.0.
            For Each dr In dsSpr.Tables(3).Rows
                If dr("mes") = DT1.Value.ToString("y") Then k1 = dr("koef")
                If dr("mes") = DT2.Value.ToString("y") Then k2 = dr("koef")
            Next

            dr = dsFolder.Tables(0).NewRow
            dr("Folder") = newfolder
            dr("Nomer") = num
            dr("Ext") = 0
            dr("Tip") = 0
            dr("Vid") = VidLsm.SelectedIndex
            dr("SS") = DT1.Value.ToString("y")
            dr("FS") = DT2.Value.ToString("y")
            dr("S1") = 0 : dr("S2") = 0 : dr("S3") = 0
            dr("Naim") = newnode.Text.ToString : dr("Nomm") = TNomm.Text
            dr("R") = Val(RFreg) : dr("G") = 2008
            dsFolder.Tables(0).Rows.Add(dr)
            CryptXml(dsFolder, fPath & "\" & newfolder & "\info.x")

            Dim di As New DataSet
            di.ReadXmlSchema(fPath & "\dsLsm.xsd")
            dr = di.Tables(0).NewRow : dr("Nomer") = TNomm.Text
            dr("Naim") = newnode.Text.ToString
            dr("SS") = DT1.Value.ToString("y") : dr("FS") = DT2.Value.ToString("y")
            dr("Vid") = VidLsm.SelectedIndex
            dr("S1") = 0 : dr("S2") = 0 : dr("S3") = 0
            dr("R") = Val(RFreg) : dr("G") = 2008
            di.Tables(0).Rows.Add(dr)

            ' Every new estimate starts with a placeholder "Отсутствует" row in dn and one section
            ' in rr.
            dr = di.Tables("dn").NewRow : dr("kk") = 0
            dr("kn") = 1 : dr("k") = 0 : dr("n") = "Отсутствует"
            dr("pr") = 0 : dr("s") = 0
            di.Tables("dn").Rows.Add(dr)

            dr = di.Tables("rr").NewRow : dr("R") = 1
            dr("Rn") = "Новый раздел" : dr("SS") = DT1.Value.ToString("y")
            dr("FS") = DT2.Value.ToString("y")
            ' The section index is the mean of the two month coefficients, rounded to 3 places:
            ' 1.1 and 1.2 give 1.15.
            dr("i") = Math.Round((k1 + k2) / 2, 3)
            dr("kr") = 1
            di.Tables("rr").Rows.Add(dr)
            CryptXml(di, fPath & "\" & newfolder & "\" & num.ToString & ".0")
            newnode.Tag = "L" & num.ToString
            newnode.ImageIndex = 2
            newnode.SelectedImageIndex = 2

        End If
        DialogResult = Windows.Forms.DialogResult.OK
        ResultValue = newnode
        Me.Hide()
    End Sub

    Private Sub frmIns_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Everything below depends on the tree's selection, so the dialog needs a node selected
        ' before it is shown.
        selnode = frmM.TreeDB.SelectedNode

        ' Schemas are read before EncryptXml is called, so the datasets already have their tables
        ' and columns.
        dsFolder.ReadXmlSchema(fPath & "\dsFol.xsd")
        dsSpr.ReadXmlSchema(fPath & "\dsSpr.xsd")

        ' Walks up to two levels to the nearest node tagged "P", so a folder, its child or its
        ' grandchild all resolve to the same folder.
        If selnode.Tag = "P" Then
            newfolder = selnode.Text
        ElseIf selnode.Parent.Tag = "P" Then
            newfolder = selnode.Parent.Text
        ElseIf selnode.Parent.Parent.Tag = "P" Then
            newfolder = selnode.Parent.Parent.Text

        End If
        EncryptXml(dsFolder, fPath & "\" & newfolder & "\info.x")

        dv = dsFolder.Tables(0).DefaultView
        dv.Sort = "Tip,Nomer Desc"

        EncryptXml(dsSpr, fPath & "\SprKoef.x")

        For Each dr In dsSpr.Tables(3).Rows
            ' Keeps the latest "mes" date across all rows.
            tekdate = IIf(tekdate > CDate(dr("mes")), tekdate, CDate(dr("mes")))
        Next
        ' Moves to the month's last day if tekdate is the 1st: 01.03.2008 plus 31−1 days gives
        ' 31.03.2008.
        tekdate = tekdate.AddDays(DateTime.DaysInMonth(tekdate.Year, tekdate.Month) - 1)
        DT1.MaxDate = tekdate : DT2.MaxDate = tekdate
        ' Set last because it fires rbP_CheckedChanged, which uses dv.
        rbLs.Checked = True
    End Sub

    ''' <summary>
    ''' One handler for all three buttons enables the fields that apply to the checked kind and
    ''' proposes defaults.
    ''' </summary>
    Private Sub rbP_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbP.CheckedChanged, rbOb.CheckedChanged, rbLs.CheckedChanged
        Dim ma As Short
        If rbP.Checked Then
            DT1.Enabled = False
            DT2.Enabled = False
            TNomm.Enabled = False
            VidLsm.Enabled = False
            TNaim.Text = "Новая папка"
            '================================================
        ElseIf rbOb.Checked Then
            DT1.Enabled = True
            DT2.Enabled = True
            TNomm.Enabled = True
            VidLsm.Enabled = False
            TNaim.Text = "Новый объект"
            '================================================
            DT1.Value = "01.01.2008"
            DT2.Value = "31.01.2008"
            ' Object dates are reset and then locked.
            DT1.Enabled = False : DT2.Enabled = False
            dv.RowFilter = "Tip=1"
            If dv.Count > 0 Then
                ' With objects numbered 1, 2 and 5, the first filtered row is 5, so 6 is proposed.
                ma = dv.Item(0).Item("Nomer") + 1
                TNomer.Text = ma
            Else
                TNomer.Text = 1
            End If
            '================================================

        ElseIf rbLs.Checked Then
            DT1.Enabled = True
            DT2.Enabled = True
            TNomm.Enabled = True
            VidLsm.Enabled = True
            TNaim.Text = "Новая смета"
            '================================================
            DT1.Value = "01.01.2008"
            DT2.Value = "31.01.2008"
            VidLsm.SelectedIndex = 0
            dv.RowFilter = "Tip=0"
            If dv.Count > 0 Then
                ma = dv.Item(0).Item("Nomer") + 1
                TNomer.Text = ma
            Else
                TNomer.Text = 1
            End If
            '================================================
        End If
    End Sub

    ''' <summary>
    ''' These two handlers keep DT1 no later than DT2, whichever one is changed.
    ''' </summary>
    Private Sub DT1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DT1.ValueChanged
        If DT1.Value > DT2.Value Then
            DT2.Value = DT1.Value
        End If
    End Sub

    Private Sub DT2_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DT2.ValueChanged
        If DT2.Value < DT1.Value Then
            DT1.Value = DT2.Value
        End If
    End Sub
End Class
