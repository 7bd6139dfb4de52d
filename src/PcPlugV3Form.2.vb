Imports Microsoft.Win32
Imports CustomPanelControl
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class PcPlugV3Form
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                ' components stays Nothing when the designer added no container-held components,
                ' so it is checked before disposing.
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            ' Runs in Finally so the base form is still disposed even if disposing the component
            ' container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer

#End Region

    Private COMHandle As Integer = 0
    ''' <summary>
    ''' A String field given an Integer literal, so it starts as the text "0", not as empty.
    ''' </summary>
    Private _deviceserial As String = 0
    Private _devicenumber As Integer = 0
    Private GlobalErrorFlag As Boolean = False
    'Timer1 count before disconnection
    Private oldvalue As Integer = 0
    ''' <summary>
    ''' Units default to watts, in line with power being the default measure mode.
    ''' </summary>
    Private _measureunit As String = "W"
    Private _RangesMeasUnit As String = "W"
    Private _RangesMeasUnit100 As String = "W"
    Private _decimals As String = String.Empty
    Private _measureunitprefix As String = String.Empty
    Private _RangesMeasUnitPrefix As String = String.Empty
    Private _RangesMeasUnitPrefix100 As String = String.Empty
    ''' <summary>
    ''' Multiply factors start at 1 so values pass unscaled until a factor is set.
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
    Private _displaymode As Integer = 0
    Private _savestatdir As String = String.Empty
    Private _measuremode As Integer = 0 'power by DEFAULT
    Private _termi As Boolean = True
    'Filter extech spectral response cal
    Private LambdaCoeffArray(15, 0 To 1) As Double ' Coeff lambda correction data
    ''' <summary>
    ''' Min starts high and Max at 0, so the first wavelength compared replaces both bounds.
    ''' </summary>
    Private InterpolationLambdaMin As Integer = 99999 'Filter coeff lambda database
    Private InterpolationLambdaMax As Integer = 0 'Filter coeff lambda database
    Private User_Lambda_List As New List(Of String) 'Filter coeff lambda database

    'RS232 calibration filter
    Private LambdaCoeffArrayPD(65, 0 To 1) As Integer
    Private _area As Double = 1
    Private MultiplyFactor As Double = 1
    'Power & Slow avg process - Photodiode fit measure
    Private FitMeasureDoneFlag As Boolean = False
    Private SampleDEF As Double = 0
    'Detector yearly cal expiration
    Private caldudateexpired As Boolean = False
    ''' <summary>
    ''' Starts at 0 rather than 1, so it differs from the initial sample multiply factor of 1 at
    ''' startup.
    ''' </summary>
    Private samplemultiplyfactorold As Double = 0

    Private ProcessMax As Double = 0
    Private ProcessMin As Double = 0
    Private LogSamplingRate As Integer = 0
    'To compute log duration highlight in message log
    Private LogTimedDuration As Integer = 0
    Private DeviceDisconnectedFlag As Boolean = False
    Private AverageVal As Double = 0
    Private AverageList As New List(Of Double)
    Private AverageListCount As Integer = 0
    Private OffsetRange As Double = 0
    Private OffsetRange100 As Double = 0
    'PN table
    Private HeadPNTable As Dictionary(Of String, String) = New Dictionary(Of String, String)
    Private HeadPN As String = String.Empty
    Private HeadName As String = String.Empty
    'Graph

    'Hardware param conversion

    Private Graphsamplemultiplier As Double = 1

    Private GraphOverflowValuex1 As Double = 0
    Private GraphOverflowValuex10 As Double = 0
    Private GraphOverflowValuex100 As Double = 0


End Class
