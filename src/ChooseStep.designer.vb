<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChooseStep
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
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.cboStartDegrees = New System.Windows.Forms.ComboBox
        Me.cboStopDegrees = New System.Windows.Forms.ComboBox
        Me.cboStepDegrees = New System.Windows.Forms.ComboBox
        Me.cmdOKConfigure = New System.Windows.Forms.Button
        Me.StartConfigure = New System.Windows.Forms.GroupBox
        Me.StopConfigure = New System.Windows.Forms.GroupBox
        Me.StepConfigure = New System.Windows.Forms.GroupBox
        Me.Configure = New System.Windows.Forms.GroupBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.StartConfigure.SuspendLayout()
        Me.StopConfigure.SuspendLayout()
        Me.StepConfigure.SuspendLayout()
        Me.Configure.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label7.Location = New System.Drawing.Point(15, 36)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(43, 17)
        Me.Label7.TabIndex = 71
        Me.Label7.Text = "Start"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label1.Location = New System.Drawing.Point(15, 35)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 17)
        Me.Label1.TabIndex = 72
        Me.Label1.Text = "Stop"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label2.Location = New System.Drawing.Point(15, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 17)
        Me.Label2.TabIndex = 73
        Me.Label2.Text = "Step"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label3.Location = New System.Drawing.Point(164, 36)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(67, 17)
        Me.Label3.TabIndex = 74
        Me.Label3.Text = "degrees"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label4.Location = New System.Drawing.Point(164, 35)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(67, 17)
        Me.Label4.TabIndex = 75
        Me.Label4.Text = "degrees"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label5.Location = New System.Drawing.Point(164, 38)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(67, 17)
        Me.Label5.TabIndex = 76
        Me.Label5.Text = "degrees"
        '
        'cboStartDegrees
        '
        Me.cboStartDegrees.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.cboStartDegrees.FormattingEnabled = True
        Me.cboStartDegrees.Location = New System.Drawing.Point(84, 30)
        Me.cboStartDegrees.Name = "cboStartDegrees"
        Me.cboStartDegrees.Size = New System.Drawing.Size(61, 24)
        Me.cboStartDegrees.TabIndex = 77
        '
        'cboStopDegrees
        '
        Me.cboStopDegrees.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.cboStopDegrees.FormattingEnabled = True
        Me.cboStopDegrees.Location = New System.Drawing.Point(84, 32)
        Me.cboStopDegrees.Name = "cboStopDegrees"
        Me.cboStopDegrees.Size = New System.Drawing.Size(61, 24)
        Me.cboStopDegrees.TabIndex = 78
        '
        'cboStepDegrees
        '
        Me.cboStepDegrees.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.cboStepDegrees.FormattingEnabled = True
        Me.cboStepDegrees.Location = New System.Drawing.Point(84, 32)
        Me.cboStepDegrees.Name = "cboStepDegrees"
        Me.cboStepDegrees.Size = New System.Drawing.Size(61, 24)
        Me.cboStepDegrees.TabIndex = 79
        '
        'cmdOKConfigure
        '
        Me.cmdOKConfigure.BackColor = System.Drawing.Color.Gray
        Me.cmdOKConfigure.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdOKConfigure.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.cmdOKConfigure.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOKConfigure.Location = New System.Drawing.Point(77, 320)
        Me.cmdOKConfigure.Name = "cmdOKConfigure"
        Me.cmdOKConfigure.Size = New System.Drawing.Size(116, 69)
        Me.cmdOKConfigure.TabIndex = 80
        Me.cmdOKConfigure.Text = "OK"
        Me.cmdOKConfigure.UseVisualStyleBackColor = False
        '
        'StartConfigure
        '
        Me.StartConfigure.Controls.Add(Me.Label7)
        Me.StartConfigure.Controls.Add(Me.cboStartDegrees)
        Me.StartConfigure.Controls.Add(Me.Label3)
        Me.StartConfigure.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.StartConfigure.Location = New System.Drawing.Point(19, 25)
        Me.StartConfigure.Name = "StartConfigure"
        Me.StartConfigure.Size = New System.Drawing.Size(237, 74)
        Me.StartConfigure.TabIndex = 81
        Me.StartConfigure.TabStop = False
        '
        'StopConfigure
        '
        Me.StopConfigure.Controls.Add(Me.Label1)
        Me.StopConfigure.Controls.Add(Me.cboStopDegrees)
        Me.StopConfigure.Controls.Add(Me.Label4)
        Me.StopConfigure.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.StopConfigure.Location = New System.Drawing.Point(19, 123)
        Me.StopConfigure.Name = "StopConfigure"
        Me.StopConfigure.Size = New System.Drawing.Size(237, 74)
        Me.StopConfigure.TabIndex = 82
        Me.StopConfigure.TabStop = False
        '
        'StepConfigure
        '
        Me.StepConfigure.Controls.Add(Me.Label2)
        Me.StepConfigure.Controls.Add(Me.cboStepDegrees)
        Me.StepConfigure.Controls.Add(Me.Label5)
        Me.StepConfigure.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.StepConfigure.Location = New System.Drawing.Point(19, 218)
        Me.StepConfigure.Name = "StepConfigure"
        Me.StepConfigure.Size = New System.Drawing.Size(237, 74)
        Me.StepConfigure.TabIndex = 83
        Me.StepConfigure.TabStop = False
        '
        'Configure
        '
        Me.Configure.Controls.Add(Me.StartConfigure)
        Me.Configure.Controls.Add(Me.cmdOKConfigure)
        Me.Configure.Controls.Add(Me.StepConfigure)
        Me.Configure.Controls.Add(Me.StopConfigure)
        Me.Configure.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Configure.Location = New System.Drawing.Point(12, 12)
        Me.Configure.Name = "Configure"
        Me.Configure.Size = New System.Drawing.Size(284, 397)
        Me.Configure.TabIndex = 84
        Me.Configure.TabStop = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(9, 412)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(186, 17)
        Me.Label6.TabIndex = 85
        Me.Label6.Text = "You could change only step!"
        '
        'ChooseStep
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(326, 447)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Configure)
        Me.Name = "ChooseStep"
        Me.Text = "Configure"
        Me.StartConfigure.ResumeLayout(False)
        Me.StartConfigure.PerformLayout()
        Me.StopConfigure.ResumeLayout(False)
        Me.StopConfigure.PerformLayout()
        Me.StepConfigure.ResumeLayout(False)
        Me.StepConfigure.PerformLayout()
        Me.Configure.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cboStartDegrees As System.Windows.Forms.ComboBox
    Friend WithEvents cboStopDegrees As System.Windows.Forms.ComboBox
    Friend WithEvents cboStepDegrees As System.Windows.Forms.ComboBox
    Friend WithEvents cmdOKConfigure As System.Windows.Forms.Button
    Friend WithEvents StartConfigure As System.Windows.Forms.GroupBox
    Friend WithEvents StopConfigure As System.Windows.Forms.GroupBox
    Friend WithEvents StepConfigure As System.Windows.Forms.GroupBox
    Friend WithEvents Configure As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
End Class
