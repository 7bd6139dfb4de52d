Imports System.ComponentModel
Imports System.IO
Partial Public Class Plus2FORM
    Inherits System.Windows.Forms.Form

#Region "VARIABLES"
    Private COMHandle As Int32 = 0
    ''' <summary>
    ''' Under loose typing the Integer 0 converts to the text "0", so the serial starts as "0"
    ''' rather than empty.
    ''' </summary>
    Private _deviceserial As String = 0
    Private _devicenumber As Integer = 0
    Private GlobalErrorFlag As Boolean = False
    Dim oldvalue As Integer = 0

    'Unit parameters
    Private _measureunit As String = "W"
    Private _RangesMeasUnit As String = "W"
    Private _RangesMeasUnit100 As String = "W"
    Private _decimals As String = String.Empty
    Private _measureunitprefix As String = String.Empty
    Private _RangesMeasUnitPrefix As String = String.Empty
    Private _RangesMeasUnitPrefix100 As String = String.Empty

    Private _samplemultiplyfactor As Double = 1.00
    Private _RangesMulFact As Double = 1.00        'Gain can have the following values: 1, 10 and 100
    Private _RangesMulFact100 As Double = 1.00        'Gain can have the following values: 1, 10 and 100
    Private _SlideMultFact As Double = 1.00
    Private _SlideMultFact100 As Double = 1.00
    Private _gain As Integer = 0
    Private _selectedgain As Integer = 0  'Is a parameter the user can set for a fized gain selection
    Private _statmode As Integer = 0        'Fix or auto range
    Private _statduration As Integer = 0        'Statistic duration (index number of sec)
    Private _headserial As String = String.Empty
    Private _headname As String = String.Empty
    Private _displaymode As Integer = 0
    Private _savestatdir As String = String.Empty
    Private _measuremode As Integer = 0    'Single mode = 0, Fitnes mode = 1
    Private _termi As Boolean = True       'Terminal window visibility value
    ''' <summary>
    ''' VB array bounds are upper indexes, so this holds 16 rows of 2 values.
    ''' </summary>
    Dim LambdaCoeffArray(15, 1) As Double 'Lettura coefficienti lambda (in ROM)
    ''' <summary>
    ''' Min starts above Max, so the pair describes no valid range until both are set.
    ''' </summary>
    Dim InterpolationLambdaMin As Integer = 99999
    Dim InterpolationLambdaMax As Integer = 0
    Dim User_Lambda_List As New List(Of String)
    ''' <summary>
    ''' Upper bounds again: 66 rows of 2 Integer values.
    ''' </summary>
    Dim LambdaCoeffArrayPD(65, 1) As Integer
    Private _area As Double = 1.0
    Dim MultiplyFactor As Double = 1.00
    Dim FitMeasureDoneFlag As Boolean = False
    Dim SampleDEF As Double = 0.00
    Dim caldudateexpired As Boolean = False
    Dim samplemultiplyfactorold As Double = 0.00
    Dim ProcessMax As Double = 0.00
    Dim ProcessMin As Double = 0.00
    Private LogSamplingRate As Integer = 0    'Sampling rate (index number of sec )for log data on selected file
    Private LogTimedDuration As Integer = 0
    Dim DeviceDisconnectedFlag As Boolean = False
    Dim AverageVal As Double = 0.00
    Dim AverageList As New List(Of Double)
    Dim AverageListCount As Integer = 0

    Dim OffsetRange As Double = 0.00
    Dim OffsetRange100 As Double = 0.00
    Dim HeadPNTable As New Dictionary(Of String, String)
    Dim HeadPN As String = String.Empty
    Dim HeadName As String = String.Empty
    Dim GraphOverflowValuex1 As Double = 0.00
    Dim GraphOverflowValuex10 As Double = 0.00
    Dim GraphOverflowValuex100 As Double = 0.00
#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Owned components are released only on an explicit Dispose; from a finalizer they may
            ' already be gone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' In Finally so the base form is disposed even if releasing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
