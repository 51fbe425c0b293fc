<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbout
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

    Friend WithEvents lnkWebSite As System.Windows.Forms.LinkLabel
    Friend WithEvents TextBox As System.Windows.Forms.TextBox
    Friend WithEvents LabelMain As System.Windows.Forms.Label
    Friend WithEvents LabelP As System.Windows.Forms.Label
    Friend WithEvents BtnOk As System.Windows.Forms.Button
    Friend WithEvents LReg As System.Windows.Forms.Label
    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAbout))
        Me.lnkWebSite = New System.Windows.Forms.LinkLabel
        Me.TextBox = New System.Windows.Forms.TextBox
        Me.LabelMain = New System.Windows.Forms.Label
        Me.LabelP = New System.Windows.Forms.Label
        Me.BtnOk = New System.Windows.Forms.Button
        Me.LReg = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lnkWebSite
        '
        Me.lnkWebSite.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkWebSite.LinkArea = New System.Windows.Forms.LinkArea(0, 0)
        Me.lnkWebSite.Location = New System.Drawing.Point(8, 240)
        Me.lnkWebSite.Name = "lnkWebSite"
        Me.lnkWebSite.Size = New System.Drawing.Size(192, 24)
        Me.lnkWebSite.TabIndex = 3
        Me.lnkWebSite.Text = "Подробнее на сайте www.ests.example"
        Me.lnkWebSite.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'TextBox
        '
        Me.TextBox.BackColor = System.Drawing.Color.PapayaWhip
        Me.TextBox.Location = New System.Drawing.Point(8, 56)
        Me.TextBox.Multiline = True
        Me.TextBox.Name = "TextBox"
        Me.TextBox.ReadOnly = True
        Me.TextBox.Size = New System.Drawing.Size(392, 152)
        Me.TextBox.TabIndex = 1
        Me.TextBox.Text = resources.GetString("TextBox.Text")
        '
        'LabelMain
        '
        Me.LabelMain.Font = New System.Drawing.Font("Times New Roman", 8.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LabelMain.Location = New System.Drawing.Point(8, 216)
        Me.LabelMain.Name = "LabelMain"
        Me.LabelMain.Size = New System.Drawing.Size(392, 16)
        Me.LabelMain.TabIndex = 2
        Me.LabelMain.Text = "© НПФ «Пример», 2003-2007 г."
        '
        'LabelP
        '
        Me.LabelP.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.LabelP.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.LabelP.Location = New System.Drawing.Point(8, 32)
        Me.LabelP.Name = "LabelP"
        Me.LabelP.Size = New System.Drawing.Size(392, 16)
        Me.LabelP.TabIndex = 4
        Me.LabelP.Text = "Экспресс-смета, версия 3.0.0"
        Me.LabelP.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BtnOk
        '
        Me.BtnOk.Location = New System.Drawing.Point(320, 236)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(75, 23)
        Me.BtnOk.TabIndex = 0
        Me.BtnOk.Text = "Ok"
        '
        'LReg
        '
        Me.LReg.ForeColor = System.Drawing.Color.DarkSalmon
        Me.LReg.Location = New System.Drawing.Point(8, 8)
        Me.LReg.Name = "LReg"
        Me.LReg.Size = New System.Drawing.Size(392, 14)
        Me.LReg.TabIndex = 5
        Me.LReg.Text = "Регион РФ:"
        '
        'frmAbout
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(408, 273)
        Me.Controls.Add(Me.LReg)
        Me.Controls.Add(Me.BtnOk)
        Me.Controls.Add(Me.LabelP)
        Me.Controls.Add(Me.LabelMain)
        Me.Controls.Add(Me.TextBox)
        Me.Controls.Add(Me.lnkWebSite)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAbout"
        Me.Text = " О программе"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
