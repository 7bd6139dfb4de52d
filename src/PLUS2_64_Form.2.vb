' Holds the state of a Windows Forms window: a connection handle, device and head identity, unit,
' prefix and scaling settings, statistics and logging settings, wavelength coefficient tables, and
' a running-average buffer, plus the constructor and disposal.
Option Explicit On

Imports System
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing
Imports ActiveButtons
Imports LBIndustrialCtrls
Imports Microsoft.VisualBasic

Partial Public Class PLUS2_64_Form
   Inherits Form

#Region " Fields "
   'Required by the Windows Form Designer

   Dim COMHandle As Integer = 0

   ''' <summary>
   ''' CStr(0) yields the text "0", so the serial starts as "0" rather than an empty string.
   ''' </summary>
   Dim _deviceserial As String = CStr(0)
   Dim _devicenumber As Integer = 0
   Dim GlobalErrorFlag As Boolean = False

   Dim oldvalue As Integer = 0

   'measure modes
   Dim _measureunit As String = "W"
   Dim _RangesMeasUnit As String = "W"
   Dim _RangesMeasUnit100 As String = "W"
   Dim _decimals As String = String.Empty
   Dim _measureunitprefix As String = String.Empty
   Dim _RangesMeasUnitPrefix As String = String.Empty
   Dim _RangesMeasUnitPrefix100 As String = String.Empty

   ''' <summary>
   ''' A factor of 1 is neutral under multiplication, so each of these scale factors leaves a value
   ''' unchanged until it is reassigned.
   ''' </summary>
   Dim _samplemultiplyfactor As Double = 1
   Dim _RangesMulFact As Double = 1
   Dim _RangesMulFact100 As Double = 1
   Dim _SlideMultFact As Double = 1
   Dim _SlideMultFact100 As Double = 1
   Dim _gain As Integer = 0
   Dim _selectedgain As Integer = 0

   Dim _statmode As Integer = 0
   Dim _statduration As Integer = 0
   Dim _headserial As String = String.Empty
   Dim _headname As String = String.Empty

   Dim _displaymode As Integer = 0

   Dim _savestatdir As String = String.Empty
   Dim _measuremode As Integer = 0
   Dim _termi As Boolean = True

   ''' <summary>
   ''' VB array bounds are inclusive, so this is 16 rows by 2 columns of Double, and
   ''' LambdaCoeffArrayPD is 66 rows by 2 columns of Integer.
   ''' </summary>
   Dim LambdaCoeffArray(15, 1) As Double
   Dim InterpolationLambdaMin As Integer = 99999
   Dim InterpolationLambdaMax As Integer = 0
   Dim User_Lambda_List As New List(Of String)
   Dim LambdaCoeffArrayPD(65, 1) As Integer

   Dim _area As Double = 1
   Dim MultiplyFactor As Double = 1
   Dim FitMeasureDoneFlag As Boolean = False
   Dim SampleDEF As Double = 0
   Dim caldudateexpired As Boolean = False
   Dim samplemultiplyfactorold As Double = 0
   Dim ProcessMax As Double = 0
   Dim ProcessMin As Double = 0
   Dim LogSamplingRate As Integer = 0
   Dim LogTimedDuration As Integer = 0
   Dim DeviceDisconnectedFlag As Boolean = False
   Dim AverageVal As Double = 0
   Dim AverageList As New List(Of Double)
   Dim AverageListCount As Integer = 0

   Dim OffsetRange As Double = 0 'offset for custom and cal range
   Dim OffsetRange100 As Double = 0 'offset range for fixed range 0-100
#End Region

   ''' <summary>
   ''' InitializeComponent must run first so the designer-built controls exist before anything
   ''' touches them.
   ''' </summary>
   Public Sub New()
      InitializeComponent()
   End Sub

   'Form overrides dispose to clean up the component list.
   <System.Diagnostics.DebuggerNonUserCode()> _
   Protected Overrides Sub Dispose(ByVal disposing As Boolean)
      ' The Finally block makes the base Dispose run even if disposing the component list throws.
      Try
         ' When disposing is False, the call comes from finalization, where other managed objects
         ' must not be touched.
         If disposing AndAlso components IsNot Nothing Then

            components.Dispose()

         End If
      Finally
         MyBase.Dispose(disposing)
      End Try
   End Sub

End Class
