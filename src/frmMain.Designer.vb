Option Strict Off
Option Explicit On
Imports stimulsoft.Report
Imports stimulsoft.Report.Chart
Imports stimulsoft.Report.Dialogs
Imports stimulsoft.Report.Components
Imports System.Data.SqlClient
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.ImList = New System.Windows.Forms.ImageList(Me.components)
        Me.ContBar = New System.Windows.Forms.ContextMenu
        Me.MenuRazd = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuVrem = New System.Windows.Forms.MenuItem
        Me.MenuDop = New System.Windows.Forms.MenuItem
        Me.MenuRezerv = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.MenuKoef = New System.Windows.Forms.MenuItem
        Me.MenuAbout = New System.Windows.Forms.MenuItem
        Me.tBar = New System.Windows.Forms.ToolBar
        Me.BtnNew = New System.Windows.Forms.ToolBarButton
        Me.BtnOpen = New System.Windows.Forms.ToolBarButton
        Me.BtnAccept = New System.Windows.Forms.ToolBarButton
        Me.BtnFree = New System.Windows.Forms.ToolBarButton
        Me.Sep1 = New System.Windows.Forms.ToolBarButton
        Me.BtnTree = New System.Windows.Forms.ToolBarButton
        Me.BtnFind = New System.Windows.Forms.ToolBarButton
        Me.BtnEdit = New System.Windows.Forms.ToolBarButton
        Me.BtnBook = New System.Windows.Forms.ToolBarButton
        Me.Sep2 = New System.Windows.Forms.ToolBarButton
        Me.BtnDel = New System.Windows.Forms.ToolBarButton
        Me.Sep3 = New System.Windows.Forms.ToolBarButton
        Me.BtnServis = New System.Windows.Forms.ToolBarButton
        Me.BtnEx = New System.Windows.Forms.ToolBarButton
        Me.BtnPrint = New System.Windows.Forms.ToolBarButton
        Me.BtnSave = New System.Windows.Forms.ToolBarButton
        Me.BtnImp = New System.Windows.Forms.ToolBarButton
        Me.BtnClose = New System.Windows.Forms.ToolBarButton
        Me.TreeDB = New System.Windows.Forms.TreeView
        Me.ContTreeDB = New System.Windows.Forms.ContextMenu
        Me.MOpen = New System.Windows.Forms.MenuItem
        Me.MUnDel = New System.Windows.Forms.MenuItem
        Me.MSep1 = New System.Windows.Forms.MenuItem
        Me.MCopy = New System.Windows.Forms.MenuItem
        Me.MPaste = New System.Windows.Forms.MenuItem
        Me.MSep2 = New System.Windows.Forms.MenuItem
        Me.MDel = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.MFind = New System.Windows.Forms.MenuItem
        Me.MCreate = New System.Windows.Forms.MenuItem
        Me.MenuItem11 = New System.Windows.Forms.MenuItem
        Me.MExp = New System.Windows.Forms.MenuItem
        Me.ImTreeDB = New System.Windows.Forms.ImageList(Me.components)
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.Tab = New System.Windows.Forms.TabControl
        Me.TabParam = New System.Windows.Forms.TabPage
        Me.mReg = New System.Windows.Forms.CheckBox
        Me.BtnDo = New System.Windows.Forms.Button
        Me.Reg = New System.Windows.Forms.ComboBox
        Me.lReg = New System.Windows.Forms.Label
        Me.pBar = New System.Windows.Forms.ProgressBar
        Me.DT2 = New System.Windows.Forms.TextBox
        Me.Ldt2 = New System.Windows.Forms.Label
        Me.Ldt1 = New System.Windows.Forms.Label
        Me.DT1 = New System.Windows.Forms.TextBox
        Me.BtnOk = New System.Windows.Forms.Button
        Me.LVidLsm = New System.Windows.Forms.Label
        Me.VidLsm = New System.Windows.Forms.ComboBox
        Me.Ldt = New System.Windows.Forms.Label
        Me.LNomer = New System.Windows.Forms.Label
        Me.TNomer = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.TNaim = New System.Windows.Forms.TextBox
        Me.TabFind = New System.Windows.Forms.TabPage
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.usl = New System.Windows.Forms.ComboBox
        Me.tNaim2 = New System.Windows.Forms.TextBox
        Me.BtnStart = New System.Windows.Forms.Button
        Me.tNaim1 = New System.Windows.Forms.TextBox
        Me.PanSm = New System.Windows.Forms.Panel
        Me.ContOsm = New System.Windows.Forms.ContextMenu
        Me.MOsmSave = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.MOsmAdd = New System.Windows.Forms.MenuItem
        Me.MOsmDel = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.MOsmExport = New System.Windows.Forms.MenuItem
        Me.MOsmPrint = New System.Windows.Forms.MenuItem
        Me.BtnKf = New System.Windows.Forms.Button
        Me.Label10 = New System.Windows.Forms.Label
        Me.RegOsm = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.DTSm2 = New System.Windows.Forms.TextBox
        Me.DTSm1 = New System.Windows.Forms.TextBox
        Me.TIt = New System.Windows.Forms.TextBox
        Me.LPR = New System.Windows.Forms.Label
        Me.SumPR = New System.Windows.Forms.TextBox
        Me.LOB = New System.Windows.Forms.Label
        Me.SumOB = New System.Windows.Forms.TextBox
        Me.LSMR = New System.Windows.Forms.Label
        Me.SumSMR = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.TNomerSm = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.TNaimSm = New System.Windows.Forms.TextBox
        Me.DgSmeta = New System.Windows.Forms.DataGrid
        Me.PanLsm = New System.Windows.Forms.Panel
        Me.ContLsm = New System.Windows.Forms.ContextMenu
        Me.MLsmSave = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.MNewR = New System.Windows.Forms.MenuItem
        Me.MEditR = New System.Windows.Forms.MenuItem
        Me.MDelR = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MLsmExport = New System.Windows.Forms.MenuItem
        Me.MLsmPrint = New System.Windows.Forms.MenuItem
        Me.BtnKfSm = New System.Windows.Forms.Button
        Me.Label9 = New System.Windows.Forms.Label
        Me.RegSm = New System.Windows.Forms.TextBox
        Me.TNamer = New System.Windows.Forms.TextBox
        Me.Razdel = New System.Windows.Forms.ListBox
        Me.LS = New System.Windows.Forms.Label
        Me.LSt = New System.Windows.Forms.Label
        Me.St1 = New System.Windows.Forms.TextBox
        Me.St2 = New System.Windows.Forms.TextBox
        Me.St3 = New System.Windows.Forms.TextBox
        Me.LS3 = New System.Windows.Forms.Label
        Me.LS2 = New System.Windows.Forms.Label
        Me.LS1 = New System.Windows.Forms.Label
        Me.S1 = New System.Windows.Forms.TextBox
        Me.S2 = New System.Windows.Forms.TextBox
        Me.S3 = New System.Windows.Forms.TextBox
        Me.LNaim = New System.Windows.Forms.Label
        Me.DT2R = New System.Windows.Forms.DateTimePicker
        Me.DT1R = New System.Windows.Forms.DateTimePicker
        Me.TKoef = New System.Windows.Forms.TextBox
        Me.BtnNo = New System.Windows.Forms.Button
        Me.BtnYes = New System.Windows.Forms.Button
        Me.LKoef = New System.Windows.Forms.Label
        Me.LSum = New System.Windows.Forms.Label
        Me.LSum3 = New System.Windows.Forms.Label
        Me.LSum2 = New System.Windows.Forms.Label
        Me.Sum1 = New System.Windows.Forms.TextBox
        Me.Sum2 = New System.Windows.Forms.TextBox
        Me.Sum3 = New System.Windows.Forms.TextBox
        Me.Ldtr = New System.Windows.Forms.Label
        Me.Ldt1r = New System.Windows.Forms.Label
        Me.Ldt2r = New System.Windows.Forms.Label
        Me.RNomer = New System.Windows.Forms.TextBox
        Me.LRazdel = New System.Windows.Forms.Label
        Me.RNaim = New System.Windows.Forms.ComboBox
        Me.LNaimLsm = New System.Windows.Forms.Label
        Me.TNaimLsm = New System.Windows.Forms.TextBox
        Me.LNomerLsm = New System.Windows.Forms.Label
        Me.TNomerLsm = New System.Windows.Forms.TextBox
        Me.LdtLsm = New System.Windows.Forms.Label
        Me.Ldt1Lsm = New System.Windows.Forms.Label
        Me.Ldt2Lsm = New System.Windows.Forms.Label
        Me.DT1Lsm = New System.Windows.Forms.TextBox
        Me.DT2Lsm = New System.Windows.Forms.TextBox
        Me.LVid = New System.Windows.Forms.Label
        Me.Vid = New System.Windows.Forms.ComboBox
        Me.ConSm = New System.Windows.Forms.ContextMenu
        Me.MSmSave = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.MSmIns = New System.Windows.Forms.MenuItem
        Me.MSmNom = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.MSmDel = New System.Windows.Forms.MenuItem
        Me.MenuItem10 = New System.Windows.Forms.MenuItem
        Me.MSmNewR = New System.Windows.Forms.MenuItem
        Me.MSmEditR = New System.Windows.Forms.MenuItem
        Me.MSmDelR = New System.Windows.Forms.MenuItem
        Me.MenuItem13 = New System.Windows.Forms.MenuItem
        Me.MSmExport = New System.Windows.Forms.MenuItem
        Me.MSmPrint = New System.Windows.Forms.MenuItem
        Me.DialDB = New System.Windows.Forms.OpenFileDialog
        Me.DgLsm = New WindowsApplication2.CustDataGrid
        Me.Tab.SuspendLayout()
        Me.TabParam.SuspendLayout()
        Me.TabFind.SuspendLayout()
        Me.PanSm.SuspendLayout()
        CType(Me.DgSmeta, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanLsm.SuspendLayout()
        CType(Me.DgLsm, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ImList
        '
        Me.ImList.ImageStream = CType(resources.GetObject("ImList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImList.TransparentColor = System.Drawing.Color.Transparent
        Me.ImList.Images.SetKeyName(0, "")
        Me.ImList.Images.SetKeyName(1, "")
        Me.ImList.Images.SetKeyName(2, "")
        Me.ImList.Images.SetKeyName(3, "")
        Me.ImList.Images.SetKeyName(4, "")
        Me.ImList.Images.SetKeyName(5, "")
        Me.ImList.Images.SetKeyName(6, "")
        Me.ImList.Images.SetKeyName(7, "")
        Me.ImList.Images.SetKeyName(8, "")
        Me.ImList.Images.SetKeyName(9, "")
        Me.ImList.Images.SetKeyName(10, "")
        Me.ImList.Images.SetKeyName(11, "")
        Me.ImList.Images.SetKeyName(12, "")
        Me.ImList.Images.SetKeyName(13, "")
        Me.ImList.Images.SetKeyName(14, "")
        '
        'ContBar
        '
        Me.ContBar.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuRazd, Me.MenuItem2, Me.MenuVrem, Me.MenuDop, Me.MenuRezerv, Me.MenuItem6, Me.MenuKoef, Me.MenuAbout})
        '
        'MenuRazd
        '
        Me.MenuRazd.Index = 0
        Me.MenuRazd.Text = "Наименование разделов"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.Text = "-"
        '
        'MenuVrem
        '
        Me.MenuVrem.Index = 2
        Me.MenuVrem.Text = "Временные здания и сооружения (%)"
        '
        'MenuDop
        '
        Me.MenuDop.Index = 3
        Me.MenuDop.Text = "Прочие работы и затраты"
        '
        'MenuRezerv
        '
        Me.MenuRezerv.Index = 4
        Me.MenuRezerv.Text = "Дополнительные начисления (%)"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 5
        Me.MenuItem6.Text = "-"
        '
        'MenuKoef
        '
        Me.MenuKoef.Index = 6
        Me.MenuKoef.Text = "Коэффициенты инфляции"
        '
        'MenuAbout
        '
        Me.MenuAbout.Index = 7
        Me.MenuAbout.Text = "О программе"
        '
        'tBar
        '
        Me.tBar.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tBar.AutoSize = False
        Me.tBar.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tBar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.BtnNew, Me.BtnOpen, Me.BtnAccept, Me.BtnFree, Me.Sep1, Me.BtnTree, Me.BtnFind, Me.BtnEdit, Me.BtnBook, Me.Sep2, Me.BtnDel, Me.Sep3, Me.BtnServis, Me.BtnEx, Me.BtnPrint, Me.BtnSave, Me.BtnImp, Me.BtnClose})
        Me.tBar.ButtonSize = New System.Drawing.Size(55, 45)
        Me.tBar.DropDownArrows = True
        Me.tBar.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.tBar.ImageList = Me.ImList
        Me.tBar.Location = New System.Drawing.Point(0, 0)
        Me.tBar.Name = "tBar"
        Me.tBar.ShowToolTips = True
        Me.tBar.Size = New System.Drawing.Size(782, 42)
        Me.tBar.TabIndex = 0
        '
        'BtnNew
        '
        Me.BtnNew.ImageIndex = 0
        Me.BtnNew.Name = "BtnNew"
        Me.BtnNew.Text = "Создать"
        Me.BtnNew.ToolTipText = "Создание новой папки, сметы или нового объекта"
        '
        'BtnOpen
        '
        Me.BtnOpen.ImageIndex = 11
        Me.BtnOpen.Name = "BtnOpen"
        Me.BtnOpen.Text = "Открыть"
        Me.BtnOpen.ToolTipText = "Открыть объект, смету"
        '
        'BtnAccept
        '
        Me.BtnAccept.ImageIndex = 6
        Me.BtnAccept.Name = "BtnAccept"
        Me.BtnAccept.Text = "Привязать"
        Me.BtnAccept.ToolTipText = "Привязать смету"
        '
        'BtnFree
        '
        Me.BtnFree.ImageIndex = 7
        Me.BtnFree.Name = "BtnFree"
        Me.BtnFree.Text = "Освободить"
        Me.BtnFree.ToolTipText = "Освободить смету"
        '
        'Sep1
        '
        Me.Sep1.Name = "Sep1"
        Me.Sep1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'BtnTree
        '
        Me.BtnTree.ImageIndex = 3
        Me.BtnTree.Name = "BtnTree"
        Me.BtnTree.Pushed = True
        Me.BtnTree.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.BtnTree.Text = "Иерархия"
        Me.BtnTree.ToolTipText = "Скрыть/Отобразить иерархию"
        '
        'BtnFind
        '
        Me.BtnFind.ImageIndex = 1
        Me.BtnFind.Name = "BtnFind"
        Me.BtnFind.Text = "Найти"
        Me.BtnFind.ToolTipText = "Поиск в сметах"
        '
        'BtnEdit
        '
        Me.BtnEdit.ImageIndex = 10
        Me.BtnEdit.Name = "BtnEdit"
        Me.BtnEdit.Text = "Изменить"
        Me.BtnEdit.ToolTipText = "Редактирование раздела"
        '
        'BtnBook
        '
        Me.BtnBook.ImageIndex = 2
        Me.BtnBook.Name = "BtnBook"
        Me.BtnBook.Text = "РСС-2008"
        Me.BtnBook.ToolTipText = "Выбрать показатель"
        '
        'Sep2
        '
        Me.Sep2.Name = "Sep2"
        Me.Sep2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'BtnDel
        '
        Me.BtnDel.ImageIndex = 4
        Me.BtnDel.Name = "BtnDel"
        Me.BtnDel.Text = "Удалить"
        Me.BtnDel.ToolTipText = "Удаление узла"
        '
        'Sep3
        '
        Me.Sep3.Name = "Sep3"
        Me.Sep3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'BtnServis
        '
        Me.BtnServis.DropDownMenu = Me.ContBar
        Me.BtnServis.ImageIndex = 5
        Me.BtnServis.Name = "BtnServis"
        Me.BtnServis.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.BtnServis.Text = "Сервис"
        Me.BtnServis.ToolTipText = "Дополнительные функции"
        '
        'BtnEx
        '
        Me.BtnEx.ImageIndex = 14
        Me.BtnEx.Name = "BtnEx"
        Me.BtnEx.Text = "Экспорт"
        Me.BtnEx.ToolTipText = "Экспорт в Excel"
        '
        'BtnPrint
        '
        Me.BtnPrint.ImageIndex = 9
        Me.BtnPrint.Name = "BtnPrint"
        Me.BtnPrint.Text = "Печать"
        Me.BtnPrint.ToolTipText = "Печать"
        '
        'BtnSave
        '
        Me.BtnSave.ImageIndex = 8
        Me.BtnSave.Name = "BtnSave"
        Me.BtnSave.Text = "Сохранить"
        Me.BtnSave.ToolTipText = "Сохранить объект"
        '
        'BtnImp
        '
        Me.BtnImp.ImageIndex = 12
        Me.BtnImp.Name = "BtnImp"
        Me.BtnImp.Text = "Импорт"
        Me.BtnImp.ToolTipText = "Импорт смет"
        '
        'BtnClose
        '
        Me.BtnClose.ImageIndex = 13
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Text = "Закрыть"
        Me.BtnClose.ToolTipText = "Закрыть"
        '
        'TreeDB
        '
        Me.TreeDB.ContextMenu = Me.ContTreeDB
        Me.TreeDB.Dock = System.Windows.Forms.DockStyle.Left
        Me.TreeDB.HideSelection = False
        Me.TreeDB.HotTracking = True
        Me.TreeDB.ImageIndex = 0
        Me.TreeDB.ImageList = Me.ImTreeDB
        Me.TreeDB.Location = New System.Drawing.Point(0, 42)
        Me.TreeDB.Name = "TreeDB"
        Me.TreeDB.SelectedImageIndex = 0
        Me.TreeDB.Size = New System.Drawing.Size(160, 521)
        Me.TreeDB.TabIndex = 1
        '
        'ContTreeDB
        '
        Me.ContTreeDB.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MOpen, Me.MUnDel, Me.MSep1, Me.MCopy, Me.MPaste, Me.MSep2, Me.MDel, Me.MenuItem3, Me.MFind, Me.MCreate, Me.MenuItem11, Me.MExp})
        '
        'MOpen
        '
        Me.MOpen.Index = 0
        Me.MOpen.OwnerDraw = True
        Me.MOpen.Text = "Открыть"
        '
        'MUnDel
        '
        Me.MUnDel.Index = 1
        Me.MUnDel.OwnerDraw = True
        Me.MUnDel.Text = "Восстановить"
        '
        'MSep1
        '
        Me.MSep1.Index = 2
        Me.MSep1.Text = "-"
        '
        'MCopy
        '
        Me.MCopy.Index = 3
        Me.MCopy.Text = "Копировать"
        '
        'MPaste
        '
        Me.MPaste.Enabled = False
        Me.MPaste.Index = 4
        Me.MPaste.Text = "Вставить"
        '
        'MSep2
        '
        Me.MSep2.Index = 5
        Me.MSep2.Text = "-"
        '
        'MDel
        '
        Me.MDel.Index = 6
        Me.MDel.Text = "Удалить"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 7
        Me.MenuItem3.Text = "-"
        '
        'MFind
        '
        Me.MFind.Index = 8
        Me.MFind.Text = "Найти"
        '
        'MCreate
        '
        Me.MCreate.Index = 9
        Me.MCreate.Text = "Создать"
        '
        'MenuItem11
        '
        Me.MenuItem11.Index = 10
        Me.MenuItem11.Text = "-"
        '
        'MExp
        '
        Me.MExp.Index = 11
        Me.MExp.Text = "Экспорт"
        '
        'ImTreeDB
        '
        Me.ImTreeDB.ImageStream = CType(resources.GetObject("ImTreeDB.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImTreeDB.TransparentColor = System.Drawing.Color.Transparent
        Me.ImTreeDB.Images.SetKeyName(0, "")
        Me.ImTreeDB.Images.SetKeyName(1, "")
        Me.ImTreeDB.Images.SetKeyName(2, "")
        Me.ImTreeDB.Images.SetKeyName(3, "")
        Me.ImTreeDB.Images.SetKeyName(4, "")
        Me.ImTreeDB.Images.SetKeyName(5, "")
        Me.ImTreeDB.Images.SetKeyName(6, "")
        Me.ImTreeDB.Images.SetKeyName(7, "")
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(160, 42)
        Me.Splitter1.MinExtra = 100
        Me.Splitter1.MinSize = 35
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 521)
        Me.Splitter1.TabIndex = 7
        Me.Splitter1.TabStop = False
        '
        'Tab
        '
        Me.Tab.Controls.Add(Me.TabParam)
        Me.Tab.Controls.Add(Me.TabFind)
        Me.Tab.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Tab.Location = New System.Drawing.Point(163, 42)
        Me.Tab.Name = "Tab"
        Me.Tab.SelectedIndex = 0
        Me.Tab.Size = New System.Drawing.Size(619, 521)
        Me.Tab.TabIndex = 9
        '
        'TabParam
        '
        Me.TabParam.Controls.Add(Me.mReg)
        Me.TabParam.Controls.Add(Me.BtnDo)
        Me.TabParam.Controls.Add(Me.Reg)
        Me.TabParam.Controls.Add(Me.lReg)
        Me.TabParam.Controls.Add(Me.pBar)
        Me.TabParam.Controls.Add(Me.DT2)
        Me.TabParam.Controls.Add(Me.Ldt2)
        Me.TabParam.Controls.Add(Me.Ldt1)
        Me.TabParam.Controls.Add(Me.DT1)
        Me.TabParam.Controls.Add(Me.BtnOk)
        Me.TabParam.Controls.Add(Me.LVidLsm)
        Me.TabParam.Controls.Add(Me.VidLsm)
        Me.TabParam.Controls.Add(Me.Ldt)
        Me.TabParam.Controls.Add(Me.LNomer)
        Me.TabParam.Controls.Add(Me.TNomer)
        Me.TabParam.Controls.Add(Me.Label1)
        Me.TabParam.Controls.Add(Me.TNaim)
        Me.TabParam.Location = New System.Drawing.Point(4, 22)
        Me.TabParam.Name = "TabParam"
        Me.TabParam.Size = New System.Drawing.Size(611, 495)
        Me.TabParam.TabIndex = 0
        Me.TabParam.Text = "Свойства"
        '
        'mReg
        '
        Me.mReg.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.mReg.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.mReg.Location = New System.Drawing.Point(148, 314)
        Me.mReg.Name = "mReg"
        Me.mReg.Size = New System.Drawing.Size(102, 24)
        Me.mReg.TabIndex = 40
        Me.mReg.Text = "Пересчитать"
        '
        'BtnDo
        '
        Me.BtnDo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.BtnDo.Location = New System.Drawing.Point(88, 390)
        Me.BtnDo.Name = "BtnDo"
        Me.BtnDo.Size = New System.Drawing.Size(80, 23)
        Me.BtnDo.TabIndex = 8
        Me.BtnDo.Text = "Старт"
        Me.BtnDo.Visible = False
        '
        'Reg
        '
        Me.Reg.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Reg.Enabled = False
        Me.Reg.Location = New System.Drawing.Point(8, 342)
        Me.Reg.Name = "Reg"
        Me.Reg.Size = New System.Drawing.Size(232, 21)
        Me.Reg.TabIndex = 9
        '
        'lReg
        '
        Me.lReg.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lReg.Location = New System.Drawing.Point(8, 318)
        Me.lReg.Name = "lReg"
        Me.lReg.Size = New System.Drawing.Size(232, 16)
        Me.lReg.TabIndex = 10
        Me.lReg.Text = "Регион РФ"
        '
        'pBar
        '
        Me.pBar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pBar.Location = New System.Drawing.Point(8, 366)
        Me.pBar.Name = "pBar"
        Me.pBar.Size = New System.Drawing.Size(232, 16)
        Me.pBar.Step = 1
        Me.pBar.TabIndex = 11
        Me.pBar.Visible = False
        '
        'DT2
        '
        Me.DT2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DT2.Enabled = False
        Me.DT2.Location = New System.Drawing.Point(476, 366)
        Me.DT2.Name = "DT2"
        Me.DT2.Size = New System.Drawing.Size(120, 20)
        Me.DT2.TabIndex = 39
        '
        'Ldt2
        '
        Me.Ldt2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ldt2.Location = New System.Drawing.Point(396, 366)
        Me.Ldt2.Name = "Ldt2"
        Me.Ldt2.Size = New System.Drawing.Size(74, 20)
        Me.Ldt2.TabIndex = 38
        Me.Ldt2.Text = "Окончание"
        Me.Ldt2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Ldt1
        '
        Me.Ldt1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ldt1.Location = New System.Drawing.Point(396, 342)
        Me.Ldt1.Name = "Ldt1"
        Me.Ldt1.Size = New System.Drawing.Size(74, 20)
        Me.Ldt1.TabIndex = 37
        Me.Ldt1.Text = "Начало"
        Me.Ldt1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'DT1
        '
        Me.DT1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DT1.Enabled = False
        Me.DT1.Location = New System.Drawing.Point(476, 342)
        Me.DT1.Name = "DT1"
        Me.DT1.Size = New System.Drawing.Size(120, 20)
        Me.DT1.TabIndex = 33
        '
        'BtnOk
        '
        Me.BtnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnOk.Location = New System.Drawing.Point(516, 40)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(88, 23)
        Me.BtnOk.TabIndex = 5
        Me.BtnOk.Text = "Изменить"
        '
        'LVidLsm
        '
        Me.LVidLsm.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LVidLsm.Location = New System.Drawing.Point(428, 72)
        Me.LVidLsm.Name = "LVidLsm"
        Me.LVidLsm.Size = New System.Drawing.Size(80, 23)
        Me.LVidLsm.TabIndex = 28
        Me.LVidLsm.Text = "Вид сметы"
        '
        'VidLsm
        '
        Me.VidLsm.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VidLsm.Enabled = False
        Me.VidLsm.Items.AddRange(New Object() {"Подрядные работы", "Оборудование", "Прочие работы"})
        Me.VidLsm.Location = New System.Drawing.Point(428, 95)
        Me.VidLsm.Name = "VidLsm"
        Me.VidLsm.Size = New System.Drawing.Size(168, 21)
        Me.VidLsm.TabIndex = 2
        '
        'Ldt
        '
        Me.Ldt.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ldt.Location = New System.Drawing.Point(454, 318)
        Me.Ldt.Name = "Ldt"
        Me.Ldt.Size = New System.Drawing.Size(152, 20)
        Me.Ldt.TabIndex = 24
        Me.Ldt.Text = "Период выполнения работ"
        Me.Ldt.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LNomer
        '
        Me.LNomer.Location = New System.Drawing.Point(8, 72)
        Me.LNomer.Name = "LNomer"
        Me.LNomer.Size = New System.Drawing.Size(80, 23)
        Me.LNomer.TabIndex = 23
        Me.LNomer.Text = "Номер"
        '
        'TNomer
        '
        Me.TNomer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TNomer.Enabled = False
        Me.TNomer.Location = New System.Drawing.Point(8, 96)
        Me.TNomer.Name = "TNomer"
        Me.TNomer.Size = New System.Drawing.Size(388, 20)
        Me.TNomer.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(144, 23)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "Наименование"
        '
        'TNaim
        '
        Me.TNaim.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TNaim.Location = New System.Drawing.Point(8, 40)
        Me.TNaim.Name = "TNaim"
        Me.TNaim.Size = New System.Drawing.Size(500, 20)
        Me.TNaim.TabIndex = 0
        '
        'TabFind
        '
        Me.TabFind.Controls.Add(Me.Label3)
        Me.TabFind.Controls.Add(Me.Label2)
        Me.TabFind.Controls.Add(Me.usl)
        Me.TabFind.Controls.Add(Me.tNaim2)
        Me.TabFind.Controls.Add(Me.BtnStart)
        Me.TabFind.Controls.Add(Me.tNaim1)
        Me.TabFind.Location = New System.Drawing.Point(4, 22)
        Me.TabFind.Name = "TabFind"
        Me.TabFind.Size = New System.Drawing.Size(651, 505)
        Me.TabFind.TabIndex = 1
        Me.TabFind.Text = "Поиск"
        Me.TabFind.Visible = False
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.Location = New System.Drawing.Point(235, 128)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(96, 21)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "условие"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(24, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(176, 20)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Введите строки для поиска"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'usl
        '
        Me.usl.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.usl.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.usl.Items.AddRange(New Object() {"И", "ИЛИ"})
        Me.usl.Location = New System.Drawing.Point(341, 128)
        Me.usl.Name = "usl"
        Me.usl.Size = New System.Drawing.Size(56, 21)
        Me.usl.TabIndex = 1
        '
        'tNaim2
        '
        Me.tNaim2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tNaim2.Location = New System.Drawing.Point(15, 160)
        Me.tNaim2.Name = "tNaim2"
        Me.tNaim2.Size = New System.Drawing.Size(417, 20)
        Me.tNaim2.TabIndex = 2
        '
        'BtnStart
        '
        Me.BtnStart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnStart.Image = CType(resources.GetObject("BtnStart.Image"), System.Drawing.Image)
        Me.BtnStart.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnStart.Location = New System.Drawing.Point(341, 404)
        Me.BtnStart.Name = "BtnStart"
        Me.BtnStart.Size = New System.Drawing.Size(97, 30)
        Me.BtnStart.TabIndex = 3
        Me.BtnStart.Text = "Найти"
        '
        'tNaim1
        '
        Me.tNaim1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tNaim1.Location = New System.Drawing.Point(15, 98)
        Me.tNaim1.Name = "tNaim1"
        Me.tNaim1.Size = New System.Drawing.Size(417, 20)
        Me.tNaim1.TabIndex = 0
        '
        'PanSm
        '
        Me.PanSm.BackColor = System.Drawing.Color.LightSteelBlue
        Me.PanSm.ContextMenu = Me.ContOsm
        Me.PanSm.Controls.Add(Me.BtnKf)
        Me.PanSm.Controls.Add(Me.Label10)
        Me.PanSm.Controls.Add(Me.RegOsm)
        Me.PanSm.Controls.Add(Me.Label8)
        Me.PanSm.Controls.Add(Me.Label7)
        Me.PanSm.Controls.Add(Me.DTSm2)
        Me.PanSm.Controls.Add(Me.DTSm1)
        Me.PanSm.Controls.Add(Me.TIt)
        Me.PanSm.Controls.Add(Me.LPR)
        Me.PanSm.Controls.Add(Me.SumPR)
        Me.PanSm.Controls.Add(Me.LOB)
        Me.PanSm.Controls.Add(Me.SumOB)
        Me.PanSm.Controls.Add(Me.LSMR)
        Me.PanSm.Controls.Add(Me.SumSMR)
        Me.PanSm.Controls.Add(Me.Label4)
        Me.PanSm.Controls.Add(Me.Label5)
        Me.PanSm.Controls.Add(Me.TNomerSm)
        Me.PanSm.Controls.Add(Me.Label6)
        Me.PanSm.Controls.Add(Me.TNaimSm)
        Me.PanSm.Controls.Add(Me.DgSmeta)
        Me.PanSm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanSm.Location = New System.Drawing.Point(163, 42)
        Me.PanSm.Name = "PanSm"
        Me.PanSm.Size = New System.Drawing.Size(619, 521)
        Me.PanSm.TabIndex = 10
        Me.PanSm.Visible = False
        '
        'ContOsm
        '
        Me.ContOsm.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MOsmSave, Me.MenuItem8, Me.MOsmAdd, Me.MOsmDel, Me.MenuItem9, Me.MOsmExport, Me.MOsmPrint})
        '
        'MOsmSave
        '
        Me.MOsmSave.Index = 0
        Me.MOsmSave.OwnerDraw = True
        Me.MOsmSave.Text = "Сохранить"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 1
        Me.MenuItem8.Text = "-"
        '
        'MOsmAdd
        '
        Me.MOsmAdd.Index = 2
        Me.MOsmAdd.Text = "Привязать"
        '
        'MOsmDel
        '
        Me.MOsmDel.Index = 3
        Me.MOsmDel.Text = "Освободить"
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 4
        Me.MenuItem9.Text = "-"
        '
        'MOsmExport
        '
        Me.MOsmExport.Index = 5
        Me.MOsmExport.Text = "Экспорт в Excel"
        '
        'MOsmPrint
        '
        Me.MOsmPrint.Index = 6
        Me.MOsmPrint.Text = "Печать"
        '
        'BtnKf
        '
        Me.BtnKf.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnKf.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BtnKf.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnKf.Image = CType(resources.GetObject("BtnKf.Image"), System.Drawing.Image)
        Me.BtnKf.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnKf.Location = New System.Drawing.Point(384, 488)
        Me.BtnKf.Name = "BtnKf"
        Me.BtnKf.Size = New System.Drawing.Size(124, 24)
        Me.BtnKf.TabIndex = 95
        Me.BtnKf.Text = "Итого по объекту"
        Me.BtnKf.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnKf.UseVisualStyleBackColor = False
        '
        'Label10
        '
        Me.Label10.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label10.ForeColor = System.Drawing.SystemColors.Desktop
        Me.Label10.Location = New System.Drawing.Point(318, 8)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(72, 14)
        Me.Label10.TabIndex = 94
        Me.Label10.Text = "Регион РФ"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RegOsm
        '
        Me.RegOsm.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RegOsm.BackColor = System.Drawing.Color.LightSteelBlue
        Me.RegOsm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.RegOsm.Location = New System.Drawing.Point(390, 4)
        Me.RegOsm.Name = "RegOsm"
        Me.RegOsm.ReadOnly = True
        Me.RegOsm.Size = New System.Drawing.Size(216, 20)
        Me.RegOsm.TabIndex = 93
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.Location = New System.Drawing.Point(406, 84)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(80, 14)
        Me.Label8.TabIndex = 92
        Me.Label8.Text = "Окончание"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.Location = New System.Drawing.Point(406, 64)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(80, 14)
        Me.Label7.TabIndex = 91
        Me.Label7.Text = "Начало"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DTSm2
        '
        Me.DTSm2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DTSm2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.DTSm2.Enabled = False
        Me.DTSm2.Location = New System.Drawing.Point(486, 86)
        Me.DTSm2.Name = "DTSm2"
        Me.DTSm2.Size = New System.Drawing.Size(120, 20)
        Me.DTSm2.TabIndex = 90
        '
        'DTSm1
        '
        Me.DTSm1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DTSm1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.DTSm1.Enabled = False
        Me.DTSm1.Location = New System.Drawing.Point(486, 64)
        Me.DTSm1.Name = "DTSm1"
        Me.DTSm1.Size = New System.Drawing.Size(120, 20)
        Me.DTSm1.TabIndex = 89
        '
        'TIt
        '
        Me.TIt.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TIt.BackColor = System.Drawing.Color.LightSteelBlue
        Me.TIt.Enabled = False
        Me.TIt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.TIt.Location = New System.Drawing.Point(510, 490)
        Me.TIt.Name = "TIt"
        Me.TIt.Size = New System.Drawing.Size(102, 20)
        Me.TIt.TabIndex = 80
        Me.TIt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LPR
        '
        Me.LPR.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LPR.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LPR.Location = New System.Drawing.Point(526, 426)
        Me.LPR.Name = "LPR"
        Me.LPR.Size = New System.Drawing.Size(89, 14)
        Me.LPR.TabIndex = 79
        Me.LPR.Text = "Прочие"
        Me.LPR.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SumPR
        '
        Me.SumPR.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SumPR.BackColor = System.Drawing.Color.LightSteelBlue
        Me.SumPR.Enabled = False
        Me.SumPR.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.SumPR.Location = New System.Drawing.Point(526, 442)
        Me.SumPR.Name = "SumPR"
        Me.SumPR.Size = New System.Drawing.Size(89, 20)
        Me.SumPR.TabIndex = 78
        Me.SumPR.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LOB
        '
        Me.LOB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LOB.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LOB.Location = New System.Drawing.Point(438, 426)
        Me.LOB.Name = "LOB"
        Me.LOB.Size = New System.Drawing.Size(89, 14)
        Me.LOB.TabIndex = 77
        Me.LOB.Text = "Оборудование"
        Me.LOB.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SumOB
        '
        Me.SumOB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SumOB.BackColor = System.Drawing.Color.LightSteelBlue
        Me.SumOB.Enabled = False
        Me.SumOB.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.SumOB.Location = New System.Drawing.Point(438, 442)
        Me.SumOB.Name = "SumOB"
        Me.SumOB.Size = New System.Drawing.Size(89, 20)
        Me.SumOB.TabIndex = 76
        Me.SumOB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LSMR
        '
        Me.LSMR.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LSMR.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LSMR.Location = New System.Drawing.Point(342, 426)
        Me.LSMR.Name = "LSMR"
        Me.LSMR.Size = New System.Drawing.Size(89, 14)
        Me.LSMR.TabIndex = 75
        Me.LSMR.Text = "Подряд"
        Me.LSMR.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SumSMR
        '
        Me.SumSMR.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SumSMR.BackColor = System.Drawing.Color.LightSteelBlue
        Me.SumSMR.Enabled = False
        Me.SumSMR.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.SumSMR.Location = New System.Drawing.Point(342, 442)
        Me.SumSMR.Name = "SumSMR"
        Me.SumSMR.Size = New System.Drawing.Size(89, 20)
        Me.SumSMR.TabIndex = 74
        Me.SumSMR.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.Location = New System.Drawing.Point(462, 48)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(152, 14)
        Me.Label4.TabIndex = 43
        Me.Label4.Text = "Период выполнения работ"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(4, 50)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(80, 14)
        Me.Label5.TabIndex = 40
        Me.Label5.Text = "Номер"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TNomerSm
        '
        Me.TNomerSm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.TNomerSm.Location = New System.Drawing.Point(4, 64)
        Me.TNomerSm.Name = "TNomerSm"
        Me.TNomerSm.Size = New System.Drawing.Size(128, 20)
        Me.TNomerSm.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.ForeColor = System.Drawing.SystemColors.Desktop
        Me.Label6.Location = New System.Drawing.Point(4, 8)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(144, 14)
        Me.Label6.TabIndex = 38
        Me.Label6.Text = "Наименование"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TNaimSm
        '
        Me.TNaimSm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TNaimSm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.TNaimSm.ForeColor = System.Drawing.SystemColors.Desktop
        Me.TNaimSm.Location = New System.Drawing.Point(4, 24)
        Me.TNaimSm.Name = "TNaimSm"
        Me.TNaimSm.Size = New System.Drawing.Size(602, 20)
        Me.TNaimSm.TabIndex = 0
        '
        'DgSmeta
        '
        Me.DgSmeta.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DgSmeta.CaptionVisible = False
        Me.DgSmeta.ContextMenu = Me.ContOsm
        Me.DgSmeta.DataMember = ""
        Me.DgSmeta.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DgSmeta.Location = New System.Drawing.Point(0, 112)
        Me.DgSmeta.Name = "DgSmeta"
        Me.DgSmeta.Size = New System.Drawing.Size(620, 310)
        Me.DgSmeta.TabIndex = 32
        '
        'PanLsm
        '
        Me.PanLsm.BackColor = System.Drawing.Color.CadetBlue
        Me.PanLsm.ContextMenu = Me.ContLsm
        Me.PanLsm.Controls.Add(Me.BtnKfSm)
        Me.PanLsm.Controls.Add(Me.Label9)
        Me.PanLsm.Controls.Add(Me.RegSm)
        Me.PanLsm.Controls.Add(Me.TNamer)
        Me.PanLsm.Controls.Add(Me.Razdel)
        Me.PanLsm.Controls.Add(Me.LS)
        Me.PanLsm.Controls.Add(Me.LSt)
        Me.PanLsm.Controls.Add(Me.St1)
        Me.PanLsm.Controls.Add(Me.St2)
        Me.PanLsm.Controls.Add(Me.St3)
        Me.PanLsm.Controls.Add(Me.LS3)
        Me.PanLsm.Controls.Add(Me.LS2)
        Me.PanLsm.Controls.Add(Me.LS1)
        Me.PanLsm.Controls.Add(Me.S1)
        Me.PanLsm.Controls.Add(Me.S2)
        Me.PanLsm.Controls.Add(Me.S3)
        Me.PanLsm.Controls.Add(Me.LNaim)
        Me.PanLsm.Controls.Add(Me.DT2R)
        Me.PanLsm.Controls.Add(Me.DT1R)
        Me.PanLsm.Controls.Add(Me.TKoef)
        Me.PanLsm.Controls.Add(Me.BtnNo)
        Me.PanLsm.Controls.Add(Me.BtnYes)
        Me.PanLsm.Controls.Add(Me.LKoef)
        Me.PanLsm.Controls.Add(Me.LSum)
        Me.PanLsm.Controls.Add(Me.LSum3)
        Me.PanLsm.Controls.Add(Me.LSum2)
        Me.PanLsm.Controls.Add(Me.Sum1)
        Me.PanLsm.Controls.Add(Me.Sum2)
        Me.PanLsm.Controls.Add(Me.Sum3)
        Me.PanLsm.Controls.Add(Me.Ldtr)
        Me.PanLsm.Controls.Add(Me.Ldt1r)
        Me.PanLsm.Controls.Add(Me.Ldt2r)
        Me.PanLsm.Controls.Add(Me.RNomer)
        Me.PanLsm.Controls.Add(Me.LRazdel)
        Me.PanLsm.Controls.Add(Me.RNaim)
        Me.PanLsm.Controls.Add(Me.LNaimLsm)
        Me.PanLsm.Controls.Add(Me.TNaimLsm)
        Me.PanLsm.Controls.Add(Me.LNomerLsm)
        Me.PanLsm.Controls.Add(Me.TNomerLsm)
        Me.PanLsm.Controls.Add(Me.LdtLsm)
        Me.PanLsm.Controls.Add(Me.Ldt1Lsm)
        Me.PanLsm.Controls.Add(Me.Ldt2Lsm)
        Me.PanLsm.Controls.Add(Me.DT1Lsm)
        Me.PanLsm.Controls.Add(Me.DT2Lsm)
        Me.PanLsm.Controls.Add(Me.LVid)
        Me.PanLsm.Controls.Add(Me.Vid)
        Me.PanLsm.Controls.Add(Me.DgLsm)
        Me.PanLsm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanLsm.Location = New System.Drawing.Point(0, 0)
        Me.PanLsm.Name = "PanLsm"
        Me.PanLsm.Size = New System.Drawing.Size(782, 563)
        Me.PanLsm.TabIndex = 11
        Me.PanLsm.Visible = False
        '
        'ContLsm
        '
        Me.ContLsm.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MLsmSave, Me.MenuItem5, Me.MNewR, Me.MEditR, Me.MDelR, Me.MenuItem1, Me.MLsmExport, Me.MLsmPrint})
        '
        'MLsmSave
        '
        Me.MLsmSave.Index = 0
        Me.MLsmSave.OwnerDraw = True
        Me.MLsmSave.Text = "Сохранить"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 1
        Me.MenuItem5.Text = "-"
        '
        'MNewR
        '
        Me.MNewR.Index = 2
        Me.MNewR.Text = "Создать раздел"
        '
        'MEditR
        '
        Me.MEditR.Index = 3
        Me.MEditR.Text = "Редактировать"
        '
        'MDelR
        '
        Me.MDelR.Index = 4
        Me.MDelR.Text = "Удалить раздел"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 5
        Me.MenuItem1.Text = "-"
        '
        'MLsmExport
        '
        Me.MLsmExport.Index = 6
        Me.MLsmExport.Text = "Экспорт в Excel"
        '
        'MLsmPrint
        '
        Me.MLsmPrint.Index = 7
        Me.MLsmPrint.Text = "Печать"
        '
        'BtnKfSm
        '
        Me.BtnKfSm.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnKfSm.BackColor = System.Drawing.Color.CadetBlue
        Me.BtnKfSm.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.BtnKfSm.Image = CType(resources.GetObject("BtnKfSm.Image"), System.Drawing.Image)
        Me.BtnKfSm.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnKfSm.Location = New System.Drawing.Point(567, 48)
        Me.BtnKfSm.Name = "BtnKfSm"
        Me.BtnKfSm.Size = New System.Drawing.Size(110, 24)
        Me.BtnKfSm.TabIndex = 62
        Me.BtnKfSm.Text = "Итого по смете"
        Me.BtnKfSm.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnKfSm.UseVisualStyleBackColor = False
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.ForeColor = System.Drawing.Color.Beige
        Me.Label9.Location = New System.Drawing.Point(489, 8)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(72, 14)
        Me.Label9.TabIndex = 61
        Me.Label9.Text = "Регион РФ"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RegSm
        '
        Me.RegSm.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RegSm.BackColor = System.Drawing.Color.CadetBlue
        Me.RegSm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.RegSm.ForeColor = System.Drawing.Color.Beige
        Me.RegSm.Location = New System.Drawing.Point(561, 4)
        Me.RegSm.Name = "RegSm"
        Me.RegSm.ReadOnly = True
        Me.RegSm.Size = New System.Drawing.Size(216, 20)
        Me.RegSm.TabIndex = 60
        '
        'TNamer
        '
        Me.TNamer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TNamer.BackColor = System.Drawing.Color.Beige
        Me.TNamer.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TNamer.Location = New System.Drawing.Point(4, 438)
        Me.TNamer.Multiline = True
        Me.TNamer.Name = "TNamer"
        Me.TNamer.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TNamer.Size = New System.Drawing.Size(509, 40)
        Me.TNamer.TabIndex = 59
        '
        'Razdel
        '
        Me.Razdel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Razdel.BackColor = System.Drawing.Color.Wheat
        Me.Razdel.Location = New System.Drawing.Point(4, 478)
        Me.Razdel.Name = "Razdel"
        Me.Razdel.Size = New System.Drawing.Size(509, 82)
        Me.Razdel.TabIndex = 40
        '
        'LS
        '
        Me.LS.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LS.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LS.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LS.Location = New System.Drawing.Point(615, 508)
        Me.LS.Name = "LS"
        Me.LS.Size = New System.Drawing.Size(70, 14)
        Me.LS.TabIndex = 56
        Me.LS.Text = "в том числе"
        '
        'LSt
        '
        Me.LSt.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LSt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LSt.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LSt.Location = New System.Drawing.Point(519, 478)
        Me.LSt.Name = "LSt"
        Me.LSt.Size = New System.Drawing.Size(106, 14)
        Me.LSt.TabIndex = 55
        Me.LSt.Text = "Всего по строке"
        '
        'St1
        '
        Me.St1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.St1.BackColor = System.Drawing.Color.CadetBlue
        Me.St1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.St1.ForeColor = System.Drawing.Color.Beige
        Me.St1.Location = New System.Drawing.Point(521, 492)
        Me.St1.Name = "St1"
        Me.St1.ReadOnly = True
        Me.St1.Size = New System.Drawing.Size(94, 20)
        Me.St1.TabIndex = 52
        Me.St1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'St2
        '
        Me.St2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.St2.BackColor = System.Drawing.Color.CadetBlue
        Me.St2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.St2.ForeColor = System.Drawing.Color.Beige
        Me.St2.Location = New System.Drawing.Point(521, 522)
        Me.St2.Name = "St2"
        Me.St2.ReadOnly = True
        Me.St2.Size = New System.Drawing.Size(94, 20)
        Me.St2.TabIndex = 53
        Me.St2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'St3
        '
        Me.St3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.St3.BackColor = System.Drawing.Color.CadetBlue
        Me.St3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.St3.ForeColor = System.Drawing.Color.Beige
        Me.St3.Location = New System.Drawing.Point(521, 542)
        Me.St3.Name = "St3"
        Me.St3.ReadOnly = True
        Me.St3.Size = New System.Drawing.Size(94, 20)
        Me.St3.TabIndex = 54
        Me.St3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LS3
        '
        Me.LS3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LS3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LS3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LS3.Location = New System.Drawing.Point(619, 544)
        Me.LS3.Name = "LS3"
        Me.LS3.Size = New System.Drawing.Size(64, 14)
        Me.LS3.TabIndex = 51
        Me.LS3.Text = "материалы"
        Me.LS3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LS2
        '
        Me.LS2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LS2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LS2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LS2.Location = New System.Drawing.Point(619, 524)
        Me.LS2.Name = "LS2"
        Me.LS2.Size = New System.Drawing.Size(64, 14)
        Me.LS2.TabIndex = 50
        Me.LS2.Text = "работа"
        Me.LS2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LS1
        '
        Me.LS1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LS1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LS1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LS1.Location = New System.Drawing.Point(665, 478)
        Me.LS1.Name = "LS1"
        Me.LS1.Size = New System.Drawing.Size(114, 14)
        Me.LS1.TabIndex = 49
        Me.LS1.Text = "Итого по разделу"
        '
        'S1
        '
        Me.S1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.S1.BackColor = System.Drawing.Color.CadetBlue
        Me.S1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.S1.ForeColor = System.Drawing.Color.Beige
        Me.S1.Location = New System.Drawing.Point(685, 492)
        Me.S1.Name = "S1"
        Me.S1.ReadOnly = True
        Me.S1.Size = New System.Drawing.Size(94, 20)
        Me.S1.TabIndex = 10
        Me.S1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'S2
        '
        Me.S2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.S2.BackColor = System.Drawing.Color.CadetBlue
        Me.S2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.S2.ForeColor = System.Drawing.Color.Beige
        Me.S2.Location = New System.Drawing.Point(685, 522)
        Me.S2.Name = "S2"
        Me.S2.ReadOnly = True
        Me.S2.Size = New System.Drawing.Size(94, 20)
        Me.S2.TabIndex = 11
        Me.S2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'S3
        '
        Me.S3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.S3.BackColor = System.Drawing.Color.CadetBlue
        Me.S3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.S3.ForeColor = System.Drawing.Color.Beige
        Me.S3.Location = New System.Drawing.Point(685, 542)
        Me.S3.Name = "S3"
        Me.S3.ReadOnly = True
        Me.S3.Size = New System.Drawing.Size(94, 20)
        Me.S3.TabIndex = 12
        Me.S3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LNaim
        '
        Me.LNaim.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LNaim.Location = New System.Drawing.Point(64, 464)
        Me.LNaim.Name = "LNaim"
        Me.LNaim.Size = New System.Drawing.Size(148, 14)
        Me.LNaim.TabIndex = 45
        Me.LNaim.Text = "Наименование раздела"
        Me.LNaim.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DT2R
        '
        Me.DT2R.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DT2R.CustomFormat = "MMMM yyyy"
        Me.DT2R.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DT2R.Location = New System.Drawing.Point(667, 458)
        Me.DT2R.MaxDate = New Date(2008, 12, 31, 0, 0, 0, 0)
        Me.DT2R.MinDate = New Date(2008, 1, 1, 0, 0, 0, 0)
        Me.DT2R.Name = "DT2R"
        Me.DT2R.Size = New System.Drawing.Size(112, 20)
        Me.DT2R.TabIndex = 9
        Me.DT2R.Value = New Date(2008, 1, 1, 0, 0, 0, 0)
        '
        'DT1R
        '
        Me.DT1R.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DT1R.CustomFormat = "MMMM yyyy"
        Me.DT1R.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DT1R.Location = New System.Drawing.Point(667, 438)
        Me.DT1R.MaxDate = New Date(2008, 12, 31, 0, 0, 0, 0)
        Me.DT1R.MinDate = New Date(2008, 1, 1, 0, 0, 0, 0)
        Me.DT1R.Name = "DT1R"
        Me.DT1R.Size = New System.Drawing.Size(112, 20)
        Me.DT1R.TabIndex = 8
        Me.DT1R.Value = New Date(2008, 1, 1, 0, 0, 0, 0)
        '
        'TKoef
        '
        Me.TKoef.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TKoef.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.TKoef.Location = New System.Drawing.Point(120, 508)
        Me.TKoef.Name = "TKoef"
        Me.TKoef.Size = New System.Drawing.Size(42, 20)
        Me.TKoef.TabIndex = 24
        Me.TKoef.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BtnNo
        '
        Me.BtnNo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnNo.BackColor = System.Drawing.Color.Wheat
        Me.BtnNo.Location = New System.Drawing.Point(112, 536)
        Me.BtnNo.Name = "BtnNo"
        Me.BtnNo.Size = New System.Drawing.Size(72, 24)
        Me.BtnNo.TabIndex = 26
        Me.BtnNo.Text = "Отмена"
        Me.BtnNo.UseVisualStyleBackColor = False
        '
        'BtnYes
        '
        Me.BtnYes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnYes.BackColor = System.Drawing.Color.Wheat
        Me.BtnYes.Location = New System.Drawing.Point(24, 536)
        Me.BtnYes.Name = "BtnYes"
        Me.BtnYes.Size = New System.Drawing.Size(72, 24)
        Me.BtnYes.TabIndex = 25
        Me.BtnYes.Text = "Ok"
        Me.BtnYes.UseVisualStyleBackColor = False
        '
        'LKoef
        '
        Me.LKoef.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LKoef.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LKoef.Location = New System.Drawing.Point(4, 504)
        Me.LKoef.Name = "LKoef"
        Me.LKoef.Size = New System.Drawing.Size(96, 28)
        Me.LKoef.TabIndex = 58
        Me.LKoef.Text = "Коэффициент к стоимости работ"
        Me.LKoef.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LSum
        '
        Me.LSum.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LSum.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LSum.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LSum.Location = New System.Drawing.Point(623, 70)
        Me.LSum.Name = "LSum"
        Me.LSum.Size = New System.Drawing.Size(72, 14)
        Me.LSum.TabIndex = 39
        Me.LSum.Text = "в том числе"
        '
        'LSum3
        '
        Me.LSum3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LSum3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LSum3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LSum3.Location = New System.Drawing.Point(613, 108)
        Me.LSum3.Name = "LSum3"
        Me.LSum3.Size = New System.Drawing.Size(64, 14)
        Me.LSum3.TabIndex = 38
        Me.LSum3.Text = "материалы"
        '
        'LSum2
        '
        Me.LSum2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LSum2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LSum2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LSum2.Location = New System.Drawing.Point(613, 88)
        Me.LSum2.Name = "LSum2"
        Me.LSum2.Size = New System.Drawing.Size(64, 14)
        Me.LSum2.TabIndex = 37
        Me.LSum2.Text = "работа"
        '
        'Sum1
        '
        Me.Sum1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Sum1.BackColor = System.Drawing.Color.CadetBlue
        Me.Sum1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Sum1.ForeColor = System.Drawing.Color.Beige
        Me.Sum1.Location = New System.Drawing.Point(679, 50)
        Me.Sum1.Name = "Sum1"
        Me.Sum1.ReadOnly = True
        Me.Sum1.Size = New System.Drawing.Size(100, 20)
        Me.Sum1.TabIndex = 5
        Me.Sum1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Sum2
        '
        Me.Sum2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Sum2.BackColor = System.Drawing.Color.CadetBlue
        Me.Sum2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Sum2.ForeColor = System.Drawing.Color.Beige
        Me.Sum2.Location = New System.Drawing.Point(679, 86)
        Me.Sum2.Name = "Sum2"
        Me.Sum2.ReadOnly = True
        Me.Sum2.Size = New System.Drawing.Size(100, 20)
        Me.Sum2.TabIndex = 6
        Me.Sum2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Sum3
        '
        Me.Sum3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Sum3.BackColor = System.Drawing.Color.CadetBlue
        Me.Sum3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Sum3.ForeColor = System.Drawing.Color.Beige
        Me.Sum3.Location = New System.Drawing.Point(679, 106)
        Me.Sum3.Name = "Sum3"
        Me.Sum3.ReadOnly = True
        Me.Sum3.Size = New System.Drawing.Size(100, 20)
        Me.Sum3.TabIndex = 7
        Me.Sum3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Ldtr
        '
        Me.Ldtr.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ldtr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Ldtr.ForeColor = System.Drawing.Color.Beige
        Me.Ldtr.Location = New System.Drawing.Point(525, 446)
        Me.Ldtr.Name = "Ldtr"
        Me.Ldtr.Size = New System.Drawing.Size(114, 28)
        Me.Ldtr.TabIndex = 30
        Me.Ldtr.Text = "Период выполнения работ по разделу"
        Me.Ldtr.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Ldt1r
        '
        Me.Ldt1r.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ldt1r.Location = New System.Drawing.Point(641, 442)
        Me.Ldt1r.Name = "Ldt1r"
        Me.Ldt1r.Size = New System.Drawing.Size(22, 14)
        Me.Ldt1r.TabIndex = 31
        Me.Ldt1r.Text = "с"
        Me.Ldt1r.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Ldt2r
        '
        Me.Ldt2r.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ldt2r.Location = New System.Drawing.Point(641, 462)
        Me.Ldt2r.Name = "Ldt2r"
        Me.Ldt2r.Size = New System.Drawing.Size(22, 14)
        Me.Ldt2r.TabIndex = 32
        Me.Ldt2r.Text = "по"
        Me.Ldt2r.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RNomer
        '
        Me.RNomer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.RNomer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.RNomer.Location = New System.Drawing.Point(4, 478)
        Me.RNomer.Name = "RNomer"
        Me.RNomer.Size = New System.Drawing.Size(42, 20)
        Me.RNomer.TabIndex = 22
        Me.RNomer.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LRazdel
        '
        Me.LRazdel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LRazdel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LRazdel.Location = New System.Drawing.Point(4, 464)
        Me.LRazdel.Name = "LRazdel"
        Me.LRazdel.Size = New System.Drawing.Size(64, 14)
        Me.LRazdel.TabIndex = 23
        Me.LRazdel.Text = "№ п/п"
        Me.LRazdel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RNaim
        '
        Me.RNaim.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RNaim.Location = New System.Drawing.Point(52, 478)
        Me.RNaim.Name = "RNaim"
        Me.RNaim.Size = New System.Drawing.Size(461, 21)
        Me.RNaim.TabIndex = 23
        '
        'LNaimLsm
        '
        Me.LNaimLsm.ForeColor = System.Drawing.Color.Beige
        Me.LNaimLsm.Location = New System.Drawing.Point(4, 8)
        Me.LNaimLsm.Name = "LNaimLsm"
        Me.LNaimLsm.Size = New System.Drawing.Size(144, 14)
        Me.LNaimLsm.TabIndex = 11
        Me.LNaimLsm.Text = "Наименование"
        Me.LNaimLsm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TNaimLsm
        '
        Me.TNaimLsm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TNaimLsm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.TNaimLsm.ForeColor = System.Drawing.SystemColors.Desktop
        Me.TNaimLsm.Location = New System.Drawing.Point(4, 24)
        Me.TNaimLsm.Name = "TNaimLsm"
        Me.TNaimLsm.Size = New System.Drawing.Size(773, 20)
        Me.TNaimLsm.TabIndex = 0
        '
        'LNomerLsm
        '
        Me.LNomerLsm.Location = New System.Drawing.Point(4, 48)
        Me.LNomerLsm.Name = "LNomerLsm"
        Me.LNomerLsm.Size = New System.Drawing.Size(80, 14)
        Me.LNomerLsm.TabIndex = 12
        Me.LNomerLsm.Text = "Номер"
        Me.LNomerLsm.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TNomerLsm
        '
        Me.TNomerLsm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.TNomerLsm.Location = New System.Drawing.Point(4, 64)
        Me.TNomerLsm.Name = "TNomerLsm"
        Me.TNomerLsm.Size = New System.Drawing.Size(168, 20)
        Me.TNomerLsm.TabIndex = 1
        '
        'LdtLsm
        '
        Me.LdtLsm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LdtLsm.Location = New System.Drawing.Point(184, 54)
        Me.LdtLsm.Name = "LdtLsm"
        Me.LdtLsm.Size = New System.Drawing.Size(136, 28)
        Me.LdtLsm.TabIndex = 14
        Me.LdtLsm.Text = "Период выполнения работ по смете"
        Me.LdtLsm.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Ldt1Lsm
        '
        Me.Ldt1Lsm.Location = New System.Drawing.Point(172, 88)
        Me.Ldt1Lsm.Name = "Ldt1Lsm"
        Me.Ldt1Lsm.Size = New System.Drawing.Size(24, 14)
        Me.Ldt1Lsm.TabIndex = 15
        Me.Ldt1Lsm.Text = "с"
        Me.Ldt1Lsm.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Ldt2Lsm
        '
        Me.Ldt2Lsm.Location = New System.Drawing.Point(172, 108)
        Me.Ldt2Lsm.Name = "Ldt2Lsm"
        Me.Ldt2Lsm.Size = New System.Drawing.Size(24, 14)
        Me.Ldt2Lsm.TabIndex = 16
        Me.Ldt2Lsm.Text = "по"
        Me.Ldt2Lsm.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DT1Lsm
        '
        Me.DT1Lsm.BackColor = System.Drawing.Color.CadetBlue
        Me.DT1Lsm.ForeColor = System.Drawing.Color.Beige
        Me.DT1Lsm.Location = New System.Drawing.Point(196, 86)
        Me.DT1Lsm.Name = "DT1Lsm"
        Me.DT1Lsm.ReadOnly = True
        Me.DT1Lsm.Size = New System.Drawing.Size(114, 20)
        Me.DT1Lsm.TabIndex = 3
        '
        'DT2Lsm
        '
        Me.DT2Lsm.BackColor = System.Drawing.Color.CadetBlue
        Me.DT2Lsm.ForeColor = System.Drawing.Color.Beige
        Me.DT2Lsm.Location = New System.Drawing.Point(196, 106)
        Me.DT2Lsm.Name = "DT2Lsm"
        Me.DT2Lsm.ReadOnly = True
        Me.DT2Lsm.Size = New System.Drawing.Size(114, 20)
        Me.DT2Lsm.TabIndex = 4
        '
        'LVid
        '
        Me.LVid.Location = New System.Drawing.Point(4, 86)
        Me.LVid.Name = "LVid"
        Me.LVid.Size = New System.Drawing.Size(80, 14)
        Me.LVid.TabIndex = 13
        Me.LVid.Text = "Вид сметы"
        '
        'Vid
        '
        Me.Vid.Items.AddRange(New Object() {"Подрядные работы", "Оборудование", "Прочие работы"})
        Me.Vid.Location = New System.Drawing.Point(4, 100)
        Me.Vid.Name = "Vid"
        Me.Vid.Size = New System.Drawing.Size(168, 21)
        Me.Vid.TabIndex = 2
        '
        'ConSm
        '
        Me.ConSm.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MSmSave, Me.MenuItem7, Me.MSmIns, Me.MSmNom, Me.MenuItem4, Me.MSmDel, Me.MenuItem10, Me.MSmNewR, Me.MSmEditR, Me.MSmDelR, Me.MenuItem13, Me.MSmExport, Me.MSmPrint})
        '
        'MSmSave
        '
        Me.MSmSave.Index = 0
        Me.MSmSave.OwnerDraw = True
        Me.MSmSave.Text = "Сохранить"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 1
        Me.MenuItem7.Text = "-"
        '
        'MSmIns
        '
        Me.MSmIns.Index = 2
        Me.MSmIns.Text = "Вставить"
        '
        'MSmNom
        '
        Me.MSmNom.Index = 3
        Me.MSmNom.Text = "Перенумерация"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 4
        Me.MenuItem4.Text = "-"
        '
        'MSmDel
        '
        Me.MSmDel.Index = 5
        Me.MSmDel.Text = "Удалить"
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 6
        Me.MenuItem10.Text = "-"
        '
        'MSmNewR
        '
        Me.MSmNewR.Index = 7
        Me.MSmNewR.Text = "Создать раздел"
        '
        'MSmEditR
        '
        Me.MSmEditR.Index = 8
        Me.MSmEditR.Text = "Редактировать"
        '
        'MSmDelR
        '
        Me.MSmDelR.Index = 9
        Me.MSmDelR.Text = "Удалить раздел"
        '
        'MenuItem13
        '
        Me.MenuItem13.Index = 10
        Me.MenuItem13.Text = "-"
        '
        'MSmExport
        '
        Me.MSmExport.Index = 11
        Me.MSmExport.Text = "Экспорт в Excel"
        '
        'MSmPrint
        '
        Me.MSmPrint.Index = 12
        Me.MSmPrint.Text = "Печать"
        '
        'DialDB
        '
        Me.DialDB.Filter = "Setup|Setup.exe"
        Me.DialDB.Title = "Укажите расположение оригинального компакт-диска"
        '
        'DgLsm
        '
        Me.DgLsm.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DgLsm.CaptionVisible = False
        Me.DgLsm.ContextMenu = Me.ConSm
        Me.DgLsm.DataMember = ""
        Me.DgLsm.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DgLsm.Location = New System.Drawing.Point(0, 128)
        Me.DgLsm.Name = "DgLsm"
        Me.DgLsm.Size = New System.Drawing.Size(783, 310)
        Me.DgLsm.TabIndex = 20
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        ' Mono's scaling to its larger font moved the right-anchored details past the tab.
        Me.AutoScale = False
        Me.ClientSize = New System.Drawing.Size(782, 563)
        Me.Controls.Add(Me.PanLsm)
        Me.Controls.Add(Me.PanSm)
        Me.Controls.Add(Me.Tab)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.TreeDB)
        Me.Controls.Add(Me.tBar)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Экспресс-смета"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Tab.ResumeLayout(False)
        Me.TabParam.ResumeLayout(False)
        Me.TabParam.PerformLayout()
        Me.TabFind.ResumeLayout(False)
        Me.TabFind.PerformLayout()
        Me.PanSm.ResumeLayout(False)
        Me.PanSm.PerformLayout()
        CType(Me.DgSmeta, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanLsm.ResumeLayout(False)
        Me.PanLsm.PerformLayout()
        CType(Me.DgLsm, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
