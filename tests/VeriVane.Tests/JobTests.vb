Imports NPOI.SS.UserModel

''' <summary>
''' The three runs, each stopped after a few positions: a full sweep takes many minutes. The report
''' is still filled and saved, with the positions measured so far.
''' </summary>
Public Class JobTests

    ''' <summary>
    ''' Returns the first visible ChooseStep form among the open forms, or Nothing. The steps below
    ''' poll it from Ui's timer, so a ChooseStep that has been closed or hidden no longer matches.
    ''' </summary>
    Private Shared Function ChooseStepOnScreen() As Global.VeriVane.ChooseStep
        Return Application.OpenForms.OfType(Of Global.VeriVane.ChooseStep)().FirstOrDefault(Function(f) f.Visible)
    End Function

    <Fact>
    Public Sub VerificationMeasuresEachStepAndSavesTheReport()
        ' The Device is created outside Ui.Run, so it outlives the test thread. Its Dispose then
        ' waits for /dev/ttyUSB0 to disappear, so the next test's Device can link the port afresh.
        Using New Device()
            Ui.Run(Sub(ui)
                       Dim form = ui.Start()
                       FillEntries(form)
                       ' Each When step fires once and is then removed. This step confirms the
                       ' step dialog with its defaults as soon as the dialog becomes visible.
                       ui.When(Function() ChooseStepOnScreen() IsNot Nothing, Sub() ChooseStepOnScreen().cmdOKConfigure.PerformClick())
                       StopAfter(ui, form, 3)
                       ' The assertions that follow rely on this click returning only once the run
                       ' has stopped and saved its report. The Stop click arrives through Ui's
                       ' timers while the run is going.
                       form.StartButton.PerformClick()
                       Dim report = Ui.NewestReport("VerificationReports")
                       Assert.Equal(form.txtSerialNumber.Text, Ui.Cell(report.GetSheetAt(0), "B21"))
                       Dim rows = report.GetSheetAt(1)
                       ' Three positions at 0.9-degree steps land in rows 9 to 11 of the second
                       ' sheet, as 0, 0.9 and 1.8.
                       Assert.Equal({"0", "0.9", "1.8"}, {Ui.Cell(rows, "A9"), Ui.Cell(rows, "A10"), Ui.Cell(rows, "A11")})
                       ' With no offset or noise, the device answers round(1.8 / 360 * 1023) = 5
                       ' counts at 1.8 degrees. That is 5 / 1023 * 5 V * 72 ≈ 1.76 degrees, so the
                       ' range leaves room for count rounding.
                       Assert.InRange(CDbl(Ui.Cell(rows, "B11")), 1.5, 2.1)
                       Assert.Equal(0, Global.VeriVane.Module1.flagStartAlready)
                   End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub AnEmptyFieldIsReportedAndTheRunCanStartAgain()
        Using New Device()
            Ui.Run(Sub(ui)
                       Dim form = ui.Start()
                       FillEntries(form)
                       form.txtSerialNumber.Text = ""
                       ui.When(Function() ChooseStepOnScreen() IsNot Nothing, Sub() ChooseStepOnScreen().cmdOKConfigure.PerformClick())
                       ' This click is refused for the empty serial number.
                       form.StartButton.PerformClick()
                       ' A second step is needed because the first one was removed after it fired.
                       ' This one closes the dialog without OK.
                       ui.When(Function() ChooseStepOnScreen() IsNot Nothing, Sub() ChooseStepOnScreen().Close())
                       form.StartButton.PerformClick()
                       ' The list holds exactly two messages, so the second click, ended by
                       ' closing the dialog, adds no message box.
                       Assert.Equal({"VeriVane found on /dev/ttyUSB0. OK!", "You must set serial number!"}, ui.Messages)
                   End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub VerificationStopsWithAMessageWhenTheModuleDoesNotAnswer()
        Using device As New Device()
            Ui.Run(Sub(ui)
                       Dim form = ui.Start()
                       FillEntries(form)
                       ui.When(Function() ChooseStepOnScreen() IsNot Nothing, Sub() ChooseStepOnScreen().cmdOKConfigure.PerformClick())
                       ' Should the wait never end, the module answers again after a while, and Stop follows.
                       Dim silent = Date.Now.AddYears(1)
                       ' SIGSTOP freezes the device process, so requests sent after the second
                       ' position get no reply. Setting silent to now starts the five-second count
                       ' for the CONT step below.
                       ui.When(Function() form.OutputList.Items.Cast(Of String)().Count(Function(l) l.StartsWith("The geometrical angle")) >= 2,
                               Sub()
                                   device.Signal("STOP")
                                   silent = Date.Now
                               End Sub)
                       ui.When(Function() Date.Now > silent.AddSeconds(5), Sub() device.Signal("CONT"))
                       StopAfter(ui, form, 4)
                       form.StartButton.PerformClick()
                       Assert.Equal("The module does not answer!", ui.Messages.Last())
                       ' A11 would hold the third position, 1.8. Empty means only the two answered
                       ' positions were saved.
                       Assert.Equal("", Ui.Cell(Ui.NewestReport("VerificationReports").GetSheetAt(1), "A11"))
                       Assert.Equal(0, Global.VeriVane.Module1.flagStartAlready)
                   End Sub)
        End Using
    End Sub

    ''' <summary>An entry that is not a number is refused as an empty one, and the run can start again.</summary>
    <Theory>
    <InlineData("StartButton", "txtOffset", "You must set MaxDeviation!")>
    <InlineData("cmdSearchDeadBand", "txtOffset", "You must set MaxDeviation!")>
    <InlineData("cmdSelfVerification", "cboNextVerificationDate", "You must set NextVerificationDate!")>
    Public Sub AnEntryThatIsNotANumberIsRefused(ByVal button As String, ByVal entry As String, ByVal message As String)
        Using New Device()
            Ui.Run(Sub(ui)
                       Dim form = ui.Start()
                       FillEntries(form)
                       ' Controls.Find searches the child controls too, and Single fails the test
                       ' unless exactly one control has that name.
                       form.Controls.Find(entry, True).Single().Text = "one"
                       ui.When(Function() ChooseStepOnScreen() IsNot Nothing, Sub() ChooseStepOnScreen().cmdOKConfigure.PerformClick())
                       CType(form.Controls.Find(button, True).Single(), Button).PerformClick()
                       Assert.Equal(message, ui.Messages.Last())
                       ' Whichever button was clicked, none of the three run flags may be left
                       ' set.
                       Assert.Equal({0, 0, 0}, {Global.VeriVane.Module1.flagStartAlready, Global.VeriVane.Module1.flagStartSelfVerification, Global.VeriVane.Module1.flagStartSearchDeadBand})
                   End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub AStepThatIsNotANumberIsRefused()
        Using New Device()
            Ui.Run(Sub(ui)
                       Dim form = ui.Start()
                       FillEntries(form)
                       ui.When(Function() ChooseStepOnScreen() IsNot Nothing,
                               Sub()
                                   ' The step is entered, OK is clicked and the dialog is closed,
                                   ' all in one step, so the dialog cannot reappear for this run.
                                   ChooseStepOnScreen().cboStepDegrees.Text = "one"
                                   ChooseStepOnScreen().cmdOKConfigure.PerformClick()
                                   ChooseStepOnScreen().Close()
                               End Sub)
                       form.StartButton.PerformClick()
                       Assert.Equal("Step Degrees must be from 0.9 up to total Degrees!", ui.Messages.Last())
                       Assert.Equal(0, Global.VeriVane.Module1.flagStartAlready)
                   End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub SelfVerificationSavesTheForwardPassWhenStopped()
        Using New Device()
            Ui.Run(Sub(ui)
                       Dim form = ui.Start()
                       FillEntries(form)
                       StopAfter(ui, form, 3)
                       form.cmdSelfVerification.PerformClick()
                       ' The prompt to connect a vane is answered OK by Ui's message-box timer
                       ' like any other message box, so the run goes on unattended.
                       Assert.Contains("Please place and connect a potentiometer windvane and after press OK.", ui.Messages)
                       Dim report = Ui.NewestReport("SelfVerificationReports")
                       Assert.Equal(form.txtSerialNumber.Text, Ui.Cell(report.GetSheetAt(0), "B21"))
                       Assert.Contains(Ui.Cell(report.GetSheetAt(0), "B26"), {"ACCEPT", "NOT ACCEPT"})
                       ' A10 is the second position of the forward pass, one 0.9-degree step from
                       ' the start.
                       Assert.Equal("0.9", Ui.Cell(report.GetSheetAt(1), "A10"))
                   End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub DeadBandSearchSavesTheReportWhenStopped()
        Using New Device()
            Ui.Run(Sub(ui)
                       Dim form = ui.Start()
                       FillEntries(form)
                       StopAfter(ui, form, 3)
                       form.cmdSearchDeadBand.PerformClick()
                       Dim report = Ui.NewestReport("FullVerification(SearchDeadBand)Reports")
                       Assert.Equal(form.txtSerialNumber.Text, Ui.Cell(report.GetSheetAt(0), "B21"))
                       ' A11 is the third position, 1.8 degrees, the last one measured before
                       ' Stop.
                       Assert.Equal("1.8", Ui.Cell(report.GetSheetAt(1), "A11"))
                       Assert.Equal(0, Global.VeriVane.Module1.flagStartSearchDeadBand)
                   End Sub)
        End Using
    End Sub

End Class
