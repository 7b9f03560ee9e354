<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormSetup
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.GBOcr = New System.Windows.Forms.GroupBox()
        Me.TrackBarCPUResources = New System.Windows.Forms.TrackBar()
        Me.LabelCPUResources = New System.Windows.Forms.Label()
        Me.CBSlantCorrection = New System.Windows.Forms.CheckBox()
        Me.CBMultipleCountriesBalance = New System.Windows.Forms.CheckBox()
        Me.CBImageContrastEnhancement = New System.Windows.Forms.CheckBox()
        Me.CBMotionDetection = New System.Windows.Forms.CheckBox()
        Me.CBOcrDebug = New System.Windows.Forms.CheckBox()
        Me.CBEnableGPU = New System.Windows.Forms.CheckBox()
        Me.CBGrammarStrict = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TBInstanceId = New System.Windows.Forms.TextBox()
        Me.ButtonDeleteStateUSA = New System.Windows.Forms.Button()
        Me.ButtonDeleteCountry = New System.Windows.Forms.Button()
        Me.ButtonDownStateUSA = New System.Windows.Forms.Button()
        Me.ButtonDownCountry = New System.Windows.Forms.Button()
        Me.ButtonUpStateUSA = New System.Windows.Forms.Button()
        Me.ButtonUpCountry = New System.Windows.Forms.Button()
        Me.ButtonAddStateUSA = New System.Windows.Forms.Button()
        Me.ButtonAddCountry = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.LBStateUsaSelected = New System.Windows.Forms.ListBox()
        Me.LBCountriesSelected = New System.Windows.Forms.ListBox()
        Me.LBStatesUsaAvailable = New System.Windows.Forms.ListBox()
        Me.LBCountriesAvailable = New System.Windows.Forms.ListBox()
        Me.CBFindDepth = New System.Windows.Forms.ComboBox()
        Me.CBOcrComplexity = New System.Windows.Forms.ComboBox()
        Me.CBOperatingMode = New System.Windows.Forms.ComboBox()
        Me.CBReportedImage = New System.Windows.Forms.ComboBox()
        Me.CBImageRotation = New System.Windows.Forms.ComboBox()
        Me.CBBackgroundMode = New System.Windows.Forms.ComboBox()
        Me.TBMaxSlopeAngle = New System.Windows.Forms.TextBox()
        Me.TBMaxNumChars = New System.Windows.Forms.TextBox()
        Me.TBMinNumChars = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TBMaxCharHeight = New System.Windows.Forms.TextBox()
        Me.TBMinCharHeight = New System.Windows.Forms.TextBox()
        Me.TBMinCharConfidence = New System.Windows.Forms.TextBox()
        Me.TBMinGlobalConfidence = New System.Windows.Forms.TextBox()
        Me.TBMaxPlateOccurrences = New System.Windows.Forms.TextBox()
        Me.TBMinPlateOccurrences = New System.Windows.Forms.TextBox()
        Me.TBMinRecognitionPeriod = New System.Windows.Forms.TextBox()
        Me.TBMaxPlatesDistance = New System.Windows.Forms.TextBox()
        Me.TBPlateDuplicatedTimeout = New System.Windows.Forms.TextBox()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.Label67 = New System.Windows.Forms.Label()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ToolTipSetup = New System.Windows.Forms.ToolTip(Me.components)
        Me.ButtonRoiSetup = New System.Windows.Forms.Button()
        Me.ButtonVideoSetup = New System.Windows.Forms.Button()
        Me.ButtonAnalyticsSetup = New System.Windows.Forms.Button()
        Me.ButtonResults = New System.Windows.Forms.Button()
        Me.GBOcr.SuspendLayout()
        CType(Me.TrackBarCPUResources, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GBOcr
        '
        Me.GBOcr.Controls.Add(Me.TrackBarCPUResources)
        Me.GBOcr.Controls.Add(Me.LabelCPUResources)
        Me.GBOcr.Controls.Add(Me.CBSlantCorrection)
        Me.GBOcr.Controls.Add(Me.CBMultipleCountriesBalance)
        Me.GBOcr.Controls.Add(Me.CBImageContrastEnhancement)
        Me.GBOcr.Controls.Add(Me.CBMotionDetection)
        Me.GBOcr.Controls.Add(Me.CBOcrDebug)
        Me.GBOcr.Controls.Add(Me.CBEnableGPU)
        Me.GBOcr.Controls.Add(Me.CBGrammarStrict)
        Me.GBOcr.Controls.Add(Me.Label8)
        Me.GBOcr.Controls.Add(Me.TBInstanceId)
        Me.GBOcr.Controls.Add(Me.ButtonDeleteStateUSA)
        Me.GBOcr.Controls.Add(Me.ButtonDeleteCountry)
        Me.GBOcr.Controls.Add(Me.ButtonDownStateUSA)
        Me.GBOcr.Controls.Add(Me.ButtonDownCountry)
        Me.GBOcr.Controls.Add(Me.ButtonUpStateUSA)
        Me.GBOcr.Controls.Add(Me.ButtonUpCountry)
        Me.GBOcr.Controls.Add(Me.ButtonAddStateUSA)
        Me.GBOcr.Controls.Add(Me.ButtonAddCountry)
        Me.GBOcr.Controls.Add(Me.Label1)
        Me.GBOcr.Controls.Add(Me.Label64)
        Me.GBOcr.Controls.Add(Me.Label10)
        Me.GBOcr.Controls.Add(Me.Label63)
        Me.GBOcr.Controls.Add(Me.LBStateUsaSelected)
        Me.GBOcr.Controls.Add(Me.LBCountriesSelected)
        Me.GBOcr.Controls.Add(Me.LBStatesUsaAvailable)
        Me.GBOcr.Controls.Add(Me.LBCountriesAvailable)
        Me.GBOcr.Controls.Add(Me.CBFindDepth)
        Me.GBOcr.Controls.Add(Me.CBOcrComplexity)
        Me.GBOcr.Controls.Add(Me.CBOperatingMode)
        Me.GBOcr.Controls.Add(Me.CBReportedImage)
        Me.GBOcr.Controls.Add(Me.CBImageRotation)
        Me.GBOcr.Controls.Add(Me.CBBackgroundMode)
        Me.GBOcr.Controls.Add(Me.TBMaxSlopeAngle)
        Me.GBOcr.Controls.Add(Me.TBMaxNumChars)
        Me.GBOcr.Controls.Add(Me.TBMinNumChars)
        Me.GBOcr.Controls.Add(Me.Label6)
        Me.GBOcr.Controls.Add(Me.Label12)
        Me.GBOcr.Controls.Add(Me.Label7)
        Me.GBOcr.Controls.Add(Me.Label5)
        Me.GBOcr.Controls.Add(Me.Label4)
        Me.GBOcr.Controls.Add(Me.Label3)
        Me.GBOcr.Controls.Add(Me.Label11)
        Me.GBOcr.Controls.Add(Me.Label2)
        Me.GBOcr.Controls.Add(Me.TBMaxCharHeight)
        Me.GBOcr.Controls.Add(Me.TBMinCharHeight)
        Me.GBOcr.Controls.Add(Me.TBMinCharConfidence)
        Me.GBOcr.Controls.Add(Me.TBMinGlobalConfidence)
        Me.GBOcr.Controls.Add(Me.TBMaxPlateOccurrences)
        Me.GBOcr.Controls.Add(Me.TBMinPlateOccurrences)
        Me.GBOcr.Controls.Add(Me.TBMinRecognitionPeriod)
        Me.GBOcr.Controls.Add(Me.TBMaxPlatesDistance)
        Me.GBOcr.Controls.Add(Me.TBPlateDuplicatedTimeout)
        Me.GBOcr.Controls.Add(Me.Label48)
        Me.GBOcr.Controls.Add(Me.Label62)
        Me.GBOcr.Controls.Add(Me.Label61)
        Me.GBOcr.Controls.Add(Me.Label59)
        Me.GBOcr.Controls.Add(Me.Label58)
        Me.GBOcr.Controls.Add(Me.Label57)
        Me.GBOcr.Controls.Add(Me.Label56)
        Me.GBOcr.Controls.Add(Me.Label55)
        Me.GBOcr.Controls.Add(Me.Label54)
        Me.GBOcr.Controls.Add(Me.Label53)
        Me.GBOcr.Controls.Add(Me.Label52)
        Me.GBOcr.Controls.Add(Me.Label51)
        Me.GBOcr.Controls.Add(Me.Label9)
        Me.GBOcr.Controls.Add(Me.Label70)
        Me.GBOcr.Controls.Add(Me.Label68)
        Me.GBOcr.Controls.Add(Me.Label67)
        Me.GBOcr.Controls.Add(Me.Label66)
        Me.GBOcr.Controls.Add(Me.Label47)
        Me.GBOcr.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GBOcr.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.GBOcr.Location = New System.Drawing.Point(16, 15)
        Me.GBOcr.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GBOcr.Name = "GBOcr"
        Me.GBOcr.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GBOcr.Size = New System.Drawing.Size(1312, 596)
        Me.GBOcr.TabIndex = 18
        Me.GBOcr.TabStop = False
        Me.GBOcr.Text = "OCR configuration"
        '
        'TrackBarCPUResources
        '
        Me.TrackBarCPUResources.Location = New System.Drawing.Point(448, 255)
        Me.TrackBarCPUResources.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TrackBarCPUResources.Maximum = 100
        Me.TrackBarCPUResources.Minimum = 1
        Me.TrackBarCPUResources.Name = "TrackBarCPUResources"
        Me.TrackBarCPUResources.Size = New System.Drawing.Size(259, 56)
        Me.TrackBarCPUResources.TabIndex = 90
        Me.TrackBarCPUResources.TickFrequency = 5
        Me.TrackBarCPUResources.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        Me.ToolTipSetup.SetToolTip(Me.TrackBarCPUResources, "How greedy the OCR is with the CPU")
        Me.TrackBarCPUResources.Value = 1
        '
        'LabelCPUResources
        '
        Me.LabelCPUResources.BackColor = System.Drawing.Color.Transparent
        Me.LabelCPUResources.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelCPUResources.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.LabelCPUResources.Location = New System.Drawing.Point(452, 223)
        Me.LabelCPUResources.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelCPUResources.Name = "LabelCPUResources"
        Me.LabelCPUResources.Size = New System.Drawing.Size(255, 28)
        Me.LabelCPUResources.TabIndex = 89
        Me.LabelCPUResources.Text = "Analytic CPU Resources: 0%"
        Me.LabelCPUResources.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CBSlantCorrection
        '
        Me.CBSlantCorrection.AutoSize = True
        Me.CBSlantCorrection.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBSlantCorrection.Location = New System.Drawing.Point(452, 537)
        Me.CBSlantCorrection.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CBSlantCorrection.Name = "CBSlantCorrection"
        Me.CBSlantCorrection.Size = New System.Drawing.Size(221, 25)
        Me.CBSlantCorrection.TabIndex = 85
        Me.CBSlantCorrection.Text = "Characters Slant Correction"
        Me.CBSlantCorrection.UseVisualStyleBackColor = True
        '
        'CBMultipleCountriesBalance
        '
        Me.CBMultipleCountriesBalance.AutoSize = True
        Me.CBMultipleCountriesBalance.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBMultipleCountriesBalance.Location = New System.Drawing.Point(452, 502)
        Me.CBMultipleCountriesBalance.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CBMultipleCountriesBalance.Name = "CBMultipleCountriesBalance"
        Me.CBMultipleCountriesBalance.Size = New System.Drawing.Size(227, 25)
        Me.CBMultipleCountriesBalance.TabIndex = 85
        Me.CBMultipleCountriesBalance.Text = "Multiple Countries Balanced"
        Me.CBMultipleCountriesBalance.UseVisualStyleBackColor = True
        '
        'CBImageContrastEnhancement
        '
        Me.CBImageContrastEnhancement.AutoSize = True
        Me.CBImageContrastEnhancement.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBImageContrastEnhancement.Location = New System.Drawing.Point(452, 468)
        Me.CBImageContrastEnhancement.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CBImageContrastEnhancement.Name = "CBImageContrastEnhancement"
        Me.CBImageContrastEnhancement.Size = New System.Drawing.Size(237, 25)
        Me.CBImageContrastEnhancement.TabIndex = 85
        Me.CBImageContrastEnhancement.Text = "Image Contrast Enhancement"
        Me.CBImageContrastEnhancement.UseVisualStyleBackColor = True
        '
        'CBMotionDetection
        '
        Me.CBMotionDetection.AutoSize = True
        Me.CBMotionDetection.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBMotionDetection.Location = New System.Drawing.Point(452, 433)
        Me.CBMotionDetection.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CBMotionDetection.Name = "CBMotionDetection"
        Me.CBMotionDetection.Size = New System.Drawing.Size(153, 25)
        Me.CBMotionDetection.TabIndex = 85
        Me.CBMotionDetection.Text = "Motion Detection"
        Me.CBMotionDetection.UseVisualStyleBackColor = True
        '
        'CBOcrDebug
        '
        Me.CBOcrDebug.AutoSize = True
        Me.CBOcrDebug.BackColor = System.Drawing.Color.Transparent
        Me.CBOcrDebug.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBOcrDebug.Location = New System.Drawing.Point(452, 331)
        Me.CBOcrDebug.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CBOcrDebug.Name = "CBOcrDebug"
        Me.CBOcrDebug.Size = New System.Drawing.Size(153, 25)
        Me.CBOcrDebug.TabIndex = 85
        Me.CBOcrDebug.Text = "OCR Debug mode"
        Me.CBOcrDebug.UseVisualStyleBackColor = False
        '
        'CBEnableGPU
        '
        Me.CBEnableGPU.AutoSize = True
        Me.CBEnableGPU.BackColor = System.Drawing.Color.Transparent
        Me.CBEnableGPU.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBEnableGPU.Location = New System.Drawing.Point(452, 364)
        Me.CBEnableGPU.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CBEnableGPU.Name = "CBEnableGPU"
        Me.CBEnableGPU.Size = New System.Drawing.Size(113, 25)
        Me.CBEnableGPU.TabIndex = 85
        Me.CBEnableGPU.Text = "Enable GPU"
        Me.CBEnableGPU.UseVisualStyleBackColor = False
        '
        'CBGrammarStrict
        '
        Me.CBGrammarStrict.AutoSize = True
        Me.CBGrammarStrict.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBGrammarStrict.Location = New System.Drawing.Point(452, 399)
        Me.CBGrammarStrict.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CBGrammarStrict.Name = "CBGrammarStrict"
        Me.CBGrammarStrict.Size = New System.Drawing.Size(140, 25)
        Me.CBGrammarStrict.TabIndex = 85
        Me.CBGrammarStrict.Text = "Grammar Strict"
        Me.CBGrammarStrict.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(23, 50)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(213, 20)
        Me.Label8.TabIndex = 84
        Me.Label8.Text = "Instance ID"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TBInstanceId
        '
        Me.TBInstanceId.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.TBInstanceId.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBInstanceId.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBInstanceId.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.TBInstanceId.Location = New System.Drawing.Point(239, 50)
        Me.TBInstanceId.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TBInstanceId.Name = "TBInstanceId"
        Me.TBInstanceId.Size = New System.Drawing.Size(103, 20)
        Me.TBInstanceId.TabIndex = 83
        Me.ToolTipSetup.SetToolTip(Me.TBInstanceId, "OCR instance ID, a unique number greater than zero")
        '
        'ButtonDeleteStateUSA
        '
        Me.ButtonDeleteStateUSA.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonDeleteStateUSA.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonDeleteStateUSA.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonDeleteStateUSA.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonDeleteStateUSA.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonDeleteStateUSA.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonDeleteStateUSA.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.ButtonDeleteStateUSA.Location = New System.Drawing.Point(1215, 548)
        Me.ButtonDeleteStateUSA.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ButtonDeleteStateUSA.Name = "ButtonDeleteStateUSA"
        Me.ButtonDeleteStateUSA.Size = New System.Drawing.Size(80, 32)
        Me.ButtonDeleteStateUSA.TabIndex = 50
        Me.ButtonDeleteStateUSA.Text = "Remove"
        Me.ButtonDeleteStateUSA.UseVisualStyleBackColor = False
        '
        'ButtonDeleteCountry
        '
        Me.ButtonDeleteCountry.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonDeleteCountry.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonDeleteCountry.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonDeleteCountry.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonDeleteCountry.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonDeleteCountry.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonDeleteCountry.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.ButtonDeleteCountry.Location = New System.Drawing.Point(941, 548)
        Me.ButtonDeleteCountry.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ButtonDeleteCountry.Name = "ButtonDeleteCountry"
        Me.ButtonDeleteCountry.Size = New System.Drawing.Size(80, 32)
        Me.ButtonDeleteCountry.TabIndex = 50
        Me.ButtonDeleteCountry.Text = "Remove"
        Me.ButtonDeleteCountry.UseVisualStyleBackColor = False
        '
        'ButtonDownStateUSA
        '
        Me.ButtonDownStateUSA.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonDownStateUSA.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonDownStateUSA.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonDownStateUSA.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonDownStateUSA.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonDownStateUSA.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonDownStateUSA.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.ButtonDownStateUSA.Location = New System.Drawing.Point(1125, 548)
        Me.ButtonDownStateUSA.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ButtonDownStateUSA.Name = "ButtonDownStateUSA"
        Me.ButtonDownStateUSA.Size = New System.Drawing.Size(80, 32)
        Me.ButtonDownStateUSA.TabIndex = 49
        Me.ButtonDownStateUSA.Text = "Down"
        Me.ButtonDownStateUSA.UseVisualStyleBackColor = False
        '
        'ButtonDownCountry
        '
        Me.ButtonDownCountry.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonDownCountry.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonDownCountry.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonDownCountry.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonDownCountry.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonDownCountry.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonDownCountry.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.ButtonDownCountry.Location = New System.Drawing.Point(852, 548)
        Me.ButtonDownCountry.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ButtonDownCountry.Name = "ButtonDownCountry"
        Me.ButtonDownCountry.Size = New System.Drawing.Size(80, 32)
        Me.ButtonDownCountry.TabIndex = 49
        Me.ButtonDownCountry.Text = "Down"
        Me.ButtonDownCountry.UseVisualStyleBackColor = False
        '
        'ButtonUpStateUSA
        '
        Me.ButtonUpStateUSA.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonUpStateUSA.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonUpStateUSA.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonUpStateUSA.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonUpStateUSA.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonUpStateUSA.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonUpStateUSA.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.ButtonUpStateUSA.Location = New System.Drawing.Point(1039, 548)
        Me.ButtonUpStateUSA.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ButtonUpStateUSA.Name = "ButtonUpStateUSA"
        Me.ButtonUpStateUSA.Size = New System.Drawing.Size(80, 32)
        Me.ButtonUpStateUSA.TabIndex = 48
        Me.ButtonUpStateUSA.Text = "Up"
        Me.ButtonUpStateUSA.UseVisualStyleBackColor = False
        '
        'ButtonUpCountry
        '
        Me.ButtonUpCountry.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonUpCountry.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonUpCountry.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonUpCountry.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonUpCountry.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonUpCountry.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonUpCountry.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.ButtonUpCountry.Location = New System.Drawing.Point(765, 548)
        Me.ButtonUpCountry.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ButtonUpCountry.Name = "ButtonUpCountry"
        Me.ButtonUpCountry.Size = New System.Drawing.Size(80, 32)
        Me.ButtonUpCountry.TabIndex = 48
        Me.ButtonUpCountry.Text = "Up"
        Me.ButtonUpCountry.UseVisualStyleBackColor = False
        '
        'ButtonAddStateUSA
        '
        Me.ButtonAddStateUSA.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonAddStateUSA.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonAddStateUSA.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonAddStateUSA.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonAddStateUSA.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonAddStateUSA.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonAddStateUSA.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.ButtonAddStateUSA.Location = New System.Drawing.Point(1215, 327)
        Me.ButtonAddStateUSA.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ButtonAddStateUSA.Name = "ButtonAddStateUSA"
        Me.ButtonAddStateUSA.Size = New System.Drawing.Size(80, 32)
        Me.ButtonAddStateUSA.TabIndex = 47
        Me.ButtonAddStateUSA.Text = "Add"
        Me.ButtonAddStateUSA.UseVisualStyleBackColor = False
        '
        'ButtonAddCountry
        '
        Me.ButtonAddCountry.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonAddCountry.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonAddCountry.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonAddCountry.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonAddCountry.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonAddCountry.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonAddCountry.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.ButtonAddCountry.Location = New System.Drawing.Point(941, 327)
        Me.ButtonAddCountry.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ButtonAddCountry.Name = "ButtonAddCountry"
        Me.ButtonAddCountry.Size = New System.Drawing.Size(80, 32)
        Me.ButtonAddCountry.TabIndex = 47
        Me.ButtonAddCountry.Text = "Add"
        Me.ButtonAddCountry.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(1039, 383)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(161, 26)
        Me.Label1.TabIndex = 81
        Me.Label1.Text = "Selected USA States"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label64
        '
        Me.Label64.BackColor = System.Drawing.Color.Transparent
        Me.Label64.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label64.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label64.Location = New System.Drawing.Point(765, 383)
        Me.Label64.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(161, 26)
        Me.Label64.TabIndex = 81
        Me.Label64.Text = "Selected Countries"
        Me.Label64.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(1039, 33)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(187, 26)
        Me.Label10.TabIndex = 82
        Me.Label10.Text = "List of USA States"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label63
        '
        Me.Label63.BackColor = System.Drawing.Color.Transparent
        Me.Label63.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label63.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label63.Location = New System.Drawing.Point(765, 33)
        Me.Label63.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(187, 26)
        Me.Label63.TabIndex = 82
        Me.Label63.Text = "List of Countries"
        Me.Label63.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LBStateUsaSelected
        '
        Me.LBStateUsaSelected.BackColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.LBStateUsaSelected.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LBStateUsaSelected.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LBStateUsaSelected.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.LBStateUsaSelected.FormattingEnabled = True
        Me.LBStateUsaSelected.ItemHeight = 19
        Me.LBStateUsaSelected.Location = New System.Drawing.Point(1039, 410)
        Me.LBStateUsaSelected.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.LBStateUsaSelected.Name = "LBStateUsaSelected"
        Me.LBStateUsaSelected.ScrollAlwaysVisible = True
        Me.LBStateUsaSelected.Size = New System.Drawing.Size(255, 97)
        Me.LBStateUsaSelected.TabIndex = 33
        '
        'LBCountriesSelected
        '
        Me.LBCountriesSelected.BackColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.LBCountriesSelected.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LBCountriesSelected.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LBCountriesSelected.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.LBCountriesSelected.FormattingEnabled = True
        Me.LBCountriesSelected.ItemHeight = 19
        Me.LBCountriesSelected.Location = New System.Drawing.Point(765, 410)
        Me.LBCountriesSelected.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.LBCountriesSelected.Name = "LBCountriesSelected"
        Me.LBCountriesSelected.ScrollAlwaysVisible = True
        Me.LBCountriesSelected.Size = New System.Drawing.Size(255, 97)
        Me.LBCountriesSelected.TabIndex = 33
        Me.ToolTipSetup.SetToolTip(Me.LBCountriesSelected, "Selected countries sorted by probability of occurrence. Maximum 5.")
        '
        'LBStatesUsaAvailable
        '
        Me.LBStatesUsaAvailable.BackColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.LBStatesUsaAvailable.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LBStatesUsaAvailable.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LBStatesUsaAvailable.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.LBStatesUsaAvailable.FormattingEnabled = True
        Me.LBStatesUsaAvailable.ItemHeight = 19
        Me.LBStatesUsaAvailable.Location = New System.Drawing.Point(1039, 59)
        Me.LBStatesUsaAvailable.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.LBStatesUsaAvailable.Name = "LBStatesUsaAvailable"
        Me.LBStatesUsaAvailable.ScrollAlwaysVisible = True
        Me.LBStatesUsaAvailable.Size = New System.Drawing.Size(255, 230)
        Me.LBStatesUsaAvailable.TabIndex = 31
        '
        'LBCountriesAvailable
        '
        Me.LBCountriesAvailable.BackColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.LBCountriesAvailable.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LBCountriesAvailable.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LBCountriesAvailable.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.LBCountriesAvailable.FormattingEnabled = True
        Me.LBCountriesAvailable.ItemHeight = 19
        Me.LBCountriesAvailable.Location = New System.Drawing.Point(765, 59)
        Me.LBCountriesAvailable.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.LBCountriesAvailable.Name = "LBCountriesAvailable"
        Me.LBCountriesAvailable.ScrollAlwaysVisible = True
        Me.LBCountriesAvailable.Size = New System.Drawing.Size(255, 230)
        Me.LBCountriesAvailable.TabIndex = 31
        '
        'CBFindDepth
        '
        Me.CBFindDepth.BackColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.CBFindDepth.Cursor = System.Windows.Forms.Cursors.Default
        Me.CBFindDepth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBFindDepth.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBFindDepth.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBFindDepth.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.CBFindDepth.FormattingEnabled = True
        Me.CBFindDepth.Location = New System.Drawing.Point(587, 87)
        Me.CBFindDepth.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CBFindDepth.Name = "CBFindDepth"
        Me.CBFindDepth.Size = New System.Drawing.Size(103, 26)
        Me.CBFindDepth.TabIndex = 25
        Me.ToolTipSetup.SetToolTip(Me.CBFindDepth, "OCR find plate depth. Tip: Set 1 if you’re losing plates because PC lack of perfo" &
        "rmance, 2: default/normal scenario conditions, 3: low quality video with stopped" &
        " vehicles only (heavy processing)")
        '
        'CBOcrComplexity
        '
        Me.CBOcrComplexity.BackColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.CBOcrComplexity.Cursor = System.Windows.Forms.Cursors.Default
        Me.CBOcrComplexity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBOcrComplexity.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBOcrComplexity.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBOcrComplexity.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.CBOcrComplexity.FormattingEnabled = True
        Me.CBOcrComplexity.Location = New System.Drawing.Point(587, 48)
        Me.CBOcrComplexity.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CBOcrComplexity.Name = "CBOcrComplexity"
        Me.CBOcrComplexity.Size = New System.Drawing.Size(103, 26)
        Me.CBOcrComplexity.TabIndex = 24
        Me.ToolTipSetup.SetToolTip(Me.CBOcrComplexity, "OCR analytics complexity. Tip: Set 1 if you’re losing plates because PC lack of p" &
        "erformance, 2: default/normal scenario conditions, 3: low quality video")
        '
        'CBOperatingMode
        '
        Me.CBOperatingMode.BackColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.CBOperatingMode.Cursor = System.Windows.Forms.Cursors.Default
        Me.CBOperatingMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBOperatingMode.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBOperatingMode.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBOperatingMode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.CBOperatingMode.FormattingEnabled = True
        Me.CBOperatingMode.Location = New System.Drawing.Point(587, 166)
        Me.CBOperatingMode.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CBOperatingMode.Name = "CBOperatingMode"
        Me.CBOperatingMode.Size = New System.Drawing.Size(103, 26)
        Me.CBOperatingMode.TabIndex = 77
        '
        'CBReportedImage
        '
        Me.CBReportedImage.BackColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.CBReportedImage.Cursor = System.Windows.Forms.Cursors.Default
        Me.CBReportedImage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBReportedImage.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBReportedImage.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBReportedImage.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.CBReportedImage.FormattingEnabled = True
        Me.CBReportedImage.Location = New System.Drawing.Point(239, 533)
        Me.CBReportedImage.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CBReportedImage.Name = "CBReportedImage"
        Me.CBReportedImage.Size = New System.Drawing.Size(103, 26)
        Me.CBReportedImage.TabIndex = 77
        '
        'CBImageRotation
        '
        Me.CBImageRotation.BackColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.CBImageRotation.Cursor = System.Windows.Forms.Cursors.Default
        Me.CBImageRotation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBImageRotation.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBImageRotation.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBImageRotation.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.CBImageRotation.FormattingEnabled = True
        Me.CBImageRotation.Location = New System.Drawing.Point(239, 495)
        Me.CBImageRotation.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CBImageRotation.Name = "CBImageRotation"
        Me.CBImageRotation.Size = New System.Drawing.Size(103, 26)
        Me.CBImageRotation.TabIndex = 22
        '
        'CBBackgroundMode
        '
        Me.CBBackgroundMode.BackColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.CBBackgroundMode.Cursor = System.Windows.Forms.Cursors.Default
        Me.CBBackgroundMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBBackgroundMode.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBBackgroundMode.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBBackgroundMode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.CBBackgroundMode.FormattingEnabled = True
        Me.CBBackgroundMode.Location = New System.Drawing.Point(587, 127)
        Me.CBBackgroundMode.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.CBBackgroundMode.Name = "CBBackgroundMode"
        Me.CBBackgroundMode.Size = New System.Drawing.Size(103, 26)
        Me.CBBackgroundMode.TabIndex = 18
        Me.ToolTipSetup.SetToolTip(Me.CBBackgroundMode, "Plate color contrast. 1:dark font on light background, 2:light font on dark font," &
        " 3: both. Tip: do not use both unless it is really necessary")
        '
        'TBMaxSlopeAngle
        '
        Me.TBMaxSlopeAngle.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.TBMaxSlopeAngle.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBMaxSlopeAngle.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBMaxSlopeAngle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.TBMaxSlopeAngle.Location = New System.Drawing.Point(239, 292)
        Me.TBMaxSlopeAngle.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TBMaxSlopeAngle.Name = "TBMaxSlopeAngle"
        Me.TBMaxSlopeAngle.Size = New System.Drawing.Size(103, 20)
        Me.TBMaxSlopeAngle.TabIndex = 21
        Me.ToolTipSetup.SetToolTip(Me.TBMaxSlopeAngle, "License plate maximum slope angle (0-30)")
        '
        'TBMaxNumChars
        '
        Me.TBMaxNumChars.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.TBMaxNumChars.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBMaxNumChars.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBMaxNumChars.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.TBMaxNumChars.Location = New System.Drawing.Point(239, 257)
        Me.TBMaxNumChars.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TBMaxNumChars.Name = "TBMaxNumChars"
        Me.TBMaxNumChars.Size = New System.Drawing.Size(103, 20)
        Me.TBMaxNumChars.TabIndex = 20
        Me.ToolTipSetup.SetToolTip(Me.TBMaxNumChars, "Maximum number characters that the license plate may have (2-12)")
        '
        'TBMinNumChars
        '
        Me.TBMinNumChars.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.TBMinNumChars.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBMinNumChars.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBMinNumChars.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.TBMinNumChars.Location = New System.Drawing.Point(239, 223)
        Me.TBMinNumChars.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TBMinNumChars.Name = "TBMinNumChars"
        Me.TBMinNumChars.Size = New System.Drawing.Size(103, 20)
        Me.TBMinNumChars.TabIndex = 19
        Me.ToolTipSetup.SetToolTip(Me.TBMinNumChars, "Minimum number characters that the license plate may have (2-12)")
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(352, 293)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(35, 21)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "deg"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(356, 395)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(31, 21)
        Me.Label12.TabIndex = 4
        Me.Label12.Text = "ms"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(356, 325)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(17, 21)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "s"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(352, 191)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(49, 21)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "pixels"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(352, 153)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(49, 21)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "pixels"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(352, 117)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(22, 21)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "%"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(352, 501)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(35, 21)
        Me.Label11.TabIndex = 4
        Me.Label11.Text = "deg"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(352, 81)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(22, 21)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "%"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TBMaxCharHeight
        '
        Me.TBMaxCharHeight.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.TBMaxCharHeight.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBMaxCharHeight.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBMaxCharHeight.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.TBMaxCharHeight.Location = New System.Drawing.Point(239, 188)
        Me.TBMaxCharHeight.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TBMaxCharHeight.Name = "TBMaxCharHeight"
        Me.TBMaxCharHeight.Size = New System.Drawing.Size(103, 20)
        Me.TBMaxCharHeight.TabIndex = 17
        Me.ToolTipSetup.SetToolTip(Me.TBMaxCharHeight, "Maximum character height in pixels (14-70). Tip: optimal reading size is 25 pixels" &
        " height")
        '
        'TBMinCharHeight
        '
        Me.TBMinCharHeight.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.TBMinCharHeight.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBMinCharHeight.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBMinCharHeight.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.TBMinCharHeight.Location = New System.Drawing.Point(239, 154)
        Me.TBMinCharHeight.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TBMinCharHeight.Name = "TBMinCharHeight"
        Me.TBMinCharHeight.Size = New System.Drawing.Size(103, 20)
        Me.TBMinCharHeight.TabIndex = 16
        Me.ToolTipSetup.SetToolTip(Me.TBMinCharHeight, "Minimum character height in pixels (14-70). Tip: optimal reading size is 25 pixels" &
        " height")
        '
        'TBMinCharConfidence
        '
        Me.TBMinCharConfidence.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.TBMinCharConfidence.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBMinCharConfidence.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBMinCharConfidence.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.TBMinCharConfidence.Location = New System.Drawing.Point(239, 119)
        Me.TBMinCharConfidence.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TBMinCharConfidence.Name = "TBMinCharConfidence"
        Me.TBMinCharConfidence.Size = New System.Drawing.Size(103, 20)
        Me.TBMinCharConfidence.TabIndex = 15
        Me.ToolTipSetup.SetToolTip(Me.TBMinCharConfidence, "OCR read plate: per character minimum confidence 0-100")
        '
        'TBMinGlobalConfidence
        '
        Me.TBMinGlobalConfidence.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.TBMinGlobalConfidence.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBMinGlobalConfidence.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBMinGlobalConfidence.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.TBMinGlobalConfidence.Location = New System.Drawing.Point(239, 85)
        Me.TBMinGlobalConfidence.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TBMinGlobalConfidence.Name = "TBMinGlobalConfidence"
        Me.TBMinGlobalConfidence.Size = New System.Drawing.Size(103, 20)
        Me.TBMinGlobalConfidence.TabIndex = 14
        Me.ToolTipSetup.SetToolTip(Me.TBMinGlobalConfidence, "OCR read plate: minimum global confidence 0-100")
        '
        'TBMaxPlateOccurrences
        '
        Me.TBMaxPlateOccurrences.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.TBMaxPlateOccurrences.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBMaxPlateOccurrences.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBMaxPlateOccurrences.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.TBMaxPlateOccurrences.Location = New System.Drawing.Point(239, 464)
        Me.TBMaxPlateOccurrences.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TBMaxPlateOccurrences.Name = "TBMaxPlateOccurrences"
        Me.TBMaxPlateOccurrences.Size = New System.Drawing.Size(103, 20)
        Me.TBMaxPlateOccurrences.TabIndex = 30
        Me.ToolTipSetup.SetToolTip(Me.TBMaxPlateOccurrences, "Maximum number of times the plate should be read within the ""Max Recognition Peri" &
        "od"". If the OCR reaches this number before the maximum recognition period expire" &
        "s, it will force out the plate result")
        '
        'TBMinPlateOccurrences
        '
        Me.TBMinPlateOccurrences.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.TBMinPlateOccurrences.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBMinPlateOccurrences.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBMinPlateOccurrences.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.TBMinPlateOccurrences.Location = New System.Drawing.Point(239, 430)
        Me.TBMinPlateOccurrences.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TBMinPlateOccurrences.Name = "TBMinPlateOccurrences"
        Me.TBMinPlateOccurrences.Size = New System.Drawing.Size(103, 20)
        Me.TBMinPlateOccurrences.TabIndex = 29
        Me.ToolTipSetup.SetToolTip(Me.TBMinPlateOccurrences, "Minimum number of times the plate should be read within the ""Max Recognition Peri" &
        "od""")
        '
        'TBMinRecognitionPeriod
        '
        Me.TBMinRecognitionPeriod.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.TBMinRecognitionPeriod.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBMinRecognitionPeriod.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBMinRecognitionPeriod.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.TBMinRecognitionPeriod.Location = New System.Drawing.Point(239, 395)
        Me.TBMinRecognitionPeriod.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TBMinRecognitionPeriod.Name = "TBMinRecognitionPeriod"
        Me.TBMinRecognitionPeriod.Size = New System.Drawing.Size(103, 20)
        Me.TBMinRecognitionPeriod.TabIndex = 28
        Me.ToolTipSetup.SetToolTip(Me.TBMinRecognitionPeriod, "Maximum time the OCR can spend reading one or more times the same plate (multiple" &
        " samples) until making its final decision")
        '
        'TBMaxPlatesDistance
        '
        Me.TBMaxPlatesDistance.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.TBMaxPlatesDistance.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBMaxPlatesDistance.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBMaxPlatesDistance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.TBMaxPlatesDistance.Location = New System.Drawing.Point(239, 361)
        Me.TBMaxPlatesDistance.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TBMaxPlatesDistance.Name = "TBMaxPlatesDistance"
        Me.TBMaxPlatesDistance.Size = New System.Drawing.Size(103, 20)
        Me.TBMaxPlatesDistance.TabIndex = 27
        Me.ToolTipSetup.SetToolTip(Me.TBMaxPlatesDistance, "Maximum difference between two plates to be considered as the same (Levenshtein di" &
        "stance)")
        '
        'TBPlateDuplicatedTimeout
        '
        Me.TBPlateDuplicatedTimeout.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.TBPlateDuplicatedTimeout.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBPlateDuplicatedTimeout.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBPlateDuplicatedTimeout.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.TBPlateDuplicatedTimeout.Location = New System.Drawing.Point(239, 326)
        Me.TBPlateDuplicatedTimeout.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TBPlateDuplicatedTimeout.Name = "TBPlateDuplicatedTimeout"
        Me.TBPlateDuplicatedTimeout.Size = New System.Drawing.Size(103, 20)
        Me.TBPlateDuplicatedTimeout.TabIndex = 26
        Me.ToolTipSetup.SetToolTip(Me.TBPlateDuplicatedTimeout, "Minimum elapsed time to report the same code twice (seconds)")
        '
        'Label48
        '
        Me.Label48.BackColor = System.Drawing.Color.Transparent
        Me.Label48.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label48.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label48.Location = New System.Drawing.Point(23, 361)
        Me.Label48.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(213, 20)
        Me.Label48.TabIndex = 59
        Me.Label48.Text = "Maximum plates distance"
        Me.Label48.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label62
        '
        Me.Label62.BackColor = System.Drawing.Color.Transparent
        Me.Label62.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label62.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label62.Location = New System.Drawing.Point(452, 87)
        Me.Label62.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(140, 28)
        Me.Label62.TabIndex = 57
        Me.Label62.Text = "Plate find depth"
        Me.Label62.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label61
        '
        Me.Label61.BackColor = System.Drawing.Color.Transparent
        Me.Label61.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label61.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label61.Location = New System.Drawing.Point(452, 48)
        Me.Label61.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(140, 28)
        Me.Label61.TabIndex = 46
        Me.Label61.Text = "OCR Complexity"
        Me.Label61.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label59
        '
        Me.Label59.BackColor = System.Drawing.Color.Transparent
        Me.Label59.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label59.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label59.Location = New System.Drawing.Point(23, 496)
        Me.Label59.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(140, 28)
        Me.Label59.TabIndex = 39
        Me.Label59.Text = "Image Rotation"
        Me.Label59.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label58
        '
        Me.Label58.BackColor = System.Drawing.Color.Transparent
        Me.Label58.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label58.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label58.Location = New System.Drawing.Point(23, 292)
        Me.Label58.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(213, 20)
        Me.Label58.TabIndex = 40
        Me.Label58.Text = "Max. slope angle"
        Me.Label58.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label57
        '
        Me.Label57.BackColor = System.Drawing.Color.Transparent
        Me.Label57.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label57.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label57.Location = New System.Drawing.Point(23, 257)
        Me.Label57.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(213, 20)
        Me.Label57.TabIndex = 41
        Me.Label57.Text = "Max. number of characters"
        Me.Label57.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label56
        '
        Me.Label56.BackColor = System.Drawing.Color.Transparent
        Me.Label56.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label56.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label56.Location = New System.Drawing.Point(23, 223)
        Me.Label56.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(213, 20)
        Me.Label56.TabIndex = 42
        Me.Label56.Text = "Min. number of characters"
        Me.Label56.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label55
        '
        Me.Label55.BackColor = System.Drawing.Color.Transparent
        Me.Label55.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label55.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label55.Location = New System.Drawing.Point(452, 127)
        Me.Label55.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(140, 28)
        Me.Label55.TabIndex = 43
        Me.Label55.Text = "Plate back mode"
        Me.Label55.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label54
        '
        Me.Label54.BackColor = System.Drawing.Color.Transparent
        Me.Label54.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label54.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label54.Location = New System.Drawing.Point(23, 188)
        Me.Label54.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(213, 20)
        Me.Label54.TabIndex = 44
        Me.Label54.Text = "Max. character height"
        Me.Label54.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label53
        '
        Me.Label53.BackColor = System.Drawing.Color.Transparent
        Me.Label53.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label53.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label53.Location = New System.Drawing.Point(23, 154)
        Me.Label53.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(213, 20)
        Me.Label53.TabIndex = 45
        Me.Label53.Text = "Min. character height"
        Me.Label53.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label52
        '
        Me.Label52.BackColor = System.Drawing.Color.Transparent
        Me.Label52.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label52.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label52.Location = New System.Drawing.Point(23, 119)
        Me.Label52.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(213, 20)
        Me.Label52.TabIndex = 47
        Me.Label52.Text = "Min. character confidence"
        Me.Label52.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label51
        '
        Me.Label51.BackColor = System.Drawing.Color.Transparent
        Me.Label51.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label51.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label51.Location = New System.Drawing.Point(23, 85)
        Me.Label51.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(213, 20)
        Me.Label51.TabIndex = 56
        Me.Label51.Text = "Min. global confidence"
        Me.Label51.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(452, 166)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(140, 28)
        Me.Label9.TabIndex = 50
        Me.Label9.Text = "Operating mode"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label70
        '
        Me.Label70.BackColor = System.Drawing.Color.Transparent
        Me.Label70.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label70.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label70.Location = New System.Drawing.Point(23, 530)
        Me.Label70.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(140, 28)
        Me.Label70.TabIndex = 50
        Me.Label70.Text = "Reported image"
        Me.Label70.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label68
        '
        Me.Label68.BackColor = System.Drawing.Color.Transparent
        Me.Label68.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label68.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label68.Location = New System.Drawing.Point(23, 464)
        Me.Label68.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(213, 20)
        Me.Label68.TabIndex = 53
        Me.Label68.Text = "Max. plate occurrences"
        Me.Label68.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label67
        '
        Me.Label67.BackColor = System.Drawing.Color.Transparent
        Me.Label67.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label67.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label67.Location = New System.Drawing.Point(23, 430)
        Me.Label67.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(213, 20)
        Me.Label67.TabIndex = 54
        Me.Label67.Text = "Min. plate occurrences"
        Me.Label67.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label66
        '
        Me.Label66.BackColor = System.Drawing.Color.Transparent
        Me.Label66.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label66.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label66.Location = New System.Drawing.Point(23, 395)
        Me.Label66.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(213, 20)
        Me.Label66.TabIndex = 60
        Me.Label66.Text = "Max recognition period"
        Me.Label66.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label47
        '
        Me.Label47.BackColor = System.Drawing.Color.Transparent
        Me.Label47.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label47.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label47.Location = New System.Drawing.Point(23, 326)
        Me.Label47.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(213, 20)
        Me.Label47.TabIndex = 58
        Me.Label47.Text = "Same plate timeout"
        Me.Label47.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ButtonCancel
        '
        Me.ButtonCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonCancel.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonCancel.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonCancel.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonCancel.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonCancel.Image = Global.DalbeTra.My.Resources.Resources.no32
        Me.ButtonCancel.Location = New System.Drawing.Point(1221, 618)
        Me.ButtonCancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(107, 52)
        Me.ButtonCancel.TabIndex = 52
        Me.ButtonCancel.UseVisualStyleBackColor = False
        '
        'ButtonOK
        '
        Me.ButtonOK.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonOK.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonOK.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonOK.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonOK.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonOK.ForeColor = System.Drawing.Color.White
        Me.ButtonOK.Image = Global.DalbeTra.My.Resources.Resources.yes32
        Me.ButtonOK.Location = New System.Drawing.Point(1107, 618)
        Me.ButtonOK.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(107, 52)
        Me.ButtonOK.TabIndex = 51
        Me.ButtonOK.UseVisualStyleBackColor = False
        '
        'ToolTipSetup
        '
        Me.ToolTipSetup.AutoPopDelay = 5000
        Me.ToolTipSetup.InitialDelay = 100
        Me.ToolTipSetup.ReshowDelay = 100
        Me.ToolTipSetup.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTipSetup.ToolTipTitle = "OCR help"
        '
        'ButtonRoiSetup
        '
        Me.ButtonRoiSetup.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonRoiSetup.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonRoiSetup.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonRoiSetup.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonRoiSetup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonRoiSetup.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonRoiSetup.Image = Global.DalbeTra.My.Resources.Resources.Color_balance
        Me.ButtonRoiSetup.Location = New System.Drawing.Point(131, 618)
        Me.ButtonRoiSetup.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ButtonRoiSetup.Name = "ButtonRoiSetup"
        Me.ButtonRoiSetup.Size = New System.Drawing.Size(107, 52)
        Me.ButtonRoiSetup.TabIndex = 51
        Me.ToolTipSetup.SetToolTip(Me.ButtonRoiSetup, "Region of Interest (ROI) Configruation")
        Me.ButtonRoiSetup.UseVisualStyleBackColor = False
        '
        'ButtonVideoSetup
        '
        Me.ButtonVideoSetup.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonVideoSetup.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonVideoSetup.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonVideoSetup.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonVideoSetup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonVideoSetup.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonVideoSetup.Image = Global.DalbeTra.My.Resources.Resources.Web_camera_v2
        Me.ButtonVideoSetup.Location = New System.Drawing.Point(16, 618)
        Me.ButtonVideoSetup.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ButtonVideoSetup.Name = "ButtonVideoSetup"
        Me.ButtonVideoSetup.Size = New System.Drawing.Size(107, 52)
        Me.ButtonVideoSetup.TabIndex = 51
        Me.ToolTipSetup.SetToolTip(Me.ButtonVideoSetup, "Video Configuration")
        Me.ButtonVideoSetup.UseVisualStyleBackColor = False
        '
        'ButtonAnalyticsSetup
        '
        Me.ButtonAnalyticsSetup.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonAnalyticsSetup.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonAnalyticsSetup.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonAnalyticsSetup.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonAnalyticsSetup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonAnalyticsSetup.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonAnalyticsSetup.Image = Global.DalbeTra.My.Resources.Resources.Eye
        Me.ButtonAnalyticsSetup.Location = New System.Drawing.Point(245, 618)
        Me.ButtonAnalyticsSetup.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ButtonAnalyticsSetup.Name = "ButtonAnalyticsSetup"
        Me.ButtonAnalyticsSetup.Size = New System.Drawing.Size(107, 52)
        Me.ButtonAnalyticsSetup.TabIndex = 51
        Me.ToolTipSetup.SetToolTip(Me.ButtonAnalyticsSetup, "Analytics Configuration")
        Me.ButtonAnalyticsSetup.UseVisualStyleBackColor = False
        '
        'ButtonResults
        '
        Me.ButtonResults.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonResults.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonResults.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonResults.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonResults.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonResults.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonResults.Image = Global.DalbeTra.My.Resources.Resources.publish_results
        Me.ButtonResults.Location = New System.Drawing.Point(360, 618)
        Me.ButtonResults.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ButtonResults.Name = "ButtonResults"
        Me.ButtonResults.Size = New System.Drawing.Size(107, 52)
        Me.ButtonResults.TabIndex = 51
        Me.ToolTipSetup.SetToolTip(Me.ButtonResults, "Results Publishing Configuration")
        Me.ButtonResults.UseVisualStyleBackColor = False
        '
        'FormSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1344, 678)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonVideoSetup)
        Me.Controls.Add(Me.ButtonResults)
        Me.Controls.Add(Me.ButtonAnalyticsSetup)
        Me.Controls.Add(Me.ButtonRoiSetup)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.GBOcr)
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "FormSetup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "EvroNor Plates Setup Configuration"
        Me.GBOcr.ResumeLayout(False)
        Me.GBOcr.PerformLayout()
        CType(Me.TrackBarCPUResources, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GBOcr As GroupBox
    Friend WithEvents ButtonCancel As Button
    Friend WithEvents ButtonOK As Button
    Friend WithEvents CBFindDepth As ComboBox
    Friend WithEvents CBOcrComplexity As ComboBox
    Friend WithEvents CBReportedImage As ComboBox
    Friend WithEvents CBImageRotation As ComboBox
    Friend WithEvents CBBackgroundMode As ComboBox
    Friend WithEvents TBMaxSlopeAngle As TextBox
    Friend WithEvents TBMaxNumChars As TextBox
    Friend WithEvents TBMinNumChars As TextBox
    Friend WithEvents TBMaxCharHeight As TextBox
    Friend WithEvents TBMinCharHeight As TextBox
    Friend WithEvents TBMinCharConfidence As TextBox
    Friend WithEvents TBMinGlobalConfidence As TextBox
    Friend WithEvents TBMaxPlateOccurrences As TextBox
    Friend WithEvents TBMinPlateOccurrences As TextBox
    Friend WithEvents TBMinRecognitionPeriod As TextBox
    Friend WithEvents TBMaxPlatesDistance As TextBox
    Friend WithEvents TBPlateDuplicatedTimeout As TextBox
    Friend WithEvents Label48 As Label
    Friend WithEvents Label62 As Label
    Friend WithEvents Label61 As Label
    Friend WithEvents Label59 As Label
    Friend WithEvents Label58 As Label
    Friend WithEvents Label57 As Label
    Friend WithEvents Label56 As Label
    Friend WithEvents Label55 As Label
    Friend WithEvents Label54 As Label
    Friend WithEvents Label53 As Label
    Friend WithEvents Label52 As Label
    Friend WithEvents Label51 As Label
    Friend WithEvents Label70 As Label
    Friend WithEvents Label68 As Label
    Friend WithEvents Label67 As Label
    Friend WithEvents Label66 As Label
    Friend WithEvents Label47 As Label
    Friend WithEvents ButtonDeleteCountry As Button
    Friend WithEvents ButtonDownCountry As Button
    Friend WithEvents ButtonUpCountry As Button
    Friend WithEvents ButtonAddCountry As Button
    Friend WithEvents Label64 As Label
    Friend WithEvents Label63 As Label
    Friend WithEvents LBCountriesSelected As ListBox
    Friend WithEvents LBCountriesAvailable As ListBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents ToolTipSetup As ToolTip
    Friend WithEvents ButtonRoiSetup As Button
    Friend WithEvents ButtonVideoSetup As Button
    Friend WithEvents Label8 As Label
    Friend WithEvents TBInstanceId As TextBox
    Friend WithEvents ButtonAnalyticsSetup As Button
    Friend WithEvents ButtonResults As Button
    Friend WithEvents CBOperatingMode As ComboBox
    Friend WithEvents Label9 As Label
    Friend WithEvents ButtonDeleteStateUSA As Button
    Friend WithEvents ButtonDownStateUSA As Button
    Friend WithEvents ButtonUpStateUSA As Button
    Friend WithEvents ButtonAddStateUSA As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents LBStateUsaSelected As ListBox
    Friend WithEvents LBStatesUsaAvailable As ListBox
    Friend WithEvents CBGrammarStrict As CheckBox
    Friend WithEvents CBSlantCorrection As CheckBox
    Friend WithEvents CBMultipleCountriesBalance As CheckBox
    Friend WithEvents CBImageContrastEnhancement As CheckBox
    Friend WithEvents CBMotionDetection As CheckBox
    Friend WithEvents Label11 As Label
    Friend WithEvents CBEnableGPU As CheckBox
    Friend WithEvents CBOcrDebug As CheckBox
    Friend WithEvents TrackBarCPUResources As TrackBar
    Friend WithEvents LabelCPUResources As Label
End Class
