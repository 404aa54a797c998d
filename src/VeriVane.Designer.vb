<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VeriVane
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.cboVerificationPlace = New System.Windows.Forms.ComboBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.cboOperatorName = New System.Windows.Forms.ComboBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.cboManufacturer = New System.Windows.Forms.ComboBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtType = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtSerialNumber = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtOffset = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.cboOperation = New System.Windows.Forms.ComboBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.cboNextVerificationDate = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.cboSerialPort = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.cboChannel = New System.Windows.Forms.ComboBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.cboDeadBand = New System.Windows.Forms.ComboBox
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtDeadBandMinus = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtDeadBandPlus = New System.Windows.Forms.TextBox
        Me.Average = New System.Windows.Forms.GroupBox
        Me.chkAverageTimes = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtAverageTimes = New System.Windows.Forms.TextBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.cmdStartContinueMode = New System.Windows.Forms.Button
        Me.cmdStopContinueMode = New System.Windows.Forms.Button
        Me.GeometricalLeftButton = New System.Windows.Forms.Button
        Me.GeometricalRightButton = New System.Windows.Forms.Button
        Me.cmdReadPosition = New System.Windows.Forms.Button
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.OutputList = New System.Windows.Forms.ListBox
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.StartButton = New System.Windows.Forms.Button
        Me.StopButton = New System.Windows.Forms.Button
        Me.cmdSelfVerification = New System.Windows.Forms.Button
        Me.cmdSearchDeadBand = New System.Windows.Forms.Button
        Me.ExitButton = New System.Windows.Forms.Button
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.Average.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.cboVerificationPlace)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.cboOperatorName)
        Me.GroupBox1.Controls.Add(Me.Label18)
        Me.GroupBox1.Controls.Add(Me.cboManufacturer)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.txtType)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.txtSerialNumber)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.txtOffset)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.cboOperation)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.cboNextVerificationDate)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.cboSerialPort)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.cboChannel)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(430, 340)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "General Data"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(15, 31)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(170, 20)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Verification Place"
        '
        'cboVerificationPlace
        '
        Me.cboVerificationPlace.FormattingEnabled = True
        Me.cboVerificationPlace.Location = New System.Drawing.Point(200, 28)
        Me.cboVerificationPlace.Name = "cboVerificationPlace"
        Me.cboVerificationPlace.Size = New System.Drawing.Size(210, 24)
        Me.cboVerificationPlace.TabIndex = 2
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(15, 61)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(170, 20)
        Me.Label17.TabIndex = 3
        Me.Label17.Text = "Operator"
        '
        'cboOperatorName
        '
        Me.cboOperatorName.FormattingEnabled = True
        Me.cboOperatorName.Location = New System.Drawing.Point(200, 58)
        Me.cboOperatorName.Name = "cboOperatorName"
        Me.cboOperatorName.Size = New System.Drawing.Size(210, 24)
        Me.cboOperatorName.TabIndex = 4
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(15, 91)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(170, 20)
        Me.Label18.TabIndex = 5
        Me.Label18.Text = "Manufacturer"
        '
        'cboManufacturer
        '
        Me.cboManufacturer.FormattingEnabled = True
        Me.cboManufacturer.Location = New System.Drawing.Point(200, 88)
        Me.cboManufacturer.Name = "cboManufacturer"
        Me.cboManufacturer.Size = New System.Drawing.Size(210, 24)
        Me.cboManufacturer.TabIndex = 6
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(15, 121)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(170, 20)
        Me.Label9.TabIndex = 7
        Me.Label9.Text = "Type"
        '
        'txtType
        '
        Me.txtType.Location = New System.Drawing.Point(200, 118)
        Me.txtType.Name = "txtType"
        Me.txtType.Size = New System.Drawing.Size(210, 24)
        Me.txtType.TabIndex = 8
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(15, 151)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(170, 20)
        Me.Label7.TabIndex = 9
        Me.Label7.Text = "Serial Number"
        '
        'txtSerialNumber
        '
        Me.txtSerialNumber.Location = New System.Drawing.Point(200, 148)
        Me.txtSerialNumber.Name = "txtSerialNumber"
        Me.txtSerialNumber.Size = New System.Drawing.Size(210, 24)
        Me.txtSerialNumber.TabIndex = 10
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(15, 181)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(170, 20)
        Me.Label8.TabIndex = 11
        Me.Label8.Text = "MaxDeviation (Deg)"
        '
        'txtOffset
        '
        Me.txtOffset.Location = New System.Drawing.Point(200, 178)
        Me.txtOffset.Name = "txtOffset"
        Me.txtOffset.Size = New System.Drawing.Size(210, 24)
        Me.txtOffset.TabIndex = 12
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 211)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(170, 20)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Operation"
        '
        'cboOperation
        '
        Me.cboOperation.FormattingEnabled = True
        Me.cboOperation.Location = New System.Drawing.Point(200, 208)
        Me.cboOperation.Name = "cboOperation"
        Me.cboOperation.Size = New System.Drawing.Size(210, 24)
        Me.cboOperation.TabIndex = 14
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(15, 241)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(170, 20)
        Me.Label10.TabIndex = 15
        Me.Label10.Text = "Next Verification (Months)"
        '
        'cboNextVerificationDate
        '
        Me.cboNextVerificationDate.FormattingEnabled = True
        Me.cboNextVerificationDate.Location = New System.Drawing.Point(200, 238)
        Me.cboNextVerificationDate.Name = "cboNextVerificationDate"
        Me.cboNextVerificationDate.Size = New System.Drawing.Size(210, 24)
        Me.cboNextVerificationDate.TabIndex = 16
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(15, 271)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(170, 20)
        Me.Label4.TabIndex = 17
        Me.Label4.Text = "Serial Port"
        '
        'cboSerialPort
        '
        Me.cboSerialPort.FormattingEnabled = True
        Me.cboSerialPort.Location = New System.Drawing.Point(200, 268)
        Me.cboSerialPort.Name = "cboSerialPort"
        Me.cboSerialPort.Size = New System.Drawing.Size(210, 24)
        Me.cboSerialPort.TabIndex = 18
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(15, 301)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(170, 20)
        Me.Label5.TabIndex = 19
        Me.Label5.Text = "Channel"
        '
        'cboChannel
        '
        Me.cboChannel.FormattingEnabled = True
        Me.cboChannel.Location = New System.Drawing.Point(200, 298)
        Me.cboChannel.Name = "cboChannel"
        Me.cboChannel.Size = New System.Drawing.Size(210, 24)
        Me.cboChannel.TabIndex = 20
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.RadioButton1)
        Me.GroupBox2.Controls.Add(Me.cboDeadBand)
        Me.GroupBox2.Controls.Add(Me.RadioButton2)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.txtDeadBandMinus)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.txtDeadBandPlus)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 362)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(430, 110)
        Me.GroupBox2.TabIndex = 21
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Dead Band"
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Location = New System.Drawing.Point(15, 28)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(170, 24)
        Me.RadioButton1.TabIndex = 22
        Me.RadioButton1.Text = "Degrees"
        '
        'cboDeadBand
        '
        Me.cboDeadBand.FormattingEnabled = True
        Me.cboDeadBand.Location = New System.Drawing.Point(200, 26)
        Me.cboDeadBand.Name = "cboDeadBand"
        Me.cboDeadBand.Size = New System.Drawing.Size(90, 24)
        Me.cboDeadBand.TabIndex = 23
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(15, 68)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(170, 24)
        Me.RadioButton2.TabIndex = 24
        Me.RadioButton2.Text = "From / To"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(125, 71)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(50, 20)
        Me.Label2.TabIndex = 25
        Me.Label2.Text = "From"
        '
        'txtDeadBandMinus
        '
        Me.txtDeadBandMinus.Location = New System.Drawing.Point(200, 68)
        Me.txtDeadBandMinus.Name = "txtDeadBandMinus"
        Me.txtDeadBandMinus.Size = New System.Drawing.Size(70, 24)
        Me.txtDeadBandMinus.TabIndex = 26
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(285, 71)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(30, 20)
        Me.Label12.TabIndex = 27
        Me.Label12.Text = "To"
        '
        'txtDeadBandPlus
        '
        Me.txtDeadBandPlus.Location = New System.Drawing.Point(320, 68)
        Me.txtDeadBandPlus.Name = "txtDeadBandPlus"
        Me.txtDeadBandPlus.Size = New System.Drawing.Size(70, 24)
        Me.txtDeadBandPlus.TabIndex = 28
        '
        'Average
        '
        Me.Average.Controls.Add(Me.chkAverageTimes)
        Me.Average.Controls.Add(Me.Label1)
        Me.Average.Controls.Add(Me.txtAverageTimes)
        Me.Average.Location = New System.Drawing.Point(12, 482)
        Me.Average.Name = "Average"
        Me.Average.Size = New System.Drawing.Size(430, 64)
        Me.Average.TabIndex = 29
        Me.Average.TabStop = False
        Me.Average.Text = "Average"
        '
        'chkAverageTimes
        '
        Me.chkAverageTimes.AutoSize = True
        Me.chkAverageTimes.Location = New System.Drawing.Point(15, 28)
        Me.chkAverageTimes.Name = "chkAverageTimes"
        Me.chkAverageTimes.Size = New System.Drawing.Size(120, 24)
        Me.chkAverageTimes.TabIndex = 30
        Me.chkAverageTimes.Text = "Average"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(145, 31)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(50, 20)
        Me.Label1.TabIndex = 31
        Me.Label1.Text = "Times"
        '
        'txtAverageTimes
        '
        Me.txtAverageTimes.Location = New System.Drawing.Point(200, 28)
        Me.txtAverageTimes.Name = "txtAverageTimes"
        Me.txtAverageTimes.Size = New System.Drawing.Size(70, 24)
        Me.txtAverageTimes.TabIndex = 32
        Me.txtAverageTimes.Text = "20"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cmdStartContinueMode)
        Me.GroupBox3.Controls.Add(Me.cmdStopContinueMode)
        Me.GroupBox3.Controls.Add(Me.GeometricalLeftButton)
        Me.GroupBox3.Controls.Add(Me.GeometricalRightButton)
        Me.GroupBox3.Controls.Add(Me.cmdReadPosition)
        Me.GroupBox3.Location = New System.Drawing.Point(460, 12)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(500, 92)
        Me.GroupBox3.TabIndex = 33
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Motor"
        '
        'cmdStartContinueMode
        '
        Me.cmdStartContinueMode.UseVisualStyleBackColor = True
        Me.cmdStartContinueMode.Location = New System.Drawing.Point(10, 25)
        Me.cmdStartContinueMode.Name = "cmdStartContinueMode"
        Me.cmdStartContinueMode.Size = New System.Drawing.Size(92, 55)
        Me.cmdStartContinueMode.TabIndex = 34
        Me.cmdStartContinueMode.Text = "Start Continuous"
        '
        'cmdStopContinueMode
        '
        Me.cmdStopContinueMode.UseVisualStyleBackColor = True
        Me.cmdStopContinueMode.Location = New System.Drawing.Point(107, 25)
        Me.cmdStopContinueMode.Name = "cmdStopContinueMode"
        Me.cmdStopContinueMode.Size = New System.Drawing.Size(92, 55)
        Me.cmdStopContinueMode.TabIndex = 35
        Me.cmdStopContinueMode.Text = "Stop Continuous"
        '
        'GeometricalLeftButton
        '
        Me.GeometricalLeftButton.UseVisualStyleBackColor = True
        Me.GeometricalLeftButton.Location = New System.Drawing.Point(204, 25)
        Me.GeometricalLeftButton.Name = "GeometricalLeftButton"
        Me.GeometricalLeftButton.Size = New System.Drawing.Size(92, 55)
        Me.GeometricalLeftButton.TabIndex = 36
        Me.GeometricalLeftButton.Text = "<< Left"
        '
        'GeometricalRightButton
        '
        Me.GeometricalRightButton.UseVisualStyleBackColor = True
        Me.GeometricalRightButton.Location = New System.Drawing.Point(301, 25)
        Me.GeometricalRightButton.Name = "GeometricalRightButton"
        Me.GeometricalRightButton.Size = New System.Drawing.Size(92, 55)
        Me.GeometricalRightButton.TabIndex = 37
        Me.GeometricalRightButton.Text = "Right >>"
        '
        'cmdReadPosition
        '
        Me.cmdReadPosition.UseVisualStyleBackColor = True
        Me.cmdReadPosition.Location = New System.Drawing.Point(398, 25)
        Me.cmdReadPosition.Name = "cmdReadPosition"
        Me.cmdReadPosition.Size = New System.Drawing.Size(92, 55)
        Me.cmdReadPosition.TabIndex = 38
        Me.cmdReadPosition.Text = "Read Position"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label11)
        Me.GroupBox4.Controls.Add(Me.OutputList)
        Me.GroupBox4.Controls.Add(Me.ProgressBar1)
        Me.GroupBox4.Location = New System.Drawing.Point(460, 112)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(500, 434)
        Me.GroupBox4.TabIndex = 39
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Results"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(10, 22)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(100, 20)
        Me.Label11.TabIndex = 40
        Me.Label11.Text = "Output"
        '
        'OutputList
        '
        Me.OutputList.FormattingEnabled = True
        Me.OutputList.HorizontalScrollbar = True
        Me.OutputList.Location = New System.Drawing.Point(10, 44)
        Me.OutputList.Name = "OutputList"
        Me.OutputList.Size = New System.Drawing.Size(480, 340)
        Me.OutputList.TabIndex = 41
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(10, 396)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(480, 25)
        Me.ProgressBar1.TabIndex = 42
        '
        'StartButton
        '
        Me.StartButton.UseVisualStyleBackColor = True
        Me.StartButton.Location = New System.Drawing.Point(12, 560)
        Me.StartButton.Name = "StartButton"
        Me.StartButton.Size = New System.Drawing.Size(180, 50)
        Me.StartButton.TabIndex = 43
        Me.StartButton.Text = "Start Verification"
        '
        'StopButton
        '
        Me.StopButton.UseVisualStyleBackColor = True
        Me.StopButton.Location = New System.Drawing.Point(202, 560)
        Me.StopButton.Name = "StopButton"
        Me.StopButton.Size = New System.Drawing.Size(180, 50)
        Me.StopButton.TabIndex = 44
        Me.StopButton.Text = "Stop"
        '
        'cmdSelfVerification
        '
        Me.cmdSelfVerification.UseVisualStyleBackColor = True
        Me.cmdSelfVerification.Location = New System.Drawing.Point(392, 560)
        Me.cmdSelfVerification.Name = "cmdSelfVerification"
        Me.cmdSelfVerification.Size = New System.Drawing.Size(180, 50)
        Me.cmdSelfVerification.TabIndex = 45
        Me.cmdSelfVerification.Text = "Self-Verification"
        '
        'cmdSearchDeadBand
        '
        Me.cmdSearchDeadBand.UseVisualStyleBackColor = True
        Me.cmdSearchDeadBand.Location = New System.Drawing.Point(582, 560)
        Me.cmdSearchDeadBand.Name = "cmdSearchDeadBand"
        Me.cmdSearchDeadBand.Size = New System.Drawing.Size(180, 50)
        Me.cmdSearchDeadBand.TabIndex = 46
        Me.cmdSearchDeadBand.Text = "Search Dead Band"
        '
        'ExitButton
        '
        Me.ExitButton.UseVisualStyleBackColor = True
        Me.ExitButton.Location = New System.Drawing.Point(772, 560)
        Me.ExitButton.Name = "ExitButton"
        Me.ExitButton.Size = New System.Drawing.Size(180, 50)
        Me.ExitButton.TabIndex = 47
        Me.ExitButton.Text = "Exit"
        '
        'VeriVane
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(975, 625)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Average)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.StartButton)
        Me.Controls.Add(Me.StopButton)
        Me.Controls.Add(Me.cmdSelfVerification)
        Me.Controls.Add(Me.cmdSearchDeadBand)
        Me.Controls.Add(Me.ExitButton)
        Me.Name = "VeriVane"
        Me.Text = "VeriVane"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.Average.ResumeLayout(False)
        Me.Average.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
