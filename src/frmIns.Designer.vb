Partial Class frmIns
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Форма переопределяет dispose для очистки списка компонентов.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Требуется конструктором форм Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents BtnOkIns As System.Windows.Forms.Button
    Friend WithEvents BtnEscIns As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbLs As System.Windows.Forms.RadioButton
    Friend WithEvents rbOb As System.Windows.Forms.RadioButton
    Friend WithEvents TNaim As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents DT1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DT2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents VidLsm As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents rbP As System.Windows.Forms.RadioButton
    Friend WithEvents TNomm As System.Windows.Forms.TextBox
    Friend WithEvents TNomer As System.Windows.Forms.TextBox

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Можно изменять ее с помощью конструктора форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmIns))
        Me.BtnOkIns = New System.Windows.Forms.Button
        Me.BtnEscIns = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rbP = New System.Windows.Forms.RadioButton
        Me.rbLs = New System.Windows.Forms.RadioButton
        Me.rbOb = New System.Windows.Forms.RadioButton
        Me.TNaim = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.TNomm = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.DT1 = New System.Windows.Forms.DateTimePicker
        Me.DT2 = New System.Windows.Forms.DateTimePicker
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.VidLsm = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.TNomer = New System.Windows.Forms.TextBox
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnOkIns
        '
        Me.BtnOkIns.Location = New System.Drawing.Point(280, 232)
        Me.BtnOkIns.Name = "BtnOkIns"
        Me.BtnOkIns.Size = New System.Drawing.Size(80, 30)
        Me.BtnOkIns.TabIndex = 6
        Me.BtnOkIns.Text = "Ok"
        '
        'BtnEscIns
        '
        Me.BtnEscIns.Location = New System.Drawing.Point(392, 232)
        Me.BtnEscIns.Name = "BtnEscIns"
        Me.BtnEscIns.Size = New System.Drawing.Size(80, 30)
        Me.BtnEscIns.TabIndex = 7
        Me.BtnEscIns.Text = "Отмена"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.rbP, Me.rbLs, Me.rbOb})
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(128, 112)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Тип"
        '
        'rbP
        '
        Me.rbP.Image = CType(resources.GetObject("rbP.Image"), System.Drawing.Bitmap)
        Me.rbP.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.rbP.Location = New System.Drawing.Point(8, 16)
        Me.rbP.Name = "rbP"
        Me.rbP.Size = New System.Drawing.Size(112, 24)
        Me.rbP.TabIndex = 0
        Me.rbP.Text = "Папка"
        Me.rbP.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'rbLs
        '
        Me.rbLs.Image = CType(resources.GetObject("rbLs.Image"), System.Drawing.Bitmap)
        Me.rbLs.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.rbLs.Location = New System.Drawing.Point(8, 80)
        Me.rbLs.Name = "rbLs"
        Me.rbLs.Size = New System.Drawing.Size(112, 24)
        Me.rbLs.TabIndex = 2
        Me.rbLs.Text = "Смета"
        Me.rbLs.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'rbOb
        '
        Me.rbOb.Image = CType(resources.GetObject("rbOb.Image"), System.Drawing.Bitmap)
        Me.rbOb.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.rbOb.Location = New System.Drawing.Point(8, 48)
        Me.rbOb.Name = "rbOb"
        Me.rbOb.Size = New System.Drawing.Size(112, 24)
        Me.rbOb.TabIndex = 1
        Me.rbOb.Text = "Объект"
        Me.rbOb.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TNaim
        '
        Me.TNaim.Location = New System.Drawing.Point(144, 56)
        Me.TNaim.Name = "TNaim"
        Me.TNaim.Size = New System.Drawing.Size(328, 20)
        Me.TNaim.TabIndex = 1
        Me.TNaim.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(144, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(144, 23)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Наименование"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 136)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 23)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Номер"
        '
        'TNomm
        '
        Me.TNomm.Location = New System.Drawing.Point(8, 160)
        Me.TNomm.Name = "TNomm"
        Me.TNomm.Size = New System.Drawing.Size(144, 20)
        Me.TNomm.TabIndex = 2
        Me.TNomm.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(192, 136)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(240, 23)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "Период выполнения работ"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'DT1
        '
        Me.DT1.CustomFormat = "MMMM yyyy"
        Me.DT1.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DT1.Location = New System.Drawing.Point(184, 160)
        Me.DT1.MaxDate = New Date(2008, 12, 31, 0, 0, 0, 0)
        Me.DT1.MinDate = New Date(2008, 1, 1, 0, 0, 0, 0)
        Me.DT1.Name = "DT1"
        Me.DT1.Size = New System.Drawing.Size(128, 20)
        Me.DT1.TabIndex = 4
        Me.DT1.Value = New Date(2008, 1, 1, 0, 0, 0, 0)
        '
        'DT2
        '
        Me.DT2.CustomFormat = "MMMM yyyy"
        Me.DT2.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DT2.Location = New System.Drawing.Point(336, 160)
        Me.DT2.MaxDate = New Date(2008, 12, 31, 0, 0, 0, 0)
        Me.DT2.MinDate = New Date(2008, 1, 1, 0, 0, 0, 0)
        Me.DT2.Name = "DT2"
        Me.DT2.Size = New System.Drawing.Size(136, 20)
        Me.DT2.TabIndex = 5
        Me.DT2.Value = New Date(2008, 1, 1, 0, 0, 0, 0)
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(168, 160)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(16, 20)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "с"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(312, 160)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(24, 20)
        Me.Label5.TabIndex = 17
        Me.Label5.Text = "по"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'VidLsm
        '
        Me.VidLsm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.VidLsm.Items.AddRange(New Object() {"Подрядные работы", "Оборудование", "Прочие работы"})
        Me.VidLsm.Location = New System.Drawing.Point(8, 216)
        Me.VidLsm.Name = "VidLsm"
        Me.VidLsm.Size = New System.Drawing.Size(168, 21)
        Me.VidLsm.TabIndex = 3
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(8, 192)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(80, 23)
        Me.Label6.TabIndex = 19
        Me.Label6.Text = "Вид сметы"
        '
        'TNomer
        '
        Me.TNomer.Location = New System.Drawing.Point(88, 136)
        Me.TNomer.Name = "TNomer"
        Me.TNomer.Size = New System.Drawing.Size(64, 20)
        Me.TNomer.TabIndex = 20
        Me.TNomer.Text = ""
        Me.TNomer.Visible = False
        '
        'frmIns
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(480, 273)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.TNomer, Me.Label6, Me.VidLsm, Me.Label5, Me.Label4, Me.DT2, Me.DT1, Me.Label3, Me.Label2, Me.TNomm, Me.Label1, Me.TNaim, Me.GroupBox1, Me.BtnOkIns, Me.BtnEscIns})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmIns"
        Me.Text = " Создать ?"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
