<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInfo
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
    <System.Diagnostics.DebuggerNonUserCode()> _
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

    Friend WithEvents TM As System.Windows.Forms.TextBox
    Friend WithEvents LM As System.Windows.Forms.Label
    Friend WithEvents LOpis As System.Windows.Forms.Label
    Friend WithEvents TObjem As System.Windows.Forms.TextBox
    Friend WithEvents TPlos As System.Windows.Forms.TextBox
    Friend WithEvents dg As System.Windows.Forms.DataGrid
    Friend WithEvents LO As System.Windows.Forms.Label
    Friend WithEvents LP As System.Windows.Forms.Label
    Friend WithEvents TOpis As System.Windows.Forms.TextBox
    '<pshlp>Форма подробной информации</pshlp>

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения пользуйтесь конструктором форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmInfo))
        Me.TM = New System.Windows.Forms.TextBox()
        Me.LM = New System.Windows.Forms.Label()
        Me.LO = New System.Windows.Forms.Label()
        Me.TObjem = New System.Windows.Forms.TextBox()
        Me.LP = New System.Windows.Forms.Label()
        Me.TPlos = New System.Windows.Forms.TextBox()
        Me.LOpis = New System.Windows.Forms.Label()
        Me.dg = New System.Windows.Forms.DataGrid()
        Me.TOpis = New System.Windows.Forms.TextBox()
        CType(Me.dg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TM
        '
        Me.TM.BackColor = System.Drawing.Color.White
        Me.TM.Location = New System.Drawing.Point(144, 32)
        Me.TM.Name = "TM"
        Me.TM.ReadOnly = True
        Me.TM.Size = New System.Drawing.Size(152, 20)
        Me.TM.TabIndex = 0
        Me.TM.Text = ""
        '
        'LM
        '
        Me.LM.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LM.Location = New System.Drawing.Point(5, 32)
        Me.LM.Name = "LM"
        Me.LM.Size = New System.Drawing.Size(120, 20)
        Me.LM.TabIndex = 1
        Me.LM.Text = "Мощность"
        '
        'LO
        '
        Me.LO.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LO.Location = New System.Drawing.Point(5, 52)
        Me.LO.Name = "LO"
        Me.LO.Size = New System.Drawing.Size(176, 20)
        Me.LO.TabIndex = 3
        Me.LO.Text = "Строительный объем, м3"
        '
        'TObjem
        '
        Me.TObjem.BackColor = System.Drawing.Color.White
        Me.TObjem.Location = New System.Drawing.Point(184, 52)
        Me.TObjem.Name = "TObjem"
        Me.TObjem.ReadOnly = True
        Me.TObjem.Size = New System.Drawing.Size(112, 20)
        Me.TObjem.TabIndex = 1
        Me.TObjem.Text = ""
        '
        'LP
        '
        Me.LP.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LP.Location = New System.Drawing.Point(5, 72)
        Me.LP.Name = "LP"
        Me.LP.Size = New System.Drawing.Size(176, 20)
        Me.LP.TabIndex = 5
        Me.LP.Text = "Общая площадь, м2"
        '
        'TPlos
        '
        Me.TPlos.BackColor = System.Drawing.Color.White
        Me.TPlos.Location = New System.Drawing.Point(184, 72)
        Me.TPlos.Name = "TPlos"
        Me.TPlos.ReadOnly = True
        Me.TPlos.Size = New System.Drawing.Size(112, 20)
        Me.TPlos.TabIndex = 2
        Me.TPlos.Text = ""
        '
        'LOpis
        '
        Me.LOpis.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LOpis.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LOpis.Location = New System.Drawing.Point(4, 8)
        Me.LOpis.Name = "LOpis"
        Me.LOpis.Size = New System.Drawing.Size(560, 24)
        Me.LOpis.TabIndex = 6
        Me.LOpis.Text = "Основные объемно-планировочные показатели"
        Me.LOpis.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'dg
        '
        Me.dg.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dg.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dg.CaptionBackColor = System.Drawing.SystemColors.Control
        Me.dg.CaptionFont = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.dg.CaptionForeColor = System.Drawing.SystemColors.ControlText
        Me.dg.CaptionText = "Техническая характеристика основных конструктивных элементов"
        Me.dg.DataMember = ""
        Me.dg.FlatMode = True
        Me.dg.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.dg.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dg.Location = New System.Drawing.Point(8, 104)
        Me.dg.Name = "dg"
        Me.dg.Size = New System.Drawing.Size(616, 328)
        Me.dg.TabIndex = 8
        '
        'TOpis
        '
        Me.TOpis.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TOpis.BackColor = System.Drawing.Color.Beige
        Me.TOpis.Enabled = False
        Me.TOpis.Location = New System.Drawing.Point(0, 48)
        Me.TOpis.Multiline = True
        Me.TOpis.Name = "TOpis"
        Me.TOpis.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TOpis.Size = New System.Drawing.Size(632, 384)
        Me.TOpis.TabIndex = 12
        Me.TOpis.Text = ""
        '
        'frmInfo
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(632, 453)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.LOpis, Me.LP, Me.TPlos, Me.LO, Me.TObjem, Me.LM, Me.TM, Me.TOpis, Me.dg})
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmInfo"
        Me.Text = " Подробная информация"
        CType(Me.dg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
