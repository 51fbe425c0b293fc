<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmChange
    Inherits System.Windows.Forms.Form

    'Form переопредел€ет метод Dispose дл€ очистки списка компонентов.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    '–ебуетс€ дл€ конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'ѕ–ее«ƒ«јѕ”— јтс€ ѕќƒѕ–ќ√–јћћќ….
    'ћќ∆≈“ » —ќ«ƒј“№ Windows Form Designer.  
    'Ќе редактируйте код в редакторе кода.
    Friend WithEvents LDir As System.Windows.Forms.Label
    Friend WithEvents BtnFolder As System.Windows.Forms.Button
    Friend WithEvents iDir As System.Windows.Forms.TextBox
    Friend WithEvents ImList As System.Windows.Forms.ImageList
    Friend WithEvents ContTreeDB As System.Windows.Forms.ContextMenu
    Friend WithEvents MDo As System.Windows.Forms.MenuItem
    Friend WithEvents TreeDB As System.Windows.Forms.TreeView
    Friend WithEvents ImTreeDB As System.Windows.Forms.ImageList
    Friend WithEvents BtnDo As System.Windows.Forms.Button
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MDel As System.Windows.Forms.MenuItem
    Friend WithEvents Dialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents pBar As System.Windows.Forms.ProgressBar
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmChange))
        Me.LDir = New System.Windows.Forms.Label()
        Me.BtnFolder = New System.Windows.Forms.Button()
        Me.ImList = New System.Windows.Forms.ImageList(Me.components)
        Me.iDir = New System.Windows.Forms.TextBox()
        Me.ContTreeDB = New System.Windows.Forms.ContextMenu()
        Me.MDo = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.MDel = New System.Windows.Forms.MenuItem()
        Me.TreeDB = New System.Windows.Forms.TreeView()
        Me.ImTreeDB = New System.Windows.Forms.ImageList(Me.components)
        Me.BtnDo = New System.Windows.Forms.Button()
        Me.Dialog = New System.Windows.Forms.OpenFileDialog()
        Me.pBar = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'LDir
        '
        Me.LDir.Location = New System.Drawing.Point(8, 8)
        Me.LDir.Name = "LDir"
        Me.LDir.Size = New System.Drawing.Size(312, 16)
        Me.LDir.TabIndex = 0
        Me.LDir.Text = "Выбранный каталог со сметами"
        '
        'BtnFolder
        '
        Me.BtnFolder.Cursor = System.Windows.Forms.Cursors.Hand
        Me.BtnFolder.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnFolder.Image = CType(resources.GetObject("BtnFolder.Image"), System.Drawing.Image)
        Me.BtnFolder.ImageIndex = 0
        Me.BtnFolder.ImageList = Me.ImList
        Me.BtnFolder.Location = New System.Drawing.Point(320, 24)
        Me.BtnFolder.Name = "BtnFolder"
        Me.BtnFolder.Size = New System.Drawing.Size(24, 20)
        Me.BtnFolder.TabIndex = 2
        '
        'ImList
        '
        Me.ImList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImList.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImList.ImageStream = CType(resources.GetObject("ImList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImList.TransparentColor = System.Drawing.Color.Transparent
        '
        'iDir
        '
        Me.iDir.BackColor = System.Drawing.Color.White
        Me.iDir.Location = New System.Drawing.Point(8, 24)
        Me.iDir.Name = "iDir"
        Me.iDir.ReadOnly = True
        Me.iDir.Size = New System.Drawing.Size(312, 20)
        Me.iDir.TabIndex = 1
        Me.iDir.Text = ""
        '
        'ContTreeDB
        '
        Me.ContTreeDB.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MDo, Me.MenuItem1, Me.MDel})
        '
        'MDo
        '
        Me.MDo.Index = 0
        Me.MDo.Text = "Импорт"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 1
        Me.MenuItem1.Text = "-"
        '
        'MDel
        '
        Me.MDel.Index = 2
        Me.MDel.Text = "Удалить"
        '
        'TreeDB
        '
        Me.TreeDB.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TreeDB.ContextMenu = Me.ContTreeDB
        Me.TreeDB.HideSelection = False
        Me.TreeDB.HotTracking = True
        Me.TreeDB.ImageList = Me.ImTreeDB
        Me.TreeDB.Location = New System.Drawing.Point(8, 48)
        Me.TreeDB.Name = "TreeDB"
        Me.TreeDB.Size = New System.Drawing.Size(456, 280)
        Me.TreeDB.TabIndex = 5
        '
        'ImTreeDB
        '
        Me.ImTreeDB.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImTreeDB.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImTreeDB.ImageStream = CType(resources.GetObject("ImTreeDB.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImTreeDB.TransparentColor = System.Drawing.Color.Transparent
        '
        'BtnDo
        '
        Me.BtnDo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnDo.Location = New System.Drawing.Point(384, 344)
        Me.BtnDo.Name = "BtnDo"
        Me.BtnDo.Size = New System.Drawing.Size(80, 24)
        Me.BtnDo.TabIndex = 6
        Me.BtnDo.Text = "Старт"
        '
        'Dialog
        '
        Me.Dialog.Filter = "Описание смет|info.x"
        Me.Dialog.Title = "Укажите каталог со сметами"
        '
        'pBar
        '
        Me.pBar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pBar.Location = New System.Drawing.Point(16, 344)
        Me.pBar.Name = "pBar"
        Me.pBar.Size = New System.Drawing.Size(232, 16)
        Me.pBar.Step = 1
        Me.pBar.TabIndex = 12
        Me.pBar.Visible = False
        '
        'frmChange
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(488, 373)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.pBar, Me.BtnDo, Me.LDir, Me.BtnFolder, Me.iDir, Me.TreeDB})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmChange"
        Me.Text = " Импорт смет"
        Me.ResumeLayout(False)

    End Sub

End Class
