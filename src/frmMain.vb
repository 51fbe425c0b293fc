' Holds the main window's construction, teardown and shared state. The constructor builds the base
' Form, and VB then runs the field initializers below: povtor and obnTree become False, mdtvid
' gets an empty table, and pRegKey gets the machine registry root. Only after that does it call
' InitializeComponent, so that method can already rely on those four values. Dispose releases the
' components container and then always hands off to the base Form. The WithEvents fields expose
' menus, toolbar buttons, a tree, tabs, grids and input boxes to handlers in the rest of the
' class, and the private fields keep drawing, tree-copy and data-binding state between those
' handlers.
Partial Public Class frmMain

#Region " Форма оформмления в стиле Windows Forms "

    ''' <summary>
    ''' The constructor takes no arguments, so every setting the form starts with comes from the
    ''' field initializers and InitializeComponent, not from the caller.
    ''' </summary>
    Public Sub New()
        ' MyBase.New must come first, because VB runs this class's field initializers right after
        ' the base constructor returns. Putting InitializeComponent before it is not allowed, and
        ' putting it after keeps the initialized fields in place before any control setup runs.
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' This overrides the Form's Dispose(Boolean). Overloads keeps the inherited parameterless
    ''' Dispose callable. In the standard pattern, disposing is True when code calls Dispose() and
    ''' False when the finalizer runs, and on that path other managed objects must not be touched.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed resources are released only when disposing is True. On the finalizer path the
        ' container may already have been collected, so it is left alone.
        If disposing Then
            ' components stays Nothing when nothing was ever added to the container. The Is
            ' Nothing test stops a NullReferenceException in that case.
            If Not (components Is Nothing) Then
                ' Disposing the container disposes every component registered in it, so objects
                ' placed there need no separate cleanup here.
                components.Dispose()
            End If
        End If
        ' The base call runs for both values of disposing. It lets the Form dispose its child
        ' controls and release its window handle, and skipping it would leave them alive.
        MyBase.Dispose(disposing)
    End Sub

    'Обязательная для конструктора Windows формы - не изменять
    ' необходимое пространство имен
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods of this class attach to these objects through Handles clauses.
    ''' Assigning another instance to a field moves those handlers to the new object, and assigning
    ''' Nothing detaches them.
    ''' </summary>
    Friend WithEvents ImList As System.Windows.Forms.ImageList
    Friend WithEvents ContBar As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents tBar As System.Windows.Forms.ToolBar
    Friend WithEvents BtnNew As System.Windows.Forms.ToolBarButton
    Friend WithEvents Sep1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents BtnTree As System.Windows.Forms.ToolBarButton
    Friend WithEvents BtnFind As System.Windows.Forms.ToolBarButton
    Friend WithEvents BtnBook As System.Windows.Forms.ToolBarButton
    Friend WithEvents Sep2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents BtnDel As System.Windows.Forms.ToolBarButton
    Friend WithEvents BtnServis As System.Windows.Forms.ToolBarButton
    Friend WithEvents Sep3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter

#End Region


    ''' <summary>
    ''' These controls are Friend, so any code in the same assembly can reach them, not only this
    ''' form. Renaming or retyping one can break callers elsewhere in the project.
    ''' </summary>
    Friend WithEvents TreeDB As System.Windows.Forms.TreeView
    Friend WithEvents MenuRazd As System.Windows.Forms.MenuItem
    Friend WithEvents MenuVrem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuRezerv As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents ContTreeDB As System.Windows.Forms.ContextMenu
    Friend WithEvents MCopy As System.Windows.Forms.MenuItem
    Friend WithEvents MPaste As System.Windows.Forms.MenuItem
    Friend WithEvents MDel As System.Windows.Forms.MenuItem
    Friend WithEvents MFind As System.Windows.Forms.MenuItem
    Friend WithEvents ImTreeDB As System.Windows.Forms.ImageList
    Friend WithEvents MSep1 As System.Windows.Forms.MenuItem
    Friend WithEvents MSep2 As System.Windows.Forms.MenuItem
    Friend WithEvents MUnDel As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MOpen As System.Windows.Forms.MenuItem
    Friend WithEvents Tab As System.Windows.Forms.TabControl
    Friend WithEvents TabParam As System.Windows.Forms.TabPage
    Friend WithEvents BtnOk As System.Windows.Forms.Button
    Friend WithEvents LVidLsm As System.Windows.Forms.Label
    Friend WithEvents VidLsm As System.Windows.Forms.ComboBox
    Friend WithEvents Ldt As System.Windows.Forms.Label
    Friend WithEvents LNomer As System.Windows.Forms.Label
    Friend WithEvents TNomer As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TNaim As System.Windows.Forms.TextBox
    Friend WithEvents TabFind As System.Windows.Forms.TabPage
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents usl As System.Windows.Forms.ComboBox
    Friend WithEvents tNaim2 As System.Windows.Forms.TextBox
    Friend WithEvents BtnStart As System.Windows.Forms.Button
    Friend WithEvents tNaim1 As System.Windows.Forms.TextBox
    Friend WithEvents PanSm As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TNaimSm As System.Windows.Forms.TextBox
    Friend WithEvents DgSmeta As System.Windows.Forms.DataGrid
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TNomerSm As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LPR As System.Windows.Forms.Label
    Friend WithEvents SumPR As System.Windows.Forms.TextBox
    Friend WithEvents LOB As System.Windows.Forms.Label
    Friend WithEvents SumOB As System.Windows.Forms.TextBox
    Friend WithEvents LSMR As System.Windows.Forms.Label
    Friend WithEvents SumSMR As System.Windows.Forms.TextBox
    Friend WithEvents BtnAccept As System.Windows.Forms.ToolBarButton
    Friend WithEvents BtnFree As System.Windows.Forms.ToolBarButton
    Friend WithEvents MenuKoef As System.Windows.Forms.MenuItem
    Friend WithEvents BtnSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents BtnPrint As System.Windows.Forms.ToolBarButton
    Friend WithEvents DTSm1 As System.Windows.Forms.TextBox
    Friend WithEvents DTSm2 As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents DT1 As System.Windows.Forms.TextBox
    Friend WithEvents Ldt1 As System.Windows.Forms.Label
    Friend WithEvents Ldt2 As System.Windows.Forms.Label
    Friend WithEvents DT2 As System.Windows.Forms.TextBox
    Friend WithEvents ContOsm As System.Windows.Forms.ContextMenu
    Friend WithEvents MOsmAdd As System.Windows.Forms.MenuItem
    Friend WithEvents MOsmDel As System.Windows.Forms.MenuItem
    Friend WithEvents MOsmSave As System.Windows.Forms.MenuItem
    Friend WithEvents MOsmPrint As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents PanLsm As System.Windows.Forms.Panel
    Friend WithEvents LNaimLsm As System.Windows.Forms.Label
    Friend WithEvents TNaimLsm As System.Windows.Forms.TextBox
    Friend WithEvents LNomerLsm As System.Windows.Forms.Label
    Friend WithEvents TNomerLsm As System.Windows.Forms.TextBox
    Friend WithEvents LdtLsm As System.Windows.Forms.Label
    Friend WithEvents Ldt1Lsm As System.Windows.Forms.Label
    Friend WithEvents DT1Lsm As System.Windows.Forms.TextBox
    Friend WithEvents Ldt2Lsm As System.Windows.Forms.Label
    Friend WithEvents DT2Lsm As System.Windows.Forms.TextBox
    Friend WithEvents LVid As System.Windows.Forms.Label
    Friend WithEvents Vid As System.Windows.Forms.ComboBox
    Friend WithEvents RNaim As System.Windows.Forms.ComboBox
    Friend WithEvents LRazdel As System.Windows.Forms.Label
    Friend WithEvents RNomer As System.Windows.Forms.TextBox
    Friend WithEvents Sum1 As System.Windows.Forms.TextBox
    Friend WithEvents Sum2 As System.Windows.Forms.TextBox
    Friend WithEvents Sum3 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' DT1R and DT2R are DateTimePicker controls, while DT1, DT2, DTSm1, DTSm2, DT1Lsm and DT2Lsm
    ''' are plain TextBoxes. Values in the TextBoxes reach code as Text strings, not as DateTime
    ''' values.
    ''' </summary>
    Friend WithEvents DT2R As System.Windows.Forms.DateTimePicker
    Friend WithEvents DT1R As System.Windows.Forms.DateTimePicker
    Friend WithEvents BtnEdit As System.Windows.Forms.ToolBarButton
    Friend WithEvents BtnYes As System.Windows.Forms.Button
    Friend WithEvents BtnNo As System.Windows.Forms.Button
    Friend WithEvents LNaim As System.Windows.Forms.Label
    Friend WithEvents S1 As System.Windows.Forms.TextBox
    Friend WithEvents S2 As System.Windows.Forms.TextBox
    Friend WithEvents S3 As System.Windows.Forms.TextBox
    Friend WithEvents TIt As System.Windows.Forms.TextBox
    Friend WithEvents LS3 As System.Windows.Forms.Label
    Friend WithEvents LS2 As System.Windows.Forms.Label
    Friend WithEvents LS1 As System.Windows.Forms.Label
    Friend WithEvents LSum As System.Windows.Forms.Label
    Friend WithEvents LSum3 As System.Windows.Forms.Label
    Friend WithEvents LSum2 As System.Windows.Forms.Label
    Friend WithEvents Ldtr As System.Windows.Forms.Label
    Friend WithEvents Ldt1r As System.Windows.Forms.Label
    Friend WithEvents Ldt2r As System.Windows.Forms.Label
    Friend WithEvents ContLsm As System.Windows.Forms.ContextMenu
    Friend WithEvents MNewR As System.Windows.Forms.MenuItem
    Friend WithEvents MDelR As System.Windows.Forms.MenuItem
    Friend WithEvents MEditR As System.Windows.Forms.MenuItem
    Friend WithEvents MLsmSave As System.Windows.Forms.MenuItem
    Friend WithEvents MLsmPrint As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents BtnOpen As System.Windows.Forms.ToolBarButton
    Friend WithEvents ConSm As System.Windows.Forms.ContextMenu
    Friend WithEvents MSmSave As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MSmNewR As System.Windows.Forms.MenuItem
    Friend WithEvents MSmEditR As System.Windows.Forms.MenuItem
    Friend WithEvents MSmDelR As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    Friend WithEvents MSmPrint As System.Windows.Forms.MenuItem
    Friend WithEvents MSmDel As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents MCreate As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' DgSmeta is a stock System.Windows.Forms.DataGrid, but this field uses the project type
    ''' WindowsApplication2.CustDataGrid. Code that uses DgLsm may depend on members that only that
    ''' type provides, so changing the declaration can break those uses.
    ''' </summary>
    Friend WithEvents DgLsm As WindowsApplication2.CustDataGrid
    Friend WithEvents LSt As System.Windows.Forms.Label
    Friend WithEvents St1 As System.Windows.Forms.TextBox
    Friend WithEvents St2 As System.Windows.Forms.TextBox
    Friend WithEvents St3 As System.Windows.Forms.TextBox
    Friend WithEvents LS As System.Windows.Forms.Label
    Friend WithEvents TKoef As System.Windows.Forms.TextBox
    Friend WithEvents LKoef As System.Windows.Forms.Label
    Friend WithEvents Razdel As System.Windows.Forms.ListBox
    Friend WithEvents TNamer As System.Windows.Forms.TextBox
    Friend WithEvents MSmIns As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MSmNom As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents MExp As System.Windows.Forms.MenuItem
    Friend WithEvents BtnImp As System.Windows.Forms.ToolBarButton
    Friend WithEvents BtnDo As System.Windows.Forms.Button
    Friend WithEvents Reg As System.Windows.Forms.ComboBox
    Friend WithEvents lReg As System.Windows.Forms.Label
    Friend WithEvents pBar As System.Windows.Forms.ProgressBar
    Friend WithEvents DialDB As System.Windows.Forms.OpenFileDialog
    Friend WithEvents mReg As System.Windows.Forms.CheckBox
    Friend WithEvents RegSm As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents RegOsm As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents MenuDop As System.Windows.Forms.MenuItem
    Friend WithEvents BtnKfSm As System.Windows.Forms.Button
    Friend WithEvents BtnClose As System.Windows.Forms.ToolBarButton
    Friend WithEvents BtnKf As System.Windows.Forms.Button
    Friend WithEvents BtnEx As System.Windows.Forms.ToolBarButton
    Friend WithEvents MLsmExport As System.Windows.Forms.MenuItem
    Friend WithEvents MSmExport As System.Windows.Forms.MenuItem
    Friend WithEvents MOsmExport As System.Windows.Forms.MenuItem

    ''' <summary>
    ''' Brush and Font implement IDisposable and wrap GDI+ handles. All four drawing fields start as
    ''' Nothing and are not registered in components.
    ''' </summary>
    Private negativeBackBrush As System.Drawing.Brush
    Private negativeTextBrush As System.Drawing.Brush
    Private currentRowFont As System.Drawing.Font
    Private currentRowBackBrush As System.Drawing.Brush
    ''' <summary>
    ''' hitRow starts at 0 until it is assigned, and 0 is also the first row index of a grid.
    ''' </summary>
    Private hitRow As Integer
    ''' <summary>
    ''' This ToolTip is a private field with no initializer, so it stays Nothing until it is
    ''' assigned.
    ''' </summary>
    Private toolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' del_poz has no initializer, so it starts False, the same value povtor is given explicitly
    ''' below.
    ''' </summary>
    Private del_poz As Boolean
    Private povtor As Boolean = False
    ''' <summary>
    ''' CloneNode starts as Nothing. CloneFolder and CloneBoss are Strings without initializers, so
    ''' they also start as Nothing, not as empty strings.
    ''' </summary>
    Private CloneNode As System.Windows.Forms.TreeNode
    Private CloneFolder As String
    Private CloneBoss As String
    ''' <summary>
    ''' mdsSm is the only Public field here. Code in any assembly that references this form can read
    ''' or replace the DataSet, unlike the Friend controls and the Private state.
    ''' </summary>
    Public mdsSm As System.Data.DataSet
    Private mdsSpr As System.Data.DataSet
    ''' <summary>
    ''' mdtvid is the only data object created at declaration, so it is an empty table with no
    ''' columns from construction on. mdsSm, mdsSpr, mdvR and cm all start as Nothing.
    ''' </summary>
    Private mdtvid As System.Data.DataTable = New System.Data.DataTable()
    ''' <summary>
    ''' obnTree is a Boolean initialized explicitly to False before InitializeComponent runs.
    ''' </summary>
    Private obnTree As Boolean = False
    Private mdvR As System.Data.DataView
    ''' <summary>
    ''' A CurrencyManager tracks the current position in one bound list. It stays Nothing until
    ''' assigned, so reading its Position or Current before then throws.
    ''' </summary>
    Private cm As System.Windows.Forms.CurrencyManager
    ''' <summary>
    ''' pRegKey starts at the HKEY_LOCAL_MACHINE root, so any subkey opened through it refers to
    ''' machine-wide settings rather than to the current user's hive.
    ''' </summary>
    Private pRegKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine
End Class
