<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSvod
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents BtnOk As System.Windows.Forms.Button
    Friend WithEvents LVrem As System.Windows.Forms.Label
    Friend WithEvents dgPr As CustDataGrid
    Friend WithEvents dgDop As CustDataGrid
    Friend WithEvents LItVr As System.Windows.Forms.Label
    Friend WithEvents LItPr As System.Windows.Forms.Label
    Friend WithEvents LIt As System.Windows.Forms.Label
    Friend WithEvents TIt As System.Windows.Forms.TextBox
    Friend WithEvents LPr As System.Windows.Forms.Label
    Friend WithEvents LDop As System.Windows.Forms.Label
    Friend WithEvents TItVr1 As System.Windows.Forms.TextBox
    Friend WithEvents TItPr1 As System.Windows.Forms.TextBox
    Friend WithEvents TItPr0 As System.Windows.Forms.TextBox
    Friend WithEvents TItVr0 As System.Windows.Forms.TextBox
    Friend WithEvents dgVr As CustDataGrid
    Friend WithEvents Tnds As System.Windows.Forms.TextBox
    Friend WithEvents LItDop As System.Windows.Forms.Label
    Friend WithEvents Lnds As System.Windows.Forms.Label
    Friend WithEvents TItDop1 As System.Windows.Forms.TextBox
    Friend WithEvents TItDop2 As System.Windows.Forms.TextBox
    Friend WithEvents TItDop0 As System.Windows.Forms.TextBox
    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Ее можно изменять с помощью конструктора форм Windows Form.  Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSvod))
        Me.BtnOk = New System.Windows.Forms.Button()
        Me.LVrem = New System.Windows.Forms.Label()
        Me.LItVr = New System.Windows.Forms.Label()
        Me.TItVr1 = New System.Windows.Forms.TextBox()
        Me.dgPr = New WindowsApplication2.CustDataGrid()
        Me.dgDop = New WindowsApplication2.CustDataGrid()
        Me.LItPr = New System.Windows.Forms.Label()
        Me.TItPr1 = New System.Windows.Forms.TextBox()
        Me.LIt = New System.Windows.Forms.Label()
        Me.TIt = New System.Windows.Forms.TextBox()
        Me.LPr = New System.Windows.Forms.Label()
        Me.LDop = New System.Windows.Forms.Label()
        Me.TItPr0 = New System.Windows.Forms.TextBox()
        Me.TItVr0 = New System.Windows.Forms.TextBox()
        Me.dgVr = New WindowsApplication2.CustDataGrid()
        Me.TItDop1 = New System.Windows.Forms.TextBox()
        Me.Tnds = New System.Windows.Forms.TextBox()
        Me.LItDop = New System.Windows.Forms.Label()
        Me.Lnds = New System.Windows.Forms.Label()
        Me.TItDop2 = New System.Windows.Forms.TextBox()
        Me.TItDop0 = New System.Windows.Forms.TextBox()
        CType(Me.dgPr, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgDop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgVr, System.ComponentModel.ISupportInitialize).BeginInit()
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
        'LVrem
        '
        Me.LVrem.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LVrem.ForeColor = System.Drawing.Color.Blue
        Me.LVrem.Location = New System.Drawing.Point(4, 4)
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
        Me.LItVr.Location = New System.Drawing.Point(246, 128)
        Me.LItVr.Name = "LItVr"
        Me.LItVr.Size = New System.Drawing.Size(176, 14)
        Me.LItVr.TabIndex = 13
        Me.LItVr.Text = "Итого с временными"
        Me.LItVr.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TItVr1
        '
        Me.TItVr1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TItVr1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.TItVr1.Enabled = False
        Me.TItVr1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.TItVr1.Location = New System.Drawing.Point(526, 124)
        Me.TItVr1.Name = "TItVr1"
        Me.TItVr1.Size = New System.Drawing.Size(102, 20)
        Me.TItVr1.TabIndex = 3
        Me.TItVr1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'dgPr
        '
        Me.dgPr.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgPr.CaptionVisible = False
        Me.dgPr.DataMember = ""
        Me.dgPr.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgPr.Location = New System.Drawing.Point(4, 156)
        Me.dgPr.Name = "dgPr"
        Me.dgPr.Size = New System.Drawing.Size(624, 150)
        Me.dgPr.TabIndex = 4
        '
        'dgDop
        '
        Me.dgDop.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgDop.CaptionVisible = False
        Me.dgDop.DataMember = ""
        Me.dgDop.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgDop.Location = New System.Drawing.Point(4, 340)
        Me.dgDop.Name = "dgDop"
        Me.dgDop.Size = New System.Drawing.Size(624, 120)
        Me.dgDop.TabIndex = 7
        '
        'LItPr
        '
        Me.LItPr.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LItPr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LItPr.Location = New System.Drawing.Point(246, 312)
        Me.LItPr.Name = "LItPr"
        Me.LItPr.Size = New System.Drawing.Size(176, 14)
        Me.LItPr.TabIndex = 14
        Me.LItPr.Text = "Итого с временными и прочими"
        Me.LItPr.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TItPr1
        '
        Me.TItPr1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TItPr1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.TItPr1.Enabled = False
        Me.TItPr1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.TItPr1.Location = New System.Drawing.Point(526, 308)
        Me.TItPr1.Name = "TItPr1"
        Me.TItPr1.Size = New System.Drawing.Size(102, 20)
        Me.TItPr1.TabIndex = 6
        Me.TItPr1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LIt
        '
        Me.LIt.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LIt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LIt.Location = New System.Drawing.Point(4, 512)
        Me.LIt.Name = "LIt"
        Me.LIt.Size = New System.Drawing.Size(80, 14)
        Me.LIt.TabIndex = 15
        Me.LIt.Text = "Всего"
        Me.LIt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TIt
        '
        Me.TIt.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TIt.BackColor = System.Drawing.Color.LightSteelBlue
        Me.TIt.Enabled = False
        Me.TIt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.TIt.Location = New System.Drawing.Point(88, 512)
        Me.TIt.Name = "TIt"
        Me.TIt.Size = New System.Drawing.Size(102, 20)
        Me.TIt.TabIndex = 9
        Me.TIt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LPr
        '
        Me.LPr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LPr.ForeColor = System.Drawing.Color.Blue
        Me.LPr.Location = New System.Drawing.Point(4, 138)
        Me.LPr.Name = "LPr"
        Me.LPr.Size = New System.Drawing.Size(182, 14)
        Me.LPr.TabIndex = 16
        Me.LPr.Text = "Прочие работы и затраты"
        Me.LPr.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LDop
        '
        Me.LDop.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LDop.ForeColor = System.Drawing.Color.Blue
        Me.LDop.Location = New System.Drawing.Point(4, 322)
        Me.LDop.Name = "LDop"
        Me.LDop.Size = New System.Drawing.Size(182, 14)
        Me.LDop.TabIndex = 17
        Me.LDop.Text = "Дополнительные начисления"
        Me.LDop.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TItPr0
        '
        Me.TItPr0.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TItPr0.BackColor = System.Drawing.Color.LightSteelBlue
        Me.TItPr0.Enabled = False
        Me.TItPr0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.TItPr0.Location = New System.Drawing.Point(424, 308)
        Me.TItPr0.Name = "TItPr0"
        Me.TItPr0.Size = New System.Drawing.Size(102, 20)
        Me.TItPr0.TabIndex = 18
        Me.TItPr0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TItVr0
        '
        Me.TItVr0.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TItVr0.BackColor = System.Drawing.Color.LightSteelBlue
        Me.TItVr0.Enabled = False
        Me.TItVr0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.TItVr0.Location = New System.Drawing.Point(424, 124)
        Me.TItVr0.Name = "TItVr0"
        Me.TItVr0.Size = New System.Drawing.Size(102, 20)
        Me.TItVr0.TabIndex = 19
        Me.TItVr0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'dgVr
        '
        Me.dgVr.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgVr.CaptionVisible = False
        Me.dgVr.DataMember = ""
        Me.dgVr.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgVr.Location = New System.Drawing.Point(4, 22)
        Me.dgVr.Name = "dgVr"
        Me.dgVr.Size = New System.Drawing.Size(624, 100)
        Me.dgVr.TabIndex = 20
        '
        'TItDop1
        '
        Me.TItDop1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TItDop1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.TItDop1.Enabled = False
        Me.TItDop1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.TItDop1.Location = New System.Drawing.Point(424, 462)
        Me.TItDop1.Name = "TItDop1"
        Me.TItDop1.Size = New System.Drawing.Size(102, 20)
        Me.TItDop1.TabIndex = 21
        Me.TItDop1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Tnds
        '
        Me.Tnds.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Tnds.BackColor = System.Drawing.Color.LightSteelBlue
        Me.Tnds.Enabled = False
        Me.Tnds.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Tnds.Location = New System.Drawing.Point(88, 490)
        Me.Tnds.Name = "Tnds"
        Me.Tnds.Size = New System.Drawing.Size(102, 20)
        Me.Tnds.TabIndex = 22
        Me.Tnds.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LItDop
        '
        Me.LItDop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LItDop.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LItDop.Location = New System.Drawing.Point(142, 466)
        Me.LItDop.Name = "LItDop"
        Me.LItDop.Size = New System.Drawing.Size(176, 14)
        Me.LItDop.TabIndex = 23
        Me.LItDop.Text = "Итого с дополнительными"
        Me.LItDop.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Lnds
        '
        Me.Lnds.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Lnds.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Lnds.Location = New System.Drawing.Point(4, 492)
        Me.Lnds.Name = "Lnds"
        Me.Lnds.Size = New System.Drawing.Size(80, 14)
        Me.Lnds.TabIndex = 24
        Me.Lnds.Text = "Сумма НДС"
        Me.Lnds.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TItDop2
        '
        Me.TItDop2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TItDop2.BackColor = System.Drawing.Color.LightSteelBlue
        Me.TItDop2.Enabled = False
        Me.TItDop2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.TItDop2.Location = New System.Drawing.Point(526, 462)
        Me.TItDop2.Name = "TItDop2"
        Me.TItDop2.Size = New System.Drawing.Size(102, 20)
        Me.TItDop2.TabIndex = 25
        Me.TItDop2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TItDop0
        '
        Me.TItDop0.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TItDop0.BackColor = System.Drawing.Color.LightSteelBlue
        Me.TItDop0.Enabled = False
        Me.TItDop0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.TItDop0.Location = New System.Drawing.Point(322, 462)
        Me.TItDop0.Name = "TItDop0"
        Me.TItDop0.Size = New System.Drawing.Size(102, 20)
        Me.TItDop0.TabIndex = 26
        Me.TItDop0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'frmSvod
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(632, 543)
        Me.Controls.Add(Me.TItDop0)
        Me.Controls.Add(Me.TItDop2)
        Me.Controls.Add(Me.Lnds)
        Me.Controls.Add(Me.LItDop)
        Me.Controls.Add(Me.Tnds)
        Me.Controls.Add(Me.TItDop1)
        Me.Controls.Add(Me.dgVr)
        Me.Controls.Add(Me.TItVr0)
        Me.Controls.Add(Me.TItPr0)
        Me.Controls.Add(Me.LDop)
        Me.Controls.Add(Me.LPr)
        Me.Controls.Add(Me.LIt)
        Me.Controls.Add(Me.TIt)
        Me.Controls.Add(Me.LItPr)
        Me.Controls.Add(Me.TItPr1)
        Me.Controls.Add(Me.dgPr)
        Me.Controls.Add(Me.dgDop)
        Me.Controls.Add(Me.LItVr)
        Me.Controls.Add(Me.TItVr1)
        Me.Controls.Add(Me.LVrem)
        Me.Controls.Add(Me.BtnOk)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSvod"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Сводный сметный расчет"
        CType(Me.dgPr, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgDop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgVr, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
