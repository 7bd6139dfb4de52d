' Declares the fields of a Windows Forms window: designer-managed toolbar text boxes, a label,
' timers, a file dialog and a tooltip, plus private references to custom display components, saved
' settings, dialogs and three public events. Because the designer fields are WithEvents, Handles
' clauses stay bound to whatever control each field currently holds and follow it when the field
' is reassigned.
Imports CustomPanelControl
Imports System.Threading
Imports System.ComponentModel 'IMPORTED TO BE ABLE TO SPAWN COM PORT ERRORS FROM DIFFERENT THREAD
Imports System.Math
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports System.Drawing.Imaging

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PLUSForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LambdaTXT As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AverageLBL As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents StatSavingLBL As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LogSavingLBL As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AccStatusLBL As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ReadingEEPROMLBL As System.Windows.Forms.Label
    ''' <summary>
    ''' These are Windows Forms timers, not System.Threading timers, so their Tick handlers run on
    ''' the UI thread and may update controls directly.
    ''' </summary>
    Friend WithEvents TimerAcquisition As System.Windows.Forms.Timer
    Friend WithEvents FitAcquisitionTimer As System.Windows.Forms.Timer
    Friend WithEvents SavingStatBlinkingTimer As System.Windows.Forms.Timer
    Friend WithEvents OpenLoggedDataDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents TimerStart As System.Windows.Forms.Timer
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents SavingLogBlinkingTimer As System.Windows.Forms.Timer

    'Controls
    Private EEPROMForm As EEPROMForm
    ''' <summary>
    ''' These component references lack WithEvents, so Handles clauses cannot bind to their events
    ''' and any subscription must use AddHandler.
    ''' </summary>
    Private PLUSEEPROM1 As PLUSEEPROM
    Private PLUSSamples1 As PLUSSAMPLES
    Private StatisticsCTRL1 As StatisticsCTRL
    Private Thermo2 As Thermometer2
    Private NeedleGraph1 As NeedleGraph
    Private Number As DisplayNumber
    Private Graphnumber As NumberForGraph
    Private TrendGraph As Graph
    Private DataLogging1 As DataLogging
    Private EnergyFitChart As EnergyFitGraph
    'Global VAR

    'LAMBDA INTERPOLATION VALUES
    'AREA BEAM
    ''' <summary>
    ''' Both x and y are Integer, because in VB.NET the As clause applies to every name in the list.
    ''' </summary>
    Private x, y As Integer
    Private newpoint As Point
    Private oldpos As Integer

    ''' <summary>
    ''' Dim at class level declares a Private field, the same as writing Private.
    ''' </summary>
    Dim formSettings As My.MySettings
    Dim SaveScreenShotDialog As SaveFileDialog
    Dim LoggedDataForm As LoadDataLogForm
    Private LastEnergyFITValue1 As LASTENERGYFITSAMPLE

    'DEVICE EVENTS
    <CLSCompliant(False)> Public Event SetMiniatureData As SetMiniatureDataEventHandler 'EVENT WHEN DATA FROM PLUS HEAD ARRIVES
    ''' <summary>
    ''' CLSCompliant(False) exempts these event members from the compiler's CLS compliance checks.
    ''' </summary>
    <CLSCompliant(False)> Public Event Device_Disconnected As Device_DisconnectedEventHandler
    Public Event FormClosedDeviceInserted As FormClosedDeviceInsertedEventHandler

    ''' <summary>
    ''' This field is separate from formSettings even though both have the My.MySettings type, so
    ''' they hold different instances unless code assigns them the same one.
    ''' </summary>
    Private _settings As My.MySettings
End Class
