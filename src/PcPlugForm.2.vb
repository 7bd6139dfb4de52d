' Holds the form's private state, such as device, unit and scaling, statistics, averaging and
' head-lookup fields, and supplies the constructor and disposal for the partial form class. The
' constructor runs InitializeComponent, and Dispose later releases the components container before
' handing off to the base Form.
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Partial Public Class PcPlugForm
    Inherits System.Windows.Forms.Form

#Region "----- Vars: general -----"
    Private COMHandle As Integer = 0
    Private _deviceserial As String = 0
    Private _devicenumber As Integer = 0
    Private GlobalErrorFlag As Boolean = False
    Private oldvalue As Integer = 0
    Private _measureunit As String = "W"
    Private _RangesMeasUnit As String = "W"
    Private _RangesMeasUnit100 As String = "W"
    ''' <summary>
    ''' A .NET custom numeric format: "#0" prints at least one integer digit and no decimal places.
    ''' </summary>
    Private _decimals As String = "#0"
    Private _measureunitprefix As String = String.Empty
    Private _RangesMeasUnitPrefix As String = String.Empty
    Private _RangesMeasUnitPrefix100 As String = String.Empty
    ''' <summary>
    ''' A default of 1 is neutral for multiplication, so a value scaled by it stays unchanged until
    ''' the factor is set.
    ''' </summary>
    Private _samplemultiplyfactor As Double = 1
    Private _RangesMulFact As Double = 1
    Private _RangesMulFact100 As Double = 1
    Private _SlideMultFact As Double = 1
    Private _SlideMultFact100 As Double = 1
    Private _gain As Integer = 0
    Private _selectedgain As Integer = 0
    Private _statmode As Integer = 0
    Private _statduration As Integer = 0
    Private _headserial As String = String.Empty
    Private _headname As String = String.Empty
    Private _displaymode As Integer = 0
    Private _savestatdir As String = String.Empty
    Private _measuremode As Integer = 0
    Private _termi As Boolean = True
#End Region


#Region "-----Vars: mtf-----"
    ''' <summary>
    ''' Declared with upper bound 4, so each of these arrays holds five elements, indices 0 through
    ''' 4.
    ''' </summary>
    Private LambdaCoeffArray(4) As Double
    Private LambdaNamesArray(4) As String
    ''' <summary>
    ''' Starts at 99999, above InterpolationLambdaMax's 0, so the pair begins with the minimum
    ''' greater than the maximum.
    ''' </summary>
    Private InterpolationLambdaMin As Integer = 99999
    Private InterpolationLambdaMax As Integer = 0
    Private User_Lambda_List As New List(Of String)
    Private _area As Double = 1
    Private MultiplyFactor As Double = 1
    Private FitMeasureDoneFlag As Boolean = False
    Private SampleDEF As Double = 0
#End Region

#Region "-----Vars: cutoff point-----"
    Private newpoint As New Point

    Private ZeroingFormhidden As Boolean = False
#End Region

#Region "----- Vars: calibration-----"
    Private mtfenergy As Integer = 0
    Private mtfFit As Integer = 0

#End Region

#Region "-----Vars: Process Measure-----"

    Private ProcessMax As Double = 0
    Private ProcessMin As Double = 0
#End Region

#Region "-----Vars: logmode-----"
    Private LogSamplingRate As Integer = 0
    Private LogTimedDuration As Integer = 0

#End Region

    ''' <summary>
    ''' Defaults to 0, unlike _samplemultiplyfactor, which starts at 1.
    ''' </summary>
    Private samplemultiplyfactorold As Double = 0
    Private DeviceDisconnectedFlag As Boolean = False

#Region "Vars Average"
    Private AverageVal As Double = 0
    Private AverageList As New List(Of Double)
    Private AverageListCount As Integer = 0
#End Region

    Private HeadPNTable As New Dictionary(Of String, String)
    Private HeadPN As String = String.Empty
    Private HeadName As String = String.Empty

    'Required by the Windows Form Designer

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes MyBase.Dispose run even if disposing the components throws.
        Try
            ' Components are released only on an explicit Dispose call (disposing True) and only
            ' when the container exists, while the finalizer path skips them.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
