Imports System.IO
Imports System.Threading
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The device stand-in (stubs/VaneDevice) on /dev/ttyUSB0, started with the given options.</summary>
Public NotInheritable Class Device
    Implements IDisposable

    Private ReadOnly StandIn As Process

    Public Sub New(Optional ByVal options As String = "")
        Dim exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "VaneDevice.exe")
        StandIn = Process.Start(New ProcessStartInfo("mono", """" & exe & """ " & options) With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True})
        Assert.Contains("serving", StandIn.StandardOutput.ReadLine())
    End Sub

    ''' <summary>Sends the stand-in a signal: STOP makes it a module that no longer answers, CONT wakes it.</summary>
    Public Sub Signal(ByVal name As String)
        Process.Start(New ProcessStartInfo("kill", "-" & name & " " & StandIn.Id) With {.UseShellExecute = False}).WaitForExit()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Its socat ends with it, and the port goes with its pseudo-terminal.
        StandIn.Kill()
        StandIn.WaitForExit()
        For wait = 1 To 250
            If Not File.Exists("/dev/ttyUSB0") Then Exit For
            Thread.Sleep(20)
        Next
    End Sub
End Class

''' <summary>
''' Runs a test on a thread of its own, as the program's window does, with the program started in
''' the repository's folder (where its C:\VeriVane_Version_2.0.0 lies). Every message box is
''' recorded and answered OK, and the steps given to When run as soon as their condition holds.
''' </summary>
Public Class Ui
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly Steps As New List(Of KeyValuePair(Of Func(Of Boolean), Action))
    Private ReadOnly Boxes As New System.Windows.Forms.Timer With {.Interval = 100}
    Private ReadOnly StepTimer As New System.Windows.Forms.Timer With {.Interval = 100}

    Public Shared Sub Run(ByVal test As Action(Of Ui))
        Dim failure As Exception = Nothing
        Dim thread As New Thread(Sub()
                                     Dim ui As New Ui()
                                     Try
                                         test(ui)
                                     Catch ex As Exception
                                         failure = ex
                                     End Try
                                     ui.Boxes.Dispose()
                                     ui.StepTimer.Dispose()
                                     For Each form In Application.OpenForms.Cast(Of Form)().ToArray()
                                         form.Dispose()
                                     Next
                                 End Sub)
        thread.SetApartmentState(ApartmentState.STA)
        thread.Start()
        thread.Join()
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    Private Sub New()
        Dim root = AppDomain.CurrentDomain.BaseDirectory
        Do Until Directory.Exists(Path.Combine(root, "VeriVane_Version_2.0.0"))
            root = Path.GetDirectoryName(root.TrimEnd("/"c))
        Loop
        Environment.CurrentDirectory = root
        AddHandler Boxes.Tick, AddressOf AnswerMessageBoxes
        Boxes.Start()
        AddHandler StepTimer.Tick, AddressOf RunSteps
        StepTimer.Start()
    End Sub

    Public Sub [When](ByVal condition As Func(Of Boolean), ByVal action As Action)
        Steps.Add(New KeyValuePair(Of Func(Of Boolean), Action)(condition, action))
    End Sub

    ''' <summary>Starts the program's main window; its Load runs the device check.</summary>
    Public Function Start(Optional ByVal beforeShow As Action(Of Global.VeriVane.VeriVane) = Nothing) As Global.VeriVane.VeriVane
        ' As at the program's start; the globals keep what an earlier test's window left.
        Global.VeriVane.Module1.flagFinishCheckDevice = 0
        Global.VeriVane.Module1.flagCorrectDevice = 0
        Global.VeriVane.Module1.flagOpenPortCorrectly = 1
        Global.VeriVane.Module1.flagStartAlready = 0
        Global.VeriVane.Module1.flagStartSelfVerification = 0
        Global.VeriVane.Module1.flagStartSearchDeadBand = 0
        Global.VeriVane.Module1.SerialPortLast = ""
        Dim form As New Global.VeriVane.VeriVane()
        beforeShow?.Invoke(form)
        form.Show()
        Return form
    End Function

    Private Sub AnswerMessageBoxes(ByVal sender As Object, ByVal e As EventArgs)
        For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToArray()
            Messages.Add(CStr(Global.VeriVane.Module1.Msg))
            box.DialogResult = DialogResult.OK
        Next
    End Sub

    ''' <summary>Each step runs from a timer of its own, so a step that waits holds up no other.</summary>
    Private Sub RunSteps(ByVal sender As Object, ByVal e As EventArgs)
        For Each [step] In Steps.ToArray()
            If [step].Key.Invoke() Then
                Steps.Remove([step])
                Dim once As New System.Windows.Forms.Timer With {.Interval = 1}
                AddHandler once.Tick, Sub()
                                          once.Dispose()
                                          [step].Value.Invoke()
                                      End Sub
                once.Start()
            End If
        Next
    End Sub

    ''' <summary>The angle the form last listed as "The measured angle is ... degrees.".</summary>
    Public Shared Function LastMeasuredAngle(ByVal form As Global.VeriVane.VeriVane) As Double
        Dim line = form.OutputList.Items.Cast(Of String)().Last(Function(l) l.StartsWith("The measured angle is "))
        Return Double.Parse(line.Split(" "c)(4))
    End Function

    ''' <summary>The newest report in a folder under CalReports.</summary>
    Public Shared Function NewestReport(ByVal folder As String) As HSSFWorkbook
        Dim file = New DirectoryInfo(Path.Combine("VeriVane_Version_2.0.0", "CalReports", folder)).GetFiles("*.xls").OrderBy(Function(f) f.LastWriteTime).Last()
        Using stream = file.OpenRead()
            Return New HSSFWorkbook(stream)
        End Using
    End Function

    Public Shared Function Cell(ByVal sheet As ISheet, ByVal name As String) As String
        Dim reference As New NPOI.SS.Util.CellReference(name)
        Return New DataFormatter().FormatCellValue(sheet.GetRow(reference.Row)?.GetCell(reference.Col))
    End Function
End Class

Public Module Entries
    ''' <summary>Fills every entry a run checks, as an operator would.</summary>
    Public Sub FillEntries(ByVal form As Global.VeriVane.VeriVane, Optional ByVal maxDeviation As String = "1")
        form.cboVerificationPlace.Text = "Laboratory"
        form.cboOperatorName.Text = "Eleni"
        form.cboManufacturer.Text = "Vanes Ltd"
        form.txtType.Text = "WV-2"
        form.txtSerialNumber.Text = "SN-" & Date.Now.Ticks
        form.txtOffset.Text = maxDeviation
        form.cboOperation.Text = "Continuous"
        form.cboNextVerificationDate.Text = "12"
        form.cboDeadBand.Text = "0"
        form.cboChannel.Text = "3"
    End Sub

    ''' <summary>Clicks Stop once the list shows the given number of measured positions.</summary>
    Public Sub StopAfter(ByVal ui As Ui, ByVal form As Global.VeriVane.VeriVane, ByVal positions As Integer)
        ui.When(Function() form.OutputList.Items.Cast(Of String)().Count(Function(l) l.StartsWith("The geometrical angle")) >= positions,
                Sub() form.StopButton.PerformClick())
    End Sub
End Module
