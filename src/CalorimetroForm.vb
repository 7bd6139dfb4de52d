' Declares the form's fields in a partial class marked as designer-generated: toolbar text boxes
' and separators, labels, four UI timers, a file-open dialog, a tooltip and a panel, then private
' helper-object references, settings fields, dialogs and five public events. The WithEvents
' controls can be bound to handlers through Handles clauses, while the plain Private fields
' cannot.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class CalorimetroForm
    Inherits System.Windows.Forms.Form

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these are WithEvents, assigning a new instance to the field detaches Handles-clause
    ''' handlers from the old object and attaches them to the new one.
    ''' </summary>
    Friend WithEvents MulFactorLBL As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AccStatusLBL As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LambdaTXT As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AverageLBL As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents StatSavingLBL As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LogSavingLBL As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ReadingEEPROMLBL As System.Windows.Forms.Label
    ''' <summary>
    ''' Windows Forms timers raise Tick on the UI thread through the message loop, so their handlers
    ''' may touch controls directly, but a slow handler stalls the form and delays other ticks.
    ''' </summary>
    Friend WithEvents TimerAcquisition As System.Windows.Forms.Timer
    Friend WithEvents SavingLogBlinkingTimer As System.Windows.Forms.Timer
    Friend WithEvents FitAcquisitionTimer As System.Windows.Forms.Timer
    Friend WithEvents SavingStatBlinkingTimer As System.Windows.Forms.Timer
    Friend WithEvents OpenLoggedDataDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents PanelCOOL As System.Windows.Forms.Panel
    Friend WithEvents COOL_LBL As System.Windows.Forms.Label
    Friend WithEvents FluxLOW_LBL As System.Windows.Forms.Label

#Region "Variables"

    ''' <summary>
    ''' Declared without WithEvents, so events raised by these objects must be hooked with
    ''' AddHandler rather than Handles.
    ''' </summary>
    Private EEPROMForm As EEPROMForm
    Private CalorimetroEEPROM1 As CalorimetroEEPROM
    Private CalorimetroSamples1 As PcPlugSAMPLES
    Private StatisticsCTRL1 As StatisticsCTRL
    Private Thermo2 As Thermometer2
    Private FluxMeter As Flussimetro
    Private NeedleGraph1 As NeedleGraph

    Private EditLambdaFormStruct As LambdaEditSTRUCT
    Private Number As DisplayNumber
    Private Graphnumber As NumberForGraph
    Private TrendGraph As Graph
    Private DataLogging1 As DataLogging
    Private EnergyFitChart As EnergyFitGraph

    Private x As Integer
    Private y As Integer
    Private oldpos As Integer
    ''' <summary>
    ''' formSettings and _settings are separate fields of the same settings type; assigning one
    ''' leaves the other unchanged.
    ''' </summary>
    Private formSettings As My.MySettings
    Private SaveScreenShotDialog As SaveFileDialog

    Private LoggedDataForm As LoadDataLogForm
    Private LastEnergyFITValue1 As LASTENERGYFITSAMPLE

    ''' <summary>
    ''' RaiseEvent on these with no subscriber attached does nothing, so the form can raise them
    ''' whether or not any listener exists.
    ''' </summary>
    Public Event SetMiniatureData As SetMiniatureDataEventHandler
    Public Event Device_Disconnected As Device_DisconnectedEventHandler
    Public Event FormClosedDeviceInserted As FormClosedDeviceInsertedEventHandler
    Public Event MeClosed As MeClosedEventHandler
    Public Event HighligthInStart As HighligthInStartEventHandler

    Private OpenCoverForm As OpenCoverSLide
    Private _settings As My.MySettings

#End Region

End Class
