<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormAnalytics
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormAnalytics))
        Me.CBDangerousGoods = New System.Windows.Forms.CheckBox()
        Me.GBiSpeed = New System.Windows.Forms.GroupBox()
        Me.PaneliSpeed = New System.Windows.Forms.Panel()
        Me.TBiSpeedCalibration = New System.Windows.Forms.TextBox()
        Me.ButtonPasteCalibration = New System.Windows.Forms.Button()
        Me.CBEnableSpeed = New System.Windows.Forms.CheckBox()
        Me.ButtonClearCalibration = New System.Windows.Forms.Button()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TBiSpeedCorrectionFactor = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.GBBVehicleDirection = New System.Windows.Forms.GroupBox()
        Me.CBVehiclesUnknownDirection = New System.Windows.Forms.CheckBox()
        Me.CBVehiclesApproaching = New System.Windows.Forms.CheckBox()
        Me.CBVehicleMovingAway = New System.Windows.Forms.CheckBox()
        Me.GBiSpeed.SuspendLayout()
        Me.PaneliSpeed.SuspendLayout()
        Me.GBBVehicleDirection.SuspendLayout()
        Me.SuspendLayout()
        '
        'CBDangerousGoods
        '
        Me.CBDangerousGoods.AutoSize = True
        Me.CBDangerousGoods.BackColor = System.Drawing.Color.Transparent
        Me.CBDangerousGoods.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBDangerousGoods.ForeColor = System.Drawing.Color.FromArgb(CType(CType(170, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.CBDangerousGoods.Location = New System.Drawing.Point(15, 26)
        Me.CBDangerousGoods.Name = "CBDangerousGoods"
        Me.CBDangerousGoods.Size = New System.Drawing.Size(156, 19)
        Me.CBDangerousGoods.TabIndex = 64
        Me.CBDangerousGoods.Text = "Dangerous Goods (ADR)"
        Me.CBDangerousGoods.UseVisualStyleBackColor = False
        '
        'GBiSpeed
        '
        Me.GBiSpeed.BackColor = System.Drawing.Color.Transparent
        Me.GBiSpeed.Controls.Add(Me.PaneliSpeed)
        Me.GBiSpeed.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GBiSpeed.ForeColor = System.Drawing.Color.FromArgb(CType(CType(187, Byte), Integer), CType(CType(187, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.GBiSpeed.Location = New System.Drawing.Point(15, 134)
        Me.GBiSpeed.Name = "GBiSpeed"
        Me.GBiSpeed.Size = New System.Drawing.Size(603, 242)
        Me.GBiSpeed.TabIndex = 72
        Me.GBiSpeed.TabStop = False
        Me.GBiSpeed.Text = "Instant Speed Calculation (iSpeed)"
        '
        'PaneliSpeed
        '
        Me.PaneliSpeed.BackColor = System.Drawing.Color.Transparent
        Me.PaneliSpeed.Controls.Add(Me.TBiSpeedCalibration)
        Me.PaneliSpeed.Controls.Add(Me.ButtonPasteCalibration)
        Me.PaneliSpeed.Controls.Add(Me.CBEnableSpeed)
        Me.PaneliSpeed.Controls.Add(Me.ButtonClearCalibration)
        Me.PaneliSpeed.Controls.Add(Me.Label13)
        Me.PaneliSpeed.Controls.Add(Me.TBiSpeedCorrectionFactor)
        Me.PaneliSpeed.Controls.Add(Me.Label3)
        Me.PaneliSpeed.Location = New System.Drawing.Point(6, 29)
        Me.PaneliSpeed.Name = "PaneliSpeed"
        Me.PaneliSpeed.Size = New System.Drawing.Size(578, 207)
        Me.PaneliSpeed.TabIndex = 78
        '
        'TBiSpeedCalibration
        '
        Me.TBiSpeedCalibration.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.TBiSpeedCalibration.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TBiSpeedCalibration.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBiSpeedCalibration.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.TBiSpeedCalibration.Location = New System.Drawing.Point(12, 31)
        Me.TBiSpeedCalibration.Multiline = True
        Me.TBiSpeedCalibration.Name = "TBiSpeedCalibration"
        Me.TBiSpeedCalibration.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TBiSpeedCalibration.Size = New System.Drawing.Size(559, 121)
        Me.TBiSpeedCalibration.TabIndex = 73
        Me.TBiSpeedCalibration.Text = resources.GetString("TBiSpeedCalibration.Text")
        '
        'ButtonPasteCalibration
        '
        Me.ButtonPasteCalibration.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonPasteCalibration.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonPasteCalibration.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonPasteCalibration.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonPasteCalibration.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonPasteCalibration.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonPasteCalibration.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.ButtonPasteCalibration.Location = New System.Drawing.Point(442, 163)
        Me.ButtonPasteCalibration.Name = "ButtonPasteCalibration"
        Me.ButtonPasteCalibration.Size = New System.Drawing.Size(60, 26)
        Me.ButtonPasteCalibration.TabIndex = 74
        Me.ButtonPasteCalibration.Text = "Paste"
        Me.ButtonPasteCalibration.UseVisualStyleBackColor = False
        '
        'CBEnableSpeed
        '
        Me.CBEnableSpeed.AutoSize = True
        Me.CBEnableSpeed.BackColor = System.Drawing.Color.Transparent
        Me.CBEnableSpeed.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBEnableSpeed.ForeColor = System.Drawing.Color.FromArgb(CType(CType(170, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.CBEnableSpeed.Location = New System.Drawing.Point(-233, -14)
        Me.CBEnableSpeed.Name = "CBEnableSpeed"
        Me.CBEnableSpeed.Size = New System.Drawing.Size(63, 19)
        Me.CBEnableSpeed.TabIndex = 72
        Me.CBEnableSpeed.Text = "Enable"
        Me.CBEnableSpeed.UseVisualStyleBackColor = False
        '
        'ButtonClearCalibration
        '
        Me.ButtonClearCalibration.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonClearCalibration.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonClearCalibration.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonClearCalibration.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonClearCalibration.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonClearCalibration.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonClearCalibration.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.ButtonClearCalibration.Location = New System.Drawing.Point(508, 163)
        Me.ButtonClearCalibration.Name = "ButtonClearCalibration"
        Me.ButtonClearCalibration.Size = New System.Drawing.Size(60, 26)
        Me.ButtonClearCalibration.TabIndex = 75
        Me.ButtonClearCalibration.Text = "Reset"
        Me.ButtonClearCalibration.UseVisualStyleBackColor = False
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(170, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(12, 160)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(102, 15)
        Me.Label13.TabIndex = 77
        Me.Label13.Text = "Correction Factor"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TBiSpeedCorrectionFactor
        '
        Me.TBiSpeedCorrectionFactor.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.TBiSpeedCorrectionFactor.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBiSpeedCorrectionFactor.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBiSpeedCorrectionFactor.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.TBiSpeedCorrectionFactor.Location = New System.Drawing.Point(120, 160)
        Me.TBiSpeedCorrectionFactor.Name = "TBiSpeedCorrectionFactor"
        Me.TBiSpeedCorrectionFactor.Size = New System.Drawing.Size(78, 16)
        Me.TBiSpeedCorrectionFactor.TabIndex = 76
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(170, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(12, 7)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(108, 15)
        Me.Label3.TabIndex = 77
        Me.Label3.Text = "Calibration Values"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ButtonCancel
        '
        Me.ButtonCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonCancel.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonCancel.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(125, Byte), Integer), CType(CType(197, Byte), Integer))
        Me.ButtonCancel.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonCancel.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonCancel.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonCancel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(17, Byte), Integer), CType(CType(17, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.ButtonCancel.Image = Global.DalbeTra.My.Resources.Resources.no32
        Me.ButtonCancel.Location = New System.Drawing.Point(627, 335)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(80, 42)
        Me.ButtonCancel.TabIndex = 75
        Me.ButtonCancel.UseVisualStyleBackColor = False
        '
        'ButtonOk
        '
        Me.ButtonOk.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonOk.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonOk.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(125, Byte), Integer), CType(CType(197, Byte), Integer))
        Me.ButtonOk.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonOk.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonOk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonOk.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonOk.ForeColor = System.Drawing.Color.FromArgb(CType(CType(17, Byte), Integer), CType(CType(17, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.ButtonOk.Image = Global.DalbeTra.My.Resources.Resources.yes32
        Me.ButtonOk.Location = New System.Drawing.Point(627, 282)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(80, 42)
        Me.ButtonOk.TabIndex = 74
        Me.ButtonOk.UseMnemonic = False
        Me.ButtonOk.UseVisualStyleBackColor = False
        '
        'GBBVehicleDirection
        '
        Me.GBBVehicleDirection.BackColor = System.Drawing.Color.Transparent
        Me.GBBVehicleDirection.Controls.Add(Me.CBVehiclesUnknownDirection)
        Me.GBBVehicleDirection.Controls.Add(Me.CBVehiclesApproaching)
        Me.GBBVehicleDirection.Controls.Add(Me.CBVehicleMovingAway)
        Me.GBBVehicleDirection.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GBBVehicleDirection.ForeColor = System.Drawing.Color.FromArgb(CType(CType(187, Byte), Integer), CType(CType(187, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.GBBVehicleDirection.Location = New System.Drawing.Point(15, 58)
        Me.GBBVehicleDirection.Name = "GBBVehicleDirection"
        Me.GBBVehicleDirection.Size = New System.Drawing.Size(603, 70)
        Me.GBBVehicleDirection.TabIndex = 73
        Me.GBBVehicleDirection.TabStop = False
        Me.GBBVehicleDirection.Text = "Filter by Vehicle Direction"
        '
        'CBVehiclesUnknownDirection
        '
        Me.CBVehiclesUnknownDirection.AutoSize = True
        Me.CBVehiclesUnknownDirection.BackColor = System.Drawing.Color.Transparent
        Me.CBVehiclesUnknownDirection.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBVehiclesUnknownDirection.ForeColor = System.Drawing.Color.FromArgb(CType(CType(170, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.CBVehiclesUnknownDirection.Location = New System.Drawing.Point(233, 35)
        Me.CBVehiclesUnknownDirection.Name = "CBVehiclesUnknownDirection"
        Me.CBVehiclesUnknownDirection.Size = New System.Drawing.Size(77, 19)
        Me.CBVehiclesUnknownDirection.TabIndex = 72
        Me.CBVehiclesUnknownDirection.Text = "Unknown"
        Me.CBVehiclesUnknownDirection.UseVisualStyleBackColor = False
        '
        'CBVehiclesApproaching
        '
        Me.CBVehiclesApproaching.AutoSize = True
        Me.CBVehiclesApproaching.BackColor = System.Drawing.Color.Transparent
        Me.CBVehiclesApproaching.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBVehiclesApproaching.ForeColor = System.Drawing.Color.FromArgb(CType(CType(170, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.CBVehiclesApproaching.Location = New System.Drawing.Point(124, 35)
        Me.CBVehiclesApproaching.Name = "CBVehiclesApproaching"
        Me.CBVehiclesApproaching.Size = New System.Drawing.Size(96, 19)
        Me.CBVehiclesApproaching.TabIndex = 72
        Me.CBVehiclesApproaching.Text = "Approaching"
        Me.CBVehiclesApproaching.UseVisualStyleBackColor = False
        '
        'CBVehicleMovingAway
        '
        Me.CBVehicleMovingAway.AutoSize = True
        Me.CBVehicleMovingAway.BackColor = System.Drawing.Color.Transparent
        Me.CBVehicleMovingAway.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBVehicleMovingAway.ForeColor = System.Drawing.Color.FromArgb(CType(CType(170, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.CBVehicleMovingAway.Location = New System.Drawing.Point(19, 35)
        Me.CBVehicleMovingAway.Name = "CBVehicleMovingAway"
        Me.CBVehicleMovingAway.Size = New System.Drawing.Size(99, 19)
        Me.CBVehicleMovingAway.TabIndex = 72
        Me.CBVehicleMovingAway.Text = "Moving away"
        Me.CBVehicleMovingAway.UseVisualStyleBackColor = False
        '
        'FormAnalytics
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(719, 389)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.GBBVehicleDirection)
        Me.Controls.Add(Me.GBiSpeed)
        Me.Controls.Add(Me.CBDangerousGoods)
        Me.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FormAnalytics"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Other analytics"
        Me.GBiSpeed.ResumeLayout(False)
        Me.PaneliSpeed.ResumeLayout(False)
        Me.PaneliSpeed.PerformLayout()
        Me.GBBVehicleDirection.ResumeLayout(False)
        Me.GBBVehicleDirection.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CBDangerousGoods As CheckBox
    Friend WithEvents GBiSpeed As GroupBox
    Friend WithEvents ButtonPasteCalibration As Button
    Friend WithEvents ButtonClearCalibration As Button
    Friend WithEvents TBiSpeedCorrectionFactor As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents CBEnableSpeed As CheckBox
    Friend WithEvents TBiSpeedCalibration As TextBox
    Friend WithEvents ButtonCancel As Button
    Friend WithEvents ButtonOk As Button
    Friend WithEvents GBBVehicleDirection As GroupBox
    Friend WithEvents CBVehiclesUnknownDirection As CheckBox
    Friend WithEvents CBVehiclesApproaching As CheckBox
    Friend WithEvents CBVehicleMovingAway As CheckBox
    Friend WithEvents PaneliSpeed As Panel
End Class
