Imports System.IO

Partial Public Class CalorimetroForm
    Inherits System.Windows.Forms.Form
#Region "User Code"
#Region "Variables"

#Region "Device Management Variables"

    Private COMHandle As Integer = 0 'identificativo del canale di comunicazione tra il sw ed i dispositivi USB.
    ''' <summary>
    ''' Under VB's implicit conversion the integer 0 becomes the text "0", so the serial starts as
    ''' "0" and not as an empty string.
    ''' </summary>
    Private _deviceserial As String = 0 'numero seriale del dispositivo
    Private _devicenumber As Integer = 0 'posizione nell array di dispositivi.

#End Region

#Region "Strumento Variables"

    Private GlobalErrorFlag As Boolean = False 'flag che segnala errore: sposta all'ultima schermata se trova l'errore.
    Private oldvalue As Integer = 0 'vecchio valore ricevuto dal dispositvo (confrontato ogni volta con quello nuovo)
    Private _measureunit As String = "W" 'unità di misura (letto dal dispositivo)
    Private _RangesMeasUnit As String = "W"
    Private _RangesMeasUnit100 As String = "W"
    Private _decimals As String = "#0" 'unità di approssimazione (letto dal dispositivo)
    Private _measureunitprefix As String = String.Empty 'prefisso unità di misura (letto dal dispositivo)
    Private _RangesMeasUnitPrefix As String = String.Empty 'prefisso unità di misura (letto dal dispositivo)
    Private _RangesMeasUnitPrefix100 As String = String.Empty 'prefisso unità di misura (letto dal dispositivo)
    Private _samplemultiplyfactor As Double = 1.0 'moltiplicatore impostato dall utente dentro lo strumento
    Private _RangesMulFact As Double = 1.0 'moltiplicatore impostato dall utente dentro lo strumento
    Private _RangesMulFact100 As Double = 1.0 'moltiplicatore impostato dall utente dentro lo strumento
    Private _SlideMultFact As Double = 1.0
    Private _SlideMultFact100 As Double = 1.0
    Private _gain As Integer = 1 'corrisponde al read only, non modificabile se selezionata la ripetizione automatica (impostato in read only normalmente)
    Private _selectedgain As Integer = 1 'valore di gain selezionato dall utente (modificabile se selezionata la ripetizione automatica)
    Private _statmode As Integer = 0 'modalità di statistica: 0=partenza a tempo preimpostato; 1=partenza in continuo fino a comando di stop.
    Private _statduration As Integer = 0 'durata della ripetizione automatica (solo nel caso la modalità sia: statmode=0) NELLO STRUMENTO × 100 SECONDI
    Private _headserial As String = String.Empty 'numero seriale della testina
    Private _headname As String = String.Empty 'nome della testina
    Private _displaymode As Integer = 0 'modalità di visualizzazione: 0=normale; 1=statistica.
    Private _savestatdir As String = String.Empty
    Private _measuremode As Integer = 0 'modalità di misura (corrisponde al valore "Single" read only o corrente di targa)
    Private _termi As Boolean = True 'impostato a true nel caso sia presente una termopila
    ''' <summary>
    ''' VB array bounds are upper indices, so each of these two arrays holds five elements, indices
    ''' 0 to 4.
    ''' </summary>
    Private LambdaCoeffArray(4) As Double
    Private LambdaNamesArray(4) As String
    ''' <summary>
    ''' Min starts above Max (99999 against 0), so the wavelength range is inverted until real
    ''' bounds are stored.
    ''' </summary>
    Private InterpolationLambdaMin As Integer = 99999
    Private InterpolationLambdaMax As Integer = 0
    Private User_Lambda_List As New List(Of String)
    Private _area As Double = 1.0 'area testina reletta dopo la lettura della modalità di misura
    Private MultiplyFactor As Double = 1.0
    Private FitMeasureDoneFlag As Boolean = False
    Private SampleDEF As Double = 0.0
    Private newpoint As New Point
    Private ZeroingFormhidden As Boolean = False
    Private mtfenergy As Integer = 0
    Private mtfFit As Integer = 0
    Private ProcessMax As Double = 0.0
    Private ProcessMin As Double = 0.0

#End Region 'campi e proprieta che servono alla form principale per settaggi strumento.

#Region "Process graph Variables"

    Private LogSamplingRate As Integer = 0 'distanza in minuti tra le prese successive di dati. Solitamente e' 2 minuti. oppure anche 1,4,5,10. E' utile terrli in un file versionabile xml.
    Private LogTimedDuration As Integer = 0
    Private samplemultiplyfactorold As Double = 0.0
    Private DeviceDisconnectedFlag As Boolean = False
    Private AverageVal As Double = 0.0
    Private AverageList As New List(Of Double)
    Private AverageListCount As Integer = 0


#End Region

#End Region

#End Region

    ''' <summary>
    ''' Controls exist only after InitializeComponent, so any setup that touches them must come
    ''' after this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The debugger steps over this method instead of stopping inside it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the components throws.
        Try
            ' Contained components are released only on an explicit Dispose; on the finalizer path
            ' disposing is False and managed objects are left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
