<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrintStiReport
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrintStiReport))
        Dim StiPrinterSettings2 As Stimulsoft.Report.Print.StiPrinterSettings = New Stimulsoft.Report.Print.StiPrinterSettings
        Dim StiPrinterSettings1 As Stimulsoft.Report.Print.StiPrinterSettings = New Stimulsoft.Report.Print.StiPrinterSettings
        Me.StiReport1 = New Stimulsoft.Report.StiReport
        Me.StiRepOsm = New Stimulsoft.Report.StiReport
        Me.SuspendLayout()
        '
        'StiReport1
        '
        Me.StiReport1.PreviewSettings = CType(33534111, UInt32)
        StiPrinterSettings2.PrintDialogResult = System.Windows.Forms.DialogResult.None
        Me.StiReport1.PrinterSettings = StiPrinterSettings2
        Me.StiReport1.ReferencedAssemblies = New String() {"System.Dll", "System.Drawing.Dll", "System.Windows.Forms.Dll", "System.Data.Dll", "System.Xml.Dll", "Stimulsoft.Controls.Dll", "Stimulsoft.Base.Dll", "Stimulsoft.Report.Dll"}
        Me.StiReport1.ReportAlias = "Report"
        Me.StiReport1.ReportAuthor = "Example Soft Ltd"
        Me.StiReport1.ReportGuid = "859c6be8be5d48cf83671292cdc5f512"
        Me.StiReport1.ReportName = "Report"
        Me.StiReport1.ReportSource = resources.GetString("StiReport1.ReportSource")
        Me.StiReport1.ReportUnit = Stimulsoft.Report.StiReportUnitType.Centimeters
        Me.StiReport1.ScriptLanguage = Stimulsoft.Report.StiReportLanguageType.VB
        '
        'StiRepOsm
        '
        Me.StiRepOsm.PreviewSettings = CType(33534111, UInt32)
        StiPrinterSettings1.PrintDialogResult = System.Windows.Forms.DialogResult.None
        Me.StiRepOsm.PrinterSettings = StiPrinterSettings1
        Me.StiRepOsm.ReferencedAssemblies = New String() {"System.Dll", "System.Drawing.Dll", "System.Windows.Forms.Dll", "System.Data.Dll", "System.Xml.Dll", "Stimulsoft.Controls.Dll", "Stimulsoft.Base.Dll", "Stimulsoft.Report.Dll"}
        Me.StiRepOsm.ReportAlias = "Report"
        Me.StiRepOsm.ReportAuthor = "Example Soft Ltd"
        Me.StiRepOsm.ReportGuid = "f36eb1d6b7fa4ad59910166dd5c10632"
        Me.StiRepOsm.ReportName = "Report"
        Me.StiRepOsm.ReportSource = resources.GetString("StiRepOsm.ReportSource")
        Me.StiRepOsm.ReportUnit = Stimulsoft.Report.StiReportUnitType.Centimeters
        Me.StiRepOsm.ScriptLanguage = Stimulsoft.Report.StiReportLanguageType.VB
        '
        'frmPrintStiReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6, 13)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(208, 151)
        Me.Name = "frmPrintStiReport"
        Me.Text = "frmPrintStiReport"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents StiReport1 As Stimulsoft.Report.StiReport
    Friend WithEvents StiRepOsm As Stimulsoft.Report.StiReport

End Class
