<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormConfig
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.LBConfigurationFiles = New System.Windows.Forms.ListBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.ButtonAddFiles = New System.Windows.Forms.Button()
        Me.ButtonRemoveFiles = New System.Windows.Forms.Button()
        Me.CBGroupsId = New System.Windows.Forms.ComboBox()
        Me.LBGroupFiles = New System.Windows.Forms.ListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ButtonAddGroup = New System.Windows.Forms.Button()
        Me.ButtonRemoveGroup = New System.Windows.Forms.Button()
        Me.ButtonAddFileToGroup = New System.Windows.Forms.Button()
        Me.ButtonRemoveFileFromGroup = New System.Windows.Forms.Button()
        Me.CBAutoStart = New System.Windows.Forms.CheckBox()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.ButtonAutoGroup = New System.Windows.Forms.Button()
        Me.ToolTipSetup = New System.Windows.Forms.ToolTip(Me.components)
        Me.ButtonLite = New System.Windows.Forms.Button()
        Me.CBBeep = New System.Windows.Forms.CheckBox()
        Me.CBDisplayFPS = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CBHidden = New System.Windows.Forms.CheckBox()
        Me.CBVideoReconnect = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'LBConfigurationFiles
        '
        Me.LBConfigurationFiles.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LBConfigurationFiles.ForeColor = System.Drawing.Color.FromArgb(CType(CType(17, Byte), Integer), CType(CType(17, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.LBConfigurationFiles.FormattingEnabled = True
        Me.LBConfigurationFiles.ItemHeight = 24
        Me.LBConfigurationFiles.Location = New System.Drawing.Point(11, 44)
        Me.LBConfigurationFiles.Margin = New System.Windows.Forms.Padding(4)
        Me.LBConfigurationFiles.Name = "LBConfigurationFiles"
        Me.LBConfigurationFiles.ScrollAlwaysVisible = True
        Me.LBConfigurationFiles.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.LBConfigurationFiles.Size = New System.Drawing.Size(319, 316)
        Me.LBConfigurationFiles.TabIndex = 0
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.Black
        Me.Label12.Location = New System.Drawing.Point(11, 11)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(319, 30)
        Me.Label12.TabIndex = 3
        Me.Label12.Text = "EvroNor Plates ALPR Configuration Files"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ButtonAddFiles
        '
        Me.ButtonAddFiles.BackColor = System.Drawing.Color.Transparent
        Me.ButtonAddFiles.FlatAppearance.BorderColor = System.Drawing.Color.DarkSlateBlue
        Me.ButtonAddFiles.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Red
        Me.ButtonAddFiles.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SteelBlue
        Me.ButtonAddFiles.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonAddFiles.Font = New System.Drawing.Font("Arial Rounded MT Bold", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonAddFiles.ForeColor = System.Drawing.Color.Black
        Me.ButtonAddFiles.Image = My.Resources.Resources.Add
        Me.ButtonAddFiles.Location = New System.Drawing.Point(339, 44)
        Me.ButtonAddFiles.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonAddFiles.Name = "ButtonAddFiles"
        Me.ButtonAddFiles.Size = New System.Drawing.Size(75, 57)
        Me.ButtonAddFiles.TabIndex = 14
        Me.ToolTipSetup.SetToolTip(Me.ButtonAddFiles, "Add EvroNor Plates ALPR configuration files (TXT file)")
        Me.ButtonAddFiles.UseVisualStyleBackColor = False
        '
        'ButtonRemoveFiles
        '
        Me.ButtonRemoveFiles.BackColor = System.Drawing.Color.Transparent
        Me.ButtonRemoveFiles.FlatAppearance.BorderColor = System.Drawing.Color.DarkSlateBlue
        Me.ButtonRemoveFiles.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Red
        Me.ButtonRemoveFiles.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SteelBlue
        Me.ButtonRemoveFiles.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonRemoveFiles.Font = New System.Drawing.Font("Arial Rounded MT Bold", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonRemoveFiles.ForeColor = System.Drawing.Color.Black
        Me.ButtonRemoveFiles.Image = My.Resources.Resources.Delete
        Me.ButtonRemoveFiles.Location = New System.Drawing.Point(339, 108)
        Me.ButtonRemoveFiles.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonRemoveFiles.Name = "ButtonRemoveFiles"
        Me.ButtonRemoveFiles.Size = New System.Drawing.Size(75, 57)
        Me.ButtonRemoveFiles.TabIndex = 14
        Me.ToolTipSetup.SetToolTip(Me.ButtonRemoveFiles, "Remove EvroNor Plates ALPR configuration file")
        Me.ButtonRemoveFiles.UseVisualStyleBackColor = False
        '
        'CBGroupsId
        '
        Me.CBGroupsId.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBGroupsId.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBGroupsId.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBGroupsId.ForeColor = System.Drawing.SystemColors.Window
        Me.CBGroupsId.FormattingEnabled = True
        Me.CBGroupsId.Location = New System.Drawing.Point(564, 44)
        Me.CBGroupsId.Margin = New System.Windows.Forms.Padding(4)
        Me.CBGroupsId.Name = "CBGroupsId"
        Me.CBGroupsId.Size = New System.Drawing.Size(319, 32)
        Me.CBGroupsId.TabIndex = 15
        '
        'LBGroupFiles
        '
        Me.LBGroupFiles.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LBGroupFiles.ForeColor = System.Drawing.Color.FromArgb(CType(CType(17, Byte), Integer), CType(CType(17, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.LBGroupFiles.FormattingEnabled = True
        Me.LBGroupFiles.ItemHeight = 24
        Me.LBGroupFiles.Location = New System.Drawing.Point(564, 91)
        Me.LBGroupFiles.Margin = New System.Windows.Forms.Padding(4)
        Me.LBGroupFiles.Name = "LBGroupFiles"
        Me.LBGroupFiles.ScrollAlwaysVisible = True
        Me.LBGroupFiles.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.LBGroupFiles.Size = New System.Drawing.Size(319, 268)
        Me.LBGroupFiles.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(559, 11)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(260, 30)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Camera Groups"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ButtonAddGroup
        '
        Me.ButtonAddGroup.BackColor = System.Drawing.Color.Transparent
        Me.ButtonAddGroup.FlatAppearance.BorderColor = System.Drawing.Color.DarkSlateBlue
        Me.ButtonAddGroup.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Red
        Me.ButtonAddGroup.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SteelBlue
        Me.ButtonAddGroup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonAddGroup.Font = New System.Drawing.Font("Arial Rounded MT Bold", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonAddGroup.ForeColor = System.Drawing.Color.Black
        Me.ButtonAddGroup.Image = My.Resources.Resources.Add
        Me.ButtonAddGroup.Location = New System.Drawing.Point(892, 44)
        Me.ButtonAddGroup.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonAddGroup.Name = "ButtonAddGroup"
        Me.ButtonAddGroup.Size = New System.Drawing.Size(75, 57)
        Me.ButtonAddGroup.TabIndex = 14
        Me.ToolTipSetup.SetToolTip(Me.ButtonAddGroup, "Add new group of EvroNor Plates ALPR files")
        Me.ButtonAddGroup.UseVisualStyleBackColor = False
        '
        'ButtonRemoveGroup
        '
        Me.ButtonRemoveGroup.BackColor = System.Drawing.Color.Transparent
        Me.ButtonRemoveGroup.FlatAppearance.BorderColor = System.Drawing.Color.DarkSlateBlue
        Me.ButtonRemoveGroup.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Red
        Me.ButtonRemoveGroup.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SteelBlue
        Me.ButtonRemoveGroup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonRemoveGroup.Font = New System.Drawing.Font("Arial Rounded MT Bold", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonRemoveGroup.ForeColor = System.Drawing.Color.Black
        Me.ButtonRemoveGroup.Image = My.Resources.Resources.Delete
        Me.ButtonRemoveGroup.Location = New System.Drawing.Point(892, 108)
        Me.ButtonRemoveGroup.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonRemoveGroup.Name = "ButtonRemoveGroup"
        Me.ButtonRemoveGroup.Size = New System.Drawing.Size(75, 57)
        Me.ButtonRemoveGroup.TabIndex = 14
        Me.ToolTipSetup.SetToolTip(Me.ButtonRemoveGroup, "Remove group")
        Me.ButtonRemoveGroup.UseVisualStyleBackColor = False
        '
        'ButtonAddFileToGroup
        '
        Me.ButtonAddFileToGroup.BackColor = System.Drawing.Color.Transparent
        Me.ButtonAddFileToGroup.FlatAppearance.BorderColor = System.Drawing.Color.DarkSlateBlue
        Me.ButtonAddFileToGroup.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Red
        Me.ButtonAddFileToGroup.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SteelBlue
        Me.ButtonAddFileToGroup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonAddFileToGroup.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonAddFileToGroup.ForeColor = System.Drawing.Color.Black
        Me.ButtonAddFileToGroup.Image = My.Resources.Resources.Go_forward
        Me.ButtonAddFileToGroup.Location = New System.Drawing.Point(455, 299)
        Me.ButtonAddFileToGroup.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonAddFileToGroup.Name = "ButtonAddFileToGroup"
        Me.ButtonAddFileToGroup.Size = New System.Drawing.Size(75, 57)
        Me.ButtonAddFileToGroup.TabIndex = 14
        Me.ToolTipSetup.SetToolTip(Me.ButtonAddFileToGroup, "Add file to current group")
        Me.ButtonAddFileToGroup.UseVisualStyleBackColor = False
        '
        'ButtonRemoveFileFromGroup
        '
        Me.ButtonRemoveFileFromGroup.BackColor = System.Drawing.Color.Transparent
        Me.ButtonRemoveFileFromGroup.FlatAppearance.BorderColor = System.Drawing.Color.DarkSlateBlue
        Me.ButtonRemoveFileFromGroup.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Red
        Me.ButtonRemoveFileFromGroup.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SteelBlue
        Me.ButtonRemoveFileFromGroup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonRemoveFileFromGroup.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonRemoveFileFromGroup.ForeColor = System.Drawing.Color.Black
        Me.ButtonRemoveFileFromGroup.Image = My.Resources.Resources.Go_back
        Me.ButtonRemoveFileFromGroup.Location = New System.Drawing.Point(371, 299)
        Me.ButtonRemoveFileFromGroup.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonRemoveFileFromGroup.Name = "ButtonRemoveFileFromGroup"
        Me.ButtonRemoveFileFromGroup.Size = New System.Drawing.Size(75, 57)
        Me.ButtonRemoveFileFromGroup.TabIndex = 14
        Me.ToolTipSetup.SetToolTip(Me.ButtonRemoveFileFromGroup, "Remove file from current group")
        Me.ButtonRemoveFileFromGroup.UseVisualStyleBackColor = False
        '
        'CBAutoStart
        '
        Me.CBAutoStart.AutoSize = True
        Me.CBAutoStart.BackColor = System.Drawing.Color.Transparent
        Me.CBAutoStart.Font = New System.Drawing.Font("Calibri", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBAutoStart.Location = New System.Drawing.Point(9, 446)
        Me.CBAutoStart.Margin = New System.Windows.Forms.Padding(4)
        Me.CBAutoStart.Name = "CBAutoStart"
        Me.CBAutoStart.Size = New System.Drawing.Size(289, 27)
        Me.CBAutoStart.TabIndex = 16
        Me.CBAutoStart.Text = "Auto Start EvroNor Plates ALPR"
        Me.CBAutoStart.UseVisualStyleBackColor = False
        '
        'ButtonCancel
        '
        Me.ButtonCancel.BackColor = System.Drawing.Color.Transparent
        Me.ButtonCancel.FlatAppearance.BorderColor = System.Drawing.Color.DarkSlateBlue
        Me.ButtonCancel.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Red
        Me.ButtonCancel.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SteelBlue
        Me.ButtonCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonCancel.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonCancel.ForeColor = System.Drawing.Color.Black
        Me.ButtonCancel.Image = My.Resources.Resources.no32
        Me.ButtonCancel.Location = New System.Drawing.Point(858, 446)
        Me.ButtonCancel.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(107, 52)
        Me.ButtonCancel.TabIndex = 18
        Me.ButtonCancel.UseVisualStyleBackColor = False
        '
        'ButtonOk
        '
        Me.ButtonOk.BackColor = System.Drawing.Color.Transparent
        Me.ButtonOk.FlatAppearance.BorderColor = System.Drawing.Color.DarkSlateBlue
        Me.ButtonOk.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Red
        Me.ButtonOk.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SteelBlue
        Me.ButtonOk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonOk.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonOk.ForeColor = System.Drawing.Color.Black
        Me.ButtonOk.Image = My.Resources.Resources.yes32
        Me.ButtonOk.Location = New System.Drawing.Point(744, 446)
        Me.ButtonOk.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(107, 52)
        Me.ButtonOk.TabIndex = 17
        Me.ButtonOk.UseVisualStyleBackColor = False
        '
        'ButtonAutoGroup
        '
        Me.ButtonAutoGroup.BackColor = System.Drawing.Color.Transparent
        Me.ButtonAutoGroup.FlatAppearance.BorderColor = System.Drawing.Color.DarkSlateBlue
        Me.ButtonAutoGroup.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Red
        Me.ButtonAutoGroup.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SteelBlue
        Me.ButtonAutoGroup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonAutoGroup.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonAutoGroup.ForeColor = System.Drawing.Color.Black
        Me.ButtonAutoGroup.Image = My.Resources.Resources.AutoGroup
        Me.ButtonAutoGroup.Location = New System.Drawing.Point(629, 446)
        Me.ButtonAutoGroup.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonAutoGroup.Name = "ButtonAutoGroup"
        Me.ButtonAutoGroup.Size = New System.Drawing.Size(107, 52)
        Me.ButtonAutoGroup.TabIndex = 17
        Me.ToolTipSetup.SetToolTip(Me.ButtonAutoGroup, "Create default group and add all EvroNor Plates ALPR configuration files")
        Me.ButtonAutoGroup.UseVisualStyleBackColor = False
        '
        'ToolTipSetup
        '
        Me.ToolTipSetup.AutoPopDelay = 5000
        Me.ToolTipSetup.InitialDelay = 100
        Me.ToolTipSetup.ReshowDelay = 100
        Me.ToolTipSetup.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTipSetup.ToolTipTitle = "OCR help"
        '
        'ButtonLite
        '
        Me.ButtonLite.BackColor = System.Drawing.Color.Transparent
        Me.ButtonLite.FlatAppearance.BorderColor = System.Drawing.Color.DarkSlateBlue
        Me.ButtonLite.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Red
        Me.ButtonLite.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SteelBlue
        Me.ButtonLite.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonLite.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonLite.ForeColor = System.Drawing.Color.Black
        Me.ButtonLite.Image = My.Resources.Resources.Settings_32x32
        Me.ButtonLite.Location = New System.Drawing.Point(514, 446)
        Me.ButtonLite.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonLite.Name = "ButtonLite"
        Me.ButtonLite.Size = New System.Drawing.Size(107, 52)
        Me.ButtonLite.TabIndex = 17
        Me.ButtonLite.UseVisualStyleBackColor = False
        '
        'CBBeep
        '
        Me.CBBeep.AutoSize = True
        Me.CBBeep.BackColor = System.Drawing.Color.Transparent
        Me.CBBeep.Font = New System.Drawing.Font("Calibri", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBBeep.Location = New System.Drawing.Point(9, 481)
        Me.CBBeep.Margin = New System.Windows.Forms.Padding(4)
        Me.CBBeep.Name = "CBBeep"
        Me.CBBeep.Size = New System.Drawing.Size(175, 27)
        Me.CBBeep.TabIndex = 16
        Me.CBBeep.Text = "Beep on plate read"
        Me.CBBeep.UseVisualStyleBackColor = False
        '
        'CBDisplayFPS
        '
        Me.CBDisplayFPS.BackColor = System.Drawing.SystemColors.Window
        Me.CBDisplayFPS.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBDisplayFPS.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBDisplayFPS.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBDisplayFPS.ForeColor = System.Drawing.SystemColors.Window
        Me.CBDisplayFPS.FormattingEnabled = True
        Me.CBDisplayFPS.Location = New System.Drawing.Point(179, 391)
        Me.CBDisplayFPS.Margin = New System.Windows.Forms.Padding(4)
        Me.CBDisplayFPS.Name = "CBDisplayFPS"
        Me.CBDisplayFPS.Size = New System.Drawing.Size(151, 32)
        Me.CBDisplayFPS.TabIndex = 19
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Calibri", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(5, 395)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(156, 24)
        Me.Label2.TabIndex = 20
        Me.Label2.Text = "Display Video FPS"
        '
        'CBHidden
        '
        Me.CBHidden.AutoSize = True
        Me.CBHidden.BackColor = System.Drawing.Color.Transparent
        Me.CBHidden.Font = New System.Drawing.Font("Calibri", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBHidden.Location = New System.Drawing.Point(326, 446)
        Me.CBHidden.Margin = New System.Windows.Forms.Padding(4)
        Me.CBHidden.Name = "CBHidden"
        Me.CBHidden.Size = New System.Drawing.Size(132, 27)
        Me.CBHidden.TabIndex = 21
        Me.CBHidden.Text = "Hide runners"
        Me.CBHidden.UseVisualStyleBackColor = False
        '
        'CBVideoReconnect
        '
        Me.CBVideoReconnect.AutoSize = True
        Me.CBVideoReconnect.BackColor = System.Drawing.Color.Transparent
        Me.CBVideoReconnect.Font = New System.Drawing.Font("Calibri", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBVideoReconnect.Location = New System.Drawing.Point(326, 481)
        Me.CBVideoReconnect.Margin = New System.Windows.Forms.Padding(4)
        Me.CBVideoReconnect.Name = "CBVideoReconnect"
        Me.CBVideoReconnect.Size = New System.Drawing.Size(158, 27)
        Me.CBVideoReconnect.TabIndex = 22
        Me.CBVideoReconnect.Text = "Reconnect video"
        Me.CBVideoReconnect.UseVisualStyleBackColor = False
        '
        'FormConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(981, 522)
        Me.Controls.Add(Me.CBVideoReconnect)
        Me.Controls.Add(Me.CBHidden)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.CBDisplayFPS)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonLite)
        Me.Controls.Add(Me.ButtonAutoGroup)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.CBBeep)
        Me.Controls.Add(Me.CBAutoStart)
        Me.Controls.Add(Me.CBGroupsId)
        Me.Controls.Add(Me.ButtonRemoveFiles)
        Me.Controls.Add(Me.ButtonRemoveGroup)
        Me.Controls.Add(Me.ButtonRemoveFileFromGroup)
        Me.Controls.Add(Me.ButtonAddFileToGroup)
        Me.Controls.Add(Me.ButtonAddGroup)
        Me.Controls.Add(Me.ButtonAddFiles)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.LBGroupFiles)
        Me.Controls.Add(Me.LBConfigurationFiles)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "FormConfig"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "EvroNor Plates ALPR Launcher Configuration"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LBConfigurationFiles As System.Windows.Forms.ListBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents ButtonAddFiles As System.Windows.Forms.Button
    Friend WithEvents ButtonRemoveFiles As System.Windows.Forms.Button
    Friend WithEvents CBGroupsId As System.Windows.Forms.ComboBox
    Friend WithEvents LBGroupFiles As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ButtonAddGroup As System.Windows.Forms.Button
    Friend WithEvents ButtonRemoveGroup As System.Windows.Forms.Button
    Friend WithEvents ButtonAddFileToGroup As System.Windows.Forms.Button
    Friend WithEvents ButtonRemoveFileFromGroup As System.Windows.Forms.Button
    Friend WithEvents CBAutoStart As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents ButtonAutoGroup As System.Windows.Forms.Button
    Friend WithEvents ToolTipSetup As System.Windows.Forms.ToolTip
    Friend WithEvents ButtonLite As System.Windows.Forms.Button
    Friend WithEvents CBBeep As System.Windows.Forms.CheckBox
    Friend WithEvents CBDisplayFPS As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CBHidden As System.Windows.Forms.CheckBox
    Friend WithEvents CBVideoReconnect As System.Windows.Forms.CheckBox
End Class
