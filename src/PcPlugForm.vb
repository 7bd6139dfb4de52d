' Declares the fields and events of a Windows Forms window, as one part of a designer-generated
' partial class whose methods are not in this part. The WithEvents controls fall into groups: a
' statistics timer, two sets of logging durations, screenshot and logged-data buttons,
' decimal-place buttons, two acceleration check boxes, beam-size inputs for a circular or
' rectangular shape, a calibration-due display and an EEPROM read with a progress bar. Private
' reference fields hold helper objects such as graphs, a thermometer, data logging and EEPROM
' access, and two separate settings fields hold application settings. Four public events let a
' subscriber react to disconnection, closing and highlighting.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Drawing.Point
Imports System.Threading
Imports System.IO.Ports
Imports System.Windows.Forms
Imports System.IO
Imports ORION.My.Resources
Imports System.Decimal

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PcPlugForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Hours, minutes and seconds text boxes for the statistics group sit with save, reset and mode
    ''' controls; because they are WithEvents, any method with a matching Handles clause is attached
    ''' or detached whenever one of these fields is reassigned.
    ''' </summary>
    Friend WithEvents StatSecTXT As System.Windows.Forms.TextBox
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents StatHoursTXT As System.Windows.Forms.TextBox
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents StatMinTXT As System.Windows.Forms.TextBox
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents StatSaveBTN As System.Windows.Forms.Button
    Friend WithEvents ResetStatBTN As System.Windows.Forms.Button
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents StatModeCMB As System.Windows.Forms.ComboBox
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents CustomPanel3 As CustomPanelControl.CustomPanel
    ''' <summary>
    ''' Two sets of hours, minutes and seconds boxes exist, one with the TD prefix and one without,
    ''' alongside a timed-logging check box; each set is a separate control, so code reading a
    ''' duration must pick the right set.
    ''' </summary>
    Friend WithEvents LogTimedCHBX As System.Windows.Forms.CheckBox
    Friend WithEvents TDLogSecondsTXT As System.Windows.Forms.TextBox
    Friend WithEvents SaveLogBTN As System.Windows.Forms.Button
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents LogSecondsTXT As System.Windows.Forms.TextBox
    Friend WithEvents TDLogHoursTXT As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents LogHoursTXT As System.Windows.Forms.TextBox
    Friend WithEvents TDLogMinutesTXT As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents LogMinutesTXT As System.Windows.Forms.TextBox
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents CustomPanel7 As CustomPanelControl.CustomPanel
    Friend WithEvents ScreenShotBTN As System.Windows.Forms.Button
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents CustomPanel18 As CustomPanelControl.CustomPanel
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents LoadLoggedDataBTN As System.Windows.Forms.Button
    Friend WithEvents AdvancedTab As System.Windows.Forms.TabPage
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents CustomPanel19 As CustomPanelControl.CustomPanel
    Friend WithEvents CustomPanel12 As CustomPanelControl.CustomPanel
    ''' <summary>
    ''' These two acceleration check boxes are independent controls, and nothing in these
    ''' declarations makes checking one clear the other.
    ''' </summary>
    Friend WithEvents AccAccCHBX As System.Windows.Forms.CheckBox
    Friend WithEvents AccNaturalCHBX As System.Windows.Forms.CheckBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents CustomPanel10 As CustomPanelControl.CustomPanel
    ''' <summary>
    ''' Buttons for fewer and more decimals only; the number of digits they change is kept outside
    ''' these fields.
    ''' </summary>
    Friend WithEvents LessDecimalBTN As System.Windows.Forms.Button
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents MoreDecimalsBTN As System.Windows.Forms.Button
    Friend WithEvents CustomPanel9 As CustomPanelControl.CustomPanel
    Friend WithEvents AverageTXT As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents MulFactorTXT As System.Windows.Forms.TextBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents CustomPanel8 As CustomPanelControl.CustomPanel
    ''' <summary>
    ''' The beam inputs pair the circular check box with a diameter box and the rectangular check
    ''' box with length and width boxes, and BeamAreaTXT and cm2LBL show an area; the text boxes
    ''' hold strings, so any arithmetic must parse them first.
    ''' </summary>
    Friend WithEvents BeamAreaTXT As System.Windows.Forms.TextBox
    Friend WithEvents AreaLBL As System.Windows.Forms.Label
    Friend WithEvents BeamRectWidthTXT As System.Windows.Forms.TextBox
    Friend WithEvents BeamRectLengthTXT As System.Windows.Forms.TextBox
    Friend WithEvents WidthLBL As System.Windows.Forms.Label
    Friend WithEvents LengthLBL As System.Windows.Forms.Label
    Friend WithEvents BeamRectCHBX As System.Windows.Forms.CheckBox
    Friend WithEvents BeamCircularCHBX As System.Windows.Forms.CheckBox
    Friend WithEvents DiamLBL As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents BeamCircDiamTXT As System.Windows.Forms.TextBox
    Friend WithEvents cm2LBL As System.Windows.Forms.Label
    ''' <summary>
    ''' PowerPacks shapes such as LineShape1 draw only while they are inside a ShapeContainer, so
    ''' the line depends on this container being on the form.
    ''' </summary>
    Friend WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents LineShape1 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents ExtrasTab As System.Windows.Forms.TabPage
    Friend WithEvents TableLayoutPanel6 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents CustomPanel14 As CustomPanelControl.CustomPanel
    Friend WithEvents CalDueCHBX As System.Windows.Forms.CheckBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents CalDueLBL As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Informations_BTN As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CustomPanel20 As CustomPanelControl.CustomPanel
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents EEPROMBTN As System.Windows.Forms.Button
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' The EEPROM progress bar uses CustomProgressBar, not the standard ProgressBar, so members
    ''' specific to that type may apply to it.
    ''' </summary>
    Friend WithEvents ReadingEEPROMProgBar As CustomProgressBar
    Friend WithEvents PanelCOOL As System.Windows.Forms.Panel
    Friend WithEvents COOL_LBL As System.Windows.Forms.Label

    ''' <summary>
    ''' Like every reference-type field declared without an initializer, this holds Nothing until
    ''' some code assigns it, so it must be checked before use.
    ''' </summary>
    Private EEPROMForm As EEPROMForm

    ''' <summary>
    ''' None of these helper objects is created here; each stays Nothing until assigned, and a call
    ''' through any of them before that raises a NullReferenceException.
    ''' </summary>
    Private PcPlugEEPROM1 As PcPlugEEPROM
    Private PcPlugSamples1 As PcPlugSAMPLES
    Private StatisticsCTRL1 As StatisticsCTRL
    Private Thermo2 As Thermometer2
    Private NeedleGraph1 As NeedleGraph
    Private EditLambdaFormStruct As LambdaEditSTRUCT
    Private Number As DisplayNumber
    Private Graphnumber As NumberForGraph
    Private TrendGraph As Graph
    Private DataLogging1 As DataLogging
    Private EnergyFitChart As EnergyFitGraph

#Region "Variable Declaration"
#End Region
    ''' <summary>
    ''' These integers start at zero because they have no initializer.
    ''' </summary>
    Private x As Integer
    Private y As Integer
    Private oldpos As Integer


    Private formSettings As My.MySettings


    ''' <summary>
    ''' A SaveFileDialog is disposable, and this one is not placed in components, so adding it there
    ''' is one way to have it disposed with the form.
    ''' </summary>
    Private SaveScreenShotDialog As SaveFileDialog


    Private LoggedDataForm As LoadDataLogForm

    Private LastEnergyFITValue1 As LASTENERGYFITSAMPLE

    ''' <summary>
    ''' The flag starts as False, the Boolean default, until code sets it.
    ''' </summary>
    Private PowerAccelerationStatus As Boolean


#Region "settings RELATED STUFF"

    ''' <summary>
    ''' This field is separate from formSettings. Both have type My.MySettings, but these
    ''' declarations do not make them the same instance, so a change saved through one is not seen
    ''' through the other unless both refer to one object.
    ''' </summary>
    Private _settings As My.MySettings


#End Region

#Region "Events"

    ''' <summary>
    ''' this event is used to mark the device as disconnected
    ''' </summary>
    Public Event Device_Disconnected As Device_DisconnectedEventHandler

    ''' <summary>
    ''' This event is used to send a signal to the mainmdi for triggering a pending device connection after a disconnection happened
    ''' </summary>
    Public Event FormClosedDeviceInserted As FormClosedDeviceInsertedEventHandler

    ''' <summary>
    ''' RaiseEvent on an event with no subscribers does nothing, so raising MeClosed or
    ''' HighligthInStart is harmless when no handler is attached.
    ''' </summary>
    Public Event MeClosed As MeClosedEventHandler
    Public Event HighligthInStart As HighligthInStartEventHandler

#End Region

End Class
