' Declares the designer-managed part of a Windows Forms form: status-strip text boxes and
' separators, five Windows Forms timers, a file-open dialog, a tooltip, two checkboxes and a
' labelled panel. It also holds private fields for other forms, custom controls and settings, and
' five public events the form can raise to its listeners. Fields marked WithEvents can be wired to
' handlers through Handles clauses in other parts of this partial class.
Imports System.IO.Ports
Imports System.Threading
Imports CustomPanelControl
Imports System.Data.SqlClient
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PcLinkFORM
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these members are declared WithEvents, assigning a new instance to any of them
    ''' detaches the Handles-based handlers from the old object and attaches them to the new one
    ''' automatically.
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
    ''' Windows Forms timers raise Tick on the UI thread, so their handlers can update the controls
    ''' above without marshalling, but a slow Tick handler stalls the whole form while it runs.
    ''' </summary>
    Friend WithEvents TimerAcquisition As System.Windows.Forms.Timer
    Friend WithEvents SavingLogBlinkingTimer As System.Windows.Forms.Timer
    Friend WithEvents FitAcquisitionTimer As System.Windows.Forms.Timer
    Friend WithEvents SavingStatBlinkingTimer As System.Windows.Forms.Timer
    Friend WithEvents OpenLoggedDataDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents TimerStart As System.Windows.Forms.Timer
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents AccAccCHBX As System.Windows.Forms.CheckBox
    Friend WithEvents AccNaturalCHBX As System.Windows.Forms.CheckBox
    Friend WithEvents PanelCOOL As System.Windows.Forms.Panel
    Friend WithEvents COOL_LBL As System.Windows.Forms.Label


#Region " DICHIARAZIONE VARIABILI "

#End Region

    ''' <summary>
    ''' Dim at class level makes these private fields without WithEvents, so any events these
    ''' objects raise must be hooked with AddHandler rather than Handles.
    ''' </summary>
    Dim EEPROMForm As EEPROMForm
    Dim PcLinkEEPROM1 As PcLinkEEPROM

    Dim PcLinkSamples1 As PcPlugSAMPLES
    Dim StatisticsCTRL1 As StatisticsCTRL
    Dim Thermo2 As Thermometer2
    Dim NeedleGraph1 As NeedleGraph
    Dim EditLambdaForm As LambdaEditSTRUCT
    Dim Number As DisplayNumber
    Dim Graphnumber As NumberForGraph
    Dim TrendGraph As Graph
    Dim DataLogging1 As DataLogging
    Dim EnergyFitChart As EnergyFitGraph

    'calcolo del fattore di conversione usando la correzione su lambda  

    Dim x As Integer   'variabile per settare la posizione dell'ago del needlegraoh
    Dim y As Integer
    Dim oldpos As Integer

    Dim formSettings As My.MySettings

    Dim SaveScreenShotDialog As SaveFileDialog

    Dim LoggedDataForm As LoadDataLogForm
    Dim LastEnergyFITValue1 As LASTENERGYFITSAMPLE  'evita di dover trasmettere più volte la formula usata per il miglior fitting per i vari gradi energetici

#Region " ---------------------------------------------------------------- EVENTI NECESSARI ---------------------------------------------------------------- "

    ''' <summary>
    ''' RaiseEvent on any of these events does nothing when no listener has subscribed, so raising
    ''' them never needs a null check.
    ''' </summary>
    Public Event SetMiniatureData As SetMiniatureDataEventHandler
    Public Event Device_Disconnected As Device_DisconnectedEventHandler

    Public Event FormClosedDeviceInserted As FormClosedDeviceInsertedEventHandler
    Public Event MeClosed As MeClosedEventHandler
    Public Event HighligthInStart As HighligthInStartEventHandler
#End Region


    ''' <summary>
    ''' This is a second My.MySettings field besides formSettings; the two are separate references
    ''' and can point to different objects.
    ''' </summary>
    Dim _settings As My.MySettings

End Class
