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
        Me.LBPlatesHistory = New System.Windows.Forms.ListBox()
        Me.LabelLastPlateNumber = New System.Windows.Forms.Label()
        Me.LabelStatus = New System.Windows.Forms.Label()
        Me.LabelExtAlprCamera = New System.Windows.Forms.Label()
        Me.PanelTechnicalView = New System.Windows.Forms.Panel()
        Me.PanelAlprView = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PBBanner = New System.Windows.Forms.PictureBox()
        Me.LVListAlpr = New System.Windows.Forms.ListView()
        Me.LabelExtPlatesRead = New System.Windows.Forms.Label()
        Me.LabelExtPlatesReadTitle = New System.Windows.Forms.Label()
        Me.PBIsolatedPlate = New System.Windows.Forms.PictureBox()
        Me.PBAlprImage = New System.Windows.Forms.PictureBox()
        Me.PBVideoLive = New System.Windows.Forms.PictureBox()
        Me.PanelStats = New System.Windows.Forms.Panel()
        Me.LabelResMode = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.LabelResVehicleColor = New System.Windows.Forms.Label()
        Me.LabelResModel = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.LabelResMake = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.LabelResVehicleDirection = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.LabelResSpeed = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.LabelResOcrTime = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label99 = New System.Windows.Forms.Label()
        Me.LabelResLongitude = New System.Windows.Forms.Label()
        Me.LabelResLatitude = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.LabelResGlobalConfidence = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.LabelResTimeStamp = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.LabelResRoiId = New System.Windows.Forms.Label()
        Me.LabelResCharactersHeight = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.LabelResMultiplateRate = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.LabelResPlateCategory = New System.Windows.Forms.Label()
        Me.LabelResCountryAndRegion = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LabelResAlprId = New System.Windows.Forms.Label()
        Me.LabelResPlateNumber = New System.Windows.Forms.Label()
        Me.LabelExtCamerasGroupTitle = New System.Windows.Forms.Label()
        Me.PanelMinimalist = New System.Windows.Forms.Panel()
        Me.LabelResVehicleColorMinimalist = New System.Windows.Forms.Label()
        Me.LabelResModelMinimalist = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.LabelResMakeMinimalist = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.LabelResVehicleDirectionMinimalist = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.LabelResSpeedMinimalist = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.ButtonRestoreView = New System.Windows.Forms.Button()
        Me.LabelResPlateMinimalist = New System.Windows.Forms.Label()
        Me.PanelButtons = New System.Windows.Forms.Panel()
        Me.ButtonLightMode = New System.Windows.Forms.Button()
        Me.ButtonSwitchVideo = New System.Windows.Forms.Button()
        Me.ButtonNextGroup = New System.Windows.Forms.Button()
        Me.ButtonAlprConfig = New System.Windows.Forms.Button()
        Me.ButtonStartStopAlpr = New System.Windows.Forms.Button()
        Me.ButtonExit = New System.Windows.Forms.Button()
        Me.ButtonSmallView = New System.Windows.Forms.Button()
        Me.ToolTipSetup = New System.Windows.Forms.ToolTip(Me.components)
        Me.LabelExtSoftware = New System.Windows.Forms.Label()
        Me.LabelExtSystem = New System.Windows.Forms.Label()
        Me.LabelResUpTime = New System.Windows.Forms.Label()
        Me.LabelResSystemTime = New System.Windows.Forms.Label()
        Me.ImagesListVideoStatus = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.LabelLicense = New System.Windows.Forms.Label()
        Me.PanelTechnicalView.SuspendLayout()
        Me.PanelAlprView.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.PBBanner, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PBIsolatedPlate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PBAlprImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PBVideoLive, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelStats.SuspendLayout()
        Me.PanelMinimalist.SuspendLayout()
        Me.PanelButtons.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'LBPlatesHistory
        '
        Me.LBPlatesHistory.BackColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.LBPlatesHistory.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LBPlatesHistory.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LBPlatesHistory.ForeColor = System.Drawing.Color.White
        Me.LBPlatesHistory.FormattingEnabled = True
        Me.LBPlatesHistory.ItemHeight = 20
        Me.LBPlatesHistory.Items.AddRange(New Object() {"[12] 23:32:12 MA1234VT"})
        Me.LBPlatesHistory.Location = New System.Drawing.Point(1, 3)
        Me.LBPlatesHistory.Name = "LBPlatesHistory"
        Me.LBPlatesHistory.Size = New System.Drawing.Size(163, 460)
        Me.LBPlatesHistory.TabIndex = 2
        Me.LBPlatesHistory.TabStop = False
        '
        'LabelLastPlateNumber
        '
        Me.LabelLastPlateNumber.BackColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.LabelLastPlateNumber.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LabelLastPlateNumber.Font = New System.Drawing.Font("Calibri", 45.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabelLastPlateNumber.ForeColor = System.Drawing.Color.White
        Me.LabelLastPlateNumber.Location = New System.Drawing.Point(479, 381)
        Me.LabelLastPlateNumber.Name = "LabelLastPlateNumber"
        Me.LabelLastPlateNumber.Size = New System.Drawing.Size(270, 81)
        Me.LabelLastPlateNumber.TabIndex = 2
        Me.LabelLastPlateNumber.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelStatus
        '
        Me.LabelStatus.BackColor = System.Drawing.Color.Transparent
        Me.LabelStatus.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelStatus.ForeColor = System.Drawing.Color.Yellow
        Me.LabelStatus.Location = New System.Drawing.Point(14, 556)
        Me.LabelStatus.Name = "LabelStatus"
        Me.LabelStatus.Size = New System.Drawing.Size(1230, 23)
        Me.LabelStatus.TabIndex = 2
        Me.LabelStatus.Text = "MA1234VT"
        Me.LabelStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelExtAlprCamera
        '
        Me.LabelExtAlprCamera.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.LabelExtAlprCamera.Font = New System.Drawing.Font("Arial", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.LabelExtAlprCamera.ForeColor = System.Drawing.Color.White
        Me.LabelExtAlprCamera.Location = New System.Drawing.Point(237, 58)
        Me.LabelExtAlprCamera.Name = "LabelExtAlprCamera"
        Me.LabelExtAlprCamera.Size = New System.Drawing.Size(509, 21)
        Me.LabelExtAlprCamera.TabIndex = 2
        Me.LabelExtAlprCamera.Text = "----"
        Me.LabelExtAlprCamera.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelTechnicalView
        '
        Me.PanelTechnicalView.Controls.Add(Me.PanelAlprView)
        Me.PanelTechnicalView.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.PanelTechnicalView.Location = New System.Drawing.Point(0, 0)
        Me.PanelTechnicalView.Name = "PanelTechnicalView"
        Me.PanelTechnicalView.Size = New System.Drawing.Size(1260, 558)
        Me.PanelTechnicalView.TabIndex = 11
        '
        'PanelAlprView
        '
        Me.PanelAlprView.BackColor = System.Drawing.Color.Transparent
        Me.PanelAlprView.Controls.Add(Me.Panel1)
        Me.PanelAlprView.Controls.Add(Me.PBBanner)
        Me.PanelAlprView.Controls.Add(Me.LVListAlpr)
        Me.PanelAlprView.Controls.Add(Me.LabelExtPlatesRead)
        Me.PanelAlprView.Controls.Add(Me.LabelExtPlatesReadTitle)
        Me.PanelAlprView.Controls.Add(Me.PBIsolatedPlate)
        Me.PanelAlprView.Controls.Add(Me.PBAlprImage)
        Me.PanelAlprView.Controls.Add(Me.PBVideoLive)
        Me.PanelAlprView.Controls.Add(Me.PanelStats)
        Me.PanelAlprView.Controls.Add(Me.LabelExtAlprCamera)
        Me.PanelAlprView.Controls.Add(Me.LabelExtCamerasGroupTitle)
        Me.PanelAlprView.Controls.Add(Me.LabelLastPlateNumber)
        Me.PanelAlprView.Location = New System.Drawing.Point(0, -1)
        Me.PanelAlprView.Name = "PanelAlprView"
        Me.PanelAlprView.Size = New System.Drawing.Size(1260, 560)
        Me.PanelAlprView.TabIndex = 11
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.LBPlatesHistory)
        Me.Panel1.Location = New System.Drawing.Point(755, 82)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(163, 470)
        Me.Panel1.TabIndex = 19
        '
        'PBBanner
        '
        Me.PBBanner.Location = New System.Drawing.Point(0, 0)
        Me.PBBanner.Name = "PBBanner"
        Me.PBBanner.Size = New System.Drawing.Size(1260, 48)
        Me.PBBanner.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PBBanner.TabIndex = 18
        Me.PBBanner.TabStop = False
        '
        'LVListAlpr
        '
        Me.LVListAlpr.BackColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.LVListAlpr.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LVListAlpr.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LVListAlpr.ForeColor = System.Drawing.Color.Yellow
        Me.LVListAlpr.FullRowSelect = True
        Me.LVListAlpr.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LVListAlpr.HideSelection = False
        Me.LVListAlpr.Location = New System.Drawing.Point(15, 82)
        Me.LVListAlpr.MultiSelect = False
        Me.LVListAlpr.Name = "LVListAlpr"
        Me.LVListAlpr.Size = New System.Drawing.Size(219, 470)
        Me.LVListAlpr.TabIndex = 17
        Me.LVListAlpr.UseCompatibleStateImageBehavior = False
        '
        'LabelExtPlatesRead
        '
        Me.LabelExtPlatesRead.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.LabelExtPlatesRead.Font = New System.Drawing.Font("Arial", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabelExtPlatesRead.ForeColor = System.Drawing.Color.White
        Me.LabelExtPlatesRead.Location = New System.Drawing.Point(842, 56)
        Me.LabelExtPlatesRead.Name = "LabelExtPlatesRead"
        Me.LabelExtPlatesRead.Size = New System.Drawing.Size(76, 24)
        Me.LabelExtPlatesRead.TabIndex = 15
        Me.LabelExtPlatesRead.Text = "0"
        Me.LabelExtPlatesRead.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelExtPlatesReadTitle
        '
        Me.LabelExtPlatesReadTitle.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.LabelExtPlatesReadTitle.Font = New System.Drawing.Font("Arial", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabelExtPlatesReadTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LabelExtPlatesReadTitle.Location = New System.Drawing.Point(752, 56)
        Me.LabelExtPlatesReadTitle.Name = "LabelExtPlatesReadTitle"
        Me.LabelExtPlatesReadTitle.Size = New System.Drawing.Size(95, 24)
        Me.LabelExtPlatesReadTitle.TabIndex = 16
        Me.LabelExtPlatesReadTitle.Text = "Plates Read:"
        Me.LabelExtPlatesReadTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PBIsolatedPlate
        '
        Me.PBIsolatedPlate.BackColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.PBIsolatedPlate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PBIsolatedPlate.Location = New System.Drawing.Point(479, 472)
        Me.PBIsolatedPlate.Name = "PBIsolatedPlate"
        Me.PBIsolatedPlate.Size = New System.Drawing.Size(270, 80)
        Me.PBIsolatedPlate.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PBIsolatedPlate.TabIndex = 14
        Me.PBIsolatedPlate.TabStop = False
        '
        'PBAlprImage
        '
        Me.PBAlprImage.BackColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.PBAlprImage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PBAlprImage.Location = New System.Drawing.Point(240, 381)
        Me.PBAlprImage.Name = "PBAlprImage"
        Me.PBAlprImage.Size = New System.Drawing.Size(233, 171)
        Me.PBAlprImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PBAlprImage.TabIndex = 14
        Me.PBAlprImage.TabStop = False
        '
        'PBVideoLive
        '
        Me.PBVideoLive.BackColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.PBVideoLive.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PBVideoLive.Location = New System.Drawing.Point(240, 82)
        Me.PBVideoLive.Name = "PBVideoLive"
        Me.PBVideoLive.Size = New System.Drawing.Size(509, 289)
        Me.PBVideoLive.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PBVideoLive.TabIndex = 14
        Me.PBVideoLive.TabStop = False
        '
        'PanelStats
        '
        Me.PanelStats.BackColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.PanelStats.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelStats.Controls.Add(Me.LabelResMode)
        Me.PanelStats.Controls.Add(Me.Label21)
        Me.PanelStats.Controls.Add(Me.LabelResVehicleColor)
        Me.PanelStats.Controls.Add(Me.LabelResModel)
        Me.PanelStats.Controls.Add(Me.Label29)
        Me.PanelStats.Controls.Add(Me.Label28)
        Me.PanelStats.Controls.Add(Me.LabelResMake)
        Me.PanelStats.Controls.Add(Me.Label26)
        Me.PanelStats.Controls.Add(Me.LabelResVehicleDirection)
        Me.PanelStats.Controls.Add(Me.Label4)
        Me.PanelStats.Controls.Add(Me.LabelResSpeed)
        Me.PanelStats.Controls.Add(Me.Label10)
        Me.PanelStats.Controls.Add(Me.Label11)
        Me.PanelStats.Controls.Add(Me.LabelResOcrTime)
        Me.PanelStats.Controls.Add(Me.Label18)
        Me.PanelStats.Controls.Add(Me.Label99)
        Me.PanelStats.Controls.Add(Me.LabelResLongitude)
        Me.PanelStats.Controls.Add(Me.LabelResLatitude)
        Me.PanelStats.Controls.Add(Me.Label8)
        Me.PanelStats.Controls.Add(Me.LabelResGlobalConfidence)
        Me.PanelStats.Controls.Add(Me.Label7)
        Me.PanelStats.Controls.Add(Me.LabelResTimeStamp)
        Me.PanelStats.Controls.Add(Me.Label1)
        Me.PanelStats.Controls.Add(Me.Label6)
        Me.PanelStats.Controls.Add(Me.LabelResRoiId)
        Me.PanelStats.Controls.Add(Me.LabelResCharactersHeight)
        Me.PanelStats.Controls.Add(Me.Label5)
        Me.PanelStats.Controls.Add(Me.LabelResMultiplateRate)
        Me.PanelStats.Controls.Add(Me.Label9)
        Me.PanelStats.Controls.Add(Me.Label3)
        Me.PanelStats.Controls.Add(Me.LabelResPlateCategory)
        Me.PanelStats.Controls.Add(Me.LabelResCountryAndRegion)
        Me.PanelStats.Controls.Add(Me.Label15)
        Me.PanelStats.Controls.Add(Me.Label2)
        Me.PanelStats.Controls.Add(Me.LabelResAlprId)
        Me.PanelStats.Controls.Add(Me.LabelResPlateNumber)
        Me.PanelStats.Location = New System.Drawing.Point(925, 82)
        Me.PanelStats.Name = "PanelStats"
        Me.PanelStats.Size = New System.Drawing.Size(320, 470)
        Me.PanelStats.TabIndex = 12
        '
        'LabelResMode
        '
        Me.LabelResMode.BackColor = System.Drawing.Color.Transparent
        Me.LabelResMode.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelResMode.ForeColor = System.Drawing.Color.White
        Me.LabelResMode.Location = New System.Drawing.Point(138, 294)
        Me.LabelResMode.Name = "LabelResMode"
        Me.LabelResMode.Size = New System.Drawing.Size(174, 24)
        Me.LabelResMode.TabIndex = 34
        Me.LabelResMode.Text = " -"
        Me.LabelResMode.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.Transparent
        Me.Label21.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.Label21.Location = New System.Drawing.Point(7, 294)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(124, 24)
        Me.Label21.TabIndex = 35
        Me.Label21.Text = "Mode:"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelResVehicleColor
        '
        Me.LabelResVehicleColor.BackColor = System.Drawing.Color.Transparent
        Me.LabelResVehicleColor.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelResVehicleColor.ForeColor = System.Drawing.Color.White
        Me.LabelResVehicleColor.Location = New System.Drawing.Point(138, 419)
        Me.LabelResVehicleColor.Name = "LabelResVehicleColor"
        Me.LabelResVehicleColor.Size = New System.Drawing.Size(174, 24)
        Me.LabelResVehicleColor.TabIndex = 28
        Me.LabelResVehicleColor.Text = " -"
        Me.LabelResVehicleColor.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelResModel
        '
        Me.LabelResModel.BackColor = System.Drawing.Color.Transparent
        Me.LabelResModel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelResModel.ForeColor = System.Drawing.Color.White
        Me.LabelResModel.Location = New System.Drawing.Point(138, 390)
        Me.LabelResModel.Name = "LabelResModel"
        Me.LabelResModel.Size = New System.Drawing.Size(174, 24)
        Me.LabelResModel.TabIndex = 29
        Me.LabelResModel.Text = " -"
        Me.LabelResModel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label29
        '
        Me.Label29.BackColor = System.Drawing.Color.Transparent
        Me.Label29.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.Label29.Location = New System.Drawing.Point(7, 419)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(124, 24)
        Me.Label29.TabIndex = 22
        Me.Label29.Text = "Vehicle Color:"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label28
        '
        Me.Label28.BackColor = System.Drawing.Color.Transparent
        Me.Label28.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label28.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.Label28.Location = New System.Drawing.Point(7, 390)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(124, 24)
        Me.Label28.TabIndex = 23
        Me.Label28.Text = "Model:"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelResMake
        '
        Me.LabelResMake.BackColor = System.Drawing.Color.Transparent
        Me.LabelResMake.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelResMake.ForeColor = System.Drawing.Color.White
        Me.LabelResMake.Location = New System.Drawing.Point(138, 366)
        Me.LabelResMake.Name = "LabelResMake"
        Me.LabelResMake.Size = New System.Drawing.Size(174, 24)
        Me.LabelResMake.TabIndex = 32
        Me.LabelResMake.Text = " -"
        Me.LabelResMake.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.Color.Transparent
        Me.Label26.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.Label26.Location = New System.Drawing.Point(7, 366)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(124, 24)
        Me.Label26.TabIndex = 26
        Me.Label26.Text = "Make:"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelResVehicleDirection
        '
        Me.LabelResVehicleDirection.BackColor = System.Drawing.Color.Transparent
        Me.LabelResVehicleDirection.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelResVehicleDirection.ForeColor = System.Drawing.Color.White
        Me.LabelResVehicleDirection.Location = New System.Drawing.Point(138, 342)
        Me.LabelResVehicleDirection.Name = "LabelResVehicleDirection"
        Me.LabelResVehicleDirection.Size = New System.Drawing.Size(174, 24)
        Me.LabelResVehicleDirection.TabIndex = 33
        Me.LabelResVehicleDirection.Text = " -"
        Me.LabelResVehicleDirection.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(7, 342)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(124, 24)
        Me.Label4.TabIndex = 27
        Me.Label4.Text = "Direction:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelResSpeed
        '
        Me.LabelResSpeed.BackColor = System.Drawing.Color.Transparent
        Me.LabelResSpeed.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelResSpeed.ForeColor = System.Drawing.Color.White
        Me.LabelResSpeed.Location = New System.Drawing.Point(138, 318)
        Me.LabelResSpeed.Name = "LabelResSpeed"
        Me.LabelResSpeed.Size = New System.Drawing.Size(174, 24)
        Me.LabelResSpeed.TabIndex = 21
        Me.LabelResSpeed.Text = " -"
        Me.LabelResSpeed.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(7, 318)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(124, 24)
        Me.Label10.TabIndex = 20
        Me.Label10.Text = "Speed:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(7, 270)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(124, 24)
        Me.Label11.TabIndex = 2
        Me.Label11.Text = "OCR Time:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelResOcrTime
        '
        Me.LabelResOcrTime.BackColor = System.Drawing.Color.Transparent
        Me.LabelResOcrTime.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelResOcrTime.ForeColor = System.Drawing.Color.White
        Me.LabelResOcrTime.Location = New System.Drawing.Point(138, 270)
        Me.LabelResOcrTime.Name = "LabelResOcrTime"
        Me.LabelResOcrTime.Size = New System.Drawing.Size(174, 24)
        Me.LabelResOcrTime.TabIndex = 2
        Me.LabelResOcrTime.Text = " -"
        Me.LabelResOcrTime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.Color.Transparent
        Me.Label18.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.Label18.Location = New System.Drawing.Point(7, 30)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(124, 24)
        Me.Label18.TabIndex = 2
        Me.Label18.Text = "Longitude:"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label99
        '
        Me.Label99.BackColor = System.Drawing.Color.Transparent
        Me.Label99.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label99.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.Label99.Location = New System.Drawing.Point(7, 6)
        Me.Label99.Name = "Label99"
        Me.Label99.Size = New System.Drawing.Size(124, 24)
        Me.Label99.TabIndex = 2
        Me.Label99.Text = "Latitude:"
        Me.Label99.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelResLongitude
        '
        Me.LabelResLongitude.BackColor = System.Drawing.Color.Transparent
        Me.LabelResLongitude.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelResLongitude.ForeColor = System.Drawing.Color.White
        Me.LabelResLongitude.Location = New System.Drawing.Point(138, 30)
        Me.LabelResLongitude.Name = "LabelResLongitude"
        Me.LabelResLongitude.Size = New System.Drawing.Size(174, 24)
        Me.LabelResLongitude.TabIndex = 2
        Me.LabelResLongitude.Text = " -"
        Me.LabelResLongitude.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelResLatitude
        '
        Me.LabelResLatitude.BackColor = System.Drawing.Color.Transparent
        Me.LabelResLatitude.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelResLatitude.ForeColor = System.Drawing.Color.White
        Me.LabelResLatitude.Location = New System.Drawing.Point(138, 6)
        Me.LabelResLatitude.Name = "LabelResLatitude"
        Me.LabelResLatitude.Size = New System.Drawing.Size(174, 24)
        Me.LabelResLatitude.TabIndex = 2
        Me.LabelResLatitude.Text = " -"
        Me.LabelResLatitude.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(7, 150)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(124, 24)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "Global Confidence:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelResGlobalConfidence
        '
        Me.LabelResGlobalConfidence.BackColor = System.Drawing.Color.Transparent
        Me.LabelResGlobalConfidence.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelResGlobalConfidence.ForeColor = System.Drawing.Color.White
        Me.LabelResGlobalConfidence.Location = New System.Drawing.Point(138, 150)
        Me.LabelResGlobalConfidence.Name = "LabelResGlobalConfidence"
        Me.LabelResGlobalConfidence.Size = New System.Drawing.Size(174, 24)
        Me.LabelResGlobalConfidence.TabIndex = 2
        Me.LabelResGlobalConfidence.Text = " -"
        Me.LabelResGlobalConfidence.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(7, 222)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(124, 24)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "Timestamp:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelResTimeStamp
        '
        Me.LabelResTimeStamp.BackColor = System.Drawing.Color.Transparent
        Me.LabelResTimeStamp.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelResTimeStamp.ForeColor = System.Drawing.Color.White
        Me.LabelResTimeStamp.Location = New System.Drawing.Point(138, 222)
        Me.LabelResTimeStamp.Name = "LabelResTimeStamp"
        Me.LabelResTimeStamp.Size = New System.Drawing.Size(174, 24)
        Me.LabelResTimeStamp.TabIndex = 2
        Me.LabelResTimeStamp.Text = " -"
        Me.LabelResTimeStamp.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(7, 198)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(124, 24)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "ROI Id:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(7, 174)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(124, 24)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "Characters Height:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelResRoiId
        '
        Me.LabelResRoiId.BackColor = System.Drawing.Color.Transparent
        Me.LabelResRoiId.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelResRoiId.ForeColor = System.Drawing.Color.White
        Me.LabelResRoiId.Location = New System.Drawing.Point(138, 198)
        Me.LabelResRoiId.Name = "LabelResRoiId"
        Me.LabelResRoiId.Size = New System.Drawing.Size(174, 24)
        Me.LabelResRoiId.TabIndex = 2
        Me.LabelResRoiId.Text = " -"
        Me.LabelResRoiId.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelResCharactersHeight
        '
        Me.LabelResCharactersHeight.BackColor = System.Drawing.Color.Transparent
        Me.LabelResCharactersHeight.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelResCharactersHeight.ForeColor = System.Drawing.Color.White
        Me.LabelResCharactersHeight.Location = New System.Drawing.Point(138, 174)
        Me.LabelResCharactersHeight.Name = "LabelResCharactersHeight"
        Me.LabelResCharactersHeight.Size = New System.Drawing.Size(174, 24)
        Me.LabelResCharactersHeight.TabIndex = 2
        Me.LabelResCharactersHeight.Text = " -"
        Me.LabelResCharactersHeight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(7, 246)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(124, 24)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Multiplate Rate:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelResMultiplateRate
        '
        Me.LabelResMultiplateRate.BackColor = System.Drawing.Color.Transparent
        Me.LabelResMultiplateRate.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelResMultiplateRate.ForeColor = System.Drawing.Color.White
        Me.LabelResMultiplateRate.Location = New System.Drawing.Point(138, 246)
        Me.LabelResMultiplateRate.Name = "LabelResMultiplateRate"
        Me.LabelResMultiplateRate.Size = New System.Drawing.Size(174, 24)
        Me.LabelResMultiplateRate.TabIndex = 2
        Me.LabelResMultiplateRate.Text = " -"
        Me.LabelResMultiplateRate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(7, 126)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(124, 24)
        Me.Label9.TabIndex = 2
        Me.Label9.Text = "Plate Category:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(7, 102)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(124, 24)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Country:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelResPlateCategory
        '
        Me.LabelResPlateCategory.BackColor = System.Drawing.Color.Transparent
        Me.LabelResPlateCategory.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelResPlateCategory.ForeColor = System.Drawing.Color.White
        Me.LabelResPlateCategory.Location = New System.Drawing.Point(138, 126)
        Me.LabelResPlateCategory.Name = "LabelResPlateCategory"
        Me.LabelResPlateCategory.Size = New System.Drawing.Size(174, 24)
        Me.LabelResPlateCategory.TabIndex = 2
        Me.LabelResPlateCategory.Text = " -"
        Me.LabelResPlateCategory.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelResCountryAndRegion
        '
        Me.LabelResCountryAndRegion.BackColor = System.Drawing.Color.Transparent
        Me.LabelResCountryAndRegion.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelResCountryAndRegion.ForeColor = System.Drawing.Color.White
        Me.LabelResCountryAndRegion.Location = New System.Drawing.Point(138, 102)
        Me.LabelResCountryAndRegion.Name = "LabelResCountryAndRegion"
        Me.LabelResCountryAndRegion.Size = New System.Drawing.Size(174, 24)
        Me.LabelResCountryAndRegion.TabIndex = 2
        Me.LabelResCountryAndRegion.Text = " -"
        Me.LabelResCountryAndRegion.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.Label15.Location = New System.Drawing.Point(7, 54)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(124, 24)
        Me.Label15.TabIndex = 2
        Me.Label15.Text = "ALPR Camera ID:"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(7, 78)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(124, 24)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Plate Number:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelResAlprId
        '
        Me.LabelResAlprId.BackColor = System.Drawing.Color.Transparent
        Me.LabelResAlprId.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelResAlprId.ForeColor = System.Drawing.Color.White
        Me.LabelResAlprId.Location = New System.Drawing.Point(138, 54)
        Me.LabelResAlprId.Name = "LabelResAlprId"
        Me.LabelResAlprId.Size = New System.Drawing.Size(174, 24)
        Me.LabelResAlprId.TabIndex = 2
        Me.LabelResAlprId.Text = " -"
        Me.LabelResAlprId.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelResPlateNumber
        '
        Me.LabelResPlateNumber.BackColor = System.Drawing.Color.Transparent
        Me.LabelResPlateNumber.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelResPlateNumber.ForeColor = System.Drawing.Color.White
        Me.LabelResPlateNumber.Location = New System.Drawing.Point(138, 78)
        Me.LabelResPlateNumber.Name = "LabelResPlateNumber"
        Me.LabelResPlateNumber.Size = New System.Drawing.Size(174, 24)
        Me.LabelResPlateNumber.TabIndex = 2
        Me.LabelResPlateNumber.Text = " -"
        Me.LabelResPlateNumber.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelExtCamerasGroupTitle
        '
        Me.LabelExtCamerasGroupTitle.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.LabelExtCamerasGroupTitle.Font = New System.Drawing.Font("Arial", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.LabelExtCamerasGroupTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LabelExtCamerasGroupTitle.Location = New System.Drawing.Point(12, 58)
        Me.LabelExtCamerasGroupTitle.Name = "LabelExtCamerasGroupTitle"
        Me.LabelExtCamerasGroupTitle.Size = New System.Drawing.Size(222, 21)
        Me.LabelExtCamerasGroupTitle.TabIndex = 2
        Me.LabelExtCamerasGroupTitle.Text = "Cameras"
        Me.LabelExtCamerasGroupTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelMinimalist
        '
        Me.PanelMinimalist.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.PanelMinimalist.Controls.Add(Me.LabelResVehicleColorMinimalist)
        Me.PanelMinimalist.Controls.Add(Me.LabelResModelMinimalist)
        Me.PanelMinimalist.Controls.Add(Me.Label20)
        Me.PanelMinimalist.Controls.Add(Me.Label24)
        Me.PanelMinimalist.Controls.Add(Me.LabelResMakeMinimalist)
        Me.PanelMinimalist.Controls.Add(Me.Label31)
        Me.PanelMinimalist.Controls.Add(Me.LabelResVehicleDirectionMinimalist)
        Me.PanelMinimalist.Controls.Add(Me.Label33)
        Me.PanelMinimalist.Controls.Add(Me.LabelResSpeedMinimalist)
        Me.PanelMinimalist.Controls.Add(Me.Label36)
        Me.PanelMinimalist.Controls.Add(Me.Label35)
        Me.PanelMinimalist.Controls.Add(Me.ButtonRestoreView)
        Me.PanelMinimalist.Controls.Add(Me.LabelResPlateMinimalist)
        Me.PanelMinimalist.Location = New System.Drawing.Point(0, 0)
        Me.PanelMinimalist.Name = "PanelMinimalist"
        Me.PanelMinimalist.Size = New System.Drawing.Size(435, 223)
        Me.PanelMinimalist.TabIndex = 16
        Me.PanelMinimalist.Visible = False
        '
        'LabelResVehicleColorMinimalist
        '
        Me.LabelResVehicleColorMinimalist.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.LabelResVehicleColorMinimalist.Font = New System.Drawing.Font("Arial", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabelResVehicleColorMinimalist.ForeColor = System.Drawing.Color.White
        Me.LabelResVehicleColorMinimalist.Location = New System.Drawing.Point(241, 162)
        Me.LabelResVehicleColorMinimalist.Name = "LabelResVehicleColorMinimalist"
        Me.LabelResVehicleColorMinimalist.Size = New System.Drawing.Size(174, 24)
        Me.LabelResVehicleColorMinimalist.TabIndex = 42
        Me.LabelResVehicleColorMinimalist.Text = " -"
        Me.LabelResVehicleColorMinimalist.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelResModelMinimalist
        '
        Me.LabelResModelMinimalist.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.LabelResModelMinimalist.Font = New System.Drawing.Font("Arial", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabelResModelMinimalist.ForeColor = System.Drawing.Color.White
        Me.LabelResModelMinimalist.Location = New System.Drawing.Point(241, 137)
        Me.LabelResModelMinimalist.Name = "LabelResModelMinimalist"
        Me.LabelResModelMinimalist.Size = New System.Drawing.Size(174, 24)
        Me.LabelResModelMinimalist.TabIndex = 43
        Me.LabelResModelMinimalist.Text = " -"
        Me.LabelResModelMinimalist.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.Label20.Font = New System.Drawing.Font("Arial", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.Color.Yellow
        Me.Label20.Location = New System.Drawing.Point(94, 162)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(140, 24)
        Me.Label20.TabIndex = 36
        Me.Label20.Text = "Vehicle Color:"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.Label24.Font = New System.Drawing.Font("Arial", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Label24.ForeColor = System.Drawing.Color.Yellow
        Me.Label24.Location = New System.Drawing.Point(94, 137)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(140, 24)
        Me.Label24.TabIndex = 37
        Me.Label24.Text = "Model:"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelResMakeMinimalist
        '
        Me.LabelResMakeMinimalist.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.LabelResMakeMinimalist.Font = New System.Drawing.Font("Arial", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabelResMakeMinimalist.ForeColor = System.Drawing.Color.White
        Me.LabelResMakeMinimalist.Location = New System.Drawing.Point(241, 112)
        Me.LabelResMakeMinimalist.Name = "LabelResMakeMinimalist"
        Me.LabelResMakeMinimalist.Size = New System.Drawing.Size(174, 24)
        Me.LabelResMakeMinimalist.TabIndex = 46
        Me.LabelResMakeMinimalist.Text = " -"
        Me.LabelResMakeMinimalist.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label31
        '
        Me.Label31.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.Label31.Font = New System.Drawing.Font("Arial", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Label31.ForeColor = System.Drawing.Color.Yellow
        Me.Label31.Location = New System.Drawing.Point(94, 112)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(140, 24)
        Me.Label31.TabIndex = 40
        Me.Label31.Text = "Make:"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelResVehicleDirectionMinimalist
        '
        Me.LabelResVehicleDirectionMinimalist.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.LabelResVehicleDirectionMinimalist.Font = New System.Drawing.Font("Arial", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabelResVehicleDirectionMinimalist.ForeColor = System.Drawing.Color.White
        Me.LabelResVehicleDirectionMinimalist.Location = New System.Drawing.Point(241, 82)
        Me.LabelResVehicleDirectionMinimalist.Name = "LabelResVehicleDirectionMinimalist"
        Me.LabelResVehicleDirectionMinimalist.Size = New System.Drawing.Size(174, 24)
        Me.LabelResVehicleDirectionMinimalist.TabIndex = 47
        Me.LabelResVehicleDirectionMinimalist.Text = " -"
        Me.LabelResVehicleDirectionMinimalist.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label33
        '
        Me.Label33.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.Label33.Font = New System.Drawing.Font("Arial", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Label33.ForeColor = System.Drawing.Color.Yellow
        Me.Label33.Location = New System.Drawing.Point(94, 82)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(140, 24)
        Me.Label33.TabIndex = 41
        Me.Label33.Text = "Direction:"
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelResSpeedMinimalist
        '
        Me.LabelResSpeedMinimalist.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.LabelResSpeedMinimalist.Font = New System.Drawing.Font("Arial", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.LabelResSpeedMinimalist.ForeColor = System.Drawing.Color.White
        Me.LabelResSpeedMinimalist.Location = New System.Drawing.Point(241, 57)
        Me.LabelResSpeedMinimalist.Name = "LabelResSpeedMinimalist"
        Me.LabelResSpeedMinimalist.Size = New System.Drawing.Size(174, 24)
        Me.LabelResSpeedMinimalist.TabIndex = 35
        Me.LabelResSpeedMinimalist.Text = " -"
        Me.LabelResSpeedMinimalist.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label36
        '
        Me.Label36.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.Label36.Font = New System.Drawing.Font("Arial", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Label36.ForeColor = System.Drawing.Color.Yellow
        Me.Label36.Location = New System.Drawing.Point(94, 32)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(140, 24)
        Me.Label36.TabIndex = 34
        Me.Label36.Text = "Last Plate Number:"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label35
        '
        Me.Label35.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.Label35.Font = New System.Drawing.Font("Arial", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Label35.ForeColor = System.Drawing.Color.Yellow
        Me.Label35.Location = New System.Drawing.Point(94, 57)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(140, 24)
        Me.Label35.TabIndex = 34
        Me.Label35.Text = "Speed:"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ButtonRestoreView
        '
        Me.ButtonRestoreView.BackColor = System.Drawing.Color.Black
        Me.ButtonRestoreView.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonRestoreView.Font = New System.Drawing.Font("Arial Rounded MT Bold", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonRestoreView.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.ButtonRestoreView.Image = My.Resources.Resources.maximize_view
        Me.ButtonRestoreView.Location = New System.Drawing.Point(3, 23)
        Me.ButtonRestoreView.Name = "ButtonRestoreView"
        Me.ButtonRestoreView.Size = New System.Drawing.Size(80, 42)
        Me.ButtonRestoreView.TabIndex = 17
        Me.ButtonRestoreView.UseVisualStyleBackColor = False
        '
        'LabelResPlateMinimalist
        '
        Me.LabelResPlateMinimalist.Font = New System.Drawing.Font("Arial", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.LabelResPlateMinimalist.ForeColor = System.Drawing.Color.White
        Me.LabelResPlateMinimalist.Location = New System.Drawing.Point(241, 32)
        Me.LabelResPlateMinimalist.Name = "LabelResPlateMinimalist"
        Me.LabelResPlateMinimalist.Size = New System.Drawing.Size(174, 24)
        Me.LabelResPlateMinimalist.TabIndex = 16
        Me.LabelResPlateMinimalist.Text = " -"
        Me.LabelResPlateMinimalist.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelButtons
        '
        Me.PanelButtons.Controls.Add(Me.ButtonLightMode)
        Me.PanelButtons.Controls.Add(Me.ButtonSwitchVideo)
        Me.PanelButtons.Controls.Add(Me.ButtonNextGroup)
        Me.PanelButtons.Controls.Add(Me.ButtonAlprConfig)
        Me.PanelButtons.Controls.Add(Me.ButtonStartStopAlpr)
        Me.PanelButtons.Controls.Add(Me.ButtonExit)
        Me.PanelButtons.Controls.Add(Me.ButtonSmallView)
        Me.PanelButtons.Location = New System.Drawing.Point(527, 578)
        Me.PanelButtons.Name = "PanelButtons"
        Me.PanelButtons.Size = New System.Drawing.Size(720, 55)
        Me.PanelButtons.TabIndex = 13
        '
        'ButtonLightMode
        '
        Me.ButtonLightMode.BackColor = System.Drawing.Color.Transparent
        Me.ButtonLightMode.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonLightMode.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Gray
        Me.ButtonLightMode.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.ButtonLightMode.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonLightMode.Font = New System.Drawing.Font("Arial Rounded MT Bold", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonLightMode.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.ButtonLightMode.Image = My.Resources.Resources.sun
        Me.ButtonLightMode.Location = New System.Drawing.Point(17, 4)
        Me.ButtonLightMode.Name = "ButtonLightMode"
        Me.ButtonLightMode.Size = New System.Drawing.Size(80, 42)
        Me.ButtonLightMode.TabIndex = 15
        Me.ToolTipSetup.SetToolTip(Me.ButtonLightMode, "Switch layout video mode between light and dark theme")
        Me.ButtonLightMode.UseVisualStyleBackColor = False
        '
        'ButtonSwitchVideo
        '
        Me.ButtonSwitchVideo.BackColor = System.Drawing.Color.Transparent
        Me.ButtonSwitchVideo.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonSwitchVideo.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.ButtonSwitchVideo.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Indigo
        Me.ButtonSwitchVideo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonSwitchVideo.Font = New System.Drawing.Font("Arial Rounded MT Bold", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonSwitchVideo.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.ButtonSwitchVideo.Image = My.Resources.Resources.ocr_camera
        Me.ButtonSwitchVideo.Location = New System.Drawing.Point(116, 4)
        Me.ButtonSwitchVideo.Name = "ButtonSwitchVideo"
        Me.ButtonSwitchVideo.Size = New System.Drawing.Size(80, 42)
        Me.ButtonSwitchVideo.TabIndex = 15
        Me.ToolTipSetup.SetToolTip(Me.ButtonSwitchVideo, "Switch video live between OCR and environment camera (if available)")
        Me.ButtonSwitchVideo.UseVisualStyleBackColor = False
        '
        'ButtonNextGroup
        '
        Me.ButtonNextGroup.BackColor = System.Drawing.Color.Transparent
        Me.ButtonNextGroup.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonNextGroup.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.ButtonNextGroup.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Indigo
        Me.ButtonNextGroup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonNextGroup.Font = New System.Drawing.Font("Arial Rounded MT Bold", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonNextGroup.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.ButtonNextGroup.Image = My.Resources.Resources.next_group
        Me.ButtonNextGroup.Location = New System.Drawing.Point(215, 4)
        Me.ButtonNextGroup.Name = "ButtonNextGroup"
        Me.ButtonNextGroup.Size = New System.Drawing.Size(80, 42)
        Me.ButtonNextGroup.TabIndex = 14
        Me.ToolTipSetup.SetToolTip(Me.ButtonNextGroup, "Restart VaxALRP with next defined cameras group")
        Me.ButtonNextGroup.UseVisualStyleBackColor = False
        '
        'ButtonAlprConfig
        '
        Me.ButtonAlprConfig.BackColor = System.Drawing.Color.Transparent
        Me.ButtonAlprConfig.Enabled = False
        Me.ButtonAlprConfig.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonAlprConfig.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.ButtonAlprConfig.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Indigo
        Me.ButtonAlprConfig.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonAlprConfig.Font = New System.Drawing.Font("Arial Rounded MT Bold", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonAlprConfig.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.ButtonAlprConfig.Image = My.Resources.Resources.Setup
        Me.ButtonAlprConfig.Location = New System.Drawing.Point(413, 4)
        Me.ButtonAlprConfig.Name = "ButtonAlprConfig"
        Me.ButtonAlprConfig.Size = New System.Drawing.Size(80, 42)
        Me.ButtonAlprConfig.TabIndex = 13
        Me.ToolTipSetup.SetToolTip(Me.ButtonAlprConfig, "Select EvroNor Plates ALPR files")
        Me.ButtonAlprConfig.UseVisualStyleBackColor = False
        '
        'ButtonStartStopAlpr
        '
        Me.ButtonStartStopAlpr.BackColor = System.Drawing.Color.Transparent
        Me.ButtonStartStopAlpr.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonStartStopAlpr.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.ButtonStartStopAlpr.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Indigo
        Me.ButtonStartStopAlpr.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonStartStopAlpr.Font = New System.Drawing.Font("Arial Rounded MT Bold", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonStartStopAlpr.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.ButtonStartStopAlpr.Image = My.Resources.Resources.alpr_start
        Me.ButtonStartStopAlpr.Location = New System.Drawing.Point(512, 4)
        Me.ButtonStartStopAlpr.Name = "ButtonStartStopAlpr"
        Me.ButtonStartStopAlpr.Size = New System.Drawing.Size(80, 42)
        Me.ButtonStartStopAlpr.TabIndex = 13
        Me.ToolTipSetup.SetToolTip(Me.ButtonStartStopAlpr, "Start / Stop EvroNor Plates ALPR")
        Me.ButtonStartStopAlpr.UseVisualStyleBackColor = False
        '
        'ButtonExit
        '
        Me.ButtonExit.BackColor = System.Drawing.Color.Transparent
        Me.ButtonExit.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonExit.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.ButtonExit.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Indigo
        Me.ButtonExit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonExit.Font = New System.Drawing.Font("Arial Rounded MT Bold", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonExit.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.ButtonExit.Image = My.Resources.Resources.no32
        Me.ButtonExit.Location = New System.Drawing.Point(611, 4)
        Me.ButtonExit.Name = "ButtonExit"
        Me.ButtonExit.Size = New System.Drawing.Size(80, 42)
        Me.ButtonExit.TabIndex = 13
        Me.ToolTipSetup.SetToolTip(Me.ButtonExit, "Exit EvroNor Plates ALPR")
        Me.ButtonExit.UseVisualStyleBackColor = False
        '
        'ButtonSmallView
        '
        Me.ButtonSmallView.BackColor = System.Drawing.Color.Transparent
        Me.ButtonSmallView.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonSmallView.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.ButtonSmallView.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Indigo
        Me.ButtonSmallView.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonSmallView.Font = New System.Drawing.Font("Arial Rounded MT Bold", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonSmallView.ForeColor = System.Drawing.Color.WhiteSmoke
        Me.ButtonSmallView.Image = My.Resources.Resources.minimize_view
        Me.ButtonSmallView.Location = New System.Drawing.Point(314, 4)
        Me.ButtonSmallView.Name = "ButtonSmallView"
        Me.ButtonSmallView.Size = New System.Drawing.Size(80, 42)
        Me.ButtonSmallView.TabIndex = 13
        Me.ToolTipSetup.SetToolTip(Me.ButtonSmallView, "Set minimal view")
        Me.ButtonSmallView.UseVisualStyleBackColor = False
        '
        'ToolTipSetup
        '
        Me.ToolTipSetup.AutoPopDelay = 5000
        Me.ToolTipSetup.InitialDelay = 100
        Me.ToolTipSetup.ReshowDelay = 100
        Me.ToolTipSetup.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTipSetup.ToolTipTitle = "OCR help"
        '
        'LabelExtSoftware
        '
        Me.LabelExtSoftware.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.LabelExtSoftware.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.LabelExtSoftware.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LabelExtSoftware.Location = New System.Drawing.Point(14, 609)
        Me.LabelExtSoftware.Name = "LabelExtSoftware"
        Me.LabelExtSoftware.Size = New System.Drawing.Size(105, 20)
        Me.LabelExtSoftware.TabIndex = 17
        Me.LabelExtSoftware.Text = "Software Uptime:"
        Me.LabelExtSoftware.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelExtSystem
        '
        Me.LabelExtSystem.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.LabelExtSystem.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.LabelExtSystem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LabelExtSystem.Location = New System.Drawing.Point(14, 588)
        Me.LabelExtSystem.Name = "LabelExtSystem"
        Me.LabelExtSystem.Size = New System.Drawing.Size(85, 20)
        Me.LabelExtSystem.TabIndex = 18
        Me.LabelExtSystem.Text = "System Time:"
        Me.LabelExtSystem.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelResUpTime
        '
        Me.LabelResUpTime.BackColor = System.Drawing.Color.Transparent
        Me.LabelResUpTime.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.LabelResUpTime.ForeColor = System.Drawing.Color.White
        Me.LabelResUpTime.Location = New System.Drawing.Point(119, 609)
        Me.LabelResUpTime.Name = "LabelResUpTime"
        Me.LabelResUpTime.Size = New System.Drawing.Size(190, 20)
        Me.LabelResUpTime.TabIndex = 19
        Me.LabelResUpTime.Text = " -"
        Me.LabelResUpTime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelResSystemTime
        '
        Me.LabelResSystemTime.BackColor = System.Drawing.Color.Transparent
        Me.LabelResSystemTime.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.LabelResSystemTime.ForeColor = System.Drawing.Color.White
        Me.LabelResSystemTime.Location = New System.Drawing.Point(119, 588)
        Me.LabelResSystemTime.Name = "LabelResSystemTime"
        Me.LabelResSystemTime.Size = New System.Drawing.Size(164, 20)
        Me.LabelResSystemTime.TabIndex = 20
        Me.LabelResSystemTime.Text = " -"
        Me.LabelResSystemTime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ImagesListVideoStatus
        '
        Me.ImagesListVideoStatus.Images.Add(CType(resources.GetObject("led_reconnecting"), System.Drawing.Image))
        Me.ImagesListVideoStatus.Images.Add(CType(resources.GetObject("led_ok"), System.Drawing.Image))
        Me.ImagesListVideoStatus.Images.Add(CType(resources.GetObject("led_failed"), System.Drawing.Image))
        Me.ImagesListVideoStatus.TransparentColor = System.Drawing.Color.Transparent
        Me.ImagesListVideoStatus.Images.SetKeyName(0, "led_reconnecting.png")
        Me.ImagesListVideoStatus.Images.SetKeyName(1, "led_ok.png")
        Me.ImagesListVideoStatus.Images.SetKeyName(2, "led_failed.png")
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Red
        Me.Panel2.Controls.Add(Me.LabelLicense)
        Me.Panel2.ForeColor = System.Drawing.SystemColors.Control
        Me.Panel2.Location = New System.Drawing.Point(0, 628)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1260, 23)
        Me.Panel2.TabIndex = 22
        '
        'LabelLicense
        '
        Me.LabelLicense.BackColor = System.Drawing.Color.Red
        Me.LabelLicense.Font = New System.Drawing.Font("Arial", 10.2!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelLicense.ForeColor = System.Drawing.Color.White
        Me.LabelLicense.Location = New System.Drawing.Point(-4, 7)
        Me.LabelLicense.Margin = New System.Windows.Forms.Padding(0)
        Me.LabelLicense.Name = "LabelLicense"
        Me.LabelLicense.Size = New System.Drawing.Size(1255, 16)
        Me.LabelLicense.TabIndex = 22
        Me.LabelLicense.Text = "Your trial expires in 0 days. To continue using active your permanent license usi" &
    "ng the generator."
        Me.LabelLicense.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MainForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1260, 652)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.LabelExtSoftware)
        Me.Controls.Add(Me.LabelExtSystem)
        Me.Controls.Add(Me.LabelResUpTime)
        Me.Controls.Add(Me.LabelResSystemTime)
        Me.Controls.Add(Me.PanelMinimalist)
        Me.Controls.Add(Me.PanelTechnicalView)
        Me.Controls.Add(Me.PanelButtons)
        Me.Controls.Add(Me.LabelStatus)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "MainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "EvroNor Plates ALPR"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        Me.PanelTechnicalView.ResumeLayout(False)
        Me.PanelAlprView.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.PBBanner, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PBIsolatedPlate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PBAlprImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PBVideoLive, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelStats.ResumeLayout(False)
        Me.PanelMinimalist.ResumeLayout(False)
        Me.PanelButtons.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LBPlatesHistory As System.Windows.Forms.ListBox
    Friend WithEvents LabelLastPlateNumber As System.Windows.Forms.Label
    Friend WithEvents LabelStatus As System.Windows.Forms.Label
    Friend WithEvents LabelExtAlprCamera As System.Windows.Forms.Label
    Friend WithEvents PanelTechnicalView As System.Windows.Forms.Panel
    Friend WithEvents PanelAlprView As System.Windows.Forms.Panel
    Friend WithEvents PanelButtons As System.Windows.Forms.Panel
    Friend WithEvents PanelMinimalist As System.Windows.Forms.Panel
    Friend WithEvents LabelResPlateMinimalist As System.Windows.Forms.Label
    Friend WithEvents ButtonSmallView As System.Windows.Forms.Button
    Friend WithEvents ButtonAlprConfig As System.Windows.Forms.Button
    Friend WithEvents ButtonStartStopAlpr As System.Windows.Forms.Button
    Friend WithEvents ButtonExit As System.Windows.Forms.Button
    Friend WithEvents ButtonRestoreView As System.Windows.Forms.Button
    Friend WithEvents LabelExtCamerasGroupTitle As System.Windows.Forms.Label
    Friend WithEvents ButtonNextGroup As System.Windows.Forms.Button
    Friend WithEvents PBVideoLive As System.Windows.Forms.PictureBox
    Friend WithEvents PBIsolatedPlate As System.Windows.Forms.PictureBox
    Friend WithEvents PBAlprImage As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTipSetup As System.Windows.Forms.ToolTip
    Friend WithEvents ButtonLightMode As System.Windows.Forms.Button
    Friend WithEvents ButtonSwitchVideo As System.Windows.Forms.Button
    Friend WithEvents LabelExtSoftware As System.Windows.Forms.Label
    Friend WithEvents LabelExtSystem As System.Windows.Forms.Label
    Friend WithEvents LabelResUpTime As System.Windows.Forms.Label
    Friend WithEvents LabelResSystemTime As System.Windows.Forms.Label
    Friend WithEvents LabelExtPlatesRead As System.Windows.Forms.Label
    Friend WithEvents LabelExtPlatesReadTitle As System.Windows.Forms.Label
    Friend WithEvents LVListAlpr As System.Windows.Forms.ListView
    Friend WithEvents ImagesListVideoStatus As System.Windows.Forms.ImageList
    Friend WithEvents PBBanner As System.Windows.Forms.PictureBox
    Friend WithEvents LabelResVehicleColorMinimalist As System.Windows.Forms.Label
    Friend WithEvents LabelResModelMinimalist As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents LabelResMakeMinimalist As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents LabelResVehicleDirectionMinimalist As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents LabelResSpeedMinimalist As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PanelStats As System.Windows.Forms.Panel
    Friend WithEvents LabelResMode As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents LabelResVehicleColor As System.Windows.Forms.Label
    Friend WithEvents LabelResModel As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents LabelResMake As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents LabelResVehicleDirection As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LabelResSpeed As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents LabelResOcrTime As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label99 As System.Windows.Forms.Label
    Friend WithEvents LabelResLongitude As System.Windows.Forms.Label
    Friend WithEvents LabelResLatitude As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents LabelResGlobalConfidence As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents LabelResTimeStamp As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents LabelResRoiId As System.Windows.Forms.Label
    Friend WithEvents LabelResCharactersHeight As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents LabelResMultiplateRate As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LabelResPlateCategory As System.Windows.Forms.Label
    Friend WithEvents LabelResCountryAndRegion As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LabelResAlprId As System.Windows.Forms.Label
    Friend WithEvents LabelResPlateNumber As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents LabelLicense As System.Windows.Forms.Label
End Class
