' Declares the main form's controls, thread references, device status and checkbox groups, along
' with the public events that outside code can subscribe to for display, range, statistics,
' acceleration, logging and calibration actions. None of these events run any logic here; raising
' one only calls the handlers attached to it, and with no handlers attached, RaiseEvent does
' nothing.
Imports System.Threading
Imports CustomPanelControl
Imports System.Data.OleDb

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods bind to these controls through Handles clauses; assigning a new
    ''' instance to one of these fields moves those handlers to the new object.
    ''' </summary>
    Friend WithEvents SelectLambdaBTN As System.Windows.Forms.Button
    Friend WithEvents LambdaLBL As System.Windows.Forms.Label
    Friend WithEvents CustomPanel21 As CustomPanelControl.CustomPanel
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents CustomPanel22 As CustomPanelControl.CustomPanel
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents LoadLoggedDataBTN As System.Windows.Forms.Button
    Friend WithEvents OpenLoggedDataDialog As System.Windows.Forms.OpenFileDialog

#Region "MainForm variables and structures definitions"
    ''' <summary>
    ''' Keeping the Thread in a field lets code outside the method that creates it still check or
    ''' wait on it.
    ''' </summary>
    Private DeviceCheckingThread As Thread


    ''' <summary>
    ''' Structure used for storing the actual status of the connected device
    ''' </summary>
    ''' <remarks></remarks>
    Private Device As DevicesStruct

    'Checkboxes arrays for checking the status of pressed button
    Private Range_CTRLS_Array() As CheckBox
    ''' <summary>
    ''' These arrays are declared without a size, so each stays Nothing until it is assigned;
    ''' indexing one before then throws NullReferenceException.
    ''' </summary>
    Private Display_CTRLS_Array() As CheckBox
    Private MeasureMode_CTRLS_Array() As CheckBox
    Private Acceleration_CTRLS_Array() As CheckBox

    ''' <summary>
    ''' This dialog is not declared WithEvents, so its events can only be handled through
    ''' AddHandler, not Handles clauses.
    ''' </summary>
    Private SaveScreenShotDialog As SaveFileDialog


    'Checking SW version thread
    Private CheckForUpdateThread As System.Threading.Thread
    ''' <summary>
    ''' Separate fields for the two update-check threads let one run without replacing the reference
    ''' to the other.
    ''' </summary>
    Private CheckForUpdateBTNThread As System.Threading.Thread
    Private SWUpdateForm As SWUpdaterForm

    'Actual and latest available version

    Dim LoggedDataForm As LoadDataLogForm
#End Region



#Region "Main form events definitions"
    ''' <summary>
    ''' Change Display mode events management
    ''' </summary>
    ''' <remarks></remarks>
    Public Event ChangeDisplayMode As ChangeDisplayModeEventHandler
    Public Event Offset As OffsetEventHandler
    Public Event ZeroADC As ZeroADCEventHandler
    Public Event ChangeRange As ChangeRangeEventHandler
    Public Event ShowEEPROMForm As ShowEEPROMFormEventHandler
    Public Event ShowEditLambdaForm As ShowEditLambdaFormEventHandler
    Public Event LambdaSelected As LambdaSelectedEventHandler

    'Stat mode events
    Public Event ChangeStatDuration As ChangeStatDurationEventHandler
    Public Event ChangeStatMode As ChangeStatModeEventHandler

    Public Event SaveStat As SaveStatEventHandler
    Public Event StopSaveStat As StopSaveStatEventHandler

    'Acceleration mode events
    Public Event SetPowerMode As SetPowerModeEventHandler
    Public Event SetEnergyMode As SetEnergyModeEventHandler
    Public Event SetFitMode As SetFitModeEventHandler
    Public Event SetAccelerationMode As SetAccelerationModeEventHandler

    Public Event SaveSettings As SaveSettingsEventHandler
    Public Event LessDecimals As LessDecimalsEventHandler
    Public Event MoreDecimals As MoreDecimalsEventHandler

    Public Event AreaDensity As AreaDensityEventHandler

    'Logging events

    Public Event StartLogging As StartLoggingEventHandler
    Public Event StopLogging As StopLoggingEventHandler


    ''' <summary>
    ''' Each event is typed by its own delegate, which fixes the argument list that RaiseEvent and
    ''' every handler must match.
    ''' </summary>
    Public Event ChangeMulFactor As ChangeMulFactorEventHandler

    'Calibration due check box checked or unchecked
    Public Event CalDueCHBX_Changed As CalDueCHBX_ChangedEventHandler

    Public Event SetProcessLimits As SetProcessLimitsEventHandler
#End Region

End Class
