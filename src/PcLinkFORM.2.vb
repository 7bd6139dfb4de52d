Imports System.IO

Partial Public Class PcLinkFORM
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Private COMHandle As Integer = 0            ' COM handle variable
    ''' <summary>
    ''' The Integer literal 0 is implicitly converted, so this field starts as the text "0", not as
    ''' an empty string.
    ''' </summary>
    Private _deviceserial As String = 0         ' serial number of the device
    Private _devicenumber As Integer = 0        ' number of the device
    Private GlobalErrorFlag As Boolean = False  ' flag for an error status

    Private oldvalue As Integer = 0

    Private _measureunit As String = "W"            ' measure units of the device
    Private _RangesMeasUnit As String = "W"         ' measure units under CW wavelength selected
    Private _RangesMeasUnit100 As String = "W"      ' measure units under 850-1150 wavelength selected    
    Private _decimals As String = "#0"              ' Number of decimals to be displayed
    Private _measureunitprefix As String = String.Empty     ' prefix of the measure unit of the device
    Private _RangesMeasUnitPrefix As String = String.Empty  ' prefix of the measure unit of the device.  Under CW wvls selected.
    Private _RangesMeasUnitPrefix100 As String = String.Empty ' prefix of the measure unit of the device.  Under 850-1150 wvls selected.
    ''' <summary>
    ''' A factor of 1 leaves displayed values unscaled until a unit prefix changes it.
    ''' </summary>
    Private _samplemultiplyfactor As Double = 1             ' Multiplying factor to be displayed in Sampling combobox
    Private _RangesMulFact As Double = 1            ' Multiplying factor to be displayed in Ranges combobox
    Private _RangesMulFact100 As Double = 1         ' Multiplying factor to be displayed in Ranges combobox
    Private _SlideMultFact As Double = 1            ' Multiplying factor to be displayed in Slide combobox
    Private _SlideMultFact100 As Double = 1         ' Multiplying factor to be displayed in Slide combobox
    Private _gain As Integer = 0                ' Displayed gain number of the POWER meter in SETTINGS page number
    Private _selectedgain As Integer = 0        ' Selected gain (0, 1, 2 or 3)
    Private _statmode As Integer = 0            ' Statistic Mode (0 = OFF, 1 = MAX, 2 = MIN, 3 = MAX+MIN, 4 = AVG)
    ''' <summary>
    ''' Values are milliseconds, so 5000 means a five second statistics window.
    ''' </summary>
    Private _statduration As Integer = 0        ' Statistic duration in ms (1000, 2000, 5000, 10000)
    Private _headserial As String = String.Empty    ' serial number of the thermal head
    Private _headname As String = String.Empty      ' name of the thermal head
    Private _displaymode As Integer = 0         ' 0=DISPLAY screen, 1=UV, 2=IR screen
    Private _savestatdir As String = String.Empty   ' directory to save the results of UV and IR Sens measurement
    Private _measuremode As Integer = 0         ' display mode: 0=POW, 1=CROSSHAIRS, 2=ENERGY, 3=STATS, 4=FREQ, 5=TS ENERGY, 6=SLIDE, 7=TS PW
    Private _termi As Boolean = True

    ''' <summary>
    ''' A VB array bound is the last index, so this holds six coefficients, indices 0 to 5 (L1 to L6).
    ''' </summary>
    Private LambdaCoeffArray(5) As Double ' Coefficients to calculate Responsivity Curve of the power meter.
    ''' <summary>
    ''' Starts above the maximum's start value, so while the minimum is greater than the maximum no
    ''' calibration wavelength has been stored in either.
    ''' </summary>
    Private InterpolationLambdaMin As Integer = 99999 'mininum measured wavelength on the user custom calibration
    Private InterpolationLambdaMax As Integer = 0 ' maximum measured wavelength on the user custom calibration
    Private User_Lambda_List As New List(Of String) ' List containing the measure wavelengths to calculate the power meter responsivity curve.

    Private _area As Double = 1 ' head area
    Private MultiplyFactor As Double = 1
    Private FitMeasureDoneFlag As Boolean = False

    Private SampleDEF As Double = 0
    Private newpoint As New Point

    ' Zeroing variables
    Private ZeroingFormhidden As Boolean = False
    Private mtfenergy As Integer = 0
    Private mtfFit As Integer = 0
    Private ProcessMax As Double = 0
    Private ProcessMin As Double = 0
    Private LogSamplingRate As Integer = 0
    Private LogTimedDuration As Integer = 0

    Private samplemultiplyfactorold As Double = 0
    Private DeviceDisconnectedFlag As Boolean = False

    Private AverageVal As Double = 0
    Private AverageList As New List(Of Double)
    Private AverageListCount As Integer = 0

    ''' <summary>
    ''' Controls exist only after InitializeComponent, so nothing may touch them before this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' components stays Nothing when the designer added no components, hence the check.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' In Finally so the base form is disposed even if disposing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
