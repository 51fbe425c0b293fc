' Stand-in for the Stimulsoft report renderer, which cannot be had here. It keeps only the
' members frmPrintStiReport calls: a report takes its text components from ReportSource, its
' data from RegData, and Show opens a plain window with the report name as its title, the text
' of each component and the registered tables in a grid. Nothing is laid out or printed.
Namespace Global.Stimulsoft.Report
    Public Enum StiReportUnitType
        Centimeters
        Inches
        Millimeters
        HundredthsOfInch
    End Enum

    Public Enum StiReportLanguageType
        CSharp
        VB
    End Enum

    Public Class StiConfig
        Public Shared ReadOnly Services As New StiServiceContainer
        Public Shared Localization As String

        Public Shared Sub LoadLocalization(ByVal file As String)
            Localization = file
        End Sub
    End Class

    ''' <summary>One shared instance of each service type, made on first request.</summary>
    Public Class StiServiceContainer
        Private ReadOnly items As New Generic.Dictionary(Of Type, Object)

        Public Function GetService(ByVal serviceType As Type) As Object
            If Not items.ContainsKey(serviceType) Then items(serviceType) = Activator.CreateInstance(serviceType)
            Return items(serviceType)
        End Function
    End Class

    Public Class StiReport
        Public PreviewSettings As UInt32
        Public PrinterSettings As Print.StiPrinterSettings
        Public ReferencedAssemblies As String()
        Public ReportAlias As String
        Public ReportAuthor As String
        Public ReportGuid As String
        Public ReportName As String
        Public ReportUnit As StiReportUnitType
        Public ScriptLanguage As StiReportLanguageType
        Public ReadOnly Texts As New Generic.List(Of Components.StiText)
        Public Data As DataSet
        Private source As String

        ''' <summary>The report template: a Report element holding one Text element per text
        ''' component, with its Name and its Text.</summary>
        Public Property ReportSource() As String
            Get
                Return source
            End Get
            Set(ByVal value As String)
                source = value
                Texts.Clear()
                If String.IsNullOrEmpty(value) Then Exit Property
                Dim doc As New System.Xml.XmlDocument
                doc.LoadXml(value)
                For Each node As System.Xml.XmlElement In doc.SelectNodes("//Text")
                    Dim t As New Components.StiText
                    t.Name = node.GetAttribute("Name")
                    t.Text = node.GetAttribute("Text")
                    Texts.Add(t)
                Next
            End Set
        End Property

        Public Sub RegData(ByVal ds As DataSet)
            Data = ds
        End Sub

        Public Function GetComponents(ByVal name As String) As Components.StiText
            Return Texts.Find(Function(t) t.Name = name)
        End Function

        Public Sub Show()
            Dim frm As New Form
            frm.Text = ReportName
            frm.Size = New Size(800, 600)
            Dim lst As New ListBox
            lst.Dock = DockStyle.Top
            For Each t As Components.StiText In Texts
                lst.Items.Add(t.Text)
            Next
            Dim grid As New DataGrid
            grid.Dock = DockStyle.Fill
            grid.DataSource = Data
            frm.Controls.Add(grid)
            frm.Controls.Add(lst)
            frm.Show()
        End Sub
    End Class
End Namespace

Namespace Global.Stimulsoft.Report.Components
    Public Class StiText
        Public Name As String
        Public Text As String
    End Class
End Namespace

Namespace Global.Stimulsoft.Report.Print
    Public Class StiPrinterSettings
        Public PrintDialogResult As DialogResult
    End Class
End Namespace

Namespace Global.Stimulsoft.Report.Render
    Public Class StiPreviewConfigService
        Public PageNewEnabled As Boolean = True
        Public SendEMailEnabled As Boolean = True
        Public PageDesignEnabled As Boolean = True
        Public PageDeleteEnabled As Boolean = True
        Public OpenEnabled As Boolean = True
        Public SaveEnabled As Boolean = True
    End Class
End Namespace
