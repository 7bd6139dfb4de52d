' This code queries a measuring head over an FTDI D2XX link, reads its status reply and unpacks a
' 16-bit mask into the Plus2_Status flags. It also handles the averaging-time entry box, turning a
' time in seconds into point counts for the trend graph and for Plus2Samples1OLD. Finally, it maps
' head identifiers to displayed part numbers. TableInit fills HeadPNTable and GetHeadPartNumber
' reads it, so until the table is filled every name gets the dash placeholder.
Imports System.Threading
Imports System.Drawing.Color
Partial Public Class Plus2FORMOLD
    Inherits System.Windows.Forms.Form

#Region "Private Fields"

#End Region


#Region "Private proceduresFunction"

    ''' <summary>
    ''' Each value is set explicitly, so a mode can be stored or compared as its integer; these
    ''' three start at 1.
    ''' </summary>
    Private Enum MEASMODE As Integer
        POWER = 1
        ENERGY = 2
        FIT = 3
    End Enum
    Private Enum DISPLAY_MODE As Integer
        NUMBER = 1
        GRAPH = 2
        NEEDLE = 3
        BARS = 4
    End Enum
    Private Enum LED_EN_COLOR As Integer
        GREEN = 1
        RED = 2
    End Enum

    Private Enum LED_EN_STATE As Integer
        OFF = 0
        O_N = 1
    End Enum

    Private Enum ENERGY_TEXT As Integer
        BLACK = 1
        WHITE = 2
    End Enum


#End Region


#Region "RS232-USBcommand"

    ''' <summary>
    ''' Sends the 8-character "*STATUS:" query, then reads whatever reply has been queued.
    ''' </summary>
    Public Sub ReadStatus()

        Dim BytesWritten As Integer = 0
        Dim RXCount As Integer = 0
        Dim RXStr As String
        Dim BytesRead As Integer = 0
        Dim i As Integer = 0
        Dim readed As UInt16
        Dim StatusMask As String

        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Write_String(COMHandle, "*STATUS:", 8, BytesWritten)
        ' The device gets 50 ms to answer; bytes arriving later stay in the queue for the next
        ' read.
        Thread.Sleep(50)

        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_GetQueueStatus(COMHandle, RXCount)
        ' The buffer is sized to the queued byte count so the read fills it exactly.
        RXStr = Space(RXCount)

        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Read_String(COMHandle, RXStr, RXCount, BytesRead)

        ' Takes the five characters starting at index 2 of the reply as a decimal number. If fewer
        ' than seven characters were read, no flag is updated.
        If BytesRead < 7 Or RXStr.Length < 7 Then Exit Sub
        ' The five characters must form a decimal number that fits Int16; non-numeric text or
        ' values above 32767 make Convert.ToInt16 throw.
        readed = Convert.ToInt16(RXStr.Substring(2, 5))
        ' Padding to 16 digits makes index 15 bit 0 and index 0 bit 15. For example, the digits
        ' "00005" give 5, which becomes "0000000000000101", so TestaPresente and CalFatta turn
        ' True and TermiPresente turns False.
        StatusMask = Convert.ToString(readed, 2).PadLeft(16, "0")

        If StatusMask(15) = "0" Then
            Plus2_Status.TestaPresente = False
        Else
            Plus2_Status.TestaPresente = True
        End If
        If StatusMask(14) = "0" Then
            Plus2_Status.TermiPresente = False
        Else
            Plus2_Status.TermiPresente = True
        End If
        If StatusMask(13) = "0" Then
            Plus2_Status.CalFatta = False
        Else
            Plus2_Status.CalFatta = True
        End If
        If StatusMask(12) = "0" Then
            Plus2_Status.AllarmeCool = False
        Else
            Plus2_Status.AllarmeCool = True
        End If
        If StatusMask(11) = "0" Then
            Plus2_Status.CaricaBattCollegato = False
        Else
            Plus2_Status.CaricaBattCollegato = True
        End If
        If StatusMask(10) = "0" Then
            Plus2_Status.BatteriaInCarica = False
        Else
            Plus2_Status.BatteriaInCarica = True
        End If
        If StatusMask(9) = "0" Then
            Plus2_Status.Overload = False
        Else
            Plus2_Status.Overload = True
        End If
        If StatusMask(8) = "0" Then
            Plus2_Status.Overflow = False
        Else
            Plus2_Status.Overflow = True
        End If
        If StatusMask(7) = "0" Then
            Plus2_Status.ReadyFit = False
        Else
            Plus2_Status.ReadyFit = True
        End If
        If StatusMask(6) = "0" Then
            Plus2_Status.TriggeredFit = False
        Else
            Plus2_Status.TriggeredFit = True
        End If
        If StatusMask(5) = "0" Then
            Plus2_Status.WaitFit = False
        Else
            Plus2_Status.WaitFit = True
        End If
        ' Index 4 (bit 11) and index 0 (bit 15) are not read; every other index sets one flag.
        If StatusMask(3) = "0" Then
            Plus2_Status.OverflowG3 = False
        Else
            Plus2_Status.OverflowG3 = True
        End If
        If StatusMask(2) = "0" Then
            Plus2_Status.OverflowG30 = False
        Else
            Plus2_Status.OverflowG30 = True
        End If
        If StatusMask(1) = "0" Then
            Plus2_Status.OverflowG300 = False
        Else
            Plus2_Status.OverflowG300 = True
        End If

    End Sub

    ''' <summary>
    ''' onlyNumbers2 decides whether the typed key is suppressed. Enter (code 13) commits the value
    ''' in the box.
    ''' </summary>
    Private Sub AverageTXT_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles AverageTXT.KeyPress

        e.Handled = onlyNumbers2(e.KeyChar)
        If e.Handled = True Then
        End If
        If Asc(e.KeyChar) = 13 Then
            If Not String.IsNullOrWhiteSpace(AverageTXT.Text) Then
                Try
                    ' Either a point or a comma is accepted as the decimal separator, so "0,5" and
                    ' "0.5" parse the same on any system.
                    AverageVal = Double.Parse(AverageTXT.Text.Replace(",", "."), System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture)
                    ' The running average is cleared before the range check, so even a rejected
                    ' value resets it.
                    Plus2Samples1OLD.ResetAvg()
                    ' Zero turns averaging off and hides the label and its separator.
                    If AverageVal = 0 Then
                        AverageLBL.Visible = False
                        ToolStripSeparator2.Visible = False
                        AverageLBL.BackColor = LightSteelBlue
                        AverageLBL.Text = "Average: -- s"
                        Plus2Samples1OLD.AvgNumOfPoints = 8 ' 8 -> 125ms
                    ElseIf AverageVal >= 0.2 And AverageVal <= 99 Then
                        AverageLBL.Visible = True
                        ToolStripSeparator2.Visible = True
                        AverageLBL.BackColor = Color.FromArgb(247, 156, 66)
                        AverageLBL.Text = "Average: " & AverageVal & " s"
                        ' Gives one list entry per 125 ms, rounded up. For example, 0.3 s gives
                        ' 300/125 = 2.4, which rounds up to 3.
                        AverageListCount = Math.Ceiling(((AverageVal * 1000) / 125))
                        TrendGraph.Average = True
                        ' Works out to 64 points per second, rounded up. For example, 0.3 s gives
                        ' 19.2, which rounds up to 20, and 0.2 s gives 13.
                        Plus2Samples1OLD.AvgNumOfPoints = Math.Ceiling(((AverageVal * 1000) * 64) / 1000)
                    ElseIf AverageVal < 0.2 Or AverageVal > 99 Then
                        AverageLBL.Text = "0"
                        AverageVal = 0
                        MessageBox.Show("Average time must be between 0.2s and 99s", "ERROR!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If

                Catch ex As Exception
                    ' Reached when Double.Parse fails. Because NumberStyles.Float is used,
                    ' exponent forms such as "1e1" (10) parse rather than landing here.
                    MessageBox.Show("Not a number")
                    AverageLBL.Text = "0"
                    AverageVal = 0

                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keys are eight characters, with short names padded by leading underscores. A trailing U in
    ''' the key pairs with a "-USB" part number.
    ''' </summary>
    Sub TableInit()
        HeadPNTable.Add("PM02D12U", "PM02-12D-BB-USB")
        HeadPNTable.Add("_PM2D12U", "PM2-12D-HP-USB")
        HeadPNTable.Add("_PM5D12U", "PM5-12D-BB-USB")
        HeadPNTable.Add("PM10D20U", "PM10-20D-HP-USB")
        HeadPNTable.Add("PM30D25U", "PM30-25D-HP-USB")
        HeadPNTable.Add("PM40D25U", "PM40-25D-HP-USB")
        HeadPNTable.Add("PM2HD25U", "PM200-25D-HP-USB")
        HeadPNTable.Add("PL10D25U", "PL10-VA-25D-USB")
        HeadPNTable.Add("PM10DIFU", "PM10-12D-DF-USB")
        HeadPNTable.Add("_PM02D12", "PM02-12D-BB")
        HeadPNTable.Add("__PM2D12", "PM2-12D-HP")
        HeadPNTable.Add("__PM5D12", "PM5-12D-BB")
        HeadPNTable.Add("_PM10D20", "PM10-20D-HP")
        HeadPNTable.Add("_PM30D25", "PM30-25D-HP")
        HeadPNTable.Add("_PM40D25", "PM40-25D-HP")
        HeadPNTable.Add("_PM2HD25", "PM200-25D-HP")
        HeadPNTable.Add("_PL10D25", "PL10-VA-25D")
        HeadPNTable.Add("_PM10DIF", "PM10-12D-DF")
    End Sub

    ''' <summary>
    ''' Names missing from the table get "-------" as their part number.
    ''' </summary>
    Sub GetHeadPartNumber()
        If Not HeadPNTable.ContainsKey(HeadName) Then
            HeadPN = "-------"
        Else
            If HeadPNTable.ContainsKey(HeadName) Then
                HeadPN = HeadPNTable(HeadName)
            End If
        End If

    End Sub

#End Region

End Class
