Partial Class frmBook
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ImTB As System.Windows.Forms.ImageList
    Friend WithEvents TBarBB As System.Windows.Forms.ToolBar
    Friend WithEvents BtnFindBB As System.Windows.Forms.ToolBarButton
    Friend WithEvents BtnInsBB As System.Windows.Forms.ToolBarButton
    Friend WithEvents SepBB As System.Windows.Forms.ToolBarButton
    Friend WithEvents TreeBB As CustTree
    Friend WithEvents Sp1BB As System.Windows.Forms.Splitter
    Friend WithEvents DgBB As System.Windows.Forms.DataGrid
    Friend WithEvents Sp2BB As System.Windows.Forms.Splitter
    Friend WithEvents TNaim As System.Windows.Forms.TextBox
    Friend WithEvents DgP As System.Windows.Forms.DataGrid
    Friend WithEvents ListBB As System.Windows.Forms.ListView
    Friend WithEvents ImgTreeBB As System.Windows.Forms.ImageList
    Friend WithEvents BtnInfo As System.Windows.Forms.ToolBarButton
    Friend WithEvents SepBB1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents SepBB2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents BtnTex As System.Windows.Forms.ToolBarButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmBook))
        Me.ImTB = New System.Windows.Forms.ImageList(Me.components)
        Me.TBarBB = New System.Windows.Forms.ToolBar
        Me.BtnFindBB = New System.Windows.Forms.ToolBarButton
        Me.SepBB = New System.Windows.Forms.ToolBarButton
        Me.BtnInsBB = New System.Windows.Forms.ToolBarButton
        Me.SepBB1 = New System.Windows.Forms.ToolBarButton
        Me.BtnTex = New System.Windows.Forms.ToolBarButton
        Me.SepBB2 = New System.Windows.Forms.ToolBarButton
        Me.BtnInfo = New System.Windows.Forms.ToolBarButton
        Me.TreeBB = New WindowsApplication2.CustTree
        Me.ImgTreeBB = New System.Windows.Forms.ImageList(Me.components)
        Me.Sp1BB = New System.Windows.Forms.Splitter
        Me.DgBB = New System.Windows.Forms.DataGrid
        Me.Sp2BB = New System.Windows.Forms.Splitter
        Me.TNaim = New System.Windows.Forms.TextBox
        Me.DgP = New System.Windows.Forms.DataGrid
        Me.ListBB = New System.Windows.Forms.ListView
        CType(Me.DgBB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DgP, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ImTB
        '
        Me.ImTB.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImTB.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImTB.ImageStream = CType(resources.GetObject("ImTB.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImTB.TransparentColor = System.Drawing.Color.Transparent
        '
        'TBarBB
        '
        Me.TBarBB.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.TBarBB.AutoSize = False
        Me.TBarBB.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TBarBB.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.BtnFindBB, Me.SepBB, Me.BtnInsBB, Me.SepBB1, Me.BtnTex, Me.SepBB2, Me.BtnInfo})
        Me.TBarBB.ButtonSize = New System.Drawing.Size(55, 45)
        Me.TBarBB.DropDownArrows = True
        Me.TBarBB.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.TBarBB.ImageList = Me.ImTB
        Me.TBarBB.Name = "TBarBB"
        Me.TBarBB.ShowToolTips = True
        Me.TBarBB.Size = New System.Drawing.Size(792, 28)
        Me.TBarBB.TabIndex = 4
        Me.TBarBB.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        '
        'BtnFindBB
        '
        Me.BtnFindBB.ImageIndex = 0
        Me.BtnFindBB.Text = " Поиск"
        Me.BtnFindBB.ToolTipText = "Поиск показателя"
        '
        'SepBB
        '
        Me.SepBB.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'BtnInsBB
        '
        Me.BtnInsBB.ImageIndex = 1
        Me.BtnInsBB.Text = " Занести"
        Me.BtnInsBB.ToolTipText = "Занести в смету"
        '
        'SepBB1
        '
        Me.SepBB1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'BtnTex
        '
        Me.BtnTex.ImageIndex = 3
        Me.BtnTex.Text = " Техчасть"
        Me.BtnTex.ToolTipText = "Технические части"
        '
        'SepBB2
        '
        Me.SepBB2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'BtnInfo
        '
        Me.BtnInfo.ImageIndex = 2
        Me.BtnInfo.Text = " Информация"
        Me.BtnInfo.ToolTipText = "Подробная информация"
        '
        'TreeBB
        '
        Me.TreeBB.BackColor = System.Drawing.Color.GhostWhite
        Me.TreeBB.Dock = System.Windows.Forms.DockStyle.Left
        Me.TreeBB.HideSelection = False
        Me.TreeBB.HotTracking = True
        Me.TreeBB.ImageList = Me.ImgTreeBB
        Me.TreeBB.Location = New System.Drawing.Point(0, 28)
        Me.TreeBB.Name = "TreeBB"
        Me.TreeBB.Size = New System.Drawing.Size(184, 545)
        Me.TreeBB.TabIndex = 5
        '
        'ImgTreeBB
        '
        Me.ImgTreeBB.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImgTreeBB.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImgTreeBB.ImageStream = CType(resources.GetObject("ImgTreeBB.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgTreeBB.TransparentColor = System.Drawing.Color.Transparent
        '
        'Sp1BB
        '
        Me.Sp1BB.Location = New System.Drawing.Point(184, 28)
        Me.Sp1BB.Name = "Sp1BB"
        Me.Sp1BB.Size = New System.Drawing.Size(3, 545)
        Me.Sp1BB.TabIndex = 6
        Me.Sp1BB.TabStop = False
        '
        'DgBB
        '
        Me.DgBB.CaptionFont = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.DgBB.CaptionText = "Выбор показателя"
        Me.DgBB.DataMember = ""
        Me.DgBB.Dock = System.Windows.Forms.DockStyle.Top
        Me.DgBB.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DgBB.Location = New System.Drawing.Point(187, 28)
        Me.DgBB.Name = "DgBB"
        Me.DgBB.ReadOnly = True
        Me.DgBB.Size = New System.Drawing.Size(605, 244)
        Me.DgBB.TabIndex = 7
        '
        'Sp2BB
        '
        Me.Sp2BB.Dock = System.Windows.Forms.DockStyle.Top
        Me.Sp2BB.Location = New System.Drawing.Point(187, 272)
        Me.Sp2BB.Name = "Sp2BB"
        Me.Sp2BB.Size = New System.Drawing.Size(605, 3)
        Me.Sp2BB.TabIndex = 8
        Me.Sp2BB.TabStop = False
        Me.Sp2BB.Visible = False
        '
        'TNaim
        '
        Me.TNaim.BackColor = System.Drawing.Color.Beige
        Me.TNaim.Dock = System.Windows.Forms.DockStyle.Top
        Me.TNaim.Location = New System.Drawing.Point(187, 275)
        Me.TNaim.Multiline = True
        Me.TNaim.Name = "TNaim"
        Me.TNaim.ReadOnly = True
        Me.TNaim.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TNaim.Size = New System.Drawing.Size(605, 46)
        Me.TNaim.TabIndex = 11
        Me.TNaim.Text = ""
        '
        'DgP
        '
        Me.DgP.CaptionFont = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Bold)
        Me.DgP.DataMember = ""
        Me.DgP.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DgP.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DgP.Location = New System.Drawing.Point(187, 321)
        Me.DgP.Name = "DgP"
        Me.DgP.Size = New System.Drawing.Size(605, 252)
        Me.DgP.TabIndex = 9
        '
        'ListBB
        '
        Me.ListBB.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.ListBB.AllowColumnReorder = True
        Me.ListBB.BackColor = System.Drawing.Color.GhostWhite
        Me.ListBB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListBB.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.ListBB.GridLines = True
        Me.ListBB.HoverSelection = True
        Me.ListBB.Location = New System.Drawing.Point(187, 321)
        Me.ListBB.MultiSelect = False
        Me.ListBB.Name = "ListBB"
        Me.ListBB.Size = New System.Drawing.Size(605, 252)
        Me.ListBB.SmallImageList = Me.ImgTreeBB
        Me.ListBB.TabIndex = 10
        Me.ListBB.View = System.Windows.Forms.View.Details
        '
        'frmBook
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(792, 573)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.ListBB, Me.DgP, Me.TNaim, Me.Sp2BB, Me.DgBB, Me.Sp1BB, Me.TreeBB, Me.TBarBB})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmBook"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " РСС-2008"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.DgBB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DgP, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
