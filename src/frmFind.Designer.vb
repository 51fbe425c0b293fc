<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFind
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbNaim As System.Windows.Forms.RadioButton
    Friend WithEvents rbShifr As System.Windows.Forms.RadioButton
    Friend WithEvents tShifr As System.Windows.Forms.TextBox
    Friend WithEvents tNaim1 As System.Windows.Forms.TextBox
    Friend WithEvents tNaim2 As System.Windows.Forms.TextBox
    Friend WithEvents usl As System.Windows.Forms.ComboBox
    Friend WithEvents BtnEsc As System.Windows.Forms.Button
    Friend WithEvents BtnOk As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFind))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.usl = New System.Windows.Forms.ComboBox
        Me.tNaim2 = New System.Windows.Forms.TextBox
        Me.tNaim1 = New System.Windows.Forms.TextBox
        Me.tShifr = New System.Windows.Forms.TextBox
        Me.rbNaim = New System.Windows.Forms.RadioButton
        Me.rbShifr = New System.Windows.Forms.RadioButton
        Me.BtnEsc = New System.Windows.Forms.Button
        Me.BtnOk = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.usl)
        Me.GroupBox1.Controls.Add(Me.tNaim2)
        Me.GroupBox1.Controls.Add(Me.tNaim1)
        Me.GroupBox1.Controls.Add(Me.tShifr)
        Me.GroupBox1.Controls.Add(Me.rbNaim)
        Me.GroupBox1.Controls.Add(Me.rbShifr)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(8, 32)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(344, 200)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Поиск"
        '
        'usl
        '
        Me.usl.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.usl.Items.AddRange(New Object() {"И", "ИЛИ"})
        Me.usl.Location = New System.Drawing.Point(160, 120)
        Me.usl.Name = "usl"
        Me.usl.Size = New System.Drawing.Size(56, 21)
        Me.usl.TabIndex = 2
        '
        'tNaim2
        '
        Me.tNaim2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tNaim2.Location = New System.Drawing.Point(8, 152)
        Me.tNaim2.Name = "tNaim2"
        Me.tNaim2.Size = New System.Drawing.Size(320, 20)
        Me.tNaim2.TabIndex = 3
        '
        'tNaim1
        '
        Me.tNaim1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tNaim1.Location = New System.Drawing.Point(128, 90)
        Me.tNaim1.Name = "tNaim1"
        Me.tNaim1.Size = New System.Drawing.Size(200, 20)
        Me.tNaim1.TabIndex = 1
        '
        'tShifr
        '
        Me.tShifr.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tShifr.Enabled = False
        Me.tShifr.Location = New System.Drawing.Point(128, 40)
        Me.tShifr.Name = "tShifr"
        Me.tShifr.Size = New System.Drawing.Size(104, 20)
        Me.tShifr.TabIndex = 0
        '
        'rbNaim
        '
        Me.rbNaim.Checked = True
        Me.rbNaim.Location = New System.Drawing.Point(8, 90)
        Me.rbNaim.Name = "rbNaim"
        Me.rbNaim.Size = New System.Drawing.Size(120, 20)
        Me.rbNaim.TabIndex = 5
        Me.rbNaim.TabStop = True
        Me.rbNaim.Text = "по наименованию"
        '
        'rbShifr
        '
        Me.rbShifr.Location = New System.Drawing.Point(8, 40)
        Me.rbShifr.Name = "rbShifr"
        Me.rbShifr.Size = New System.Drawing.Size(120, 20)
        Me.rbShifr.TabIndex = 4
        Me.rbShifr.Text = "по шифру"
        '
        'BtnEsc
        '
        Me.BtnEsc.Location = New System.Drawing.Point(256, 248)
        Me.BtnEsc.Name = "BtnEsc"
        Me.BtnEsc.Size = New System.Drawing.Size(80, 30)
        Me.BtnEsc.TabIndex = 1
        Me.BtnEsc.Text = "Отмена"
        '
        'BtnOk
        '
        Me.BtnOk.Location = New System.Drawing.Point(144, 248)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(80, 30)
        Me.BtnOk.TabIndex = 0
        Me.BtnOk.Text = "Ok"
        '
        'frmFind
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(360, 293)
        Me.Controls.Add(Me.BtnOk)
        Me.Controls.Add(Me.BtnEsc)
        Me.Controls.Add(Me.GroupBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFind"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Поиск показателей"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
