<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddKf
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ChLB As System.Windows.Forms.CheckedListBox
    Friend WithEvents BtnEscAdd As System.Windows.Forms.Button
    Friend WithEvents BtnOkAdd As System.Windows.Forms.Button
    Friend WithEvents Tkr As System.Windows.Forms.TextBox
    Friend WithEvents Lkr As System.Windows.Forms.Label

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAddKf))
        Me.ChLB = New System.Windows.Forms.CheckedListBox
        Me.Tkr = New System.Windows.Forms.TextBox
        Me.Lkr = New System.Windows.Forms.Label
        Me.BtnOkAdd = New System.Windows.Forms.Button
        Me.BtnEscAdd = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'ChLB
        '
        Me.ChLB.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ChLB.BackColor = System.Drawing.Color.FloralWhite
        Me.ChLB.Location = New System.Drawing.Point(8, 8)
        Me.ChLB.Name = "ChLB"
        Me.ChLB.Size = New System.Drawing.Size(616, 364)
        Me.ChLB.TabIndex = 0
        Me.ChLB.ThreeDCheckBoxes = True
        '
        'Tkr
        '
        Me.Tkr.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Tkr.Location = New System.Drawing.Point(8, 400)
        Me.Tkr.Name = "Tkr"
        Me.Tkr.Size = New System.Drawing.Size(104, 20)
        Me.Tkr.TabIndex = 3
        '
        'Lkr
        '
        Me.Lkr.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Lkr.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Lkr.Location = New System.Drawing.Point(8, 384)
        Me.Lkr.Name = "Lkr"
        Me.Lkr.Size = New System.Drawing.Size(120, 14)
        Me.Lkr.TabIndex = 93
        Me.Lkr.Text = "Процент начисления "
        Me.Lkr.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BtnOkAdd
        '
        Me.BtnOkAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnOkAdd.Location = New System.Drawing.Point(448, 414)
        Me.BtnOkAdd.Name = "BtnOkAdd"
        Me.BtnOkAdd.Size = New System.Drawing.Size(80, 30)
        Me.BtnOkAdd.TabIndex = 5
        Me.BtnOkAdd.Text = "Ok"
        '
        'BtnEscAdd
        '
        Me.BtnEscAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnEscAdd.Location = New System.Drawing.Point(544, 414)
        Me.BtnEscAdd.Name = "BtnEscAdd"
        Me.BtnEscAdd.Size = New System.Drawing.Size(80, 30)
        Me.BtnEscAdd.TabIndex = 6
        Me.BtnEscAdd.Text = "Отмена"
        '
        'frmAddKf
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(632, 453)
        Me.Controls.Add(Me.BtnOkAdd)
        Me.Controls.Add(Me.BtnEscAdd)
        Me.Controls.Add(Me.Tkr)
        Me.Controls.Add(Me.Lkr)
        Me.Controls.Add(Me.ChLB)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddKf"
        Me.Text = " Добавление затрат и начислений"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
