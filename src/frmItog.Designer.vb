Partial Class frmItog
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents BtnOk As System.Windows.Forms.Button
    Friend WithEvents ProcVr As System.Windows.Forms.TextBox
    Friend WithEvents LVr As System.Windows.Forms.Label
    Friend WithEvents SumVR As System.Windows.Forms.TextBox
    Friend WithEvents Vrem As System.Windows.Forms.ComboBox
    Friend WithEvents LVrem As System.Windows.Forms.Label
    Friend WithEvents dgPr As CustDataGrid
    Friend WithEvents dgDop As CustDataGrid
    Friend WithEvents LItVr As System.Windows.Forms.Label
    Friend WithEvents TItVr As System.Windows.Forms.TextBox
    Friend WithEvents LItPr As System.Windows.Forms.Label
    Friend WithEvents TItPr As System.Windows.Forms.TextBox
    Friend WithEvents LIt As System.Windows.Forms.Label
    Friend WithEvents TIt As System.Windows.Forms.TextBox
    Friend WithEvents BtnDop As System.Windows.Forms.Button
    Friend WithEvents MClose As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MAdd As System.Windows.Forms.MenuItem
    Friend WithEvents MDel As System.Windows.Forms.MenuItem
    Friend WithEvents BtnPr As System.Windows.Forms.Button
    Friend WithEvents ContPr As System.Windows.Forms.ContextMenu
    Friend WithEvents ContDop As System.Windows.Forms.ContextMenu
    Friend WithEvents MClose2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MAdd2 As System.Windows.Forms.MenuItem
    Friend WithEvents MDel2 As System.Windows.Forms.MenuItem
    Friend WithEvents LPr As System.Windows.Forms.Label
    Friend WithEvents LDop As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmItog))
        Me.BtnOk = New System.Windows.Forms.Button()
        Me.BtnDop = New System.Windows.Forms.Button()
        Me.ProcVr = New System.Windows.Forms.TextBox()
        Me.LVr = New System.Windows.Forms.Label()
        Me.SumVR = New System.Windows.Forms.TextBox()
        Me.Vrem = New System.Windows.Forms.ComboBox()
        Me.LVrem = New System.Windows.Forms.Label()
        Me.LItVr = New System.Windows.Forms.Label()
        Me.TItVr = New System.Windows.Forms.TextBox()
        Me.dgPr = New CustDataGrid()
        Me.ContPr = New System.Windows.Forms.ContextMenu()
        Me.MClose = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.MAdd = New System.Windows.Forms.MenuItem()
        Me.MDel = New System.Windows.Forms.MenuItem()
        Me.dgDop = New CustDataGrid()
        Me.ContDop = New System.Windows.Forms.ContextMenu()
        Me.MClose2 = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.MAdd2 = New System.Windows.Forms.MenuItem()
        Me.MDel2 = New System.Windows.Forms.MenuItem()
        Me.LItPr = New System.Windows.Forms.Label()
        Me.TItPr = New System.Windows.Forms.TextBox()
        Me.LIt = New System.Windows.Forms.Label()
        Me.TIt = New System.Windows.Forms.TextBox()
        Me.BtnPr = New System.Windows.Forms.Button()
        Me.LPr = New System.Windows.Forms.Label()
        Me.LDop = New System.Windows.Forms.Label()
        CType(Me.dgPr, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgDop, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BtnOk
        '
        Me.BtnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnOk.Location = New System.Drawing.Point(524, 500)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(96, 32)
        Me.BtnOk.TabIndex = 10
        Me.BtnOk.Text = "Ok"
        '
        'BtnDop
        '
        Me.BtnDop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDop.Image = CType(resources.GetObject("BtnDop.Image"), System.Drawing.Image)
        Me.BtnDop.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnDop.Location = New System.Drawing.Point(16, 474)
        Me.BtnDop.Name = "BtnDop"
        Me.BtnDop.Size = New System.Drawing.Size(80, 32)
        Me.BtnDop.TabIndex = 8
        Me.BtnDop.Text = "  Добавить"
        Me.BtnDop.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ProcVr
        '
        Me.ProcVr.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProcVr.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ProcVr.Enabled = False
        Me.ProcVr.Location = New System.Drawing.Point(492, 45)
        Me.ProcVr.Name = "ProcVr"
        Me.ProcVr.Size = New System.Drawing.Size(48, 20)
        Me.ProcVr.TabIndex = 1
        '
        'LVr
        '
        Me.LVr.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LVr.Location = New System.Drawing.Point(444, 48)
        Me.LVr.Name = "LVr"
        Me.LVr.Size = New System.Drawing.Size(48, 14)
        Me.LVr.TabIndex = 12
        Me.LVr.Text = "%, руб."
        Me.LVr.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SumVR
        '
        Me.SumVR.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SumVR.BackColor = System.Drawing.Color.LightSteelBlue
        Me.SumVR.Enabled = False
        Me.SumVR.Location = New System.Drawing.Point(540, 45)
        Me.SumVR.Name = "SumVR"
        Me.SumVR.Size = New System.Drawing.Size(88, 20)
        Me.SumVR.TabIndex = 2
        Me.SumVR.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Vrem
        '
        Me.Vrem.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Vrem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Vrem.Location = New System.Drawing.Point(4, 24)
        Me.Vrem.Name = "Vrem"
        Me.Vrem.Size = New System.Drawing.Size(624, 21)
        Me.Vrem.TabIndex = 0
        '
        'LVrem
        '
        Me.LVrem.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LVrem.Location = New System.Drawing.Point(4, 8)
        Me.LVrem.Name = "LVrem"
        Me.LVrem.Size = New System.Drawing.Size(182, 14)
        Me.LVrem.TabIndex = 11
        Me.LVrem.Text = "Временные здания и сооружения"
        Me.LVrem.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LItVr
        '
        Me.LItVr.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LItVr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LItVr.Location = New System.Drawing.Point(400, 74)
        Me.LItVr.Name = "LItVr"
        Me.LItVr.Size = New System.Drawing.Size(120, 14)
        Me.LItVr.TabIndex = 13
        Me.LItVr.Text = "Итого с временными"
        Me.LItVr.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TItVr
        '
        Me.TItVr.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TItVr.BackColor = System.Drawing.Color.LightSteelBlue
        Me.TItVr.Enabled = False
        Me.TItVr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.TItVr.Location = New System.Drawing.Point(526, 70)
        Me.TItVr.Name = "TItVr"
        Me.TItVr.Size = New System.Drawing.Size(102, 20)
        Me.TItVr.TabIndex = 3
        Me.TItVr.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'dgPr
        '
        Me.dgPr.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgPr.CaptionVisible = False
        Me.dgPr.ContextMenu = Me.ContPr
        Me.dgPr.DataMember = ""
        Me.dgPr.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgPr.Location = New System.Drawing.Point(4, 92)
        Me.dgPr.Name = "dgPr"
        Me.dgPr.Size = New System.Drawing.Size(624, 170)
        Me.dgPr.TabIndex = 4
        '
        'ContPr
        '
        Me.ContPr.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MClose, Me.MenuItem1, Me.MAdd, Me.MDel})
        '
        'MClose
        '
        Me.MClose.Index = 0
        Me.MClose.OwnerDraw = True
        Me.MClose.Text = "Закрыть"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 1
        Me.MenuItem1.Text = "-"
        '
        'MAdd
        '
        Me.MAdd.Index = 2
        Me.MAdd.Text = "Добавить"
        '
        'MDel
        '
        Me.MDel.Index = 3
        Me.MDel.Text = "Удалить"
        '
        'dgDop
        '
        Me.dgDop.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgDop.CaptionVisible = False
        Me.dgDop.ContextMenu = Me.ContDop
        Me.dgDop.DataMember = ""
        Me.dgDop.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgDop.Location = New System.Drawing.Point(4, 330)
        Me.dgDop.Name = "dgDop"
        Me.dgDop.Size = New System.Drawing.Size(624, 140)
        Me.dgDop.TabIndex = 7
        '
        'ContDop
        '
        Me.ContDop.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MClose2, Me.MenuItem2, Me.MAdd2, Me.MDel2})
        '
        'MClose2
        '
        Me.MClose2.Index = 0
        Me.MClose2.OwnerDraw = True
        Me.MClose2.Text = "Закрыть"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.Text = "-"
        '
        'MAdd2
        '
        Me.MAdd2.Index = 2
        Me.MAdd2.Text = "Добавить"
        '
        'MDel2
        '
        Me.MDel2.Index = 3
        Me.MDel2.Text = "Удалить"
        '
        'LItPr
        '
        Me.LItPr.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LItPr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LItPr.Location = New System.Drawing.Point(344, 270)
        Me.LItPr.Name = "LItPr"
        Me.LItPr.Size = New System.Drawing.Size(176, 14)
        Me.LItPr.TabIndex = 14
        Me.LItPr.Text = "Итого с временными и прочими"
        Me.LItPr.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TItPr
        '
        Me.TItPr.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TItPr.BackColor = System.Drawing.Color.LightSteelBlue
        Me.TItPr.Enabled = False
        Me.TItPr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.TItPr.Location = New System.Drawing.Point(526, 266)
        Me.TItPr.Name = "TItPr"
        Me.TItPr.Size = New System.Drawing.Size(102, 20)
        Me.TItPr.TabIndex = 6
        Me.TItPr.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LIt
        '
        Me.LIt.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LIt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LIt.Location = New System.Drawing.Point(472, 478)
        Me.LIt.Name = "LIt"
        Me.LIt.Size = New System.Drawing.Size(48, 14)
        Me.LIt.TabIndex = 15
        Me.LIt.Text = "Всего"
        Me.LIt.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TIt
        '
        Me.TIt.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TIt.BackColor = System.Drawing.Color.LightSteelBlue
        Me.TIt.Enabled = False
        Me.TIt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.TIt.Location = New System.Drawing.Point(526, 474)
        Me.TIt.Name = "TIt"
        Me.TIt.Size = New System.Drawing.Size(102, 20)
        Me.TIt.TabIndex = 9
        Me.TIt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BtnPr
        '
        Me.BtnPr.Image = CType(resources.GetObject("BtnPr.Image"), System.Drawing.Image)
        Me.BtnPr.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnPr.Location = New System.Drawing.Point(16, 266)
        Me.BtnPr.Name = "BtnPr"
        Me.BtnPr.Size = New System.Drawing.Size(80, 32)
        Me.BtnPr.TabIndex = 5
        Me.BtnPr.Text = "  Добавить"
        Me.BtnPr.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LPr
        '
        Me.LPr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LPr.Location = New System.Drawing.Point(4, 74)
        Me.LPr.Name = "LPr"
        Me.LPr.Size = New System.Drawing.Size(182, 14)
        Me.LPr.TabIndex = 16
        Me.LPr.Text = "Прочие работы и затраты"
        Me.LPr.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LDop
        '
        Me.LDop.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LDop.Location = New System.Drawing.Point(4, 312)
        Me.LDop.Name = "LDop"
        Me.LDop.Size = New System.Drawing.Size(182, 14)
        Me.LDop.TabIndex = 17
        Me.LDop.Text = "Дополнительные начисления"
        Me.LDop.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmItog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(632, 543)
        Me.Controls.Add(Me.LDop)
        Me.Controls.Add(Me.LPr)
        Me.Controls.Add(Me.BtnPr)
        Me.Controls.Add(Me.LIt)
        Me.Controls.Add(Me.TIt)
        Me.Controls.Add(Me.LItPr)
        Me.Controls.Add(Me.TItPr)
        Me.Controls.Add(Me.dgPr)
        Me.Controls.Add(Me.dgDop)
        Me.Controls.Add(Me.LItVr)
        Me.Controls.Add(Me.TItVr)
        Me.Controls.Add(Me.ProcVr)
        Me.Controls.Add(Me.LVr)
        Me.Controls.Add(Me.SumVR)
        Me.Controls.Add(Me.Vrem)
        Me.Controls.Add(Me.LVrem)
        Me.Controls.Add(Me.BtnDop)
        Me.Controls.Add(Me.BtnOk)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmItog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Сводный сметный расчет"
        CType(Me.dgPr, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgDop, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
