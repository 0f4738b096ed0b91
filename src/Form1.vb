' Monitors and configures a device that its messages call a PDU, over a serial port. The user
' opens a port, Timer1 polls it, and each complete line goes to Parse, which updates the voltage,
' current, power and temperature displays. Configuration is read or checked by sending Show,
' pausing the timer and waiting for the Configuration reply, whose space-separated tag=value items
' map onto spinners, check boxes and a combo box; writing sends one Set command per item. RxBuffer
' is shared by the timer path and the configuration path, so the timer is stopped while the
' configuration path reads it. Option Compare Text makes the Select Case, InStr and = string
' comparisons here case-insensitive.
Option Compare Text
Imports System.IO.Ports

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds received characters between reads; GetLine takes complete lines off the front and
    ''' leaves any partial line for a later call. It is reset on each open, so bytes from an earlier
    ''' session are never parsed.
    ''' </summary>
    Private RxBuffer As String = ""
    ''' <summary>
    ''' Counts consecutive timer ticks that yielded no complete line. Above 300 the status bar shows
    ''' a lost-link warning; the next line that arrives clears that warning and resets the count.
    ''' </summary>
    Private LinkTimeout As Integer = 0

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Closing through CloseSerialPort shuts down the UI and the timer by the same path as a manual
    ''' close.
    ''' </summary>
    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If SerialPort1.IsOpen Then CloseSerialPort()
    End Sub

    ''' <summary>
    ''' Runs when the form is first shown; the port list filled here is a snapshot that only the
    ''' rescan button refreshes.
    ''' </summary>
    Private Sub Form1_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        'Set the default thread culture to the invariant culture to ensure numbers are displayed in the correct format regardless of locale
        Globalization.CultureInfo.DefaultThreadCurrentCulture = Globalization.CultureInfo.InvariantCulture
        Globalization.CultureInfo.DefaultThreadCurrentUICulture = Globalization.CultureInfo.InvariantCulture

        'Initialize the combo box
        ComboBox2.SelectedIndex = 0

        'Add available serial ports to combo box
        ComboBox3.Items.AddRange(SerialPort.GetPortNames)

        'Remove tab 4 until such time as it is wanted
        TabControl1.Controls.Remove(TabPage4)
    End Sub

    Private Sub Button28_Click(sender As Object, e As EventArgs) Handles Button28.Click
        Cursor.Current = Cursors.WaitCursor
        ' The button caption carries the open/closed state: OpenSerialPort sets it to Close and
        ' CloseSerialPort sets it back to Open.
        If Button28.Text.StartsWith("Open") Then
            OpenSerialPort()
        Else
            CloseSerialPort()
            ' PortName still holds the name after Close, so the closed port can be reported.
            ToolStripStatusLabel1.Text = "Serial port " & SerialPort1.PortName & " closed."
        End If
    End Sub

    ''' <summary>
    ''' If naming or opening the port throws, the rest of the block is skipped and the message is
    ''' shown, so the device controls stay disabled.
    ''' </summary>
    Private Sub OpenSerialPort()
        Try
            SerialPort1.PortName = ComboBox3.SelectedItem.ToString
            SerialPort1.Open()
            ' The counter and buffer are reset before the timer starts, so the first tick sees
            ' only data from this session.
            LinkTimeout = 0
            RxBuffer = ""
            Timer1.Enabled = True
            ' Asks the device to report right after opening; the reply lines are left for
            ' Timer1_Tick, enabled just above, to read and pass to Parse.
            SerialPort1.WriteLine("Show")
            Button2.Enabled = True
            Button3.Enabled = True
            Button4.Enabled = True
            Button5.Enabled = True
            Panel1.Enabled = True
            Panel2.Enabled = True
            GroupBox3.Enabled = True
            ComboBox3.Enabled = False
            Button1.Enabled = False
            Button28.Text = "Close"
            ToolStripStatusLabel1.Text = "Serial port " & SerialPort1.PortName & " opened."
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Controls are disabled and the timer is stopped before Close is tried, so the form ends in
    ''' its closed state even if Close throws, and no tick polls a dead port.
    ''' </summary>
    Private Sub CloseSerialPort()
        Button28.Text = "Open"
        Button1.Enabled = True
        ComboBox3.Enabled = True
        GroupBox3.Enabled = False
        Panel2.Enabled = False
        Panel1.Enabled = False
        Button5.Enabled = False
        Button4.Enabled = False
        Button3.Enabled = False
        Button2.Enabled = False
        Timer1.Enabled = False
        Try
            SerialPort1.Close()
        Catch ex As Exception
            MessageBox.Show("The serial port " & SerialPort1.PortName & " has become invalid for some reason.  Check your connections, rescan for available ports and try to open the serial port again.", "Communications Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ComboBox3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox3.SelectedIndexChanged
        ' Keeping the button disabled while nothing is selected keeps OpenSerialPort from reading
        ' a missing selection.
        If ComboBox3.SelectedItem Is Nothing Then
            Button28.Enabled = False
        Else
            Button28.Enabled = True
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        'Rescan for available serial ports
        ComboBox3.SelectedItem = Nothing
        ' Clearing the selection first raises SelectedIndexChanged, which disables the open button
        ' until a port from the new list is picked.
        ComboBox3.Items.Clear()
        ComboBox3.Items.AddRange(SerialPort.GetPortNames)
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Cursor.Current = Cursors.WaitCursor
        ' GetConfigSettings returns the raw reply line; everything after its first colon is the
        ' space-separated tag=value list.
        Dim SerialReceivedData As String = GetConfigSettings()
        Dim index As Integer = InStr(SerialReceivedData, ":")
        ' Nine tags are recognised (six numeric values, two bit masks and Cbrp), so a count of at
        ' least nine means all of them were applied. With no colon, index is 0 and the display is
        ' left untouched.
        If index > 0 AndAlso DisplayConfigSettings(Mid(SerialReceivedData, index + 1)) >= 9 Then
            ToolStripStatusLabel1.Text = "Configuration settings read from device."
        Else
            ToolStripStatusLabel1.Text = "Error reading configuration settings - please try again."
        End If
    End Sub

    ''' <summary>
    ''' Sends Show and busy-waits up to 100 ms for a line starting with Configuration, then returns
    ''' it. On timeout it shows a message and returns the last line read, which may be empty. On a
    ''' write failure it closes the port and returns an empty string.
    ''' </summary>
    Private Function GetConfigSettings() As String
        'Temporarily disable Timer1 to avoid data loss
        Timer1.Enabled = False
        Try
            SerialPort1.WriteLine("Show")
        Catch ex As Exception
            ToolStripStatusLabel1.Text = "Serial communications error - configuration settings not read."
            CloseSerialPort()
            Return ""
        End Try

        'Wait for a valid response from the device
        Dim data As String = ""
        ' The window is timed from after the command is written. Any line read meanwhile that does
        ' not start with Configuration is discarded rather than passed to Parse.
        Dim start As Date = Now
        Do
            If Now.Subtract(start) > TimeSpan.FromMilliseconds(100) Then
                MessageBox.Show("No response received from PDU." & vbCrLf & vbCrLf & "Make sure that a PDU is connected to " & SerialPort1.PortName & ", and that it is turned on.", "Communications Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Do
            End If
            ' GetLine returns an empty string until a full line is buffered, so this loop polls
            ' repeatedly inside the window.
            data = GetLine()
        Loop Until data.StartsWith("Configuration")

        'Re-enable Timer1
        Timer1.Enabled = True

        Return data
    End Function

    ''' <summary>
    ''' Copies each recognised item onto its control and returns how many were applied; unknown or
    ''' malformed items are skipped and not counted. Values are read at fixed positions: a
    ''' three-character tag such as Va= puts its value at character 4, and Cbrp= puts its digit at
    ''' character 6.
    ''' </summary>
    Private Function DisplayConfigSettings(Parameters As String) As Integer
        Dim NumericValue As Byte
        Dim ParameterCount As Integer = 0
        Dim separators As Char() = {" "c}
        Dim params As String() = Parameters.Split(separators, StringSplitOptions.RemoveEmptyEntries)
        For Each item As String In params
            ' The tag keeps its '=': for example, 'Vs=13.5' gives 'Vs='. An item without '=' makes
            ' InStr return 0, so the tag is empty and matches no case.
            Dim tag As String = Mid(item, 1, InStr(item, "="))
            Select Case tag
                Case "Va="
                    ' Four characters match the 00.0 format Button4 writes; for example, 'Va=12.5'
                    ' yields '12.5'.
                    ParameterCount += RangeCheckNumericUpDown(Mid(item, 4, 4), NumericUpDown1)
                Case "Vs="
                    ParameterCount += RangeCheckNumericUpDown(Mid(item, 4, 4), NumericUpDown2)
                Case "Vp="
                    ParameterCount += RangeCheckNumericUpDown(Mid(item, 4, 4), NumericUpDown3)
                Case "Vb="
                    ParameterCount += RangeCheckNumericUpDown(Mid(item, 4, 4), NumericUpDown4)
                Case "Pp="
                    ParameterCount += RangeCheckNumericUpDown(Mid(item, 4, 4), NumericUpDown5)
                Case "Ca="
                    ' Ca takes five characters, matching the 00000 format used when writing.
                    ParameterCount += RangeCheckNumericUpDown(Mid(item, 4, 5), NumericUpDown6)
                Case "S0="
                    ' Three characters cover the 000 format. A value above 255 fails Byte.TryParse
                    ' and is not counted.
                    If Byte.TryParse(Mid(item, 4, 3), NumericValue) Then
                        ' Only bits 32, 64 and 128 are mapped here; any other bits in the value
                        ' are ignored.
                        CheckBox1.Checked = (NumericValue And 32) <> 0
                        CheckBox2.Checked = (NumericValue And 64) <> 0
                        CheckBox6.Checked = (NumericValue And 128) <> 0
                        ParameterCount += 1
                    End If
                Case "Ps="
                    If Byte.TryParse(Mid(item, 4, 3), NumericValue) Then
                        ' Bits 1 to 16 each drive one check box, the mirror of how Button4 packs
                        ' them.
                        CheckBox10.Checked = (NumericValue And 1) <> 0
                        CheckBox11.Checked = (NumericValue And 2) <> 0
                        CheckBox12.Checked = (NumericValue And 4) <> 0
                        CheckBox13.Checked = (NumericValue And 8) <> 0
                        CheckBox14.Checked = (NumericValue And 16) <> 0
                        ParameterCount += 1
                    End If
                Case "Cbrp="
                    ' The digit is the (1 << index) - 1 value Button4 writes, so 0, 1, 3 and 7 map
                    ' back to indices 0 to 3. Any other digit is ignored and not counted.
                    Dim Selection As String = Mid(item, 6, 1)
                    Select Case Selection
                        Case "0"
                            ComboBox2.SelectedIndex = 0
                            ParameterCount += 1
                        Case "1"
                            ComboBox2.SelectedIndex = 1
                            ParameterCount += 1
                        Case "3"
                            ComboBox2.SelectedIndex = 2
                            ParameterCount += 1
                        Case "7"
                            ComboBox2.SelectedIndex = 3
                            ParameterCount += 1
                    End Select
            End Select
        Next
        Return ParameterCount
    End Function

    ''' <summary>
    ''' Parses the text and clamps it into Minimum..Maximum before assigning, because
    ''' NumericUpDown.Value throws on an out-of-range value; with a maximum of 30, '35.0' is shown
    ''' as 30. Returns 1 for any parsable value, clamped or not, and 0 otherwise.
    ''' </summary>
    Private Function RangeCheckNumericUpDown(NumericUpDownValue As String, NumericUpDownControl As NumericUpDown) As Integer
        Dim NewValue As Decimal
        If Decimal.TryParse(NumericUpDownValue, NewValue) Then
            If NewValue < NumericUpDownControl.Minimum Then
                NewValue = NumericUpDownControl.Minimum
            ElseIf NewValue > NumericUpDownControl.Maximum Then
                NewValue = NumericUpDownControl.Maximum
            End If
            NumericUpDownControl.Value = NewValue
            Return 1
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Writes each displayed setting as its own Set command, in the formats the display and verify
    ''' functions read back. No reply is read, so Button5 is how a user confirms the device took the
    ''' settings.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Cursor.Current = Cursors.WaitCursor
        Try
            ' Format 00.0 pads to two integer digits and one decimal; for example, 5.5 is sent as
            ' '05.5'.
            SerialPort1.WriteLine("Set Va=" & NumericUpDown1.Value.ToString("00.0"))
            SerialPort1.WriteLine("Set Vs=" & NumericUpDown2.Value.ToString("00.0"))
            SerialPort1.WriteLine("Set Vp=" & NumericUpDown3.Value.ToString("00.0"))
            SerialPort1.WriteLine("Set Vb=" & NumericUpDown4.Value.ToString("00.0"))
            SerialPort1.WriteLine("Set Pp=" & NumericUpDown5.Value.ToString("00.0"))
            SerialPort1.WriteLine("Set Ca=" & NumericUpDown6.Value.ToString("00000"))
            ' Check boxes 1, 2 and 6 set bits 32, 64 and 128; with boxes 1 and 6 checked the value
            ' is 160, sent as '160'.
            Dim NumericValue As Byte = 0
            If CheckBox1.Checked Then NumericValue = NumericValue Or 32
            If CheckBox2.Checked Then NumericValue = NumericValue Or 64
            If CheckBox6.Checked Then NumericValue = NumericValue Or 128
            SerialPort1.WriteLine("Set S0=" & NumericValue.ToString("000"))
            ' Reused for the second mask: check boxes 10 to 14 set bits 1 to 16. With boxes 10 and
            ' 12 checked the value is 5, sent as '005'.
            NumericValue = 0
            If CheckBox10.Checked Then NumericValue = NumericValue Or 1
            If CheckBox11.Checked Then NumericValue = NumericValue Or 2
            If CheckBox12.Checked Then NumericValue = NumericValue Or 4
            If CheckBox13.Checked Then NumericValue = NumericValue Or 8
            If CheckBox14.Checked Then NumericValue = NumericValue Or 16
            SerialPort1.WriteLine("Set Ps=" & NumericValue.ToString("000"))
            ' Index 0 to 3 becomes 0, 1, 3 or 7; for example, index 2 gives (1 << 2) - 1 = 3. A
            ' single digit fits all four values.
            Dim Selection As Integer = (1 << ComboBox2.SelectedIndex) - 1
            SerialPort1.WriteLine("Set Cbrp=" & Selection.ToString("0"))
            ToolStripStatusLabel1.Text = "Configuration settings written to device."
        Catch ex As Exception
            ToolStripStatusLabel1.Text = "Serial communications error - configuration settings not written."
            ' A failure partway leaves the earlier Set commands already sent, and the port is then
            ' closed.
            CloseSerialPort()
        End Try
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Cursor.Current = Cursors.WaitCursor
        Dim SerialReceivedData As String = GetConfigSettings()
        Dim index As Integer = InStr(SerialReceivedData, ":")
        ' Uses the same nine-item rule as Button3, but here each count means a device value equals
        ' the displayed one, so one mismatch or missing item fails the check.
        If index > 0 AndAlso VerifyConfigSettings(Mid(SerialReceivedData, index + 1)) >= 9 Then
            ToolStripStatusLabel1.Text = "Configuration settings verified (device settings match displayed settings)."
        Else
            ToolStripStatusLabel1.Text = "Device settings do not match displayed settings."
        End If
    End Sub

    ''' <summary>
    ''' Mirrors DisplayConfigSettings item for item but compares instead of assigning. It returns
    ''' the number of device values that match the display and leaves the controls unchanged.
    ''' </summary>
    Private Function VerifyConfigSettings(Parameters As String) As Integer
        Dim NumericValue As Byte
        Dim ParameterCount As Integer = 0
        Dim separators As Char() = {" "c}
        Dim params As String() = Parameters.Split(separators, StringSplitOptions.RemoveEmptyEntries)
        For Each item As String In params
            Dim tag As String = Mid(item, 1, InStr(item, "="))
            Select Case tag
                Case "Va="
                    ParameterCount += VerifyNumericUpDown(Mid(item, 4, 4), NumericUpDown1)
                Case "Vs="
                    ParameterCount += VerifyNumericUpDown(Mid(item, 4, 4), NumericUpDown2)
                Case "Vp="
                    ParameterCount += VerifyNumericUpDown(Mid(item, 4, 4), NumericUpDown3)
                Case "Vb="
                    ParameterCount += VerifyNumericUpDown(Mid(item, 4, 4), NumericUpDown4)
                Case "Pp="
                    ParameterCount += VerifyNumericUpDown(Mid(item, 4, 4), NumericUpDown5)
                Case "Ca="
                    ParameterCount += VerifyNumericUpDown(Mid(item, 4, 5), NumericUpDown6)
                Case "S0="
                    If Byte.TryParse(Mid(item, 4, 3), NumericValue) Then
                        ' XOR clears each bit where the device and the check box agree. For
                        ' example, device 96 with boxes 1 and 2 checked gives 96 Xor 32 Xor 64 =
                        ' 0, a match. The mask 224 is 32 + 64 + 128, so other bits never count as
                        ' a mismatch.
                        If CheckBox1.Checked Then NumericValue = NumericValue Xor 32
                        If CheckBox2.Checked Then NumericValue = NumericValue Xor 64
                        If CheckBox6.Checked Then NumericValue = NumericValue Xor 128
                        If (NumericValue And 224) = 0 Then ParameterCount += 1
                    End If
                Case "Ps="
                    If Byte.TryParse(Mid(item, 4, 3), NumericValue) Then
                        ' Same test for the low mask; 31 is 1 + 2 + 4 + 8 + 16.
                        If CheckBox10.Checked Then NumericValue = NumericValue Xor 1
                        If CheckBox11.Checked Then NumericValue = NumericValue Xor 2
                        If CheckBox12.Checked Then NumericValue = NumericValue Xor 4
                        If CheckBox13.Checked Then NumericValue = NumericValue Xor 8
                        If CheckBox14.Checked Then NumericValue = NumericValue Xor 16
                        If (NumericValue And 31) = 0 Then ParameterCount += 1
                    End If
                Case "Cbrp="
                    ' A digit other than 0, 1, 3 or 7 counts as a mismatch.
                    Dim Selection As String = Mid(item, 6, 1)
                    Select Case Selection
                        Case "0"
                            If ComboBox2.SelectedIndex = 0 Then ParameterCount += 1
                        Case "1"
                            If ComboBox2.SelectedIndex = 1 Then ParameterCount += 1
                        Case "3"
                            If ComboBox2.SelectedIndex = 2 Then ParameterCount += 1
                        Case "7"
                            If ComboBox2.SelectedIndex = 3 Then ParameterCount += 1
                    End Select
            End Select
        Next
        Return ParameterCount
    End Function

    ''' <summary>
    ''' Uses exact decimal equality, so a device value outside the control's range, which
    ''' DisplayConfigSettings would clamp, never matches.
    ''' </summary>
    Private Function VerifyNumericUpDown(ParameterValue As String, NumericUpDownControl As NumericUpDown) As Integer
        Dim NumericValue As Decimal
        If Decimal.TryParse(ParameterValue, NumericValue) AndAlso NumericValue = NumericUpDownControl.Value Then
            Return 1
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Returns one complete line, dropping both the LF and the character before it, or an empty
    ''' string when no full line is buffered; each call removes at most one line. For example,
    ''' RxBuffer 'ab' CR LF 'cd' has its LF at 4, so 'ab' is returned and 'cd' stays. An empty CR-LF
    ''' line also yields an empty string.
    ''' </summary>
    Private Function GetLine() As String
        Dim line As String = ""
        Try
            ' Read only what is waiting: Mono's ReadExisting blocks on an empty port. Partial lines
            ' stay in RxBuffer until their LF arrives.
            If SerialPort1.BytesToRead > 0 Then RxBuffer &= SerialPort1.ReadExisting
            Dim index As Integer = InStr(RxBuffer, vbLf)
            If index >= 2 Then
                line = Mid(RxBuffer, 1, index - 2)
                RxBuffer = Mid(RxBuffer, index + 1)
            ElseIf index = 1 Then
                ' A lone LF, as when the port opens between CR and LF, is dropped.
                RxBuffer = Mid(RxBuffer, 2)
            End If
        Catch
            ' Any read error closes the port, which also stops Timer1, and the empty line is
            ' returned.
            ToolStripStatusLabel1.Text = "Serial communications error encountered."
            CloseSerialPort()
        End Try
        Return line
    End Function

    ''' <summary>
    ''' Each tick reads every complete line buffered so far and parses them in order; LinkTimeout
    ''' grows only on ticks that yield nothing.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Dim SerialReceivedData As String = GetLine()
        If SerialReceivedData.Length = 0 Then
            LinkTimeout += 1
            If LinkTimeout > 300 Then
                ToolStripStatusLabel1.Text = "No data received from PDU for > 30 seconds - please check connections."
            End If
        Else
            ' The status text is cleared only if the warning was shown, so other status messages
            ' are not wiped on every line.
            If LinkTimeout > 300 Then
                ToolStripStatusLabel1.Text = ""
            End If
            LinkTimeout = 0
            ' Drains lines until GetLine returns empty, which also stops at a blank line; the rest
            ' waits for the next tick.
            Do While SerialReceivedData.Length <> 0
                Parse(SerialReceivedData)
                SerialReceivedData = GetLine()
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Dispatches one line by its first word. Identification lines go to the status bar, an Enabled
    ''' line sets the Pay check box, and any other line is treated as telemetry. After telemetry,
    ''' the power labels are recomputed from the label texts, so a tag missing from this line uses
    ''' the value last shown.
    ''' </summary>
    Private Sub Parse(Parameters As String)
        Dim separators As Char() = {" "c}
        Dim params As String() = Parameters.Split(separators, StringSplitOptions.RemoveEmptyEntries)
        Select Case params(0)
            Case "Telvedor"
                ToolStripStatusLabel1.Text = Parameters
            Case "Firmware"
                ' Appends to the text set by the "Telvedor" line, so that line must arrive first
                ' for a clean status bar.
                ToolStripStatusLabel1.Text &= " | " & Parameters
            Case "Serial"
                ' Also appended, so the status bar ends up as the identification lines joined by '
                ' | '.
                ToolStripStatusLabel1.Text &= " | " & Parameters
            Case "Configuration"
                'Take no action on this message
            Case "Enabled"
                ' Scans every word, so Pay:Enabled or Pay:Disabled is found wherever it sits in
                ' the line.
                For Each item As String In params
                    Select Case item
                        Case "Pay:Enabled"
                            CheckBox21.Checked = True
                        Case "Pay:Disabled"
                            CheckBox21.Checked = False
                    End Select
                Next
            Case Else
                For Each item As String In params
                    Dim index As Integer = InStr(item, "=")
                    ' The tag keeps its '=', matching the cases below; the value is the text after
                    ' it.
                    Dim tag As String = Mid(item, 1, index)
                    Select Case tag
                        Case "Vaa="
                            'Pin 1, input voltage (A)
                            Label40.Text = Mid(item, index + 1)
                            ' Each voltage is copied to a second label, one of those handed to
                            ' DisplayStatusFlags for the R2 and R3 items.
                            Label13.Text = Label40.Text
                        Case "Vab="
                            'Pin 2, input voltage (A)
                            Label41.Text = Mid(item, index + 1)
                            Label38.Text = Label41.Text
                        Case "Vsa="
                            'Pin 3, output voltage (A)
                            Label43.Text = Mid(item, index + 1)
                            Label16.Text = Label43.Text
                        Case "Vsb="
                            'Pin 4, output voltage (A)
                            Label45.Text = Mid(item, index + 1)
                            Label18.Text = Label45.Text
                        Case "Vp="
                            'Pay input voltage
                            Label68.Text = Mid(item, index + 1)
                            Label32.Text = Label68.Text
                        Case "Vba="
                            'Battery A output voltage
                            Label69.Text = Mid(item, index + 1)
                            ' A leading '0', as in '09.8', shows '< 10V' in the second label,
                            ' while Label69 keeps the raw text for the power sum.
                            If Label69.Text.First = "0" Then
                                Label6.Text = "< 10V"
                            Else
                                Label6.Text = Label69.Text
                            End If
                        Case "Vbb="
                            'Battery B  output voltage
                            Label70.Text = Mid(item, index + 1)
                            If Label70.Text.First = "0" Then
                                Label37.Text = "< 10V"
                            Else
                                Label37.Text = Label70.Text
                            End If
                        Case "Iaa="
                            'Pin 1, input current (A)
                            Label7.Text = Mid(item, index + 1)
                        Case "Iab="
                            'Pin 2, input current (A)
                            Label8.Text = Mid(item, index + 1)
                        Case "Isa="
                            'Pin 3, output current (A)
                            Label10.Text = Mid(item, index + 1)
                        Case "Isb="
                            'Pin 4, output current (A)
                            Label12.Text = Mid(item, index + 1)
                        Case "Ip="
                            'Pay current
                            Label36.Text = Mid(item, index + 1)
                        Case "Iba="
                            'Battery A output current
                            Label14.Text = Mid(item, index + 1)
                        Case "Ibb="
                            'Battery B output current
                            Label15.Text = Mid(item, index + 1)
                        Case "Eba="
                            'Battery A voltage
                            Label64.Text = Mid(item, index + 1)
                        Case "Ebb="
                            'Battery B voltage
                            Label65.Text = Mid(item, index + 1)
                        Case "T="
                            'PDU Temperature
                            DisplayTemp(item, 105, GroupBox5, TrackBar1)
                        Case "R0="
                            'Display "Payload Shedding" flag
                            DisplayPayloadSheddingFlag(Mid(item, index + 1, 3))
                        Case "R1="
                            'Applies only to Series 1 PDU
                        Case "R2="
                            'Display status flags for port-pairs A0 and 1 series
                            DisplayStatusFlags(Mid(item, index + 1, 3), {Label13, Label16, Label32, Label6, Label7, Label10, Label36, Label14})
                        Case "R3="
                            'Display status flags for port-pairs B0 and 1 series
                            DisplayStatusFlags(Mid(item, index + 1, 3), {Label38, Label18, Label32, Label37, Label8, Label12, Label36, Label15})
                    End Select
                Next
                'Battery power output per battery (Vba x Iba, Vbb x Ibb)
                'Highlight when > 900 W
                Dim TotalPower As Integer
                ' Each battery's power goes into the battery total, and each call colours its own
                ' label above 900 W.
                TotalPower = DisplayPower(Label69.Text, Label14.Text, 900, Label72)
                TotalPower += DisplayPower(Label70.Text, Label15.Text, 900, Label73)
                Label17.Text = TotalPower.ToString("0W")
                'Total power (Vaa x Iaa) + (Vab x Iab) + (Vsa x Isa) + (Vsb x Isb) + (Vp x Ip)
                'Highlight when > 900 W
                TotalPower = DisplayPower(Label40.Text, Label7.Text, 100, Label76)
                TotalPower += DisplayPower(Label41.Text, Label8.Text, 100, Label77)
                TotalPower += DisplayPower(Label43.Text, Label10.Text, 300, Label78)
                TotalPower += DisplayPower(Label45.Text, Label12.Text, 300, Label79)
                TotalPower += DisplayPower(Label68.Text, Label36.Text, 500, Label53)
                Label19.Text = TotalPower.ToString("0W")
                ' The sum is compared against 900 W, while each term was coloured by its own
                ' threshold.
                If TotalPower > 900 Then
                    Label19.ForeColor = Color.White
                    Label19.BackColor = Color.Red
                Else
                    Label19.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                    Label19.BackColor = Color.FromKnownColor(KnownColor.Transparent)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Multiplies the first four characters of each text: '24.5V' and '10.2A' give 24.5 × 10.2 =
    ''' 249.9, which CInt rounds to 250 W, and the label turns red above the threshold. And, not
    ''' AndAlso, runs both parses, but the product is used only when both succeed. Otherwise the
    ''' label keeps its old text and 0 is returned.
    ''' </summary>
    Private Function DisplayPower(VoltageText As String, CurrentText As String, ColourThreshold As Integer, LabelControl As Label) As Integer
        Dim Voltage As Decimal
        Dim Current As Decimal
        If Decimal.TryParse(Mid(VoltageText, 1, 4), Voltage) And Decimal.TryParse(Mid(CurrentText, 1, 4), Current) Then
            Dim Power As Integer = CInt(Voltage * Current)
            LabelControl.Text = Power.ToString("0W")
            If Power > ColourThreshold Then
                LabelControl.ForeColor = Color.White
                LabelControl.BackColor = Color.Red
            Else
                LabelControl.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                LabelControl.BackColor = Color.FromKnownColor(KnownColor.Transparent)
            End If
            Return Power
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Reads up to four characters after the first '=' found from character 2; for example, 'T=045'
    ''' gives 45. The track bar value is clamped because TrackBar.Value throws outside its range,
    ''' while the group box shows the raw text and turns red at or above the threshold. Text that
    ''' does not parse changes nothing.
    ''' </summary>
    Private Sub DisplayTemp(GroupBoxText As String, ColourThreshold As Integer, GroupBoxControl As GroupBox, TrackBarControl As TrackBar)
        Dim TempC As Integer
        If Integer.TryParse(Mid(GroupBoxText, InStr(2, GroupBoxText, "=") + 1, 4), TempC) Then
            If TempC < TrackBarControl.Minimum Then
                TrackBarControl.Value = TrackBarControl.Minimum
            ElseIf TempC > TrackBarControl.Maximum Then
                TrackBarControl.Value = TrackBarControl.Maximum
            Else
                TrackBarControl.Value = TempC
            End If
            GroupBoxControl.Text = GroupBoxText
            If TempC >= ColourThreshold Then
                GroupBoxControl.ForeColor = Color.White
                GroupBoxControl.BackColor = Color.Red
            Else
                GroupBoxControl.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                GroupBoxControl.BackColor = Color.FromKnownColor(KnownColor.Transparent)
            End If
        End If
    End Sub

End Class
