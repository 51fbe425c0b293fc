Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Resources
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices.Marshal
Imports Stimulsoft.Report
Imports Stimulsoft.Base

Partial Public Class frmMain : Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

End Class
