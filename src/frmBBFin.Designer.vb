Partial Class frmBBFin
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents ImgTbarBBF As System.Windows.Forms.ImageList
    Friend WithEvents ImgTreeBBF As System.Windows.Forms.ImageList
    Friend WithEvents TBarBBF As System.Windows.Forms.ToolBar
    Friend WithEvents BtnFindBBF As System.Windows.Forms.ToolBarButton
    Friend WithEvents SepBBF1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents BtnInsBBF As System.Windows.Forms.ToolBarButton
    Friend WithEvents SepBBF2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents TreeBBF As CustTree
    Friend WithEvents Sp1BBF As System.Windows.Forms.Splitter
    Friend WithEvents DgBBF As System.Windows.Forms.DataGrid
    Friend WithEvents Sp2BBF As System.Windows.Forms.Splitter
    Friend WithEvents TNaim As System.Windows.Forms.TextBox
    Friend WithEvents DgPF As System.Windows.Forms.DataGrid
    Friend WithEvents ListBBF As System.Windows.Forms.ListView
    Friend WithEvents BtnTexBBF As System.Windows.Forms.ToolBarButton
    Friend WithEvents BtnDop As System.Windows.Forms.ToolBarButton
    Friend WithEvents SepBBF As System.Windows.Forms.ToolBarButton
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmBBFin))
        Me.ImgTbarBBF = New System.Windows.Forms.ImageList(Me.components)
        Me.ImgTreeBBF = New System.Windows.Forms.ImageList(Me.components)
        Me.TBarBBF = New System.Windows.Forms.ToolBar
        Me.BtnFindBBF = New System.Windows.Forms.ToolBarButton
        Me.SepBBF1 = New System.Windows.Forms.ToolBarButton
        Me.BtnInsBBF = New System.Windows.Forms.ToolBarButton
        Me.SepBBF2 = New System.Windows.Forms.ToolBarButton
        Me.BtnTexBBF = New System.Windows.Forms.ToolBarButton
        Me.SepBBF = New System.Windows.Forms.ToolBarButton
        Me.BtnDop = New System.Windows.Forms.ToolBarButton
        Me.TreeBBF = New WindowsApplication2.CustTree
        Me.Sp1BBF = New System.Windows.Forms.Splitter
        Me.DgBBF = New System.Windows.Forms.DataGrid
        Me.Sp2BBF = New System.Windows.Forms.Splitter
        Me.TNaim = New System.Windows.Forms.TextBox
        Me.DgPF = New System.Windows.Forms.DataGrid
        Me.ListBBF = New System.Windows.Forms.ListView
        CType(Me.DgBBF, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DgPF, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ImgTbarBBF
        '
        Me.ImgTbarBBF.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImgTbarBBF.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImgTbarBBF.ImageStream = CType(resources.GetObject("ImgTbarBBF.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgTbarBBF.TransparentColor = System.Drawing.Color.Transparent
        '
        'ImgTreeBBF
        '
        Me.ImgTreeBBF.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImgTreeBBF.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImgTreeBBF.ImageStream = CType(resources.GetObject("ImgTreeBBF.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgTreeBBF.TransparentColor = System.Drawing.Color.Transparent
        '
        'TBarBBF
        '
        Me.TBarBBF.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.TBarBBF.AutoSize = False
        Me.TBarBBF.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TBarBBF.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.BtnFindBBF, Me.SepBBF1, Me.BtnInsBBF, Me.SepBBF2, Me.BtnTexBBF, Me.SepBBF, Me.BtnDop})
        Me.TBarBBF.ButtonSize = New System.Drawing.Size(55, 45)
        Me.TBarBBF.DropDownArrows = True
        Me.TBarBBF.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.TBarBBF.ImageList = Me.ImgTbarBBF
        Me.TBarBBF.Name = "TBarBBF"
        Me.TBarBBF.ShowToolTips = True
        Me.TBarBBF.Size = New System.Drawing.Size(632, 28)
        Me.TBarBBF.TabIndex = 20
        Me.TBarBBF.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        '
        'BtnFindBBF
        '
        Me.BtnFindBBF.Enabled = False
        Me.BtnFindBBF.ImageIndex = 0
        Me.BtnFindBBF.Text = " Поиск"
        Me.BtnFindBBF.ToolTipText = "Поиск показателя"
        '
        'SepBBF1
        '
        Me.SepBBF1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'BtnInsBBF
        '
        Me.BtnInsBBF.ImageIndex = 1
        Me.BtnInsBBF.Text = " Занести"
        Me.BtnInsBBF.ToolTipText = "Занести в смету"
        '
        'SepBBF2
        '
        Me.SepBBF2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'BtnTexBBF
        '
        Me.BtnTexBBF.ImageIndex = 2
        Me.BtnTexBBF.Text = " Техчасть "
        Me.BtnTexBBF.ToolTipText = "Течнические части"
        '
        'SepBBF
        '
        Me.SepBBF.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'BtnDop
        '
        Me.BtnDop.ImageIndex = 3
        Me.BtnDop.Text = " Информация"
        Me.BtnDop.ToolTipText = "Подробная информация"
        '
        'TreeBBF
        '
        Me.TreeBBF.BackColor = System.Drawing.Color.FloralWhite
        Me.TreeBBF.Dock = System.Windows.Forms.DockStyle.Left
        Me.TreeBBF.HideSelection = False
        Me.TreeBBF.HotTracking = True
        Me.TreeBBF.ImageList = Me.ImgTreeBBF
        Me.TreeBBF.Location = New System.Drawing.Point(0, 28)
        Me.TreeBBF.Name = "TreeBBF"
        Me.TreeBBF.Size = New System.Drawing.Size(184, 425)
        Me.TreeBBF.TabIndex = 21
        '
        'Sp1BBF
        '
        Me.Sp1BBF.Location = New System.Drawing.Point(184, 28)
        Me.Sp1BBF.Name = "Sp1BBF"
        Me.Sp1BBF.Size = New System.Drawing.Size(3, 425)
        Me.Sp1BBF.TabIndex = 22
        Me.Sp1BBF.TabStop = False
        '
        'DgBBF
        '
        Me.DgBBF.CaptionFont = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.DgBBF.CaptionText = "Выбор показателя"
        Me.DgBBF.DataMember = ""
        Me.DgBBF.Dock = System.Windows.Forms.DockStyle.Top
        Me.DgBBF.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DgBBF.Location = New System.Drawing.Point(187, 28)
        Me.DgBBF.Name = "DgBBF"
        Me.DgBBF.ReadOnly = True
        Me.DgBBF.Size = New System.Drawing.Size(445, 176)
        Me.DgBBF.TabIndex = 23
        Me.DgBBF.Visible = False
        '
        'Sp2BBF
        '
        Me.Sp2BBF.Dock = System.Windows.Forms.DockStyle.Top
        Me.Sp2BBF.Location = New System.Drawing.Point(187, 204)
        Me.Sp2BBF.Name = "Sp2BBF"
        Me.Sp2BBF.Size = New System.Drawing.Size(445, 3)
        Me.Sp2BBF.TabIndex = 26
        Me.Sp2BBF.TabStop = False
        Me.Sp2BBF.Visible = False
        '
        'TNaim
        '
        Me.TNaim.BackColor = System.Drawing.Color.Beige
        Me.TNaim.Dock = System.Windows.Forms.DockStyle.Top
        Me.TNaim.Location = New System.Drawing.Point(187, 207)
        Me.TNaim.Multiline = True
        Me.TNaim.Name = "TNaim"
        Me.TNaim.ReadOnly = True
        Me.TNaim.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TNaim.Size = New System.Drawing.Size(445, 46)
        Me.TNaim.TabIndex = 29
        Me.TNaim.Text = ""
        '
        'DgPF
        '
        Me.DgPF.CaptionFont = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.DgPF.CaptionText = "Выбор поправок"
        Me.DgPF.DataMember = ""
        Me.DgPF.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DgPF.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DgPF.Location = New System.Drawing.Point(187, 253)
        Me.DgPF.Name = "DgPF"
        Me.DgPF.Size = New System.Drawing.Size(445, 200)
        Me.DgPF.TabIndex = 27
        '
        'ListBBF
        '
        Me.ListBBF.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.ListBBF.AllowColumnReorder = True
        Me.ListBBF.BackColor = System.Drawing.Color.FloralWhite
        Me.ListBBF.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListBBF.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.ListBBF.GridLines = True
        Me.ListBBF.HoverSelection = True
        Me.ListBBF.Location = New System.Drawing.Point(187, 253)
        Me.ListBBF.MultiSelect = False
        Me.ListBBF.Name = "ListBBF"
        Me.ListBBF.Size = New System.Drawing.Size(445, 200)
        Me.ListBBF.SmallImageList = Me.ImgTreeBBF
        Me.ListBBF.TabIndex = 28
        Me.ListBBF.View = System.Windows.Forms.View.Details
        '
        'frmBBFin
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(632, 453)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.ListBBF, Me.DgPF, Me.TNaim, Me.Sp2BBF, Me.DgBBF, Me.Sp1BBF, Me.TreeBBF, Me.TBarBBF})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmBBFin"
        Me.Text = " Результаты поиска по РСС-2008"
        CType(Me.DgBBF, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DgPF, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
