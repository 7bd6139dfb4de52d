' Declares the controls, private helper fields and events of the partial form class Plus2FORM,
' which inherits Form. Controls are Friend WithEvents fields, so a Handles clause binds to
' whichever instance the field currently holds, and reassigning the field moves the handlers with
' it. The helper fields have no initializers, so each stays Nothing until it is assigned, and the
' events have no subscribers until handlers are attached.
Imports System.IO.Ports
Imports System.Threading
Imports System.Math
Imports System.Threading.Thread
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports CustomPanelControl
Imports Microsoft.VisualBasic.PowerPacks


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Plus2FORM
    Inherits Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Width and length inputs for a rectangular beam. Text box contents are strings, so any
    ''' numeric use has to parse them first.
    ''' </summary>
    Friend WithEvents BeamRectWidthTXT As System.Windows.Forms.TextBox
    Friend WithEvents BeamRectLengthTXT As System.Windows.Forms.TextBox
    Friend WithEvents WidthLBL As System.Windows.Forms.Label
    Friend WithEvents LengthLBL As System.Windows.Forms.Label
    ''' <summary>
    ''' The rectangular and circular beam shapes each get their own CheckBox. Each box pairs with
    ''' its own dimension inputs: width and length, or the diameter.
    ''' </summary>
    Friend WithEvents BeamRectCHBX As System.Windows.Forms.CheckBox
    Friend WithEvents BeamCircularCHBX As System.Windows.Forms.CheckBox
    Friend WithEvents DiamLBL As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents BeamCircDiamTXT As System.Windows.Forms.TextBox
    Friend WithEvents cm2LBL As System.Windows.Forms.Label
    ''' <summary>
    ''' A PowerPacks LineShape is drawn only when it sits inside a ShapeContainer like this one.
    ''' </summary>
    Friend WithEvents ShapeContainer1 As Microsoft.VisualBasic.PowerPacks.ShapeContainer
    Friend WithEvents LineShape1 As Microsoft.VisualBasic.PowerPacks.LineShape
    Friend WithEvents ExtrasTab As System.Windows.Forms.TabPage
    Friend WithEvents TableLayoutPanel6 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents CustomPanel14 As CustomPanelControl.CustomPanel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Informations_BTN As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CalibrationPanel As CustomPanelControl.CustomPanel
    Friend WithEvents CalDueCHBX As System.Windows.Forms.CheckBox
    Friend WithEvents CalDueLBL As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents CustomPanel20 As CustomPanelControl.CustomPanel
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents EEPROMBTN As System.Windows.Forms.Button
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PanelCOOL As System.Windows.Forms.Panel
    Friend WithEvents COOL_LBL As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog


    '   ****** PRIVATE VARIABLES DECLARATION******

    Dim EEPROMForm As EEPROMForm
    ''' <summary>
    ''' A class-level Dim is Private, so these helper objects are reachable only from inside
    ''' Plus2FORM.
    ''' </summary>
    Dim Plus2EEPROM1 As Plus2EEPROM
    Dim Plus2Samples1 As PLUS2_64_Samples
    Dim StatisticsCTRL1 As StatisticsCTRL
    Dim EditLambdaForm As LambdaEdit
    Dim Thermo2 As Thermometer2
    Dim NeedleGraph1 As NeedleGraph
    Dim Number As DisplayNumber
    Dim Graphnumber As NumberForGraph
    Dim TrendGraph As Graph
    Dim DataLogging1 As DataLogging
    Dim EnergyFitChart As EnergyFitGraph
    Dim howmanyPDlambdas As Integer
    ''' <summary>
    ''' An array declared without bounds is Nothing until it is ReDim'd or assigned. The separate
    ''' howmanyPDlambdas count is not derived from the array length here.
    ''' </summary>
    Dim FixedLambdaBTN_Array() As CheckBox
    Dim PowerAccelerationStatus As Boolean
    Dim formSettings As My.MySettings
    Dim LastEnergyFITValue1 As LASTENERGYFITSAMPLE

    Dim Plus2_Status As PLUS2STATUS


    '   ****** EVENTS DECLARATION ******

    Event Device_TurnedOff As Device_TurnedOffEventHandler
    ''' <summary>
    ''' A plain private field placed among the event declarations, not an event itself.
    ''' </summary>
    Dim LoggedDataForm As LoadDataLogForm
    ''' <summary>
    ''' RaiseEvent on any of these events does nothing while no handler is attached.
    ''' </summary>
    Event MeClosed As MeClosedEventHandler
    Event Device_Disconnected As Device_DisconnectedEventHandler
    Event HighligthInStart As HighligthInStartEventHandler
    Event Head_Disconnected As Head_DisconnectedEventHandler


    ''' <summary>
    ''' This is a separate field from formSettings. The two point to the same settings object
    ''' only if both are assigned the same instance.
    ''' </summary>
    Dim _settings As My.MySettings

End Class
