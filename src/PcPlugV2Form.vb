' Keeps a Windows Forms form's state in private fields with starting values, builds the form
' through InitializeComponent, and frees its component container on disposal before the base Form
' cleans up.
Imports PdfSharp.Drawing
Imports PdfSharp
Imports PdfSharp.Pdf
Imports System.IO.Ports
Imports System.Array

Partial Public Class PcPlugV2Form
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Required designer variable.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each factor and prefix pair starts neutral: a factor of 1 leaves a value unchanged, and an
    ''' empty prefix adds nothing.
    ''' </summary>
    Dim RangesMultiplyFactorX1 As Double = 1
    Dim RangesMeasurePrefixX1 As String = ""
    Dim RangesMultiplyFactorX10 As Double = 1
    Dim RangesMeasurePrefixX10 As String = ""

    Dim COMHandle As Integer = 0 
    Dim _deviceserial As String = 0
    Dim _devicenumber As Integer = 0
    Dim GlobalErrorFlag As Boolean = False 
    Dim oldvalue As Integer = 0 
    Dim _measureunit As String = "W"
    Dim _decimals As String = String.Empty
    Dim _measureunitprefix As String = String.Empty
    Dim _samplemultiplyfactor As Double = 1.0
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
    ''' LambdaCoeffArrayPD below is 66 by 2 Integers.
    ''' </summary>
    Dim LambdaCoeffArray(15, 1) As Double 
    ''' <summary>
    ''' The minimum starts at 99999 and the maximum at 0, so the pair begins as an inverted, empty
    ''' range.
    ''' </summary>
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
    Dim AverageVal As Double = 0.0
    Dim AverageList As New List(Of Double)
    Dim AverageListCount As Integer = 0
    Dim OffsetRange As Double = 0.0
    Dim OffsetRange100 As Double = 0.0
    Dim HeadPNTable As New Dictionary(Of String, String)()
    Dim HeadPN As String = String.Empty
    Dim HeadName As String = String.Empty
    
    Dim GraphOverflowValuex1 As Double = 0.0
    Dim GraphOverflowValuex10 As Double = 0.0
    Dim GraphOverflowValuex100 As Double = 0.0

    ''' <summary>
    ''' VB runs the field initializers above before this body, so every field has its starting value
    ''' when InitializeComponent runs.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
    ''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(disposing As Boolean)
        Try
            ' When disposing is false, the managed container is left alone.
            If disposing AndAlso (components IsNot Nothing) Then
                components.Dispose()
            End If
        Finally
            ' This is in Finally so the base Form still frees its resources if disposing the
            ' container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
