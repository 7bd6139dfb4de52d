Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6
Imports System.Drawing.Printing
Imports Microsoft.Win32
Imports System.Math

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PcPlugV3Form
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring controls WithEvents lets methods bind to their events with Handles clauses.
    ''' Assigning a different control to one of these fields moves those handlers from the old
    ''' instance to the new one, and a field left as Nothing has no handlers attached.
    ''' </summary>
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
    ''' <summary>
    ''' Controls placed on a TabPage exist and keep their values even while another page is
    ''' selected, so code can read them without switching tabs.
    ''' </summary>
    Friend WithEvents AdvancedTab As System.Windows.Forms.TabPage
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents CustomPanel19 As CustomPanelControl.CustomPanel
    Friend WithEvents CustomPanel12 As CustomPanelControl.CustomPanel
    ''' <summary>
    ''' CheckBox controls do not clear each other the way RadioButtons in one container do, so any
    ''' either-or choice between this box and AccNaturalCHBX has to be kept by event handler code.
    ''' </summary>
    Friend WithEvents AccAccCHBX As System.Windows.Forms.CheckBox
    Friend WithEvents AccNaturalCHBX As System.Windows.Forms.CheckBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents CustomPanel10 As CustomPanelControl.CustomPanel
    Friend WithEvents LessDecimalBTN As System.Windows.Forms.Button
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents MoreDecimalsBTN As System.Windows.Forms.Button
    Friend WithEvents CustomPanel9 As CustomPanelControl.CustomPanel
    ''' <summary>
    ''' A TextBox holds its value only as the string in Text, so any code treating AverageTXT,
    ''' MulFactorTXT or the beam size boxes as numbers must parse that string and handle empty or
    ''' non-numeric input.
    ''' </summary>
    Friend WithEvents AverageTXT As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents MulFactorTXT As System.Windows.Forms.TextBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents CustomPanel8 As CustomPanelControl.CustomPanel
    Friend WithEvents BeamAreaTXT As System.Windows.Forms.TextBox
    Friend WithEvents AreaLBL As System.Windows.Forms.Label
    Friend WithEvents BeamRectWidthTXT As System.Windows.Forms.TextBox
    Friend WithEvents BeamRectLengthTXT As System.Windows.Forms.TextBox
    Friend WithEvents WidthLBL As System.Windows.Forms.Label
    Friend WithEvents LengthLBL As System.Windows.Forms.Label
    ''' <summary>
    ''' Like the acceleration pair, BeamRectCHBX and BeamCircularCHBX are independent CheckBoxes, so
    ''' only handler code can keep a single shape choice active.
    ''' </summary>
    Friend WithEvents BeamRectCHBX As System.Windows.Forms.CheckBox
    Friend WithEvents BeamCircularCHBX As System.Windows.Forms.CheckBox
    Friend WithEvents DiamLBL As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents BeamCircDiamTXT As System.Windows.Forms.TextBox
    Friend WithEvents cm2LBL As System.Windows.Forms.Label
    ''' <summary>
    ''' PowerPacks shapes draw only inside a ShapeContainer, so LineShape1 needs ShapeContainer1 as
    ''' its parent.
    ''' </summary>
    Friend WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents LineShape1 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents ExtrasTab As System.Windows.Forms.TabPage
    Friend WithEvents TableLayoutPanel6 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents CustomPanel14 As CustomPanelControl.CustomPanel
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Informations_BTN As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CalibrationPanel As CustomPanelControl.CustomPanel
    Friend WithEvents CalDueCHBX As System.Windows.Forms.CheckBox
    Friend WithEvents CalDueLBL As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents CustomPanel20 As CustomPanelControl.CustomPanel
    Friend WithEvents Label20 As System.Windows.Forms.Label

    ''' <summary>
    ''' Plain Dim at class level makes this field Private, and it is Nothing until assigned. Because
    ''' it is not declared WithEvents, events of the form it holds reach this class only through
    ''' AddHandler.
    ''' </summary>
    Dim EEPROMForm As EEPROMForm

    ''' <summary>
    ''' The fields from here to EnergyFitChart are also Private and start as Nothing. Every use must
    ''' come after code assigns them, or it throws NullReferenceException.
    ''' </summary>
    Dim PcPlugV3EEPROM1 As PcPlugV3EEPROM

    Dim PcPlugV3Samples1 As PLUS2_64_Samples

    Dim StatisticsCTRL1 As StatisticsCTRL

    Dim EditLambdaForm As LambdaEdit

    Dim Thermo2 As Thermometer2

    Dim NeedleGraph1 As NeedleGraph

    Dim Number As DisplayNumber

    Dim Graphnumber As NumberForGraph

    Dim TrendGraph As Graph

    Dim DataLogging1 As DataLogging

    Dim EnergyFitChart As EnergyFitGraph


    '--------------------------------------------------------
    'DICHIARAZIONE DEL VALORE LAMBDA CORRENTE
    '--------------------------------------------------------

    Dim howmanyPDlambdas As Integer

    '--------------------------------------------------------

    'Array che verrà utilizzata per trasformare e gestire i pulsantini per la selezione del lambda fisso senza lettura eeprom.
    Dim FixedLambdaBTN_Array() As CheckBox

    ''' <summary>
    ''' A Boolean field starts as False, so this status reads as off until code sets it.
    ''' </summary>
    Dim PowerAccelerationStatus As Boolean

    ''' <summary>
    ''' Both this field and _settings are MySettings references. A value written through one is seen
    ''' through the other only when both point at the same instance.
    ''' </summary>
    Dim formSettings As My.MySettings

    Private LastEnergyFITValue1 As LASTENERGYFITSAMPLE

    Dim Plus2_Status As PLUS2STATUS

    ''' <summary>
    ''' RaiseEvent on an event with no subscribers does nothing, so raising it needs no check first.
    ''' Handlers run synchronously on whichever thread raises the event.
    ''' </summary>
    Public Event Device_TurnedOff As Device_TurnedOffEventHandler

    Dim LoggedDataForm As LoadDataLogForm

    ''' <summary>
    ''' Same rules as Device_TurnedOff: no subscriber check is needed, and handlers run on the
    ''' raising thread.
    ''' </summary>
    Public Event MeClosed As MeClosedEventHandler

    ''' <summary>
    ''' Like the other events here, only this class can raise Device_Disconnected. Other classes can
    ''' only subscribe, through AddHandler or through a WithEvents field with a Handles clause.
    ''' </summary>
    Public Event Device_Disconnected As Device_DisconnectedEventHandler

    Public Event HighligthInStart As HighligthInStartEventHandler

    Public Event Head_Disconnected As Head_DisconnectedEventHandler

    ''' <summary>
    ''' This field starts as Nothing, so code that reads settings through it before it is assigned
    ''' throws NullReferenceException.
    ''' </summary>
    Dim _settings As My.MySettings
End Class
