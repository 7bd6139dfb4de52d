<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Plus2FORMOLD
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents BeamRectLengthTXT As System.Windows.Forms.TextBox
    Friend WithEvents WidthLBL As System.Windows.Forms.Label
    Friend WithEvents LengthLBL As System.Windows.Forms.Label
    ''' <summary>
    ''' BeamRectCHBX and BeamCircularCHBX are independent CheckBoxes, so the handlers must keep the
    ''' rectangular and circular shapes from both being checked.
    ''' </summary>
    Friend WithEvents BeamRectCHBX As System.Windows.Forms.CheckBox
    Friend WithEvents BeamCircularCHBX As System.Windows.Forms.CheckBox
    Friend WithEvents DiamLBL As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents BeamCircDiamTXT As System.Windows.Forms.TextBox
    Friend WithEvents cm2LBL As System.Windows.Forms.Label
    ''' <summary>
    ''' LineShape can only be drawn inside a ShapeContainer, and both types come from the Visual
    ''' Basic PowerPacks assembly, which must ship with the program.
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
    ''' <summary>
    ''' ShowDialog on this dialog blocks the UI thread until the user closes it.
    ''' </summary>
    Friend WithEvents OpenLoggedDataDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents TimerStart As System.Windows.Forms.Timer
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents PanelCOOL As System.Windows.Forms.Panel
    Friend WithEvents COOL_LBL As System.Windows.Forms.Label

    Private EEPROMForm As EEPROMForm

    Private Plus2EEPROMOLD1 As Plus2EEPROMOLD
    Private Plus2Samples1OLD As Plus2SAMPLESOLD
    Private StatisticsCTRL1 As StatisticsCTRL
    ''' <summary>
    ''' Dim at class level declares a Private field, the same as the neighbouring declarations.
    ''' </summary>
    Dim Thermo2 As Thermometer2
    Private NeedleGraph1 As NeedleGraph
    Private EditLambdaFormOLD As LambdaEdit
    Private Number As DisplayNumber
    Private Graphnumber As NumberForGraph
    Private TrendGraph As Graph
    Private DataLogging1 As DataLogging
    Private EnergyFitChart As EnergyFitGraph



    Private x As Integer
    Private y As Integer
    ''' <summary>
    ''' Point is a structure, so assigning newpoint copies it, and it reads (0, 0) until set.
    ''' </summary>
    Private newpoint As System.Drawing.Point
    Private oldpos As Integer

    Private formSettings As My.MySettings

    Private LastEnergyFITValue1 As LASTENERGYFITSAMPLE

    Private Plus2_Status As PLUS2STATUS


    'inoltre assume un significato diverso se il LOG viene fatto a timer allora assume un valore numerico se non è impostato un timer allora contiene il valore di fine log (TAG o AUTO)
    'da utilizzare in combinazione di LogSamplingRate : ho il valore di durata e ora sampl rate - se sampling rate contiene TIMER allora LogTimedDuration contine il valore
    'SE sampligRate NON contiene TIMER allora i valori possibili sono STOP per indicare che il LOG è a STOP togller o FINE LOG AUTO oppure LOG MANUALE (RICHIEDE TAG)

    Private LoggedDataForm As LoadDataLogForm

    Private SaveScreenShotDialog As SaveFileDialog
    Private PowerAccelerationStatus As Boolean 'indica se c'è un tasto programmabile ad accensione ACCELERATA

    ''' <summary>
    ''' RaiseEvent on any of these events does nothing when no handler is attached. When handlers
    ''' are attached, they run synchronously before the raising code continues.
    ''' </summary>
    Public Event FormClosedDeviceInserted As FormClosedDeviceInsertedEventHandler
    Public Event MeClosed As MeClosedEventHandler
    Public Event HighligthInStart As HighligthInStartEventHandler
    Public Event Device_Disconnected As Device_DisconnectedEventHandler
    Public Event Head_Disconnected As Head_DisconnectedEventHandler

    ''' <summary>
    ''' _settings and formSettings are two separate My.MySettings fields, so code that reads
    ''' one does not see an assignment made to the other.
    ''' </summary>
    Private _settings As My.MySettings

End Class
