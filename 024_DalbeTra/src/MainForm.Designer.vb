<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.ButtonExit = New System.Windows.Forms.Button()
        Me.LBPlates = New System.Windows.Forms.ListBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LabelVideoLive = New System.Windows.Forms.Label()
        Me.ButtonStartStop = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LabelPlateNumber = New System.Windows.Forms.Label()
        Me.CBSelectAuto = New System.Windows.Forms.CheckBox()
        Me.ButtonClearHistory = New System.Windows.Forms.Button()
        Me.LabelFileName = New System.Windows.Forms.Label()
        Me.PBBackgroundImage = New System.Windows.Forms.PictureBox()
        Me.PBLicensePlate = New System.Windows.Forms.PictureBox()
        Me.PBVideo = New System.Windows.Forms.PictureBox()
        Me.LabelVehicleDirection = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.LabelSpeed = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.LabelPlatesRead = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.LabelOcrTime = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.LabelGlobalConfidence = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.LabelTimeStamp = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.LabelCharactersHeight = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.LabelMultiplateRate = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.LabelCountry = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.LabelPlateNumberInfo = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.LabelUpTime = New System.Windows.Forms.Label()
        Me.LabelSystemTime = New System.Windows.Forms.Label()
        Me.ButtonSaveAs = New System.Windows.Forms.Button()
        Me.ButtonSave = New System.Windows.Forms.Button()
        Me.ButtonSetup = New System.Windows.Forms.Button()
        Me.ButtonLoad = New System.Windows.Forms.Button()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.LabelVehicleMake = New System.Windows.Forms.Label()
        Me.LabelVehicleModel = New System.Windows.Forms.Label()
        Me.LabelVehicleColor = New System.Windows.Forms.Label()
        Me.ToolTipSetup = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.LabelRoiId = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ButtonLicense = New System.Windows.Forms.Button()
        CType(Me.PBBackgroundImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PBLicensePlate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PBVideo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonExit
        '
        Me.ButtonExit.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonExit.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonExit.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonExit.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonExit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonExit.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonExit.ForeColor = System.Drawing.Color.FromArgb(CType(CType(17, Byte), Integer), CType(CType(17, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.ButtonExit.Image = My.Resources.quit
        Me.ButtonExit.Location = New System.Drawing.Point(784, 672)
        Me.ButtonExit.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonExit.Name = "ButtonExit"
        Me.ButtonExit.Size = New System.Drawing.Size(107, 52)
        Me.ButtonExit.TabIndex = 21
        Me.ToolTipSetup.SetToolTip(Me.ButtonExit, "Exit")
        Me.ButtonExit.UseVisualStyleBackColor = False
        '
        'LBPlates
        '
        Me.LBPlates.BackColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.LBPlates.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LBPlates.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LBPlates.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.LBPlates.FormattingEnabled = True
        Me.LBPlates.ItemHeight = 20
        Me.LBPlates.Location = New System.Drawing.Point(898, 131)
        Me.LBPlates.Margin = New System.Windows.Forms.Padding(4)
        Me.LBPlates.Name = "LBPlates"
        Me.LBPlates.ScrollAlwaysVisible = True
        Me.LBPlates.Size = New System.Drawing.Size(270, 362)
        Me.LBPlates.TabIndex = 22
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(136, Byte), Integer), CType(CType(136, Byte), Integer))
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(898, 85)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(270, 46)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "History"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelVideoLive
        '
        Me.LabelVideoLive.BackColor = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(136, Byte), Integer), CType(CType(136, Byte), Integer))
        Me.LabelVideoLive.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LabelVideoLive.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelVideoLive.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.LabelVideoLive.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LabelVideoLive.Location = New System.Drawing.Point(124, 85)
        Me.LabelVideoLive.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelVideoLive.Name = "LabelVideoLive"
        Me.LabelVideoLive.Size = New System.Drawing.Size(766, 46)
        Me.LabelVideoLive.TabIndex = 23
        Me.LabelVideoLive.Text = "Live Video 0x0 / 0 FPS"
        Me.LabelVideoLive.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ButtonStartStop
        '
        Me.ButtonStartStop.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonStartStop.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonStartStop.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonStartStop.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonStartStop.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonStartStop.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonStartStop.ForeColor = System.Drawing.Color.FromArgb(CType(CType(17, Byte), Integer), CType(CType(17, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.ButtonStartStop.Image = My.Resources.alpr_start
        Me.ButtonStartStop.Location = New System.Drawing.Point(660, 672)
        Me.ButtonStartStop.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonStartStop.Name = "ButtonStartStop"
        Me.ButtonStartStop.Size = New System.Drawing.Size(107, 52)
        Me.ButtonStartStop.TabIndex = 21
        Me.ToolTipSetup.SetToolTip(Me.ButtonStartStop, "Start / Stop EvroNor Plates Setup")
        Me.ButtonStartStop.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(136, Byte), Integer), CType(CType(136, Byte), Integer), CType(CType(136, Byte), Integer))
        Me.Label2.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(388, 46)
        Me.Label2.TabIndex = 23
        Me.Label2.Text = "ALPR / Analytics Results"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelPlateNumber
        '
        Me.LabelPlateNumber.BackColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.LabelPlateNumber.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LabelPlateNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPlateNumber.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.LabelPlateNumber.Location = New System.Drawing.Point(899, 502)
        Me.LabelPlateNumber.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelPlateNumber.Name = "LabelPlateNumber"
        Me.LabelPlateNumber.Size = New System.Drawing.Size(270, 60)
        Me.LabelPlateNumber.TabIndex = 27
        Me.LabelPlateNumber.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CBSelectAuto
        '
        Me.CBSelectAuto.Checked = True
        Me.CBSelectAuto.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBSelectAuto.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBSelectAuto.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.CBSelectAuto.Location = New System.Drawing.Point(908, 672)
        Me.CBSelectAuto.Margin = New System.Windows.Forms.Padding(4)
        Me.CBSelectAuto.Name = "CBSelectAuto"
        Me.CBSelectAuto.Size = New System.Drawing.Size(133, 52)
        Me.CBSelectAuto.TabIndex = 29
        Me.CBSelectAuto.Text = "Auto select last record"
        Me.CBSelectAuto.UseVisualStyleBackColor = True
        '
        'ButtonClearHistory
        '
        Me.ButtonClearHistory.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonClearHistory.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonClearHistory.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonClearHistory.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonClearHistory.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonClearHistory.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonClearHistory.ForeColor = System.Drawing.Color.FromArgb(CType(CType(17, Byte), Integer), CType(CType(17, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.ButtonClearHistory.Image = My.Resources.Clear
        Me.ButtonClearHistory.Location = New System.Drawing.Point(1055, 672)
        Me.ButtonClearHistory.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonClearHistory.Name = "ButtonClearHistory"
        Me.ButtonClearHistory.Size = New System.Drawing.Size(107, 52)
        Me.ButtonClearHistory.TabIndex = 21
        Me.ToolTipSetup.SetToolTip(Me.ButtonClearHistory, "Clear history records")
        Me.ButtonClearHistory.UseVisualStyleBackColor = False
        '
        'LabelFileName
        '
        Me.LabelFileName.AutoSize = True
        Me.LabelFileName.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelFileName.ForeColor = System.Drawing.Color.Yellow
        Me.LabelFileName.Location = New System.Drawing.Point(120, 672)
        Me.LabelFileName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelFileName.Name = "LabelFileName"
        Me.LabelFileName.Size = New System.Drawing.Size(256, 23)
        Me.LabelFileName.TabIndex = 23
        Me.LabelFileName.Text = "OCR #Id: None. File Name: None"
        '
        'PBBackgroundImage
        '
        Me.PBBackgroundImage.Dock = System.Windows.Forms.DockStyle.Top
        Me.PBBackgroundImage.Image = My.Resources.app_banner
        Me.PBBackgroundImage.Location = New System.Drawing.Point(0, 0)
        Me.PBBackgroundImage.Margin = New System.Windows.Forms.Padding(4)
        Me.PBBackgroundImage.Name = "PBBackgroundImage"
        Me.PBBackgroundImage.Size = New System.Drawing.Size(1589, 60)
        Me.PBBackgroundImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PBBackgroundImage.TabIndex = 30
        Me.PBBackgroundImage.TabStop = False
        '
        'PBLicensePlate
        '
        Me.PBLicensePlate.BackColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.PBLicensePlate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PBLicensePlate.Location = New System.Drawing.Point(899, 574)
        Me.PBLicensePlate.Margin = New System.Windows.Forms.Padding(4)
        Me.PBLicensePlate.Name = "PBLicensePlate"
        Me.PBLicensePlate.Size = New System.Drawing.Size(270, 82)
        Me.PBLicensePlate.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PBLicensePlate.TabIndex = 28
        Me.PBLicensePlate.TabStop = False
        '
        'PBVideo
        '
        Me.PBVideo.BackColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.PBVideo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PBVideo.Location = New System.Drawing.Point(124, 126)
        Me.PBVideo.Margin = New System.Windows.Forms.Padding(4)
        Me.PBVideo.Name = "PBVideo"
        Me.PBVideo.Size = New System.Drawing.Size(766, 530)
        Me.PBVideo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PBVideo.TabIndex = 19
        Me.PBVideo.TabStop = False
        '
        'LabelVehicleDirection
        '
        Me.LabelVehicleDirection.BackColor = System.Drawing.Color.Transparent
        Me.LabelVehicleDirection.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelVehicleDirection.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.LabelVehicleDirection.Location = New System.Drawing.Point(172, 472)
        Me.LabelVehicleDirection.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelVehicleDirection.Name = "LabelVehicleDirection"
        Me.LabelVehicleDirection.Size = New System.Drawing.Size(198, 31)
        Me.LabelVehicleDirection.TabIndex = 77
        Me.LabelVehicleDirection.Text = " -"
        Me.LabelVehicleDirection.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(19, 472)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(145, 31)
        Me.Label4.TabIndex = 71
        Me.Label4.Text = "Direction:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelSpeed
        '
        Me.LabelSpeed.BackColor = System.Drawing.Color.Transparent
        Me.LabelSpeed.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelSpeed.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.LabelSpeed.Location = New System.Drawing.Point(172, 438)
        Me.LabelSpeed.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelSpeed.Name = "LabelSpeed"
        Me.LabelSpeed.Size = New System.Drawing.Size(198, 31)
        Me.LabelSpeed.TabIndex = 65
        Me.LabelSpeed.Text = " -"
        Me.LabelSpeed.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(91, 438)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(73, 31)
        Me.Label10.TabIndex = 64
        Me.Label10.Text = "Speed:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelPlatesRead
        '
        Me.LabelPlatesRead.BackColor = System.Drawing.Color.Transparent
        Me.LabelPlatesRead.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPlatesRead.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.LabelPlatesRead.Location = New System.Drawing.Point(172, 403)
        Me.LabelPlatesRead.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelPlatesRead.Name = "LabelPlatesRead"
        Me.LabelPlatesRead.Size = New System.Drawing.Size(198, 31)
        Me.LabelPlatesRead.TabIndex = 62
        Me.LabelPlatesRead.Text = " -"
        Me.LabelPlatesRead.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(23, 369)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(141, 31)
        Me.Label11.TabIndex = 61
        Me.Label11.Text = "OCR Time:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelOcrTime
        '
        Me.LabelOcrTime.BackColor = System.Drawing.Color.Transparent
        Me.LabelOcrTime.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelOcrTime.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.LabelOcrTime.Location = New System.Drawing.Point(172, 369)
        Me.LabelOcrTime.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelOcrTime.Name = "LabelOcrTime"
        Me.LabelOcrTime.Size = New System.Drawing.Size(198, 31)
        Me.LabelOcrTime.TabIndex = 60
        Me.LabelOcrTime.Text = " -"
        Me.LabelOcrTime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(6, 197)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(158, 31)
        Me.Label8.TabIndex = 45
        Me.Label8.Text = "Global Confidence:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelGlobalConfidence
        '
        Me.LabelGlobalConfidence.BackColor = System.Drawing.Color.Transparent
        Me.LabelGlobalConfidence.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelGlobalConfidence.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.LabelGlobalConfidence.Location = New System.Drawing.Point(172, 197)
        Me.LabelGlobalConfidence.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelGlobalConfidence.Name = "LabelGlobalConfidence"
        Me.LabelGlobalConfidence.Size = New System.Drawing.Size(198, 31)
        Me.LabelGlobalConfidence.TabIndex = 37
        Me.LabelGlobalConfidence.Text = " -"
        Me.LabelGlobalConfidence.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(23, 300)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(141, 31)
        Me.Label7.TabIndex = 38
        Me.Label7.Text = "Timestamp:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelTimeStamp
        '
        Me.LabelTimeStamp.BackColor = System.Drawing.Color.Transparent
        Me.LabelTimeStamp.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelTimeStamp.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.LabelTimeStamp.Location = New System.Drawing.Point(172, 300)
        Me.LabelTimeStamp.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelTimeStamp.Name = "LabelTimeStamp"
        Me.LabelTimeStamp.Size = New System.Drawing.Size(198, 31)
        Me.LabelTimeStamp.TabIndex = 39
        Me.LabelTimeStamp.Text = " -"
        Me.LabelTimeStamp.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(11, 231)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(153, 31)
        Me.Label6.TabIndex = 40
        Me.Label6.Text = "Characters Height:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelCharactersHeight
        '
        Me.LabelCharactersHeight.BackColor = System.Drawing.Color.Transparent
        Me.LabelCharactersHeight.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelCharactersHeight.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.LabelCharactersHeight.Location = New System.Drawing.Point(172, 231)
        Me.LabelCharactersHeight.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelCharactersHeight.Name = "LabelCharactersHeight"
        Me.LabelCharactersHeight.Size = New System.Drawing.Size(198, 31)
        Me.LabelCharactersHeight.TabIndex = 41
        Me.LabelCharactersHeight.Text = " -"
        Me.LabelCharactersHeight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(19, 335)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(145, 31)
        Me.Label5.TabIndex = 42
        Me.Label5.Text = "Multiplate Rate:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelMultiplateRate
        '
        Me.LabelMultiplateRate.BackColor = System.Drawing.Color.Transparent
        Me.LabelMultiplateRate.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelMultiplateRate.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.LabelMultiplateRate.Location = New System.Drawing.Point(172, 335)
        Me.LabelMultiplateRate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelMultiplateRate.Name = "LabelMultiplateRate"
        Me.LabelMultiplateRate.Size = New System.Drawing.Size(198, 31)
        Me.LabelMultiplateRate.TabIndex = 43
        Me.LabelMultiplateRate.Text = " -"
        Me.LabelMultiplateRate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(23, 162)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(141, 31)
        Me.Label9.TabIndex = 44
        Me.Label9.Text = "Country:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelCountry
        '
        Me.LabelCountry.BackColor = System.Drawing.Color.Transparent
        Me.LabelCountry.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelCountry.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.LabelCountry.Location = New System.Drawing.Point(172, 162)
        Me.LabelCountry.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelCountry.Name = "LabelCountry"
        Me.LabelCountry.Size = New System.Drawing.Size(198, 31)
        Me.LabelCountry.TabIndex = 46
        Me.LabelCountry.Text = " -"
        Me.LabelCountry.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(23, 128)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(141, 31)
        Me.Label12.TabIndex = 47
        Me.Label12.Text = "Plate Number:"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.Label17.Location = New System.Drawing.Point(23, 403)
        Me.Label17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(141, 31)
        Me.Label17.TabIndex = 48
        Me.Label17.Text = "Plates Read:"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelPlateNumberInfo
        '
        Me.LabelPlateNumberInfo.BackColor = System.Drawing.Color.Transparent
        Me.LabelPlateNumberInfo.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelPlateNumberInfo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.LabelPlateNumberInfo.Location = New System.Drawing.Point(172, 128)
        Me.LabelPlateNumberInfo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelPlateNumberInfo.Name = "LabelPlateNumberInfo"
        Me.LabelPlateNumberInfo.Size = New System.Drawing.Size(198, 31)
        Me.LabelPlateNumberInfo.TabIndex = 50
        Me.LabelPlateNumberInfo.Text = " -"
        Me.LabelPlateNumberInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.Label14.Location = New System.Drawing.Point(10, 93)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(154, 31)
        Me.Label14.TabIndex = 51
        Me.Label14.Text = "Software Uptime:"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.Label16.Location = New System.Drawing.Point(15, 59)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(149, 31)
        Me.Label16.TabIndex = 53
        Me.Label16.Text = "System Time:"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelUpTime
        '
        Me.LabelUpTime.BackColor = System.Drawing.Color.Transparent
        Me.LabelUpTime.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelUpTime.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.LabelUpTime.Location = New System.Drawing.Point(172, 93)
        Me.LabelUpTime.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelUpTime.Name = "LabelUpTime"
        Me.LabelUpTime.Size = New System.Drawing.Size(198, 31)
        Me.LabelUpTime.TabIndex = 54
        Me.LabelUpTime.Text = " -"
        Me.LabelUpTime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelSystemTime
        '
        Me.LabelSystemTime.BackColor = System.Drawing.Color.Transparent
        Me.LabelSystemTime.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelSystemTime.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.LabelSystemTime.Location = New System.Drawing.Point(172, 59)
        Me.LabelSystemTime.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelSystemTime.Name = "LabelSystemTime"
        Me.LabelSystemTime.Size = New System.Drawing.Size(198, 31)
        Me.LabelSystemTime.TabIndex = 63
        Me.LabelSystemTime.Text = " -"
        Me.LabelSystemTime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ButtonSaveAs
        '
        Me.ButtonSaveAs.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonSaveAs.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonSaveAs.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonSaveAs.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonSaveAs.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonSaveAs.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonSaveAs.ForeColor = System.Drawing.Color.FromArgb(CType(CType(17, Byte), Integer), CType(CType(17, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.ButtonSaveAs.Image = My.Resources.Save_as
        Me.ButtonSaveAs.Location = New System.Drawing.Point(9, 270)
        Me.ButtonSaveAs.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonSaveAs.Name = "ButtonSaveAs"
        Me.ButtonSaveAs.Size = New System.Drawing.Size(107, 52)
        Me.ButtonSaveAs.TabIndex = 80
        Me.ToolTipSetup.SetToolTip(Me.ButtonSaveAs, "Save As file")
        Me.ButtonSaveAs.UseVisualStyleBackColor = False
        '
        'ButtonSave
        '
        Me.ButtonSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonSave.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonSave.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonSave.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonSave.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonSave.ForeColor = System.Drawing.Color.FromArgb(CType(CType(17, Byte), Integer), CType(CType(17, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.ButtonSave.Image = My.Resources.Save_file
        Me.ButtonSave.Location = New System.Drawing.Point(9, 201)
        Me.ButtonSave.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonSave.Name = "ButtonSave"
        Me.ButtonSave.Size = New System.Drawing.Size(107, 52)
        Me.ButtonSave.TabIndex = 81
        Me.ToolTipSetup.SetToolTip(Me.ButtonSave, "Save file")
        Me.ButtonSave.UseVisualStyleBackColor = False
        '
        'ButtonSetup
        '
        Me.ButtonSetup.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonSetup.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonSetup.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonSetup.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonSetup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonSetup.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonSetup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(17, Byte), Integer), CType(CType(17, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.ButtonSetup.Image = My.Resources.Setup
        Me.ButtonSetup.Location = New System.Drawing.Point(9, 339)
        Me.ButtonSetup.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonSetup.Name = "ButtonSetup"
        Me.ButtonSetup.Size = New System.Drawing.Size(107, 52)
        Me.ButtonSetup.TabIndex = 78
        Me.ToolTipSetup.SetToolTip(Me.ButtonSetup, "Configuration")
        Me.ButtonSetup.UseVisualStyleBackColor = False
        '
        'ButtonLoad
        '
        Me.ButtonLoad.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonLoad.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonLoad.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonLoad.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonLoad.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonLoad.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonLoad.ForeColor = System.Drawing.Color.FromArgb(CType(CType(17, Byte), Integer), CType(CType(17, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.ButtonLoad.Image = My.Resources.Open_file
        Me.ButtonLoad.Location = New System.Drawing.Point(9, 133)
        Me.ButtonLoad.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonLoad.Name = "ButtonLoad"
        Me.ButtonLoad.Size = New System.Drawing.Size(107, 52)
        Me.ButtonLoad.TabIndex = 79
        Me.ToolTipSetup.SetToolTip(Me.ButtonLoad, "Open EvroNor Plates Setup file")
        Me.ButtonLoad.UseVisualStyleBackColor = False
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(16, 507)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(148, 31)
        Me.Label13.TabIndex = 68
        Me.Label13.Text = "Vehicle Make"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.Label15.Location = New System.Drawing.Point(16, 541)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(148, 31)
        Me.Label15.TabIndex = 68
        Me.Label15.Text = "Vehicle Model"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.Color.Transparent
        Me.Label18.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.Label18.Location = New System.Drawing.Point(16, 576)
        Me.Label18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(148, 31)
        Me.Label18.TabIndex = 68
        Me.Label18.Text = "Vehicle Color:"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelVehicleMake
        '
        Me.LabelVehicleMake.BackColor = System.Drawing.Color.Transparent
        Me.LabelVehicleMake.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelVehicleMake.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.LabelVehicleMake.Location = New System.Drawing.Point(172, 507)
        Me.LabelVehicleMake.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelVehicleMake.Name = "LabelVehicleMake"
        Me.LabelVehicleMake.Size = New System.Drawing.Size(198, 31)
        Me.LabelVehicleMake.TabIndex = 74
        Me.LabelVehicleMake.Text = " -"
        Me.LabelVehicleMake.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelVehicleModel
        '
        Me.LabelVehicleModel.BackColor = System.Drawing.Color.Transparent
        Me.LabelVehicleModel.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelVehicleModel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.LabelVehicleModel.Location = New System.Drawing.Point(172, 541)
        Me.LabelVehicleModel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelVehicleModel.Name = "LabelVehicleModel"
        Me.LabelVehicleModel.Size = New System.Drawing.Size(198, 31)
        Me.LabelVehicleModel.TabIndex = 74
        Me.LabelVehicleModel.Text = " -"
        Me.LabelVehicleModel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelVehicleColor
        '
        Me.LabelVehicleColor.BackColor = System.Drawing.Color.Transparent
        Me.LabelVehicleColor.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelVehicleColor.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.LabelVehicleColor.Location = New System.Drawing.Point(172, 576)
        Me.LabelVehicleColor.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelVehicleColor.Name = "LabelVehicleColor"
        Me.LabelVehicleColor.Size = New System.Drawing.Size(198, 31)
        Me.LabelVehicleColor.TabIndex = 74
        Me.LabelVehicleColor.Text = " -"
        Me.LabelVehicleColor.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolTipSetup
        '
        Me.ToolTipSetup.AutoPopDelay = 5000
        Me.ToolTipSetup.InitialDelay = 100
        Me.ToolTipSetup.ReshowDelay = 100
        Me.ToolTipSetup.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTipSetup.ToolTipTitle = "OCR help"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(20, 266)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(144, 31)
        Me.Label3.TabIndex = 40
        Me.Label3.Text = "ROI Id:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelRoiId
        '
        Me.LabelRoiId.BackColor = System.Drawing.Color.Transparent
        Me.LabelRoiId.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelRoiId.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.LabelRoiId.Location = New System.Drawing.Point(172, 264)
        Me.LabelRoiId.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelRoiId.Name = "LabelRoiId"
        Me.LabelRoiId.Size = New System.Drawing.Size(198, 31)
        Me.LabelRoiId.TabIndex = 41
        Me.LabelRoiId.Text = " -"
        Me.LabelRoiId.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Label9)
        Me.Panel1.Controls.Add(Me.Label16)
        Me.Panel1.Controls.Add(Me.Label14)
        Me.Panel1.Controls.Add(Me.Label17)
        Me.Panel1.Controls.Add(Me.Label12)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.LabelVehicleColor)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.LabelVehicleModel)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.LabelVehicleMake)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.LabelVehicleDirection)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Controls.Add(Me.LabelSpeed)
        Me.Panel1.Controls.Add(Me.Label11)
        Me.Panel1.Controls.Add(Me.LabelPlatesRead)
        Me.Panel1.Controls.Add(Me.Label10)
        Me.Panel1.Controls.Add(Me.LabelOcrTime)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.LabelGlobalConfidence)
        Me.Panel1.Controls.Add(Me.Label13)
        Me.Panel1.Controls.Add(Me.LabelTimeStamp)
        Me.Panel1.Controls.Add(Me.Label15)
        Me.Panel1.Controls.Add(Me.LabelRoiId)
        Me.Panel1.Controls.Add(Me.Label18)
        Me.Panel1.Controls.Add(Me.LabelCharactersHeight)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.LabelMultiplateRate)
        Me.Panel1.Controls.Add(Me.LabelSystemTime)
        Me.Panel1.Controls.Add(Me.LabelCountry)
        Me.Panel1.Controls.Add(Me.LabelUpTime)
        Me.Panel1.Controls.Add(Me.LabelPlateNumberInfo)
        Me.Panel1.Location = New System.Drawing.Point(1184, 85)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(388, 633)
        Me.Panel1.TabIndex = 82
        '
        'ButtonLicense
        '
        Me.ButtonLicense.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonLicense.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonLicense.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonLicense.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonLicense.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonLicense.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonLicense.ForeColor = System.Drawing.Color.FromArgb(CType(CType(17, Byte), Integer), CType(CType(17, Byte), Integer), CType(CType(17, Byte), Integer))
        Me.ButtonLicense.Image = My.Resources.License
        Me.ButtonLicense.Location = New System.Drawing.Point(9, 408)
        Me.ButtonLicense.Margin = New System.Windows.Forms.Padding(4)
        Me.ButtonLicense.Name = "ButtonLicense"
        Me.ButtonLicense.Size = New System.Drawing.Size(107, 52)
        Me.ButtonLicense.TabIndex = 78
        Me.ToolTipSetup.SetToolTip(Me.ButtonLicense, "Check current EvroNor Plates Setup license")
        Me.ButtonLicense.UseVisualStyleBackColor = False
        Me.ButtonLicense.Visible = False
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ClientSize = New System.Drawing.Size(1589, 738)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ButtonSaveAs)
        Me.Controls.Add(Me.ButtonSave)
        Me.Controls.Add(Me.ButtonLicense)
        Me.Controls.Add(Me.ButtonSetup)
        Me.Controls.Add(Me.ButtonLoad)
        Me.Controls.Add(Me.PBBackgroundImage)
        Me.Controls.Add(Me.CBSelectAuto)
        Me.Controls.Add(Me.PBLicensePlate)
        Me.Controls.Add(Me.LabelPlateNumber)
        Me.Controls.Add(Me.LabelFileName)
        Me.Controls.Add(Me.LabelVideoLive)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LBPlates)
        Me.Controls.Add(Me.ButtonStartStop)
        Me.Controls.Add(Me.ButtonClearHistory)
        Me.Controls.Add(Me.ButtonExit)
        Me.Controls.Add(Me.PBVideo)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "MainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "EvroNor Plates Setup"
        CType(Me.PBBackgroundImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PBLicensePlate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PBVideo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PBVideo As System.Windows.Forms.PictureBox
    Friend WithEvents ButtonExit As System.Windows.Forms.Button
    Friend WithEvents LBPlates As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LabelVideoLive As System.Windows.Forms.Label
    Friend WithEvents ButtonStartStop As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LabelPlateNumber As System.Windows.Forms.Label
    Friend WithEvents PBLicensePlate As System.Windows.Forms.PictureBox
    Friend WithEvents CBSelectAuto As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonClearHistory As System.Windows.Forms.Button
    Friend WithEvents LabelFileName As System.Windows.Forms.Label
    Friend WithEvents PBBackgroundImage As PictureBox
    Friend WithEvents LabelVehicleDirection As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents LabelSpeed As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents LabelPlatesRead As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents LabelOcrTime As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents LabelGlobalConfidence As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents LabelTimeStamp As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents LabelCharactersHeight As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents LabelMultiplateRate As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents LabelCountry As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents LabelPlateNumberInfo As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents LabelUpTime As Label
    Friend WithEvents LabelSystemTime As Label
    Friend WithEvents ButtonSaveAs As Button
    Friend WithEvents ButtonSave As Button
    Friend WithEvents ButtonSetup As Button
    Friend WithEvents ButtonLoad As Button
    Friend WithEvents Label13 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents Label18 As Label
    Friend WithEvents LabelVehicleMake As Label
    Friend WithEvents LabelVehicleModel As Label
    Friend WithEvents LabelVehicleColor As Label
    Friend WithEvents ToolTipSetup As ToolTip
    Friend WithEvents Label3 As Label
    Friend WithEvents LabelRoiId As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents ButtonLicense As Button
End Class
