' Stand-in for the device VeriVane drives: the USB data acquisition module on a serial port, the
' stepper motor on its digital lines and the wind vane on one analog input. It is not the device,
' only a model of it that answers what the program sends. socat makes a pseudo-terminal pair: one
' end is linked at the port the program probes (default /dev/ttyUSB0), the other is served here.
'
'   mono VaneDevice.exe [--port /dev/ttyUSB0] [--channel 3] [--offset 0] [--deadband 0] [--noise 0]
'
' --channel  the analog input (3..8) the vane is wired to; the others read 0 V
' --offset   the vane's error in degrees, added to the motor's angle
' --deadband width in degrees of the vane's dead band just below 360 (it reads 0 V there)
' --noise    the largest random error of a reading, in counts
' A line typed on standard input swaps the polarity of the vane's supply (count = 1023 - count).
Imports System.IO
Imports System.Threading

Module VaneDevice

    ' The analog request character of each input, 3 to 8.
    ReadOnly ChannelLetters As String = "CVBNM,"

    Dim PortName As String = "/dev/ttyUSB0"
    Dim VaneChannel As Integer = 3
    Dim OffsetDegrees, DeadBandDegrees As Double
    Dim NoiseCounts As Integer
    Dim Inverted As Boolean
    Dim Random As New Random()

    ' Module state: binary replies, the direction, step and power lines, and the motor position
    ' in steps of 0.9 degrees (400 a turn).
    Dim BinaryMode As Boolean
    Dim Forward As Boolean = True
    Dim StepLineLow As Boolean
    Dim PowerLineHigh As Boolean
    Dim MotorSteps As Integer

    Function Main(ByVal args As String()) As Integer
        For a = 0 To args.Length - 2 Step 2
            Select Case args(a)
                Case "--port" : PortName = args(a + 1)
                Case "--channel" : VaneChannel = CInt(args(a + 1))
                Case "--offset" : OffsetDegrees = Val(args(a + 1))
                Case "--deadband" : DeadBandDegrees = Val(args(a + 1))
                Case "--noise" : NoiseCounts = CInt(args(a + 1))
                Case Else
                    Console.Error.WriteLine("unknown option " & args(a))
                    Return 2
            End Select
        Next

        Dim deviceEnd = Path.Combine(Path.GetTempPath(), "verivane-device-" & Path.GetFileName(PortName))
        For Each link In {PortName, deviceEnd}
            If File.Exists(link) OrElse Directory.Exists(link) Then File.Delete(link)
        Next
        ' wait-slave: socat ends, and removes both links, when this stand-in closes its end or ends.
        Dim socat = Process.Start(New ProcessStartInfo("socat", "pty,raw,echo=0,link=" & PortName & " pty,raw,echo=0,wait-slave,link=" & deviceEnd) With {.UseShellExecute = False})
        Dim waited = 0
        Do Until File.Exists(PortName) AndAlso File.Exists(deviceEnd)
            If socat.HasExited OrElse waited > 100 Then
                Console.Error.WriteLine("socat did not make the pseudo-terminal pair")
                Return 1
            End If
            Thread.Sleep(50)
            waited += 1
        Loop

        Using port As New FileStream(deviceEnd, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
            Console.WriteLine("VeriVane device stand-in serving " & PortName & " (vane on channel " & VaneChannel & ")")
            Console.WriteLine("Start the program with MONO_CONFIG=" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "mono-serial.config"))
            Dim operatorThread As New Thread(AddressOf SwapPolarityOnEachLine) With {.IsBackground = True}
            operatorThread.Start()
            Dim received(255) As Byte
            Do
                Dim count = port.Read(received, 0, received.Length)
                If count = 0 Then Thread.Sleep(10)
                For b = 0 To count - 1
                    Dim reply = Answer(ChrW(received(b)))
                    If reply IsNot Nothing Then
                        port.Write(reply, 0, reply.Length)
                        port.Flush()
                    End If
                Next
            Loop
        End Using
    End Function

    Sub SwapPolarityOnEachLine()
        Do While Console.ReadLine() IsNot Nothing
            Inverted = Not Inverted
            Console.WriteLine(If(Inverted, "vane supply inverted", "vane supply normal"))
        Loop
    End Sub

    ''' <summary>What the module answers to one received character, or Nothing.</summary>
    Function Answer(ByVal c As Char) As Byte()
        Select Case c
            Case "'"c : Return {AscW("Q"c)}
            Case "\"c : BinaryMode = True
            Case "1"c : Forward = True
            Case "Q"c : Forward = False
            Case "W"c : StepLineLow = True
            Case "2"c
                ' The motor takes one step on the rising edge of its step line.
                If StepLineLow Then MotorSteps = (MotorSteps + If(Forward, 1, 399)) Mod 400
                StepLineLow = False
            Case "Y"c : PowerLineHigh = False
            Case "6"c : PowerLineHigh = True
            Case Else
                Dim channel = ChannelLetters.IndexOf(c) + 3
                If channel >= 3 AndAlso BinaryMode Then
                    Dim counts = If(channel = VaneChannel, VaneCounts(), 0)
                    Return {CByte(counts \ 256), CByte(counts Mod 256)}
                End If
        End Select
        Return Nothing
    End Function

    ''' <summary>The vane's reading in counts, 1023 for 5 V: 72 degrees per volt.</summary>
    Function VaneCounts() As Integer
        Dim angle = (MotorSteps * 0.9 + OffsetDegrees) Mod 360
        If angle < 0 Then angle += 360
        Dim counts = 0
        If angle < 360 - DeadBandDegrees Then counts = CInt(Math.Round(angle / 360 * 1023))
        counts += Random.Next(-NoiseCounts, NoiseCounts + 1)
        counts = Math.Max(0, Math.Min(1023, counts))
        Return If(Inverted, 1023 - counts, counts)
    End Function

End Module
