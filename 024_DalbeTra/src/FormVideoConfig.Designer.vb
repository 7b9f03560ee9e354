<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormVideoConfig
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
        Me.GBVideoSources = New System.Windows.Forms.GroupBox()
        Me.ButtonVideoFile = New System.Windows.Forms.Button()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.CBVideoEnabled = New System.Windows.Forms.CheckBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.CBVideoContext = New System.Windows.Forms.ComboBox()
        Me.CBVideoSource = New System.Windows.Forms.ComboBox()
        Me.CBVideoStreamProtocol = New System.Windows.Forms.ComboBox()
        Me.TBImageHeight = New System.Windows.Forms.TextBox()
        Me.TBImageWidth = New System.Windows.Forms.TextBox()
        Me.TBVideoCodecChannel = New System.Windows.Forms.TextBox()
        Me.TBVideoFPS = New System.Windows.Forms.TextBox()
        Me.TBVideoPassword = New System.Windows.Forms.TextBox()
        Me.TBVideoUser = New System.Windows.Forms.TextBox()
        Me.TBPortNumber = New System.Windows.Forms.TextBox()
        Me.TBCameraIP = New System.Windows.Forms.TextBox()
        Me.TBVideoID = New System.Windows.Forms.TextBox()
        Me.TBVideoDescription = New System.Windows.Forms.TextBox()
        Me.TBVideoFileName = New System.Windows.Forms.TextBox()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.PBVideoLive = New System.Windows.Forms.PictureBox()
        Me.LabelVideoLive = New System.Windows.Forms.Label()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.ButtonPlayPauseVideo = New System.Windows.Forms.Button()
        Me.ToolTipSetup = New System.Windows.Forms.ToolTip(Me.components)
        Me.ButtonZoomSelection = New System.Windows.Forms.Button()
        Me.ButtonRestoreZoom = New System.Windows.Forms.Button()
        Me.ButtonBandColor = New System.Windows.Forms.Button()
        Me.CBNumBands = New System.Windows.Forms.ComboBox()
        Me.CBBandHeight = New System.Windows.Forms.ComboBox()
        Me.LabelMousePos = New System.Windows.Forms.Label()
        Me.LabelInfoOper = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.CBEnableBands = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ButtonStopVideo = New System.Windows.Forms.Button()
        Me.GBVideoSources.SuspendLayout()
        CType(Me.PBVideoLive, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GBVideoSources
        '
        Me.GBVideoSources.Controls.Add(Me.ButtonVideoFile)
        Me.GBVideoSources.Controls.Add(Me.Label15)
        Me.GBVideoSources.Controls.Add(Me.CBVideoEnabled)
        Me.GBVideoSources.Controls.Add(Me.Label14)
        Me.GBVideoSources.Controls.Add(Me.Label1)
        Me.GBVideoSources.Controls.Add(Me.Label27)
        Me.GBVideoSources.Controls.Add(Me.CBVideoContext)
        Me.GBVideoSources.Controls.Add(Me.CBVideoSource)
        Me.GBVideoSources.Controls.Add(Me.CBVideoStreamProtocol)
        Me.GBVideoSources.Controls.Add(Me.TBImageHeight)
        Me.GBVideoSources.Controls.Add(Me.TBImageWidth)
        Me.GBVideoSources.Controls.Add(Me.TBVideoCodecChannel)
        Me.GBVideoSources.Controls.Add(Me.TBVideoFPS)
        Me.GBVideoSources.Controls.Add(Me.TBVideoPassword)
        Me.GBVideoSources.Controls.Add(Me.TBVideoUser)
        Me.GBVideoSources.Controls.Add(Me.TBPortNumber)
        Me.GBVideoSources.Controls.Add(Me.TBCameraIP)
        Me.GBVideoSources.Controls.Add(Me.TBVideoID)
        Me.GBVideoSources.Controls.Add(Me.TBVideoDescription)
        Me.GBVideoSources.Controls.Add(Me.TBVideoFileName)
        Me.GBVideoSources.Controls.Add(Me.Label39)
        Me.GBVideoSources.Controls.Add(Me.Label38)
        Me.GBVideoSources.Controls.Add(Me.Label42)
        Me.GBVideoSources.Controls.Add(Me.Label11)
        Me.GBVideoSources.Controls.Add(Me.Label40)
        Me.GBVideoSources.Controls.Add(Me.Label10)
        Me.GBVideoSources.Controls.Add(Me.Label41)
        Me.GBVideoSources.Controls.Add(Me.Label37)
        Me.GBVideoSources.Controls.Add(Me.Label36)
        Me.GBVideoSources.Controls.Add(Me.Label35)
        Me.GBVideoSources.Controls.Add(Me.Label9)
        Me.GBVideoSources.Controls.Add(Me.Label34)
        Me.GBVideoSources.Controls.Add(Me.Label33)
        Me.GBVideoSources.Controls.Add(Me.Label32)
        Me.GBVideoSources.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GBVideoSources.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.GBVideoSources.Location = New System.Drawing.Point(12, 12)
        Me.GBVideoSources.Name = "GBVideoSources"
        Me.GBVideoSources.Size = New System.Drawing.Size(417, 516)
        Me.GBVideoSources.TabIndex = 91
        Me.GBVideoSources.TabStop = False
        Me.GBVideoSources.Text = "Video Sources"
        '
        'ButtonVideoFile
        '
        Me.ButtonVideoFile.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonVideoFile.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonVideoFile.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonVideoFile.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonVideoFile.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonVideoFile.Image = My.Resources.Resources.Folder_Small
        Me.ButtonVideoFile.Location = New System.Drawing.Point(370, 155)
        Me.ButtonVideoFile.Name = "ButtonVideoFile"
        Me.ButtonVideoFile.Size = New System.Drawing.Size(31, 27)
        Me.ButtonVideoFile.TabIndex = 126
        Me.ButtonVideoFile.UseVisualStyleBackColor = False
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.Label15.Location = New System.Drawing.Point(7, 471)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(368, 41)
        Me.Label15.TabIndex = 125
        Me.Label15.Text = "(*) For most IP cameras these values will be ignored and acquired from the primary" &
    " video stream settings"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CBVideoEnabled
        '
        Me.CBVideoEnabled.AutoSize = True
        Me.CBVideoEnabled.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBVideoEnabled.Location = New System.Drawing.Point(238, 37)
        Me.CBVideoEnabled.Name = "CBVideoEnabled"
        Me.CBVideoEnabled.Size = New System.Drawing.Size(87, 25)
        Me.CBVideoEnabled.TabIndex = 124
        Me.CBVideoEnabled.Text = "Enabled"
        Me.CBVideoEnabled.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label14.Location = New System.Drawing.Point(20, 105)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(88, 21)
        Me.Label14.TabIndex = 122
        Me.Label14.Text = "Description"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(20, 38)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 21)
        Me.Label1.TabIndex = 121
        Me.Label1.Text = "Context"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.BackColor = System.Drawing.Color.Transparent
        Me.Label27.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label27.Location = New System.Drawing.Point(20, 75)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(57, 21)
        Me.Label27.TabIndex = 120
        Me.Label27.Text = "Source"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CBVideoContext
        '
        Me.CBVideoContext.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.CBVideoContext.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBVideoContext.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBVideoContext.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBVideoContext.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.CBVideoContext.FormattingEnabled = True
        Me.CBVideoContext.Location = New System.Drawing.Point(119, 35)
        Me.CBVideoContext.Name = "CBVideoContext"
        Me.CBVideoContext.Size = New System.Drawing.Size(114, 27)
        Me.CBVideoContext.TabIndex = 92
        '
        'CBVideoSource
        '
        Me.CBVideoSource.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.CBVideoSource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBVideoSource.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBVideoSource.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBVideoSource.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.CBVideoSource.FormattingEnabled = True
        Me.CBVideoSource.Location = New System.Drawing.Point(119, 71)
        Me.CBVideoSource.Name = "CBVideoSource"
        Me.CBVideoSource.Size = New System.Drawing.Size(180, 27)
        Me.CBVideoSource.TabIndex = 91
        '
        'CBVideoStreamProtocol
        '
        Me.CBVideoStreamProtocol.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.CBVideoStreamProtocol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBVideoStreamProtocol.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBVideoStreamProtocol.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBVideoStreamProtocol.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.CBVideoStreamProtocol.FormattingEnabled = True
        Me.CBVideoStreamProtocol.Location = New System.Drawing.Point(119, 398)
        Me.CBVideoStreamProtocol.Name = "CBVideoStreamProtocol"
        Me.CBVideoStreamProtocol.Size = New System.Drawing.Size(68, 27)
        Me.CBVideoStreamProtocol.TabIndex = 118
        '
        'TBImageHeight
        '
        Me.TBImageHeight.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.TBImageHeight.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBImageHeight.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBImageHeight.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.TBImageHeight.Location = New System.Drawing.Point(119, 344)
        Me.TBImageHeight.Name = "TBImageHeight"
        Me.TBImageHeight.Size = New System.Drawing.Size(68, 20)
        Me.TBImageHeight.TabIndex = 116
        '
        'TBImageWidth
        '
        Me.TBImageWidth.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.TBImageWidth.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBImageWidth.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBImageWidth.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.TBImageWidth.Location = New System.Drawing.Point(119, 317)
        Me.TBImageWidth.Name = "TBImageWidth"
        Me.TBImageWidth.Size = New System.Drawing.Size(68, 20)
        Me.TBImageWidth.TabIndex = 115
        '
        'TBVideoCodecChannel
        '
        Me.TBVideoCodecChannel.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.TBVideoCodecChannel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBVideoCodecChannel.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBVideoCodecChannel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.TBVideoCodecChannel.Location = New System.Drawing.Point(119, 425)
        Me.TBVideoCodecChannel.Name = "TBVideoCodecChannel"
        Me.TBVideoCodecChannel.Size = New System.Drawing.Size(68, 20)
        Me.TBVideoCodecChannel.TabIndex = 119
        '
        'TBVideoFPS
        '
        Me.TBVideoFPS.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.TBVideoFPS.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBVideoFPS.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBVideoFPS.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.TBVideoFPS.Location = New System.Drawing.Point(119, 371)
        Me.TBVideoFPS.Name = "TBVideoFPS"
        Me.TBVideoFPS.Size = New System.Drawing.Size(68, 20)
        Me.TBVideoFPS.TabIndex = 117
        '
        'TBVideoPassword
        '
        Me.TBVideoPassword.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.TBVideoPassword.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBVideoPassword.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBVideoPassword.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.TBVideoPassword.Location = New System.Drawing.Point(119, 290)
        Me.TBVideoPassword.Name = "TBVideoPassword"
        Me.TBVideoPassword.Size = New System.Drawing.Size(180, 20)
        Me.TBVideoPassword.TabIndex = 114
        Me.TBVideoPassword.UseSystemPasswordChar = True
        '
        'TBVideoUser
        '
        Me.TBVideoUser.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.TBVideoUser.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBVideoUser.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBVideoUser.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.TBVideoUser.Location = New System.Drawing.Point(119, 263)
        Me.TBVideoUser.Name = "TBVideoUser"
        Me.TBVideoUser.Size = New System.Drawing.Size(180, 20)
        Me.TBVideoUser.TabIndex = 113
        '
        'TBPortNumber
        '
        Me.TBPortNumber.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.TBPortNumber.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBPortNumber.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBPortNumber.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.TBPortNumber.Location = New System.Drawing.Point(119, 236)
        Me.TBPortNumber.Name = "TBPortNumber"
        Me.TBPortNumber.Size = New System.Drawing.Size(67, 20)
        Me.TBPortNumber.TabIndex = 112
        '
        'TBCameraIP
        '
        Me.TBCameraIP.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.TBCameraIP.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBCameraIP.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBCameraIP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.TBCameraIP.Location = New System.Drawing.Point(119, 209)
        Me.TBCameraIP.Name = "TBCameraIP"
        Me.TBCameraIP.Size = New System.Drawing.Size(180, 20)
        Me.TBCameraIP.TabIndex = 111
        '
        'TBVideoID
        '
        Me.TBVideoID.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.TBVideoID.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBVideoID.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBVideoID.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.TBVideoID.Location = New System.Drawing.Point(119, 182)
        Me.TBVideoID.Name = "TBVideoID"
        Me.TBVideoID.Size = New System.Drawing.Size(180, 20)
        Me.TBVideoID.TabIndex = 109
        '
        'TBVideoDescription
        '
        Me.TBVideoDescription.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.TBVideoDescription.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBVideoDescription.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBVideoDescription.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.TBVideoDescription.Location = New System.Drawing.Point(119, 102)
        Me.TBVideoDescription.Name = "TBVideoDescription"
        Me.TBVideoDescription.Size = New System.Drawing.Size(282, 20)
        Me.TBVideoDescription.TabIndex = 94
        '
        'TBVideoFileName
        '
        Me.TBVideoFileName.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.TBVideoFileName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBVideoFileName.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBVideoFileName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.TBVideoFileName.Location = New System.Drawing.Point(119, 155)
        Me.TBVideoFileName.Name = "TBVideoFileName"
        Me.TBVideoFileName.Size = New System.Drawing.Size(245, 20)
        Me.TBVideoFileName.TabIndex = 95
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.BackColor = System.Drawing.Color.Transparent
        Me.Label39.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label39.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label39.Location = New System.Drawing.Point(20, 401)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(64, 21)
        Me.Label39.TabIndex = 107
        Me.Label39.Text = "Stream "
        Me.Label39.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.BackColor = System.Drawing.Color.Transparent
        Me.Label38.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label38.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label38.Location = New System.Drawing.Point(20, 428)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(110, 21)
        Me.Label38.TabIndex = 106
        Me.Label38.Text = "Codec channel"
        Me.Label38.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.BackColor = System.Drawing.Color.Transparent
        Me.Label42.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label42.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label42.Location = New System.Drawing.Point(193, 375)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(35, 21)
        Me.Label42.TabIndex = 105
        Me.Label42.Text = "FPS"
        Me.Label42.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(193, 348)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(49, 21)
        Me.Label11.TabIndex = 104
        Me.Label11.Text = "pixels"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.BackColor = System.Drawing.Color.Transparent
        Me.Label40.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label40.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label40.Location = New System.Drawing.Point(193, 322)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(49, 21)
        Me.Label40.TabIndex = 103
        Me.Label40.Text = "pixels"
        Me.Label40.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(20, 347)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(124, 21)
        Me.Label10.TabIndex = 102
        Me.Label10.Text = "Image Height (*)"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.BackColor = System.Drawing.Color.Transparent
        Me.Label41.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label41.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label41.Location = New System.Drawing.Point(20, 320)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(121, 21)
        Me.Label41.TabIndex = 101
        Me.Label41.Text = "Image Width (*)"
        Me.Label41.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.BackColor = System.Drawing.Color.Transparent
        Me.Label37.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label37.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label37.Location = New System.Drawing.Point(20, 374)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(89, 21)
        Me.Label37.TabIndex = 100
        Me.Label37.Text = "Frame Rate"
        Me.Label37.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.BackColor = System.Drawing.Color.Transparent
        Me.Label36.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label36.Location = New System.Drawing.Point(20, 293)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(77, 21)
        Me.Label36.TabIndex = 99
        Me.Label36.Text = "Password"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.BackColor = System.Drawing.Color.Transparent
        Me.Label35.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label35.Location = New System.Drawing.Point(20, 266)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(42, 21)
        Me.Label35.TabIndex = 98
        Me.Label35.Text = "User"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(20, 239)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(101, 21)
        Me.Label9.TabIndex = 97
        Me.Label9.Text = "Port Number"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.BackColor = System.Drawing.Color.Transparent
        Me.Label34.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label34.Location = New System.Drawing.Point(20, 212)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(80, 21)
        Me.Label34.TabIndex = 96
        Me.Label34.Text = "Camera IP"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.BackColor = System.Drawing.Color.Transparent
        Me.Label33.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label33.Location = New System.Drawing.Point(20, 185)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(81, 21)
        Me.Label33.TabIndex = 110
        Me.Label33.Text = "Camera ID"
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.BackColor = System.Drawing.Color.Transparent
        Me.Label32.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label32.Location = New System.Drawing.Point(20, 158)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(79, 21)
        Me.Label32.TabIndex = 108
        Me.Label32.Text = "File Name"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PBVideoLive
        '
        Me.PBVideoLive.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PBVideoLive.Cursor = System.Windows.Forms.Cursors.Cross
        Me.PBVideoLive.Location = New System.Drawing.Point(445, 43)
        Me.PBVideoLive.Name = "PBVideoLive"
        Me.PBVideoLive.Size = New System.Drawing.Size(557, 418)
        Me.PBVideoLive.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PBVideoLive.TabIndex = 92
        Me.PBVideoLive.TabStop = False
        '
        'LabelVideoLive
        '
        Me.LabelVideoLive.AutoSize = True
        Me.LabelVideoLive.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelVideoLive.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.LabelVideoLive.Location = New System.Drawing.Point(444, 19)
        Me.LabelVideoLive.Name = "LabelVideoLive"
        Me.LabelVideoLive.Size = New System.Drawing.Size(204, 21)
        Me.LabelVideoLive.TabIndex = 93
        Me.LabelVideoLive.Text = "Video stream: not available"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonCancel.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonCancel.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonCancel.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonCancel.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonCancel.ForeColor = System.Drawing.Color.Black
        Me.ButtonCancel.Image = My.Resources.Resources.no32
        Me.ButtonCancel.Location = New System.Drawing.Point(1008, 419)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(80, 42)
        Me.ButtonCancel.TabIndex = 95
        Me.ButtonCancel.UseVisualStyleBackColor = False
        '
        'ButtonOk
        '
        Me.ButtonOk.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonOk.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonOk.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonOk.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonOk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonOk.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonOk.ForeColor = System.Drawing.Color.Black
        Me.ButtonOk.Image = My.Resources.Resources.yes32
        Me.ButtonOk.Location = New System.Drawing.Point(1008, 371)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(80, 42)
        Me.ButtonOk.TabIndex = 94
        Me.ButtonOk.UseVisualStyleBackColor = False
        '
        'ButtonPlayPauseVideo
        '
        Me.ButtonPlayPauseVideo.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonPlayPauseVideo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ButtonPlayPauseVideo.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonPlayPauseVideo.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonPlayPauseVideo.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonPlayPauseVideo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonPlayPauseVideo.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonPlayPauseVideo.ForeColor = System.Drawing.Color.Black
        Me.ButtonPlayPauseVideo.Image = My.Resources.Resources.Play_32x32
        Me.ButtonPlayPauseVideo.Location = New System.Drawing.Point(1007, 43)
        Me.ButtonPlayPauseVideo.Name = "ButtonPlayPauseVideo"
        Me.ButtonPlayPauseVideo.Size = New System.Drawing.Size(80, 42)
        Me.ButtonPlayPauseVideo.TabIndex = 94
        Me.ToolTipSetup.SetToolTip(Me.ButtonPlayPauseVideo, "Test selected video configuration")
        Me.ButtonPlayPauseVideo.UseVisualStyleBackColor = False
        '
        'ToolTipSetup
        '
        Me.ToolTipSetup.AutoPopDelay = 5000
        Me.ToolTipSetup.InitialDelay = 100
        Me.ToolTipSetup.ReshowDelay = 100
        Me.ToolTipSetup.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTipSetup.ToolTipTitle = "OCR help"
        '
        'ButtonZoomSelection
        '
        Me.ButtonZoomSelection.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonZoomSelection.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonZoomSelection.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonZoomSelection.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonZoomSelection.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonZoomSelection.Image = My.Resources.Resources.ZoomSelection
        Me.ButtonZoomSelection.Location = New System.Drawing.Point(1007, 187)
        Me.ButtonZoomSelection.Name = "ButtonZoomSelection"
        Me.ButtonZoomSelection.Size = New System.Drawing.Size(80, 42)
        Me.ButtonZoomSelection.TabIndex = 120
        Me.ToolTipSetup.SetToolTip(Me.ButtonZoomSelection, "Zoom Selection")
        Me.ButtonZoomSelection.UseVisualStyleBackColor = False
        '
        'ButtonRestoreZoom
        '
        Me.ButtonRestoreZoom.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonRestoreZoom.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonRestoreZoom.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonRestoreZoom.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonRestoreZoom.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonRestoreZoom.Image = My.Resources.Resources.RestoreImage
        Me.ButtonRestoreZoom.Location = New System.Drawing.Point(1007, 139)
        Me.ButtonRestoreZoom.Name = "ButtonRestoreZoom"
        Me.ButtonRestoreZoom.Size = New System.Drawing.Size(80, 42)
        Me.ButtonRestoreZoom.TabIndex = 120
        Me.ToolTipSetup.SetToolTip(Me.ButtonRestoreZoom, "Restore original image from video")
        Me.ButtonRestoreZoom.UseVisualStyleBackColor = False
        '
        'ButtonBandColor
        '
        Me.ButtonBandColor.BackColor = System.Drawing.Color.Yellow
        Me.ButtonBandColor.Location = New System.Drawing.Point(331, 28)
        Me.ButtonBandColor.Name = "ButtonBandColor"
        Me.ButtonBandColor.Size = New System.Drawing.Size(56, 23)
        Me.ButtonBandColor.TabIndex = 125
        Me.ToolTipSetup.SetToolTip(Me.ButtonBandColor, "Color of the lines")
        Me.ButtonBandColor.UseVisualStyleBackColor = False
        '
        'CBNumBands
        '
        Me.CBNumBands.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.CBNumBands.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBNumBands.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBNumBands.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBNumBands.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.CBNumBands.FormattingEnabled = True
        Me.CBNumBands.Location = New System.Drawing.Point(218, 28)
        Me.CBNumBands.Name = "CBNumBands"
        Me.CBNumBands.Size = New System.Drawing.Size(56, 27)
        Me.CBNumBands.TabIndex = 123
        Me.ToolTipSetup.SetToolTip(Me.CBNumBands, "Number of bands to display (number of lines minus one)")
        '
        'CBBandHeight
        '
        Me.CBBandHeight.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.CBBandHeight.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBBandHeight.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CBBandHeight.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBBandHeight.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.CBBandHeight.FormattingEnabled = True
        Me.CBBandHeight.Location = New System.Drawing.Point(55, 28)
        Me.CBBandHeight.Name = "CBBandHeight"
        Me.CBBandHeight.Size = New System.Drawing.Size(56, 27)
        Me.CBBandHeight.TabIndex = 124
        Me.ToolTipSetup.SetToolTip(Me.CBBandHeight, "Pixels height between 2 lines (1 band) in image coordinate system")
        '
        'LabelMousePos
        '
        Me.LabelMousePos.Location = New System.Drawing.Point(785, 19)
        Me.LabelMousePos.Name = "LabelMousePos"
        Me.LabelMousePos.Size = New System.Drawing.Size(217, 18)
        Me.LabelMousePos.TabIndex = 96
        Me.LabelMousePos.Text = "----"
        Me.LabelMousePos.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelInfoOper
        '
        Me.LabelInfoOper.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelInfoOper.ForeColor = System.Drawing.Color.Yellow
        Me.LabelInfoOper.Location = New System.Drawing.Point(934, 481)
        Me.LabelInfoOper.Name = "LabelInfoOper"
        Me.LabelInfoOper.Size = New System.Drawing.Size(159, 44)
        Me.LabelInfoOper.TabIndex = 96
        Me.LabelInfoOper.Text = "Mouse left click and drag to slide guide bands along the image"
        Me.LabelInfoOper.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CBEnableBands)
        Me.GroupBox1.Controls.Add(Me.ButtonBandColor)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.CBNumBands)
        Me.GroupBox1.Controls.Add(Me.CBBandHeight)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.GroupBox1.Location = New System.Drawing.Point(445, 467)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(478, 61)
        Me.GroupBox1.TabIndex = 119
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Characters height guide"
        '
        'CBEnableBands
        '
        Me.CBEnableBands.AutoSize = True
        Me.CBEnableBands.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBEnableBands.Location = New System.Drawing.Point(405, 30)
        Me.CBEnableBands.Name = "CBEnableBands"
        Me.CBEnableBands.Size = New System.Drawing.Size(78, 25)
        Me.CBEnableBands.TabIndex = 126
        Me.CBEnableBands.Text = "Enable"
        Me.CBEnableBands.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(290, 32)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(47, 21)
        Me.Label6.TabIndex = 119
        Me.Label6.Text = "Color"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(165, 32)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 21)
        Me.Label5.TabIndex = 120
        Me.Label5.Text = "# Bands"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(10, 32)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 21)
        Me.Label3.TabIndex = 121
        Me.Label3.Text = "Height"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(113, 32)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(49, 21)
        Me.Label4.TabIndex = 122
        Me.Label4.Text = "pixels"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ButtonStopVideo
        '
        Me.ButtonStopVideo.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonStopVideo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ButtonStopVideo.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonStopVideo.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonStopVideo.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonStopVideo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonStopVideo.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonStopVideo.ForeColor = System.Drawing.Color.Black
        Me.ButtonStopVideo.Image = My.Resources.Resources.Stop_32x32
        Me.ButtonStopVideo.Location = New System.Drawing.Point(1007, 91)
        Me.ButtonStopVideo.Name = "ButtonStopVideo"
        Me.ButtonStopVideo.Size = New System.Drawing.Size(80, 42)
        Me.ButtonStopVideo.TabIndex = 94
        Me.ButtonStopVideo.UseVisualStyleBackColor = False
        '
        'FormVideoConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1099, 536)
        Me.Controls.Add(Me.ButtonRestoreZoom)
        Me.Controls.Add(Me.ButtonZoomSelection)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.LabelInfoOper)
        Me.Controls.Add(Me.LabelMousePos)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonStopVideo)
        Me.Controls.Add(Me.ButtonPlayPauseVideo)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.LabelVideoLive)
        Me.Controls.Add(Me.PBVideoLive)
        Me.Controls.Add(Me.GBVideoSources)
        Me.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.Name = "FormVideoConfig"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Video Sources Configuration"
        Me.GBVideoSources.ResumeLayout(False)
        Me.GBVideoSources.PerformLayout()
        CType(Me.PBVideoLive, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GBVideoSources As System.Windows.Forms.GroupBox
    Friend WithEvents CBVideoEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents CBVideoContext As System.Windows.Forms.ComboBox
    Friend WithEvents CBVideoSource As System.Windows.Forms.ComboBox
    Friend WithEvents CBVideoStreamProtocol As System.Windows.Forms.ComboBox
    Friend WithEvents TBImageHeight As System.Windows.Forms.TextBox
    Friend WithEvents TBImageWidth As System.Windows.Forms.TextBox
    Friend WithEvents TBVideoCodecChannel As System.Windows.Forms.TextBox
    Friend WithEvents TBVideoFPS As System.Windows.Forms.TextBox
    Friend WithEvents TBVideoPassword As System.Windows.Forms.TextBox
    Friend WithEvents TBVideoUser As System.Windows.Forms.TextBox
    Friend WithEvents TBPortNumber As System.Windows.Forms.TextBox
    Friend WithEvents TBCameraIP As System.Windows.Forms.TextBox
    Friend WithEvents TBVideoID As System.Windows.Forms.TextBox
    Friend WithEvents TBVideoDescription As System.Windows.Forms.TextBox
    Friend WithEvents TBVideoFileName As System.Windows.Forms.TextBox
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents PBVideoLive As System.Windows.Forms.PictureBox
    Friend WithEvents LabelVideoLive As System.Windows.Forms.Label
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents ButtonPlayPauseVideo As System.Windows.Forms.Button
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents ToolTipSetup As System.Windows.Forms.ToolTip
    Friend WithEvents ButtonVideoFile As System.Windows.Forms.Button
    Friend WithEvents LabelMousePos As System.Windows.Forms.Label
    Friend WithEvents LabelInfoOper As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonBandColor As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CBNumBands As System.Windows.Forms.ComboBox
    Friend WithEvents CBBandHeight As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents CBEnableBands As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonStopVideo As System.Windows.Forms.Button
    Friend WithEvents ButtonZoomSelection As Button
    Friend WithEvents ButtonRestoreZoom As Button
End Class
