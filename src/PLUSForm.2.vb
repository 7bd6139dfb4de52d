' Part of the PLUSForm window class. The constructor builds the designer controls, and Dispose
' releases the designer's component container before the base form. A block of form-wide fields
' holds unit, scaling, gain, mode, wavelength and averaging state that the form's other methods
' share.
Imports ActiveButtons
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Data.SqlClient
Imports System.Math
Imports System.IO.StreamReader
Imports System.ComponentModel

Partial Public Class PLUSForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent has to run before any control is used, because it creates the form's
    ''' controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block means the base form is disposed even if disposing the components
        ' throws.
        Try
            ' Components are released only on an explicit Dispose call, not during finalization,
            ' and only when a container exists.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#Region "Global Variables"
    Dim COMHandle As Integer = 0
    Dim oldvalue As Integer = 0
    Dim _measureunit As String = "W"
    Dim _RangesMeasUnit As String = "W"
    Dim _RangesMeasUnit100 As String = "W"
    ''' <summary>
    ''' As a .NET custom numeric format, "#0" shows at least one integer digit and no fractional
    ''' part.
    ''' </summary>
    Dim _decimals As String = "#0"
    Dim _measureunitprefix As String = String.Empty
    Dim _RangesMeasUnitPrefix As String = String.Empty
    Dim _RangesMeasUnitPrefix100 As String = String.Empty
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
    Dim LambdaCoeffArray(4) As Double
    Dim InterpolationLambdaMin As Integer = 99999, InterpolationLambdaMax As Integer = 0
    Dim User_Lambda_List As List(Of String) = New List(Of String)
    Dim _area As Double = 1
    Dim MultiplyFactor As Double = 1
    Dim FitMeasureDoneFlag As Boolean = False
    Dim SampleDEF As Double = 0
    Dim ZeroingFormhidden As Boolean = False
    Dim mtfenergy As Integer = 0
    Dim mtfFit As Integer = 0
    Dim ProcessMax As Double = 0, ProcessMin As Double = 0
    Dim LogSamplingRate As Integer = 0 ' Log Sampling Rate
    Dim LogTimedDuration As Integer = 0     'Time Duration

    Dim samplemultiplyfactorold As Double = 0
    Dim AverageVal As Double = 0
    Dim AverageList As New List(Of Double)
    Dim AverageListCount As Integer = 0
#End Region

End Class
