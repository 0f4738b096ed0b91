' Drives the device from the form: it turns status bytes received as decimal text into coloured
' indicator labels, sends enable, disable, calibration and reset commands as text lines over
' SerialPort1, and updates the firmware. A firmware update reads an Intel HEX file into a 64 KB
' image and checks each record's checksum. It then confirms that the image carries the expected
' description text, sends "Reset", and passes the image to XmodemSend, which transfers it in
' 128-byte XMODEM-CRC blocks. An exception from a serial write in any handler is reported on the
' status bar and closes the port through CloseSerialPort. Option Compare Text makes the plain =
' string tests here case-insensitive.
Option Compare Text

Imports System.IO.Ports
Imports System.Text


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Private Variables "
#End Region

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents CheckBox21 As System.Windows.Forms.CheckBox
    Friend WithEvents Label26 As System.Windows.Forms.Label

#Region " Private Methods "
    ''' <summary>
    ''' Shows bit 7 of the status byte on Label26 only while CheckBox21 is checked. A clear bit
    ''' shows "On" in green and a set bit shows "Shed" in red, so "200" (bit 7 set) gives "Shed".
    ''' Text that does not parse as an integer leaves the label as it was.
    ''' </summary>
    Private Sub DisplayPayloadSheddingFlag(ByVal ByteString As String)
        Dim byteValue As Integer
        If CheckBox21.Checked = True Then
            If Integer.TryParse(ByteString, byteValue) = True Then
                If (byteValue And 128) = 0 Then
                    Label26.ForeColor = Color.White
                    Label26.BackColor = Color.Green
                    Label26.Text = "On"
                Else
                    Label26.ForeColor = Color.White
                    Label26.BackColor = Color.Red
                    Label26.Text = "Shed"
                End If
            End If
        Else
            ' Unchecked always shows "Off" in default colours, whatever the byte holds.
            Label26.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
            Label26.BackColor = Color.FromKnownColor(KnownColor.Transparent)
            Label26.Text = "Off"
        End If
    End Sub

    ''' <summary>
    ''' Maps the bits of the status byte to the labels in order, bit 0 to the first label, and
    ''' shifts right once per label. A clear bit turns its label red. For "5" (binary 101), the
    ''' first and third labels are normal and the second is red. Extra labels beyond the set bits
    ''' see zeros and turn red.
    ''' </summary>
    Private Sub DisplayStatusFlags(ByVal ByteString As String, ParamArray ByVal labelControl() As Label)
        Dim byteValue As Integer
        If Integer.TryParse(ByteString, byteValue) = True Then
            For Each objLabel As Label In labelControl
                If (byteValue And 1) = 0 Then
                    objLabel.ForeColor = Color.White
                    objLabel.BackColor = Color.Red
                Else
                    objLabel.ForeColor = Color.FromKnownColor(KnownColor.ControlText)
                    objLabel.BackColor = Color.FromKnownColor(KnownColor.Transparent)
                End If
                byteValue >>= 1
            Next
        End If
    End Sub


    ''' <summary>
    ''' Loads a HEX file into the zero-filled array bytes, indexed by the 16-bit record address. It
    ''' keeps lastAddress as the address of the final byte written, and that value limits both the
    ''' transfer and the progress bar.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim strBuffer As String
        Dim descriptionStart As Integer
        Dim descriptionEnd As Integer
        Dim strDescription As String
        Dim byteIndex As Integer
        Dim lastAddress As Integer
        Dim bytes(&HFFFF) As Byte
        If OpenFileDialog1.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            lastAddress = 0
            Try
                Dim lines() As String = System.IO.File.ReadAllLines(OpenFileDialog1.FileName)

                Dim byteChecksum As Integer = 0
                For Each line In lines
                    ' In every Intel HEX record, all byte pairs after ':' plus the checksum sum to
                    ' 0 modulo 256. For example, ":0100000041BE" gives 01+00+00+00+41+BE = 0x100,
                    ' and its low byte is 0.
                    byteChecksum = 0
                    For index = 2 To line.Length Step 2
                        byteChecksum += CInt("&H" & Mid(line, index, 2))
                    Next
                    If (byteChecksum And &HFF) <> 0 Then
                        MessageBox.Show("Hex file corrupt.", "File Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If

                    'End of file
                    If Mid(line, 8, 2) = "01" Then Exit For
                    'Data record
                    If Mid(line, 8, 2) = "00" Then
                        'Bytecount
                        Dim byteCount As Byte = "&H" & Mid(line, 2, 2)
                        ' The 4-digit address field restarts lastAddress at each data record, so
                        ' the last record read sets the final value.
                        lastAddress = "&H" & Mid(line, 4, 4)
                        For byteIndex = 1 To byteCount
                            ' Data starts at character 10, after ':', the count, the address and
                            ' the type. The first pair, byteIndex = 1, is taken from position 10.
                            bytes(lastAddress) = "&H" & Mid(line, byteIndex * 2 + 8, 2)
                            lastAddress += 1
                        Next
                    End If
                Next

                ' The loop leaves lastAddress one past the last byte stored; this steps it back
                ' onto that byte.
                lastAddress -= 1
            Catch ex As InvalidCastException
                MessageBox.Show("Invalid file format.", "File Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            Catch ex As Exception
                MessageBox.Show(ex.Message)
                Exit Sub
            End Try

            ' The whole image, zero bytes included, is decoded so the description can be found by
            ' text search.
            strBuffer = Encoding.UTF8.GetString(bytes)

            ' vbBinaryCompare overrides Option Compare Text, so the marker and the zero terminator
            ' must match exactly.
            descriptionStart = InStr(strBuffer, "Telvedor Engineering", vbBinaryCompare)
            descriptionEnd = InStr(descriptionStart + 1, strBuffer, Chr(0), vbBinaryCompare)

            If (descriptionStart = 0) Or (descriptionEnd = 0) Then
                MessageBox.Show("Wrong hex file for this device.", "File Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            ' Moves past the 20-character marker and two further characters to where the
            ' description text begins.
            descriptionStart += 22
            strDescription = Mid(strBuffer, descriptionStart, (descriptionEnd - descriptionStart))

            If strDescription.StartsWith("900W Power Distribution Unit") = False Then
                MessageBox.Show("This file contains the following description:" & vbCrLf & vbCrLf &
                                strDescription & vbCrLf &
                                "Wrong hex file for this device.", "File Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            If MessageBox.Show("This file contains the following description:" & vbCrLf & vbCrLf &
                               strDescription & vbCrLf &
                               "Update firmware using this file?", "Firmware Update", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.Yes Then
                ToolStripStatusLabel1.Visible = False
                ToolStripProgressBar1.Value = 0
                ' One progress step per 128-byte block. For lastAddress = &H2FFF the maximum is 95
                ' + 1 = 96, which matches the Value XmodemSend sets for the block starting at
                ' &H2F80.
                ToolStripProgressBar1.Maximum = (lastAddress >> 7) + 1
                ToolStripProgressBar1.Visible = True
                Try
                    Button2.Enabled = False
                    Cursor.Current = Cursors.WaitCursor
                    ' Timer1 stays off during the transfer so its handler does not run while
                    ' XmodemSend owns the port, and stale input is discarded before the reply is
                    ' awaited.
                    Timer1.Enabled = False
                    SerialPort1.DiscardInBuffer()
                    SerialPort1.WriteLine("Reset")
                    If XmodemSend(bytes, lastAddress) = True Then
                        ToolStripStatusLabel1.Text = "Firmware updated."
                    Else
                        ToolStripStatusLabel1.Text = "Firmware update unsuccessful - please try again."
                    End If
                    ' RxBuffer is emptied before Timer1 restarts, so bytes left over from the
                    ' transfer are not kept in it.
                    RxBuffer = ""
                    Timer1.Enabled = True
                    Button2.Enabled = True
                Catch ex As Exception
                    ' After an exception Button2 and Timer1 stay disabled and the port is closed.
                    ToolStripStatusLabel1.Text = "Serial communications error - firmware update unsuccessful."
                    CloseSerialPort()
                End Try
                ToolStripProgressBar1.Visible = False
                ToolStripStatusLabel1.Visible = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sends Data from address 1024 up to and past LastAddress in 128-byte blocks, using the
    ''' XMODEM-CRC framing: SOH (1), block number, its complement, data, then a big-endian CRC-16.
    ''' Returns False after showing a message on any timeout or retry limit.
    ''' </summary>
    Private Function XmodemSend(ByVal Data() As Byte, ByVal LastAddress As Integer) As Boolean
        Dim tsSent As DateTime
        Dim address As Integer
        Dim iCRC As Integer
        Dim iCount As Integer
        Dim attempts As Integer
        Dim TxBuffer(132) As Byte
        ' Busy-waits up to 1500 ms for the receiver's 'C' (67), which requests CRC mode. Each
        ' other byte read is consumed and ignored.
        tsSent = Now

        Do
            'Wait for a NAK from device
            If Now.Subtract(tsSent) > TimeSpan.FromMilliseconds(1500) Then
                MessageBox.Show("Could not establish connection with PDU." & vbCrLf & vbCrLf &
                                "Make sure that a PDU is connected to " & SerialPort1.PortName & ", " &
                                "and that it is turned on.", "Communications Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If

        Loop Until SerialPort1.BytesToRead > 0 AndAlso SerialPort1.ReadByte = 67
        address = 1024
        TxBuffer(0) = 1
        ' The block number starts at 0 and is incremented before each send, so the first block
        ' goes out as 1, and 255 wraps to 0.
        TxBuffer(1) = 0

        Do
            ' The progress value is set from the block's start address before its data is copied.
            ToolStripProgressBar1.Value = (address >> 7) + 1
            iCRC = 0
            For iCount = 3 To 130
                TxBuffer(iCount) = Data(address)
                address += 1
                'CRC Code
                iCRC = iCRC Xor (CInt(TxBuffer(iCount)) << 8)
                For bit As Byte = 0 To 7
                    If iCRC And &H8000 Then
                        iCRC = (iCRC << 1) Xor &H1021
                        iCRC = iCRC And &HFFFF
                    Else
                        iCRC = iCRC << 1
                    End If
                Next bit
            Next
            If TxBuffer(1) = 255 Then
                TxBuffer(1) = 0
            Else
                TxBuffer(1) += 1
            End If
            ' The third header byte is the one's complement of the block number, for example 1
            ' gives &HFE.
            TxBuffer(2) = (TxBuffer(1) Xor &HFF) And &HFF
            TxBuffer(&H83) = (iCRC >> 8) And &HFF
            TxBuffer(&H84) = iCRC And &HFF

            ' A block is resent up to 10 times while the reply is anything other than ACK (6). No
            ' reply at all within 100 ms aborts the whole transfer at once.
            attempts = 0
            Do
                attempts += 1
                If attempts > 10 Then
                    MessageBox.Show("Xmodem block retransmission limit exceeded." & vbCrLf & vbCrLf &
                                    "Firmware update aborted.", "Communications Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If

                ' Clears stale bytes so the next byte read belongs to the reply to this send.
                SerialPort1.DiscardInBuffer()
                SerialPort1.Write(TxBuffer, 0, 133)


                tsSent = Now
                Do
                    If Now.Subtract(tsSent) > TimeSpan.FromMilliseconds(100) Then
                        MessageBox.Show("Xmodem block acknowledge not received." & vbCrLf & vbCrLf &
                                        "Firmware update aborted.", "Communications Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return False
                    End If

                Loop Until SerialPort1.BytesToRead > 0
            Loop Until SerialPort1.ReadByte = 6
        Loop Until address > LastAddress
        ' EOT (4) ends the transfer and must be acknowledged with ACK within two tries.
        TxBuffer(0) = 4
        attempts = 0
        Do
            attempts += 1
            If attempts > 2 Then
                MessageBox.Show("Xmodem EOT retransmission limit exceeded." & vbCrLf & vbCrLf &
                                "Firmware update aborted.", "Communications Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If

            SerialPort1.DiscardInBuffer()
            SerialPort1.Write(TxBuffer, 0, 1)


            tsSent = Now
            Do
                If Now.Subtract(tsSent) > TimeSpan.FromMilliseconds(100) Then
                    MessageBox.Show("Xmodem EOT acknowledge not received." & vbCrLf & vbCrLf &
                                    "Firmware update aborted.", "Communications Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return False
                End If
            Loop Until SerialPort1.BytesToRead > 0
        Loop Until SerialPort1.ReadByte = 6
        Return True
    End Function

#End Region
#Region " PDU Controls "
    ''' <summary>
    ''' Sends "Disable" when the box is checked and "Enable" when it is not, followed by the
    ''' checkbox's Tag text. The box itself changes only when later status shows it.
    ''' </summary>
    Private Sub CheckBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox21.Click
        Dim objcheckbox As CheckBox
        objcheckbox = CType(sender, CheckBox)
        Try
            ' AutoCheck is off, so Checked still holds the state the device last reported.
            If objcheckbox.Checked = True Then
                SerialPort1.WriteLine("Disable " & objcheckbox.Tag.ToString)

                ToolStripStatusLabel1.Text = "Disable " & objcheckbox.Tag.ToString & " command sent."
            Else
                SerialPort1.WriteLine("Enable " & objcheckbox.Tag.ToString)
                ToolStripStatusLabel1.Text = "Enable " & objcheckbox.Tag.ToString & " command sent."
            End If
        Catch ex As Exception
            ToolStripStatusLabel1.Text = "Serial communications error - command not sent."
            CloseSerialPort()
        End Try
    End Sub


    ''' <summary>
    ''' One handler for all calibration buttons: each button's Tag holds the complete command line
    ''' that is sent.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click, Button7.Click, Button8.Click, Button9.Click, Button10.Click, Button11.Click, _
                                                                                                  Button12.Click, Button13.Click, Button14.Click, Button15.Click, Button16.Click, Button17.Click, Button18.Click, Button19.Click, Button20.Click, Button21.Click, Button22.Click, Button23.Click, Button24.Click, Button25.Click, Button26.Click, Button27.Click, _
                                                                                                  Button29.Click, Button30.Click, Button31.Click, Button32.Click, Button33.Click, Button34.Click, Button35.Click, _
                                                                                                  Button38.Click, Button39.Click, Button42.Click, Button43.Click, Button46.Click, Button47.Click
        Dim objbutton As Button
        objbutton = CType(sender, Button)
        Try
            SerialPort1.WriteLine(objbutton.Tag)
            ToolStripStatusLabel1.Text = "Calibration command sent to device."
        Catch ex As Exception
            ToolStripStatusLabel1.Text = "Serial communications error - calibration command not sent."
            CloseSerialPort()
        End Try
    End Sub


    ''' <summary>
    ''' Sends the same "Reset" line that starts a firmware update.
    ''' </summary>
    Private Sub Button36_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button36.Click
        Try
            SerialPort1.WriteLine("Reset")
            ToolStripStatusLabel1.Text = "Reset command sent."
        Catch ex As Exception
            ToolStripStatusLabel1.Text = "Serial communications error - command not sent."
            CloseSerialPort()
        End Try
    End Sub

#End Region

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' components is disposed only when disposing is True; the base Dispose always runs
            ' through the Finally block.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
