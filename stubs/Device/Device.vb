' Stand-in for the power distribution unit (PDU) that Form1 monitors, a device that is not rebuilt
' here: it answers Form1's commands as shared/PDU.md reads them off Form1's code. It opens the serial
' port named by its first argument, keeps its settings, payload state, firmware description and
' readings, and sends a line of readings about once a second. Each command received is printed on
' standard output; tag=value items read from standard input change the readings.
Imports System.Collections.Specialized
Imports System.IO.Ports
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading

Module Device
    ' The maker's name, which Form1 matches in the identity line and in a firmware image.
    Private Const Signature As String = "Telvedor Engineering"
    Private Port As SerialPort
    Private ReadOnly Settings As New OrderedDictionary From {{"Va", "12.0"}, {"Vs", "24.0"}, {"Vp", "28.0"}, {"Vb", "11.5"}, {"Pp", "10.0"}, {"Ca", "00250"}, {"S0", "096"}, {"Ps", "031"}, {"Cbrp", "3"}}
    Private ReadOnly Readings As New OrderedDictionary
    Private PayloadEnabled As Boolean = True
    Private Description As String = "900W Power Distribution Unit 1.0"

    Sub Main(args As String())
        SetReadings("Vaa=12.1V Vab=12.0V Vsa=27.9V Vsb=28.0V Vp=28.1V Vba=13.2V Vbb=09.8V Iaa=01.2A Iab=01.1A Isa=03.0A Isb=02.9A Ip=05.0A Iba=10.0A Ibb=09.0A Eba=13.1V Ebb=12.9V T=45 R0=000 R2=255 R3=255")
        Port = New SerialPort(args(0))
        Port.Open()
        Dim typed As New Thread(AddressOf ReadTyped) With {.IsBackground = True}
        typed.Start()
        Dim received As String = ""
        Dim nextReadings As Date = Now
        Do
            If Port.BytesToRead > 0 Then
                received &= Port.ReadExisting()
                Dim index As Integer = received.IndexOf(vbLf)
                Do While index >= 0
                    Answer(received.Substring(0, index))
                    received = received.Substring(index + 1)
                    index = received.IndexOf(vbLf)
                Loop
            ElseIf Now >= nextReadings Then
                Dim line As String
                SyncLock Readings
                    line = Joined(Readings)
                End SyncLock
                ' With the payload disabled it draws nothing.
                If Not PayloadEnabled Then line = Regex.Replace(line, "\b(Vp|Ip)=\d\d\.\d", "$1=00.0")
                Port.Write(line & vbCrLf)
                nextReadings = Now.AddSeconds(1)
            Else
                Thread.Sleep(10)
            End If
        Loop
    End Sub

    Private Sub Answer(command As String)
        Console.WriteLine(command)
        Dim words As String() = command.Split(" "c)
        Select Case words(0)
            Case "Show"
                Identify()
                Port.Write("Configuration: " & Joined(Settings) & vbCrLf)
                ReportPayload()
            Case "Set"
                Dim pair As String() = words(1).Split("="c)
                Settings(pair(0)) = pair(1)
            Case "Enable", "Disable"
                PayloadEnabled = words(0) = "Enable"
                ReportPayload()
            Case "Reset"
                BootLoader()
                Port.Write(vbCrLf)
                Identify()
        End Select
    End Sub

    Private Sub Identify()
        Port.Write(Signature & " PDU" & vbCrLf & "Firmware " & Description & vbCrLf & "Serial 000001" & vbCrLf)
    End Sub

    Private Sub ReportPayload()
        Port.Write("Enabled Pay:" & If(PayloadEnabled, "Enabled", "Disabled") & vbCrLf)
    End Sub

    Private Function Joined(entries As OrderedDictionary) As String
        Return String.Join(" ", From entry In entries.Cast(Of DictionaryEntry)() Select entry.Key & "=" & entry.Value)
    End Function

    Private Sub SetReadings(items As String)
        For Each item As String In items.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
            Dim pair As String() = item.Split("="c)
            If pair.Length = 2 Then Readings(pair(0)) = pair(1)
        Next
    End Sub

    Private Sub ReadTyped()
        Dim line As String = Console.ReadLine()
        Do Until line Is Nothing
            SyncLock Readings
                SetReadings(line)
            End SyncLock
            line = Console.ReadLine()
        Loop
    End Sub

    ' The boot loader: sends "C" until an XMODEM-CRC transfer starts, takes its blocks (SOH, number,
    ' 255 less the number, 128 bytes, CRC high and low byte) and then runs the image received. After
    ' 1.5 s with no byte from Form1 the old image runs on.
    Private Sub BootLoader()
        Dim image As New List(Of Byte)
        Dim block(131) As Byte
        Dim expected As Integer = 1
        Dim lastByte As Date = Now
        Port.ReadTimeout = 100
        Do
            Dim first As Integer
            Try
                first = Port.ReadByte()
                lastByte = Now
            Catch ex As TimeoutException
                If Now.Subtract(lastByte).TotalMilliseconds > 1500 Then Exit Do
                If expected = 1 Then Port.Write("C")
                Continue Do
            End Try
            If first = 4 Then
                Port.Write(New Byte() {6}, 0, 1)
                Dim text As String = Encoding.ASCII.GetString(image.ToArray()) & Chr(0)
                Dim index As Integer = text.IndexOf(Signature)
                If index >= 0 Then
                    index += Signature.Length + 2
                    Description = text.Substring(index, text.IndexOf(Chr(0), index) - index)
                End If
                Exit Do
            ElseIf first = 1 Then
                Dim count As Integer = 0
                Try
                    Do While count < block.Length
                        count += Port.Read(block, count, block.Length - count)
                    Loop
                Catch ex As TimeoutException
                End Try
                Dim good As Boolean = count = block.Length AndAlso CInt(block(0)) + block(1) = 255 AndAlso Crc(block) = block(130) * 256 + block(131)
                If good AndAlso block(0) = expected Mod 256 Then
                    image.AddRange(block.Skip(2).Take(128))
                    expected += 1
                End If
                ' A repeat of the block just taken is acknowledged again; any other block is refused.
                Port.Write(New Byte() {If(good AndAlso block(0) = (expected - 1) Mod 256, 6, 21)}, 0, 1)
            End If
        Loop
        Port.ReadTimeout = SerialPort.InfiniteTimeout
    End Sub

    ' CRC-16/XMODEM of a block's 128 data bytes.
    Private Function Crc(block As Byte()) As Integer
        Dim value As Integer = 0
        For index As Integer = 2 To 129
            value = value Xor (CInt(block(index)) << 8)
            For bit As Integer = 1 To 8
                value = If((value And &H8000) <> 0, (value << 1) Xor &H1021, value << 1) And &HFFFF
            Next
        Next
        Return value
    End Function
End Module
