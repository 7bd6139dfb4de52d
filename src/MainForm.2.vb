' Holds the form's shared state (device counts, logging and statistics settings, process minimum
' and maximum, and version strings for software update) and handles the form's construction and
' disposal.
Imports CustomPanelControl.CustomPanel
Imports System.Collections.Generic
Imports System.Windows.Forms.DataVisualization.Charting
Imports LBIndustrialCtrls
Imports System.Math
Imports System.Net.Mail

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Declarations"

    Dim DevicecheckingThreadFlag As Boolean = False

    Public NumDevicesConnected As Integer = 0
    Private NumDevicesconnectedOld As Integer = 0

    Dim StatDuration As Integer = 0
    Dim LogSamplingRate As Integer = 0
    Dim LogTimedDuration As Integer = 0
    Dim DevicesList As New List(Of DevicesStruct) 'Instanciating the list of strctures for storing device instances

    Dim ExitOnErrorFlag As Boolean = False


    Dim ProcessMax As Double = 0
    Dim ProcessMin As Double = 0

    ' variables for software update
    Dim ActualVersion As String = String.Empty
    Dim LatestVersion As String = String.Empty

#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False the call comes from the finalizer, so managed components are
            ' left alone.
            If disposing AndAlso components IsNot Nothing Then components.Dispose()
        Finally
            ' Sits in Finally so base cleanup runs even if disposing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
