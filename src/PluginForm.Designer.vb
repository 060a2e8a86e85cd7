<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PluginForm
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

        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PluginForm))
        Me.tmrHide = New System.Windows.Forms.Timer(Me.components)
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.lbRow4 = New System.Windows.Forms.Label
        Me.lbRow3 = New System.Windows.Forms.Label
        Me.lbRow2 = New System.Windows.Forms.Label
        Me.lbRow1 = New System.Windows.Forms.Label
        Me.lbRow0 = New System.Windows.Forms.Label
        Me.gbLEDMode = New System.Windows.Forms.GroupBox
        Me.rbNormal = New System.Windows.Forms.RadioButton
        Me.rbFlash = New System.Windows.Forms.RadioButton
        Me.rbAllOff = New System.Windows.Forms.RadioButton
        Me.rbAllOn = New System.Windows.Forms.RadioButton
        Me.btnHide = New System.Windows.Forms.Button
        Me.btnConfig = New System.Windows.Forms.Button
        Me.cbAutoHide = New System.Windows.Forms.CheckBox
        Me.ttLED = New System.Windows.Forms.ToolTip(Me.components)
        Me.tmrI2C = New System.Windows.Forms.Timer(Me.components)
        Me.gbLEDMode.SuspendLayout()
        Me.SuspendLayout()
        '
        'tmrHide
        '
        Me.tmrHide.Interval = 2000
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(12, 145)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox1.Size = New System.Drawing.Size(212, 82)
        Me.TextBox1.TabIndex = 5
        '
        'lbRow4
        '
        Me.lbRow4.AutoSize = True
        Me.lbRow4.Location = New System.Drawing.Point(12, 116)
        Me.lbRow4.Name = "lbRow4"
        Me.lbRow4.Size = New System.Drawing.Size(36, 13)
        Me.lbRow4.TabIndex = 51
        Me.lbRow4.Text = "Line 4"
        '
        'lbRow3
        '
        Me.lbRow3.AutoSize = True
        Me.lbRow3.Location = New System.Drawing.Point(12, 90)
        Me.lbRow3.Name = "lbRow3"
        Me.lbRow3.Size = New System.Drawing.Size(36, 13)
        Me.lbRow3.TabIndex = 50
        Me.lbRow3.Text = "Line 3"
        '
        'lbRow2
        '
        Me.lbRow2.AutoSize = True
        Me.lbRow2.Location = New System.Drawing.Point(12, 64)
        Me.lbRow2.Name = "lbRow2"
        Me.lbRow2.Size = New System.Drawing.Size(36, 13)
        Me.lbRow2.TabIndex = 49
        Me.lbRow2.Text = "Line 2"
        '
        'lbRow1
        '
        Me.lbRow1.AutoSize = True
        Me.lbRow1.Location = New System.Drawing.Point(12, 38)
        Me.lbRow1.Name = "lbRow1"
        Me.lbRow1.Size = New System.Drawing.Size(36, 13)
        Me.lbRow1.TabIndex = 48
        Me.lbRow1.Text = "Line 1"
        '
        'lbRow0
        '
        Me.lbRow0.AutoSize = True
        Me.lbRow0.Location = New System.Drawing.Point(12, 12)
        Me.lbRow0.Name = "lbRow0"
        Me.lbRow0.Size = New System.Drawing.Size(36, 13)
        Me.lbRow0.TabIndex = 47
        Me.lbRow0.Text = "Line 0"
        '
        'gbLEDMode
        '
        Me.gbLEDMode.Controls.Add(Me.rbNormal)
        Me.gbLEDMode.Controls.Add(Me.rbFlash)
        Me.gbLEDMode.Controls.Add(Me.rbAllOff)
        Me.gbLEDMode.Controls.Add(Me.rbAllOn)
        Me.gbLEDMode.Enabled = False
        Me.gbLEDMode.Location = New System.Drawing.Point(12, 233)
        Me.gbLEDMode.Name = "gbLEDMode"
        Me.gbLEDMode.Size = New System.Drawing.Size(212, 72)
        Me.gbLEDMode.TabIndex = 61
        Me.gbLEDMode.TabStop = False
        Me.gbLEDMode.Text = "Mode"
        '
        'rbNormal
        '
        Me.rbNormal.AutoSize = True
        Me.rbNormal.Checked = True
        Me.rbNormal.Location = New System.Drawing.Point(108, 42)
        Me.rbNormal.Name = "rbNormal"
        Me.rbNormal.Size = New System.Drawing.Size(58, 17)
        Me.rbNormal.TabIndex = 3
        Me.rbNormal.TabStop = True
        Me.rbNormal.Text = "Normal"
        Me.rbNormal.UseVisualStyleBackColor = True
        '
        'rbFlash
        '
        Me.rbFlash.AutoSize = True
        Me.rbFlash.Location = New System.Drawing.Point(108, 19)
        Me.rbFlash.Name = "rbFlash"
        Me.rbFlash.Size = New System.Drawing.Size(78, 17)
        Me.rbFlash.TabIndex = 2
        Me.rbFlash.Text = "Flash cycle"
        Me.rbFlash.UseVisualStyleBackColor = True
        '
        'rbAllOff
        '
        Me.rbAllOff.AutoSize = True
        Me.rbAllOff.Location = New System.Drawing.Point(32, 42)
        Me.rbAllOff.Name = "rbAllOff"
        Me.rbAllOff.Size = New System.Drawing.Size(59, 17)
        Me.rbAllOff.TabIndex = 1
        Me.rbAllOff.Text = "All OFF"
        Me.rbAllOff.UseVisualStyleBackColor = True
        '
        'rbAllOn
        '
        Me.rbAllOn.AutoSize = True
        Me.rbAllOn.Location = New System.Drawing.Point(32, 19)
        Me.rbAllOn.Name = "rbAllOn"
        Me.rbAllOn.Size = New System.Drawing.Size(55, 17)
        Me.rbAllOn.TabIndex = 0
        Me.rbAllOn.Text = "All ON"
        Me.rbAllOn.UseVisualStyleBackColor = True
        '
        'btnHide
        '
        Me.btnHide.Enabled = False
        Me.btnHide.Location = New System.Drawing.Point(160, 311)
        Me.btnHide.Name = "btnHide"
        Me.btnHide.Size = New System.Drawing.Size(65, 23)
        Me.btnHide.TabIndex = 62
        Me.btnHide.Text = "Hide"
        Me.btnHide.UseVisualStyleBackColor = True
        '
        'btnConfig
        '
        Me.btnConfig.Enabled = False
        Me.btnConfig.Location = New System.Drawing.Point(89, 311)
        Me.btnConfig.Name = "btnConfig"
        Me.btnConfig.Size = New System.Drawing.Size(65, 23)
        Me.btnConfig.TabIndex = 64
        Me.btnConfig.Text = "Configure"
        Me.btnConfig.UseVisualStyleBackColor = True
        '
        'cbAutoHide
        '
        Me.cbAutoHide.AutoSize = True
        Me.cbAutoHide.Enabled = False
        Me.cbAutoHide.Location = New System.Drawing.Point(12, 315)
        Me.cbAutoHide.Name = "cbAutoHide"
        Me.cbAutoHide.Size = New System.Drawing.Size(70, 17)
        Me.cbAutoHide.TabIndex = 65
        Me.cbAutoHide.Text = "AutoHide"
        Me.cbAutoHide.UseVisualStyleBackColor = True
        '
        'ttLED
        '
        Me.ttLED.AutoPopDelay = 15000
        Me.ttLED.InitialDelay = 500
        Me.ttLED.ReshowDelay = 100
        '
        'tmrI2C
        '
        '
        'PluginForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(236, 347)
        Me.Controls.Add(Me.cbAutoHide)
        Me.Controls.Add(Me.btnConfig)
        Me.Controls.Add(Me.btnHide)
        Me.Controls.Add(Me.gbLEDMode)
        Me.Controls.Add(Me.lbRow4)
        Me.Controls.Add(Me.lbRow3)
        Me.Controls.Add(Me.lbRow2)
        Me.Controls.Add(Me.lbRow1)
        Me.Controls.Add(Me.lbRow0)
        Me.Controls.Add(Me.TextBox1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "PluginForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "USB LED panel"
        Me.TopMost = True
        Me.gbLEDMode.ResumeLayout(False)
        Me.gbLEDMode.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tmrHide As System.Windows.Forms.Timer
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents lbRow4 As System.Windows.Forms.Label
    Friend WithEvents lbRow3 As System.Windows.Forms.Label
    Friend WithEvents lbRow2 As System.Windows.Forms.Label
    Friend WithEvents lbRow1 As System.Windows.Forms.Label
    Friend WithEvents lbRow0 As System.Windows.Forms.Label
    Friend WithEvents gbLEDMode As System.Windows.Forms.GroupBox
    Friend WithEvents rbNormal As System.Windows.Forms.RadioButton
    Friend WithEvents rbFlash As System.Windows.Forms.RadioButton
    Friend WithEvents rbAllOff As System.Windows.Forms.RadioButton
    Friend WithEvents rbAllOn As System.Windows.Forms.RadioButton
    Friend WithEvents btnHide As System.Windows.Forms.Button
    Friend WithEvents btnConfig As System.Windows.Forms.Button
    Friend WithEvents cbAutoHide As System.Windows.Forms.CheckBox
    Friend WithEvents ttLED As System.Windows.Forms.ToolTip
    Friend WithEvents tmrI2C As System.Windows.Forms.Timer
End Class
