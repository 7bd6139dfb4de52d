Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Math
Imports System.IO
Imports System.Drawing.Printing
Imports System.ComponentModel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PLUS2_64_Form
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents CalDueCHBX As System.Windows.Forms.CheckBox
    Friend WithEvents CalDueLBL As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents CustomPanel20 As CustomPanelControl.CustomPanel
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents EEPROMBTN As System.Windows.Forms.Button
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PanelCOOL As System.Windows.Forms.Panel
    Friend WithEvents COOL_LBL As System.Windows.Forms.Label
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents MulFactorLBL As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AccStatusLBL As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LambdaTXT As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AverageLBL As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents StatSavingLBL As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LogSavingLBL As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents CalDueExpiredLBL As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ReadingEEPROMProgBar As ORION.CustomProgressBar
    Friend WithEvents ReadingEEPROMLBL As System.Windows.Forms.Label
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    ''' <summary>
    ''' This strip declares a second, separate set of status boxes with the same roles as those on
    ''' ToolStrip1, marked by the 64 suffix. Writing text to one box does not change its
    ''' counterpart.
    ''' </summary>
    Friend WithEvents MulFactorLBL64 As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AccStatusLBL64 As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LambdaTXT64 As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AverageLBL64 As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents StatSavingLBL64 As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LogSavingLBL64 As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents CalDueExpiredLBL64 As System.Windows.Forms.ToolStripTextBox
    ''' <summary>
    ''' Windows Forms timers raise Tick on the UI thread, so their handlers can touch controls
    ''' directly. A slow Tick handler freezes the window, and ticks from these timers never run at
    ''' the same time as each other.
    ''' </summary>
    Friend WithEvents TimerAcquisition As System.Windows.Forms.Timer
    Friend WithEvents SavingStatBlinkingTimer As System.Windows.Forms.Timer
    Friend WithEvents SavingLogBlinkingTimer As System.Windows.Forms.Timer
    Friend WithEvents FitAcquisitionTimer As System.Windows.Forms.Timer
    Friend WithEvents OpenLoggedDataDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents TimerStart As System.Windows.Forms.Timer
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Timer2 to Timer5 are also UI-thread timers, so the same rules apply to them as to the timers
    ''' above.
    ''' </summary>
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents Timer4 As System.Windows.Forms.Timer
    Friend WithEvents Timer5 As System.Windows.Forms.Timer
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox

#Region " Variables Definitions "

    ''' <summary>
    ''' Date fields start at Date.MinValue (1 January of year 1) until they are assigned, so any
    ''' comparison made before then sees that value.
    ''' </summary>
    Private currentDate As Date
    Private afterdate As Date

    Private EEPROMForm As EEPROMForm  'form to read the EEPROM data in non-printed format
    Private Plus2_64_EEPROM1 As PLUS2_64_EEPROM
    Private Plus2_64_Samples1 As PLUS2_64_Samples
    Private StatisticsCTRL1 As StatisticsCTRL  'panel to handle statistics data
    Private EditLambdaForm As LambdaEdit
    Private Thermo2 As Thermometer2
    Private NeedleGraph1 As NeedleGraph
    Private Number As DisplayNumber
    Private Graphnumber As NumberForGraph
    Private TrendGraph As Graph
    Private DataLogging1 As DataLogging
    Private EnergyFitChart As EnergyFitGraph

    'this array is an Lx3 matrix, where the cell [0,0] is the wavelength value
    'cell [N,0] is the "slope" of the calibration line; cell [N,1] is the "Offset" of the calibration line
    'cell[N,2] is the actual Wavelength within the range min-max (integer)

    'this array is Lx17 matrix where: (L=how many lambdas)
    'cell [0,N] where N is from 0 to 16 for the wavelength value
    'cell [1,N] where N is from 0 to 16 the CF for the lambda
    'cell[2,N] where N is from 0 to 16 the 3rd order
    'cell[3,N] where N is from 0 to 16 the 4th order
    Dim howmanyPDlambdas As Integer

    ''' <summary>
    ''' This is Nothing until an array of CheckBox is assigned to it.
    ''' </summary>
    Dim FixedLambdaBTN_Array As CheckBox()

    Private PowerAccelerationStatus As Boolean

    Dim formSettings As My.MySettings

    Dim LastEnergyFITValue1 As LASTENERGYFITSAMPLE  'this is the object for the last result when in energy mode

#End Region

#Region " Events "

    ''' <summary>
    ''' RaiseEvent on any of these events does nothing when no handler is attached, so the form can
    ''' raise them without checking for listeners.
    ''' </summary>
    Public Event Device_TurnedOff As Device_TurnedOffEventHandler
    Public Event MeClosed As MeClosedEventHandler
    Public Event Device_Disconnected As Device_DisconnectedEventHandler
    Public Event HighligthInStart As HighligthInStartEventHandler
    Public Event Head_Disconnected As Head_DisconnectedEventHandler

    Private Plus2_Status As PLUS2STATUS

#End Region

    Private LoggedDataForm As LoadDataLogForm  'this is the form to display, load, export and print data from logger
    Private _settings As My.MySettings
End Class
