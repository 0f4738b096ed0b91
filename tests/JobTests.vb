' One test a job of shared/JOBS.md, then the rules and error paths that the jobs rest on.
Imports System.IO
Imports System.IO.Ports
Imports WindowsApplication1
Imports Xunit

Public Class JobTests
    ''' <summary>
    ''' Form1 paints with Color.Red, whose Name is "Red", so tests compare BackColor.Name with this
    ''' constant instead of comparing Color values.
    ''' </summary>
    Private Const Red As String = "Red"

    ' An Intel HEX file holding the text from address 1024 on, in records of 16 bytes.
    Private Shared Function HexFile(contents As String) As String
        ' The trailing NUL marks where the description ends. Form1 and the Device program both
        ' search for Chr(0) after the signature.
        Dim data As Byte() = Text.Encoding.ASCII.GetBytes(contents & Chr(0))
        Dim lines As New List(Of String)
        For offset As Integer = 0 To data.Length - 1 Step 16
            ' The header holds the byte count, the address high and low bytes and type 0. For
            ' offset 16 the address is 1040 = &H410, giving 04 and 10. The final record may hold
            ' fewer than 16 bytes.
            Dim record As New List(Of Byte) From {CByte(Math.Min(16, data.Length - offset)), CByte((1024 + offset) >> 8), CByte((1024 + offset) And 255), 0}
            record.AddRange(data.Skip(offset).Take(16))
            ' Mod binds tighter than minus, so this is (256 - sum Mod 256) Mod 256. For a sum of
            ' 932 it gives 256 - 164 = 92, and 164 + 92 wraps to 0 as Form1's check needs. The
            ' outer Mod turns 256 into 0 when the sum is already a multiple of 256.
            record.Add(CByte((256 - record.Sum(Function(value) CInt(value)) Mod 256) Mod 256))
            lines.Add(":" & String.Concat(record.Select(Function(value) value.ToString("X2"))))
        Next
        ' This end-of-file record makes Form1 stop reading lines.
        lines.Add(":00000001FF")
        ' A fresh GUID for each call keeps several files in one test from overwriting each other.
        Dim name As String = Path.Combine(Session.Folder, Guid.NewGuid().ToString() & ".hex")
        File.WriteAllLines(name, lines)
        Return name
    End Function

    <Fact>
    Public Sub StartListsPortsAndRemovesCalibration()
        Using session As New Session
            Dim form As Form1 = session.Form
            ' The list must match GetPortNames in content and order, so the combo box is filled
            ' without sorting or filtering.
            Assert.Equal(SerialPort.GetPortNames(), session.Ui(Function() form.ComboBox3.Items.Cast(Of String).ToArray()))
            Assert.Contains(Session.Port, SerialPort.GetPortNames())
            Assert.Equal(0, session.Ui(Function() form.ComboBox2.SelectedIndex))
            ' The page is absent at start, and the calibration and reset tests add it back.
            Assert.False(session.Ui(Function() form.TabControl1.TabPages.Contains(form.TabPage4)))
            ' Nothing that talks to the device may be usable before a port is open.
            Assert.False(session.Ui(Function() form.Button28.Enabled OrElse form.Button3.Enabled OrElse form.Panel2.Enabled))
        End Using
    End Sub

    <Fact>
    Public Sub RescanRefillsPorts()
        Using session As New Session
            Dim form As Form1 = session.Form
            session.Ui(Sub() form.ComboBox3.SelectedItem = Session.Port)
            ' This creates a port name that was not present when the form filled its list, so only
            ' a rescan can show it.
            Session.Run("ln", "-sf /dev/null /dev/ttyACM9")
            Try
                session.Click(form.Button1)
                session.WaitFor(Function() form.ComboBox3.Items.Contains("/dev/ttyACM9"))
                Assert.Equal(SerialPort.GetPortNames(), session.Ui(Function() form.ComboBox3.Items.Cast(Of String).ToArray()))
                ' The earlier selection must be cleared after the refill, even though that port is
                ' still listed.
                Assert.Null(session.Ui(Function() form.ComboBox3.SelectedItem))
            Finally
                ' The link is deleted in Finally so later tests never see the extra port.
                File.Delete("/dev/ttyACM9")
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub OpenAndCloseThePort()
        Session.Run("ln", "-sf /dev/null /dev/ttyACM9")
        Try
            Using session As New Session
                Dim form As Form1 = session.Form
                ' /dev/null is no serial port: the open fails with its message and the form stays closed.
                session.Ui(Sub() form.ComboBox3.SelectedItem = "/dev/ttyACM9")
                session.Click(form.Button28)
                ' A failed open shows a message box. Its text is answered with OK here and must
                ' not be empty.
                Assert.NotEmpty(session.Answer("OK"))
                Assert.Equal("Open", session.Ui(Function() form.Button28.Text))
                session.Open()
                ' Opening the port makes Form1 send "Show". The Device program answers that with
                ' its identity, its settings and the payload state.
                Assert.Contains("Show", session.Received())
                ' While the port is open, reading, verifying and the command panel are enabled,
                ' and the port choice is locked.
                Assert.True(session.Ui(Function() form.Button2.Enabled AndAlso form.Button5.Enabled AndAlso form.Panel1.Enabled AndAlso form.GroupBox3.Enabled AndAlso Not form.ComboBox3.Enabled))
                session.Click(form.Button28)
                session.WaitFor(Function() form.ToolStripStatusLabel1.Text = "Serial port " & Session.Port & " closed.")
                Assert.False(session.Ui(Function() form.SerialPort1.IsOpen OrElse form.Button3.Enabled OrElse form.GroupBox3.Enabled OrElse Not form.Button1.Enabled))
            End Using
        Finally
            File.Delete("/dev/ttyACM9")
        End Try
    End Sub

    <Fact>
    Public Sub LiveReadingsFillTheForm()
        Using session As New Session
            Dim form As Form1 = session.Form
            session.Open()
            Assert.StartsWith("Telvedor", session.Ui(Function() form.ToolStripStatusLabel1.Text))
            ' Session.Type gives the Device program new readings, and they arrive in its next
            ' once-a-second line. Label76 expects 12.3 × 1.5 = 18.45, shown as 18W. Label72
            ' expects 13.2 × 10.0 = 132W and Label73 expects 9.8 × 5.0 = 49W. Label17 expects
            ' their sum, 181W, and Vbb at 9.8 shows "< 10V".
            Session.Type("Vaa=12.3V Iaa=01.5A Vab=12.0V Iab=01.0A Vba=13.2V Iba=10.0A Vbb=09.8V Ibb=05.0A Eba=13.1V T=47")
            session.WaitFor(Function() form.Label40.Text = "12.3V" AndAlso form.Label13.Text = "12.3V" AndAlso form.Label76.Text = "18W" AndAlso
                                form.Label64.Text = "13.1V" AndAlso form.Label6.Text = "13.2V" AndAlso form.Label37.Text = "< 10V" AndAlso
                                form.Label72.Text = "132W" AndAlso form.Label73.Text = "49W" AndAlso form.Label17.Text = "181W" AndAlso
                                form.GroupBox5.Text = "T=47" AndAlso form.TrackBar1.Value = 47)
            ' A line feed that arrives on its own, as when the port opens between CR and LF.
            Using line As New FileStream(Path.Combine(Session.Folder, "device"), FileMode.Open, FileAccess.Write)
                ' After this lone byte 10, the next reading must still be parsed into the form.
                line.WriteByte(10)
            End Using
            Session.Type("Vaa=15.5V")
            session.WaitFor(Function() form.Label40.Text = "15.5V")
        End Using
    End Sub

    <Fact>
    Public Sub ReadSettingsFromTheDevice()
        Using session As New Session
            Dim form As Form1 = session.Form
            session.Open()
            ' These values differ from the Device program's defaults, so a read only passes if it
            ' brings back what was written.
            session.Ui(Sub()
                           form.NumericUpDown1.Value = 13.5D
                           form.NumericUpDown6.Value = 321
                           form.CheckBox6.Checked = True
                           form.CheckBox12.Checked = False
                           form.ComboBox2.SelectedIndex = 1
                       End Sub)
            session.Click(form.Button4)
            ' The Set commands are sent in a fixed order with Cbrp last, so seeing Cbrp means the
            ' device holds every setting.
            session.WaitFor(Function() session.Received().Contains("Set Cbrp=1"))
            ' The controls are scrambled before reading so the assertion below can only pass if
            ' the read restored them.
            session.Ui(Sub()
                           form.NumericUpDown1.Value = 0
                           form.NumericUpDown6.Value = 0
                           form.CheckBox6.Checked = False
                           form.CheckBox12.Checked = True
                           form.ComboBox2.SelectedIndex = 0
                       End Sub)
            session.Click(form.Button3)
            session.WaitFor(Function() form.ToolStripStatusLabel1.Text = "Configuration settings read from device.")
            Assert.True(session.Ui(Function() form.NumericUpDown1.Value = 13.5D AndAlso form.NumericUpDown6.Value = 321 AndAlso form.CheckBox6.Checked AndAlso
                                       Not form.CheckBox12.Checked AndAlso form.ComboBox2.SelectedIndex = 1))
        End Using
    End Sub

    <Fact>
    Public Sub ReadWithoutReplyShowsTheError()
        Using session As New Session
            Dim form As Form1 = session.Form
            session.Open()
            ' SIGSTOP freezes the Device program so the read gets no reply and reaches its timeout
            ' path.
            Session.Run("pkill", "-STOP -f Device.exe")
            Try
                session.Click(form.Button3)
                Assert.Contains("No response received from PDU.", session.Answer("OK"))
                session.WaitFor(Function() form.ToolStripStatusLabel1.Text = "Error reading configuration settings - please try again.")
            Finally
                ' The device resumes in Finally so a failed assertion cannot leave it stopped.
                Session.Run("pkill", "-CONT -f Device.exe")
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub WriteSettingsToTheDevice()
        Using session As New Session
            Dim form As Form1 = session.Form
            session.Open()
            session.Ui(Sub()
                           form.NumericUpDown1.Value = 12.5D
                           form.NumericUpDown2.Value = 24.1D
                           form.NumericUpDown3.Value = 5
                           form.NumericUpDown4.Value = 11.2D
                           form.NumericUpDown5.Value = 9.9D
                           form.NumericUpDown6.Value = 250
                           form.CheckBox1.Checked = True
                           form.CheckBox2.Checked = False
                           form.CheckBox6.Checked = True
                           form.CheckBox10.Checked = True
                           form.CheckBox11.Checked = False
                           form.CheckBox12.Checked = True
                           form.CheckBox13.Checked = False
                           form.CheckBox14.Checked = True
                           form.ComboBox2.SelectedIndex = 3
                       End Sub)
            session.Click(form.Button4)
            session.WaitFor(Function() session.Received().Contains("Set Cbrp=7"))
            ' Each up-down value is zero-padded to the width the device stores. 5 becomes "05.0",
            ' 9.9 becomes "09.9" and 250 becomes "00250". S0 and Ps are three-digit decimals built
            ' from the check boxes. The Set commands must arrive in exactly this order.
            Assert.Equal({"Set Va=12.5", "Set Vs=24.1", "Set Vp=05.0", "Set Vb=11.2", "Set Pp=09.9", "Set Ca=00250", "Set S0=160", "Set Ps=021", "Set Cbrp=7"},
                         session.Received().Where(Function(line) line.StartsWith("Set")))
            Assert.Equal("Configuration settings written to device.", session.Ui(Function() form.ToolStripStatusLabel1.Text))
        End Using
    End Sub

    <Fact>
    Public Sub VerifySettingsAgainstTheDevice()
        Using session As New Session
            Dim form As Form1 = session.Form
            session.Open()
            session.Click(form.Button3)
            session.WaitFor(Function() form.ToolStripStatusLabel1.Text = "Configuration settings read from device.")
            ' Right after a read, the displayed settings must match the device.
            session.Click(form.Button5)
            session.WaitFor(Function() form.ToolStripStatusLabel1.Text = "Configuration settings verified (device settings match displayed settings).")
            ' Flipping any single check box is enough to make verification fail.
            session.Ui(Sub() form.CheckBox13.Checked = Not form.CheckBox13.Checked)
            session.Click(form.Button5)
            session.WaitFor(Function() form.ToolStripStatusLabel1.Text = "Device settings do not match displayed settings.")
        End Using
    End Sub

    <Fact>
    Public Sub PayloadOffAndOn()
        Using session As New Session
            Dim form As Form1 = session.Form
            session.Open()
            ' CheckBox21 reflects the payload state the device reported. The first click therefore
            ' sends Disable when it is checked and Enable when it is not.
            Dim enabled As Boolean = session.Ui(Function() form.CheckBox21.Checked)
            For Each command As String In If(enabled, {"Disable Pay", "Enable Pay"}, {"Enable Pay", "Disable Pay"})
                session.Click(form.CheckBox21)
                session.WaitFor(Function() session.Received().Contains(command))
                enabled = Not enabled
                ' The box changes only after the device replies with its payload state. Label26
                ' reads "On" while checked with bit 7 of R0 clear, and "Off" while unchecked.
                session.WaitFor(Function() form.CheckBox21.Checked = enabled AndAlso form.Label26.Text = If(enabled, "On", "Off"))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub FirmwareUpdate()
        ' Ticks makes the description unique, so the identity seen after the reset proves the new
        ' image was received.
        Dim description As String = "900W Power Distribution Unit " & Now.Ticks
        Using session As New Session
            Dim form As Form1 = session.Form
            session.Open()
            session.Click(form.Button2)
            ' The ", " after the signature fills the two characters that Form1 and the Device
            ' program skip before the description.
            session.Answer("Open", HexFile("Telvedor Engineering, " & description))
            Assert.Contains(description, session.Answer("Yes"))
            ' Up to 30 seconds are allowed here, since the transfer waits for each block's
            ' acknowledgement in turn.
            session.WaitFor(Function() form.ToolStripStatusLabel1.Text = "Firmware updated.", 30)
            ' After the transfer the device reports "Firmware " plus the received description in
            ' its identity, which Form1 shows in the status strip.
            session.WaitFor(Function() form.ToolStripStatusLabel1.Text.Contains("Firmware " & description))
            Assert.Contains("Reset", session.Received())
        End Using
    End Sub

    <Fact>
    Public Sub HexFilesThatAreRefused()
        Dim good As String() = File.ReadAllLines(HexFile("Telvedor Engineering, 900W Power Distribution Unit 9"))
        Dim cases As New Dictionary(Of String, String()) From {
            {"Hex file corrupt.", good.Select(Function(line) line.Replace(":1004000054", ":1004000055")).ToArray()},
            {"Invalid file format.", good.Select(Function(line, index) If(index = 1, line.Replace("72", "7G"), line)).ToArray()},
            {"Wrong hex file for this device.", File.ReadAllLines(HexFile("Another Maker, 900W Power Distribution Unit 9"))},
            {"Other Unit 9" & vbCrLf & "Wrong hex file for this device.", File.ReadAllLines(HexFile("Telvedor Engineering, Other Unit 9"))}}
        Using session As New Session
            Dim form As Form1 = session.Form
            session.Open()
            For Each refused In cases
                Dim name As String = Path.Combine(Session.Folder, "refused.hex")
                File.WriteAllLines(name, refused.Value)
                session.Click(form.Button2)
                session.Answer("Open", name)
                Assert.Contains(refused.Key, session.Answer("OK"))
            Next
            ' No refused file may ever lead Form1 to send the reset that starts a transfer.
            Assert.DoesNotContain("Reset", session.Received())
        End Using
    End Sub

    <Fact>
    Public Sub ResetTheDevice()
        Using session As New Session
            Dim form As Form1 = session.Form
            session.Open()
            ' The calibration page is added back before its buttons are clicked.
            session.Ui(Sub() form.TabControl1.TabPages.Add(form.TabPage4))
            session.Click(form.Button36)
            session.WaitFor(Function() form.ToolStripStatusLabel1.Text = "Reset command sent.")
            session.WaitFor(Function() session.Received().Contains("Reset"))
            ' The device starts again and sends its identity.
            session.WaitFor(Function() form.ToolStripStatusLabel1.Text.Contains("| Serial"))
        End Using
    End Sub

    <Fact>
    Public Sub CalibrationCommands()
        Using session As New Session
            Dim form As Form1 = session.Form
            session.Open()
            session.Ui(Sub() form.TabControl1.TabPages.Add(form.TabPage4))
            ' Button36 is left out because it sends Reset rather than a calibration command.
            Dim buttons As Button() = session.Ui(Function() Session.Descendants(form.Panel1).OfType(Of Button).Where(Function(button) button IsNot form.Button36).ToArray())
            For Each button As Button In buttons
                session.Click(button)
            Next
            Dim tags As String() = buttons.Select(Function(button) CStr(button.Tag)).ToArray()
            session.WaitFor(Function() tags.All(Function(tag) session.Received().Contains(tag)))
            ' There are 35 distinct Tags, one for each button named in Button6_Click's Handles
            ' list.
            Assert.Equal(35, tags.Distinct().Count())
            Assert.Equal("Calibration command sent to device.", session.Ui(Function() form.ToolStripStatusLabel1.Text))
        End Using
    End Sub

    <Fact>
    Public Sub TemperatureIsRedFrom105()
        Using session As New Session
            Dim form As Form1 = session.Form
            session.Open()
            Session.Type("T=105")
            ' The limit includes 105, so 105 turns red and 104 does not.
            session.WaitFor(Function() form.GroupBox5.Text = "T=105" AndAlso form.GroupBox5.BackColor.Name = Red)
            Session.Type("T=104")
            session.WaitFor(Function() form.GroupBox5.Text = "T=104" AndAlso form.GroupBox5.BackColor.Name <> Red)
        End Using
    End Sub

    <Fact>
    Public Sub PayloadSheddingFlag()
        Using session As New Session
            Dim form As Form1 = session.Form
            session.Open()
            ' The shedding flag is shown only while the payload box is checked. Otherwise Label26
            ' reads "Off" whatever R0 says.
            If Not session.Ui(Function() form.CheckBox21.Checked) Then
                session.Click(form.CheckBox21)
                session.WaitFor(Function() form.CheckBox21.Checked)
            End If
            ' 128 sets bit 7, which means shed. 127 sets every lower bit but clears bit 7, so the
            ' label reads "On" again.
            Session.Type("R0=128")
            session.WaitFor(Function() form.Label26.Text = "Shed" AndAlso form.Label26.BackColor.Name = Red)
            Session.Type("R0=127")
            session.WaitFor(Function() form.Label26.Text = "On")
        End Using
    End Sub

    <Fact>
    Public Sub StatusFlagsTurnReadoutsRed()
        Using session As New Session
            Dim form As Form1 = session.Form
            session.Open()
            Try
                ' 254 clears only the lowest bit of R2 and 127 clears only the highest bit of R3.
                ' Exactly two readouts go red, and the other labels checked stay uncoloured.
                Session.Type("R2=254 R3=127")
                session.WaitFor(Function() form.Label13.BackColor.Name = Red AndAlso form.Label15.BackColor.Name = Red)
                Assert.True(session.Ui(Function() form.Label16.BackColor.Name <> Red AndAlso form.Label14.BackColor.Name <> Red AndAlso form.Label38.BackColor.Name <> Red))
            Finally
                ' All flags are set again in Finally so later tests start with no red readouts.
                Session.Type("R2=255 R3=255")
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub TotalPowerIsRedAbove900W()
        Using session As New Session
            Dim form As Form1 = session.Form
            session.Open()
            Try
                Session.Type("Vsa=27.9V Isa=30.0A")
                ' 27.9 × 30.0 = 837W on this channel, which together with the other readings
                ' pushes the total past 900W.
                session.WaitFor(Function() form.Label78.Text = "837W" AndAlso form.Label19.BackColor.Name = Red)
            Finally
                Session.Type("Isa=03.0A")
            End Try
            ' 27.9 × 3.0 = 83.7 is shown as 84W, so power is rounded rather than truncated.
            session.WaitFor(Function() form.Label78.Text = "84W" AndAlso form.Label19.BackColor.Name <> Red)
        End Using
    End Sub

    <Fact>
    Public Sub NoDataWarningAfter300EmptyTicks()
        Using session As New Session
            Dim form As Form1 = session.Form
            session.Open()
            ' The stopped device sends no readings, so Form1 keeps counting ticks without data
            ' until it warns.
            Session.Run("pkill", "-STOP -f Device.exe")
            Try
                ' The warning needs 30 seconds without data. A 90-second timeout leaves room for
                ' the ticks to accumulate.
                session.WaitFor(Function() form.ToolStripStatusLabel1.Text = "No data received from PDU for > 30 seconds - please check connections.", 90)
            Finally
                Session.Run("pkill", "-CONT -f Device.exe")
            End Try
            ' Once readings arrive again, the status strip is cleared.
            session.WaitFor(Function() form.ToolStripStatusLabel1.Text = "")
        End Using
    End Sub
End Class
