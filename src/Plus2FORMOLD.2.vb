' Declares the state fields of the Plus2FORMOLD form with their starting values, plus the form's
' constructor and disposal; the other parts of this partial class share these fields. Option
' Strict Off lets implicit narrowing conversions and late binding compile here.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms.DataVisualization
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class Plus2FORMOLD
    Inherits System.Windows.Forms.Form

#Region "Variables"


    Private COMHandle As Integer = 0
    ''' <summary>
    ''' CStr(0) makes the starting serial the string "0", not an empty string.
    ''' </summary>
    Private _deviceserial As String = CStr(0)


    Private _devicenumber As Integer = 0
    Private GlobalErrorFlag As Boolean = False
    Private oldvalue As Integer = 0

    Private _measureunit As String = "W" 'Unit mesure option
    Private _RangesMeasUnit As String = "W" 'Unit mesure option
    Private _RangesMeasUnit100 As String = "W" 'Unit mesure option
    Private _decimals As String = String.Empty 'Range of decimals
    Private _measureunitprefix As String = String.Empty 'Unit prefix
    Private _RangesMeasUnitPrefix As String = String.Empty 'Unit prefix
    ''' <summary>
    ''' The unit set ending in 100 starts with prefix "m" and factor 1000.0, while the plain set
    ''' starts with no prefix and factor 1.0.
    ''' </summary>
    Private _RangesMeasUnitPrefix100 As String = "m" 'Unit prefix

    Private _samplemultiplyfactor As Double = 1.0
    Private _RangesMulFact As Double = 1.0
    Private _RangesMulFact100 As Double = 1000.0
    Private _SlideMultFact As Double = 1.0
    Private _SlideMultFact100 As Double = 1.0

    Private _gain As Integer = 0
    Private _selectedgain As Integer = 0

    Private _statmode As Integer = 0
    Private _statduration As Integer = 0
    Private _headserial As String = String.Empty
    Private _headname As String = String.Empty
    Private _displaymode As Integer = 0
    Private _savestatdir As String = String.Empty
    Private _measuremode As Integer = 0 'USER_MEAS_MODE_SAMPLING_PER_SECOND
    Private _termi As Boolean = True
    ''' <summary>
    ''' Upper bound 5 gives six coefficients, indexed 0 to 5.
    ''' </summary>
    Private LambdaCoeffArray(5) As Double
    ''' <summary>
    ''' Min starts far above Max, so the pair describes no valid interval until both are assigned.
    ''' </summary>
    Private InterpolationLambdaMin As Integer = 99999
    Private InterpolationLambdaMax As Integer = 0
    Private User_Lambda_List As New List(Of String)
    Private _area As Double = 1.0
    Private MultiplyFactor As Double = 1.0
    Private FitMeasureDoneFlag As Boolean = False
    Private SampleDEF As Double = 0.0
    Private samplemultiplyfactorold As Double = 0.0
    Private ProcessMax As Double = 0.0
    Private ProcessMin As Double = 0.0


    Private LogSamplingRate As Integer = 0
    Private LogTimedDuration As Integer = 0
    Private AverageVal As Double = 0.0
    Private AverageList As New List(Of Double)
    Private AverageListCount As Integer = 0

    Private DeviceDisconnectedFlag As Boolean = False
    Private OffsetRange As Double = 0.0
    Private OffsetRange100 As Double = 0.0

    Private HeadPNTable As New Dictionary(Of String, String)
    Private HeadPN As String = String.Empty
    Private HeadName As String = String.Empty

#End Region ' VariablesS

    ''' <summary>
    ''' InitializeComponent must run first so the designer-created controls exist before anything
    ''' uses them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The components are released only on an explicit Dispose call, when disposing is
            ' True, not on the finalizer path.
            If disposing AndAlso components IsNot Nothing Then components.Dispose()
        Finally
            ' This call sits in Finally, so the base form still cleans up even if disposing the
            ' components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
