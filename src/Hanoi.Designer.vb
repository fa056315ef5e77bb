<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Hanoi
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
        Me.btnBegin = New System.Windows.Forms.Button
        Me.nudDisks = New System.Windows.Forms.NumericUpDown
        Me.lblDisks = New System.Windows.Forms.Label
        Me.lblDelay = New System.Windows.Forms.Label
        Me.nudDelay = New System.Windows.Forms.NumericUpDown
        Me.btnStep = New System.Windows.Forms.Button
        Me.btnContinue = New System.Windows.Forms.Button
        Me.lblTime = New System.Windows.Forms.Label
        Me.btnSound = New System.Windows.Forms.Button
        Me.btnFit = New System.Windows.Forms.Button
        Me.btnAbout = New System.Windows.Forms.Button
        CType(Me.nudDisks, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudDelay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnBegin
        '
        Me.btnBegin.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBegin.Location = New System.Drawing.Point(638, 5)
        Me.btnBegin.Name = "btnBegin"
        Me.btnBegin.Size = New System.Drawing.Size(75, 23)
        Me.btnBegin.TabIndex = 0
        Me.btnBegin.Text = "Begin"
        Me.btnBegin.UseVisualStyleBackColor = True
        '
        'nudDisks
        '
        Me.nudDisks.Location = New System.Drawing.Point(0, 17)
        Me.nudDisks.Maximum = New Decimal(New Integer() {64, 0, 0, 0})
        Me.nudDisks.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudDisks.Name = "nudDisks"
        Me.nudDisks.Size = New System.Drawing.Size(85, 20)
        Me.nudDisks.TabIndex = 1
        Me.nudDisks.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudDisks.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'lblDisks
        '
        Me.lblDisks.AutoSize = True
        Me.lblDisks.Location = New System.Drawing.Point(0, 0)
        Me.lblDisks.Name = "lblDisks"
        Me.lblDisks.Size = New System.Drawing.Size(85, 13)
        Me.lblDisks.TabIndex = 2
        Me.lblDisks.Text = "Number of Disks"
        '
        'lblDelay
        '
        Me.lblDelay.AutoSize = True
        Me.lblDelay.Location = New System.Drawing.Point(0, 53)
        Me.lblDelay.Name = "lblDelay"
        Me.lblDelay.Size = New System.Drawing.Size(83, 13)
        Me.lblDelay.TabIndex = 3
        Me.lblDelay.Text = "Delay (seconds)"
        '
        'nudDelay
        '
        Me.nudDelay.DecimalPlaces = 1
        Me.nudDelay.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.nudDelay.Location = New System.Drawing.Point(3, 69)
        Me.nudDelay.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nudDelay.Name = "nudDelay"
        Me.nudDelay.Size = New System.Drawing.Size(76, 20)
        Me.nudDelay.TabIndex = 4
        Me.nudDelay.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.nudDelay.Value = New Decimal(New Integer() {2, 0, 0, 65536})
        '
        'btnStep
        '
        Me.btnStep.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnStep.Location = New System.Drawing.Point(638, 35)
        Me.btnStep.Name = "btnStep"
        Me.btnStep.Size = New System.Drawing.Size(75, 23)
        Me.btnStep.TabIndex = 5
        Me.btnStep.Text = "Step"
        Me.btnStep.UseVisualStyleBackColor = True
        '
        'btnContinue
        '
        Me.btnContinue.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnContinue.Enabled = False
        Me.btnContinue.Location = New System.Drawing.Point(638, 65)
        Me.btnContinue.Name = "btnContinue"
        Me.btnContinue.Size = New System.Drawing.Size(75, 23)
        Me.btnContinue.TabIndex = 6
        Me.btnContinue.Text = "Continue"
        Me.btnContinue.UseVisualStyleBackColor = True
        '
        'lblTime
        '
        Me.lblTime.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblTime.AutoSize = True
        Me.lblTime.Location = New System.Drawing.Point(12, 351)
        Me.lblTime.Name = "lblTime"
        Me.lblTime.Size = New System.Drawing.Size(30, 13)
        Me.lblTime.TabIndex = 7
        Me.lblTime.Text = "Time"
        '
        'btnSound
        '
        Me.btnSound.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSound.Location = New System.Drawing.Point(535, 343)
        Me.btnSound.Name = "btnSound"
        Me.btnSound.Size = New System.Drawing.Size(75, 23)
        Me.btnSound.TabIndex = 8
        Me.btnSound.Text = "Sound On"
        Me.btnSound.UseVisualStyleBackColor = True
        '
        'btnFit
        '
        Me.btnFit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFit.Location = New System.Drawing.Point(622, 341)
        Me.btnFit.Name = "btnFit"
        Me.btnFit.Size = New System.Drawing.Size(91, 23)
        Me.btnFit.TabIndex = 9
        Me.btnFit.Text = "Fit To Screen"
        Me.btnFit.UseVisualStyleBackColor = True
        '
        'btnAbout
        '
        Me.btnAbout.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAbout.Location = New System.Drawing.Point(449, 343)
        Me.btnAbout.Name = "btnAbout"
        Me.btnAbout.Size = New System.Drawing.Size(75, 23)
        Me.btnAbout.TabIndex = 10
        Me.btnAbout.Text = "About"
        Me.btnAbout.UseVisualStyleBackColor = True
        '
        'Hanoi
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.ClientSize = New System.Drawing.Size(715, 373)
        Me.Controls.Add(Me.btnAbout)
        Me.Controls.Add(Me.btnFit)
        Me.Controls.Add(Me.btnSound)
        Me.Controls.Add(Me.lblTime)
        Me.Controls.Add(Me.btnContinue)
        Me.Controls.Add(Me.btnStep)
        Me.Controls.Add(Me.nudDelay)
        Me.Controls.Add(Me.lblDelay)
        Me.Controls.Add(Me.lblDisks)
        Me.Controls.Add(Me.nudDisks)
        Me.Controls.Add(Me.btnBegin)
        Me.Name = "Hanoi"
        Me.Text = "The Towers of Hanoi"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.nudDisks, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudDelay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnBegin As System.Windows.Forms.Button
    Friend WithEvents nudDisks As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblDisks As System.Windows.Forms.Label
    Friend WithEvents lblDelay As System.Windows.Forms.Label
    Friend WithEvents nudDelay As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnStep As System.Windows.Forms.Button
    Friend WithEvents btnContinue As System.Windows.Forms.Button
    Friend WithEvents lblTime As System.Windows.Forms.Label
    Friend WithEvents btnSound As System.Windows.Forms.Button
    Friend WithEvents btnFit As System.Windows.Forms.Button
    Friend WithEvents btnAbout As System.Windows.Forms.Button

End Class
