Imports CustomPanelControl, CustomDataTypes
Imports System.Threading.Thread
Imports System.Drawing.Imaging
Imports System.Security.Cryptography
Imports System.Windows.Forms.DataVisualization.Charting
Imports PdfSharp
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing
Imports Microsoft.VisualBasic.PowerPacks

Partial Public Class MainForm

    Inherits System.Windows.Forms.Form

End Class
