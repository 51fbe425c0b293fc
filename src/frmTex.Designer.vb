Partial Class frmTex
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TBar As System.Windows.Forms.ToolBar
    Friend WithEvents BtnVved As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents BtnShifr As System.Windows.Forms.ToolBarButton
    Friend WithEvents BtnSb As System.Windows.Forms.ToolBarButton
    Friend WithEvents ImTex As System.Windows.Forms.ImageList
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents BtnInf As System.Windows.Forms.ToolBarButton
    Friend WithEvents Web1 As System.Windows.Forms.WebBrowser
    Friend WithEvents ConStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mVved As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MShifr As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MSb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MInf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BtnPrint As System.Windows.Forms.ToolBarButton

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTex))
        Me.TBar = New System.Windows.Forms.ToolBar
        Me.BtnVved = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton
        Me.BtnShifr = New System.Windows.Forms.ToolBarButton
        Me.BtnSb = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton
        Me.BtnInf = New System.Windows.Forms.ToolBarButton
        Me.BtnPrint = New System.Windows.Forms.ToolBarButton
        Me.ImTex = New System.Windows.Forms.ImageList(Me.components)
        Me.Web1 = New System.Windows.Forms.WebBrowser
        Me.ConStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mVved = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.MShifr = New System.Windows.Forms.ToolStripMenuItem
        Me.MSb = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator
        Me.MInf = New System.Windows.Forms.ToolStripMenuItem
        Me.ConStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TBar
        '
        Me.TBar.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.TBar.AutoSize = False
        Me.TBar.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TBar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.BtnVved, Me.ToolBarButton1, Me.BtnShifr, Me.BtnSb, Me.ToolBarButton2, Me.BtnInf, Me.BtnPrint})
        Me.TBar.ButtonSize = New System.Drawing.Size(79, 24)
        Me.TBar.DropDownArrows = True
        Me.TBar.ImageList = Me.ImTex
        Me.TBar.Location = New System.Drawing.Point(0, 0)
        Me.TBar.Name = "TBar"
        Me.TBar.ShowToolTips = True
        Me.TBar.Size = New System.Drawing.Size(632, 30)
        Me.TBar.TabIndex = 0
        Me.TBar.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        '
        'BtnVved
        '
        Me.BtnVved.ImageIndex = 0
        Me.BtnVved.Name = "BtnVved"
        Me.BtnVved.Text = " Введение"
        Me.BtnVved.ToolTipText = "Введение в РСС-2004"
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.Name = "ToolBarButton1"
        Me.ToolBarButton1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'BtnShifr
        '
        Me.BtnShifr.ImageIndex = 1
        Me.BtnShifr.Name = "BtnShifr"
        Me.BtnShifr.Text = " Вид"
        Me.BtnShifr.ToolTipText = "Вид строительства"
        '
        'BtnSb
        '
        Me.BtnSb.ImageIndex = 4
        Me.BtnSb.Name = "BtnSb"
        Me.BtnSb.Text = " Раздел"
        Me.BtnSb.ToolTipText = "Раздел"
        '
        'ToolBarButton2
        '
        Me.ToolBarButton2.Name = "ToolBarButton2"
        Me.ToolBarButton2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'BtnInf
        '
        Me.BtnInf.ImageIndex = 5
        Me.BtnInf.Name = "BtnInf"
        Me.BtnInf.Text = "Часть 4"
        Me.BtnInf.ToolTipText = "Часть 4. Справочная информация"
        '
        'BtnPrint
        '
        Me.BtnPrint.ImageIndex = 6
        Me.BtnPrint.Name = "BtnPrint"
        Me.BtnPrint.Text = "Печать"
        Me.BtnPrint.ToolTipText = "Печать"
        '
        'ImTex
        '
        Me.ImTex.ImageStream = CType(resources.GetObject("ImTex.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImTex.TransparentColor = System.Drawing.Color.Transparent
        Me.ImTex.Images.SetKeyName(0, "")
        Me.ImTex.Images.SetKeyName(1, "")
        Me.ImTex.Images.SetKeyName(2, "")
        Me.ImTex.Images.SetKeyName(3, "")
        Me.ImTex.Images.SetKeyName(4, "")
        Me.ImTex.Images.SetKeyName(5, "")
        Me.ImTex.Images.SetKeyName(6, "")
        '
        'Web1
        '
        Me.Web1.ContextMenuStrip = Me.ConStrip1
        Me.Web1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Web1.IsWebBrowserContextMenuEnabled = False
        Me.Web1.Location = New System.Drawing.Point(0, 30)
        Me.Web1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.Web1.Name = "Web1"
        Me.Web1.Size = New System.Drawing.Size(632, 423)
        Me.Web1.TabIndex = 2
        Me.Web1.WebBrowserShortcutsEnabled = False
        '
        'ConStrip1
        '
        Me.ConStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mVved, Me.ToolStripMenuItem1, Me.MShifr, Me.MSb, Me.ToolStripMenuItem2, Me.MInf})
        Me.ConStrip1.Name = "ConStrip1"
        Me.ConStrip1.Size = New System.Drawing.Size(258, 104)
        '
        'mVved
        '
        Me.mVved.Name = "mVved"
        Me.mVved.Size = New System.Drawing.Size(257, 22)
        Me.mVved.Text = "Введение"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(254, 6)
        '
        'MShifr
        '
        Me.MShifr.Name = "MShifr"
        Me.MShifr.Size = New System.Drawing.Size(257, 22)
        Me.MShifr.Text = "Вид"
        '
        'MSb
        '
        Me.MSb.Name = "MSb"
        Me.MSb.Size = New System.Drawing.Size(257, 22)
        Me.MSb.Text = "Раздел"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(254, 6)
        '
        'MInf
        '
        Me.MInf.Name = "MInf"
        Me.MInf.Size = New System.Drawing.Size(257, 22)
        Me.MInf.Text = "Часть 4. Справочная информация"
        '
        'frmTex
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(632, 453)
        Me.Controls.Add(Me.Web1)
        Me.Controls.Add(Me.TBar)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmTex"
        Me.Text = " Техническая часть"
        Me.ConStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
