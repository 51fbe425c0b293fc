Partial Class frmAddSm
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents VidLsm As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TNomm As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents DTSm2 As System.Windows.Forms.TextBox
    Friend WithEvents DTSm1 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ChLB As System.Windows.Forms.CheckedListBox
    Friend WithEvents BtnEscAdd As System.Windows.Forms.Button
    Friend WithEvents BtnOkAdd As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Reg As System.Windows.Forms.ComboBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAddSm))
        Me.ChLB = New System.Windows.Forms.CheckedListBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.VidLsm = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.TNomm = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.DTSm2 = New System.Windows.Forms.TextBox
        Me.DTSm1 = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.BtnOkAdd = New System.Windows.Forms.Button
        Me.BtnEscAdd = New System.Windows.Forms.Button
        Me.Label10 = New System.Windows.Forms.Label
        Me.Reg = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'ChLB
        '
        Me.ChLB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.ChLB.Location = New System.Drawing.Point(8, 8)
        Me.ChLB.Name = "ChLB"
        Me.ChLB.Size = New System.Drawing.Size(376, 304)
        Me.ChLB.TabIndex = 0
        Me.ChLB.ThreeDCheckBoxes = True
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.Location = New System.Drawing.Point(400, 64)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(80, 23)
        Me.Label6.TabIndex = 28
        Me.Label6.Text = "Вид сметы"
        '
        'VidLsm
        '
        Me.VidLsm.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VidLsm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.VidLsm.Enabled = False
        Me.VidLsm.Items.AddRange(New Object() {"Подрядные работы (СМР)", "Оборудование", "Пуско-наладочные работы"})
        Me.VidLsm.Location = New System.Drawing.Point(396, 88)
        Me.VidLsm.Name = "VidLsm"
        Me.VidLsm.Size = New System.Drawing.Size(232, 21)
        Me.VidLsm.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Location = New System.Drawing.Point(400, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 23)
        Me.Label2.TabIndex = 24
        Me.Label2.Text = "Номер"
        '
        'TNomm
        '
        Me.TNomm.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TNomm.Enabled = False
        Me.TNomm.Location = New System.Drawing.Point(396, 32)
        Me.TNomm.Name = "TNomm"
        Me.TNomm.Size = New System.Drawing.Size(232, 20)
        Me.TNomm.TabIndex = 1
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label8.Location = New System.Drawing.Point(428, 176)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(64, 14)
        Me.Label8.TabIndex = 97
        Me.Label8.Text = "Окончание"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.Location = New System.Drawing.Point(428, 152)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(64, 14)
        Me.Label7.TabIndex = 96
        Me.Label7.Text = "Начало"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DTSm2
        '
        Me.DTSm2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DTSm2.Enabled = False
        Me.DTSm2.Location = New System.Drawing.Point(500, 176)
        Me.DTSm2.Name = "DTSm2"
        Me.DTSm2.Size = New System.Drawing.Size(120, 20)
        Me.DTSm2.TabIndex = 4
        '
        'DTSm1
        '
        Me.DTSm1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DTSm1.Enabled = False
        Me.DTSm1.Location = New System.Drawing.Point(500, 152)
        Me.DTSm1.Name = "DTSm1"
        Me.DTSm1.Size = New System.Drawing.Size(120, 20)
        Me.DTSm1.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.Location = New System.Drawing.Point(428, 128)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(188, 14)
        Me.Label4.TabIndex = 93
        Me.Label4.Text = "Период выполнения работ"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BtnOkAdd
        '
        Me.BtnOkAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnOkAdd.Location = New System.Drawing.Point(444, 280)
        Me.BtnOkAdd.Name = "BtnOkAdd"
        Me.BtnOkAdd.Size = New System.Drawing.Size(80, 30)
        Me.BtnOkAdd.TabIndex = 5
        Me.BtnOkAdd.Text = "Ok"
        '
        'BtnEscAdd
        '
        Me.BtnEscAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnEscAdd.Location = New System.Drawing.Point(540, 280)
        Me.BtnEscAdd.Name = "BtnEscAdd"
        Me.BtnEscAdd.Size = New System.Drawing.Size(80, 30)
        Me.BtnEscAdd.TabIndex = 6
        Me.BtnEscAdd.Text = "Отмена"
        '
        'Label10
        '
        Me.Label10.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label10.ForeColor = System.Drawing.SystemColors.Desktop
        Me.Label10.Location = New System.Drawing.Point(400, 216)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(72, 14)
        Me.Label10.TabIndex = 99
        Me.Label10.Text = "Регион РФ"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Reg
        '
        Me.Reg.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Reg.Enabled = False
        Me.Reg.Location = New System.Drawing.Point(396, 232)
        Me.Reg.Name = "Reg"
        Me.Reg.Size = New System.Drawing.Size(232, 21)
        Me.Reg.TabIndex = 100
        '
        'frmAddSm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(632, 333)
        Me.Controls.Add(Me.Reg)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.BtnOkAdd)
        Me.Controls.Add(Me.BtnEscAdd)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.DTSm2)
        Me.Controls.Add(Me.DTSm1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.VidLsm)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TNomm)
        Me.Controls.Add(Me.ChLB)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddSm"
        Me.Text = " Выбор смет для привязки"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
