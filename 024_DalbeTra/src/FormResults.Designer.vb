<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormResults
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
        Me.GBResults = New System.Windows.Forms.GroupBox()
        Me.ButtonDirectory = New System.Windows.Forms.Button()
        Me.CBEnableSaveResults = New System.Windows.Forms.CheckBox()
        Me.TBOutputDir = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TBVaxALPRPortNumber = New System.Windows.Forms.TextBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.CBEnableHttpPostJSON = New System.Windows.Forms.CheckBox()
        Me.TBUrlHttpJSON = New System.Windows.Forms.TextBox()
        Me.TBCameraIdJSON = New System.Windows.Forms.TextBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.CBEnableHttpPostXML = New System.Windows.Forms.CheckBox()
        Me.TBUrlHttpXML = New System.Windows.Forms.TextBox()
        Me.TBCameraIdXML = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CBEnablePelrarixProtocol = New System.Windows.Forms.CheckBox()
        Me.TBPelrarixProtocolPort = New System.Windows.Forms.TextBox()
        Me.TBPelrarixProtocolIP = New System.Windows.Forms.TextBox()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.GBResults.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GBResults
        '
        Me.GBResults.Controls.Add(Me.ButtonDirectory)
        Me.GBResults.Controls.Add(Me.CBEnableSaveResults)
        Me.GBResults.Controls.Add(Me.TBOutputDir)
        Me.GBResults.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GBResults.ForeColor = System.Drawing.Color.FromArgb(CType(CType(187, Byte), Integer), CType(CType(187, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.GBResults.Location = New System.Drawing.Point(12, 12)
        Me.GBResults.Name = "GBResults"
        Me.GBResults.Size = New System.Drawing.Size(552, 80)
        Me.GBResults.TabIndex = 20
        Me.GBResults.TabStop = False
        Me.GBResults.Text = "Save results in directory"
        '
        'ButtonDirectory
        '
        Me.ButtonDirectory.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonDirectory.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonDirectory.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonDirectory.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonDirectory.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonDirectory.Image = My.Resources.Resources.Folder_Small
        Me.ButtonDirectory.Location = New System.Drawing.Point(486, 38)
        Me.ButtonDirectory.Name = "ButtonDirectory"
        Me.ButtonDirectory.Size = New System.Drawing.Size(31, 25)
        Me.ButtonDirectory.TabIndex = 44
        Me.ButtonDirectory.UseVisualStyleBackColor = False
        '
        'CBEnableSaveResults
        '
        Me.CBEnableSaveResults.AutoSize = True
        Me.CBEnableSaveResults.BackColor = System.Drawing.Color.Transparent
        Me.CBEnableSaveResults.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBEnableSaveResults.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.CBEnableSaveResults.Location = New System.Drawing.Point(16, 40)
        Me.CBEnableSaveResults.Name = "CBEnableSaveResults"
        Me.CBEnableSaveResults.Size = New System.Drawing.Size(78, 25)
        Me.CBEnableSaveResults.TabIndex = 42
        Me.CBEnableSaveResults.Text = "Enable"
        Me.CBEnableSaveResults.UseVisualStyleBackColor = False
        '
        'TBOutputDir
        '
        Me.TBOutputDir.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.TBOutputDir.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBOutputDir.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBOutputDir.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.TBOutputDir.Location = New System.Drawing.Point(104, 38)
        Me.TBOutputDir.Name = "TBOutputDir"
        Me.TBOutputDir.Size = New System.Drawing.Size(376, 20)
        Me.TBOutputDir.TabIndex = 43
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TBVaxALPRPortNumber)
        Me.GroupBox1.Controls.Add(Me.Label51)
        Me.GroupBox1.Controls.Add(Me.GroupBox5)
        Me.GroupBox1.Controls.Add(Me.GroupBox4)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(187, Byte), Integer), CType(CType(187, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.GroupBox1.Location = New System.Drawing.Point(12, 107)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(552, 416)
        Me.GroupBox1.TabIndex = 20
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "For EvroNor Plates Viewer (Pro) only"
        '
        'TBVaxALPRPortNumber
        '
        Me.TBVaxALPRPortNumber.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.TBVaxALPRPortNumber.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBVaxALPRPortNumber.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBVaxALPRPortNumber.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.TBVaxALPRPortNumber.Location = New System.Drawing.Point(190, 42)
        Me.TBVaxALPRPortNumber.Name = "TBVaxALPRPortNumber"
        Me.TBVaxALPRPortNumber.Size = New System.Drawing.Size(75, 20)
        Me.TBVaxALPRPortNumber.TabIndex = 43
        '
        'Label51
        '
        Me.Label51.BackColor = System.Drawing.Color.Transparent
        Me.Label51.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label51.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label51.Location = New System.Drawing.Point(16, 42)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(176, 23)
        Me.Label51.TabIndex = 57
        Me.Label51.Text = "EvroNor Plates Internal Port Number"
        Me.Label51.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label6)
        Me.GroupBox5.Controls.Add(Me.Label7)
        Me.GroupBox5.Controls.Add(Me.CBEnableHttpPostJSON)
        Me.GroupBox5.Controls.Add(Me.TBUrlHttpJSON)
        Me.GroupBox5.Controls.Add(Me.TBCameraIdJSON)
        Me.GroupBox5.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(187, Byte), Integer), CType(CType(187, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.GroupBox5.Location = New System.Drawing.Point(16, 295)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(520, 109)
        Me.GroupBox5.TabIndex = 20
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Send results through HTTP[s]-POST JSON"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(124, 66)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(40, 23)
        Me.Label6.TabIndex = 57
        Me.Label6.Text = "URL"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(97, 38)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(69, 23)
        Me.Label7.TabIndex = 57
        Me.Label7.Text = "Camera ID"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CBEnableHttpPostJSON
        '
        Me.CBEnableHttpPostJSON.AutoSize = True
        Me.CBEnableHttpPostJSON.BackColor = System.Drawing.Color.Transparent
        Me.CBEnableHttpPostJSON.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBEnableHttpPostJSON.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.CBEnableHttpPostJSON.Location = New System.Drawing.Point(19, 42)
        Me.CBEnableHttpPostJSON.Name = "CBEnableHttpPostJSON"
        Me.CBEnableHttpPostJSON.Size = New System.Drawing.Size(78, 25)
        Me.CBEnableHttpPostJSON.TabIndex = 42
        Me.CBEnableHttpPostJSON.Text = "Enable"
        Me.CBEnableHttpPostJSON.UseVisualStyleBackColor = False
        '
        'TBUrlHttpJSON
        '
        Me.TBUrlHttpJSON.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.TBUrlHttpJSON.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBUrlHttpJSON.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBUrlHttpJSON.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.TBUrlHttpJSON.Location = New System.Drawing.Point(172, 67)
        Me.TBUrlHttpJSON.Name = "TBUrlHttpJSON"
        Me.TBUrlHttpJSON.Size = New System.Drawing.Size(329, 20)
        Me.TBUrlHttpJSON.TabIndex = 43
        '
        'TBCameraIdJSON
        '
        Me.TBCameraIdJSON.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.TBCameraIdJSON.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBCameraIdJSON.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBCameraIdJSON.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.TBCameraIdJSON.Location = New System.Drawing.Point(172, 38)
        Me.TBCameraIdJSON.Name = "TBCameraIdJSON"
        Me.TBCameraIdJSON.Size = New System.Drawing.Size(329, 20)
        Me.TBCameraIdJSON.TabIndex = 43
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label3)
        Me.GroupBox4.Controls.Add(Me.Label5)
        Me.GroupBox4.Controls.Add(Me.CBEnableHttpPostXML)
        Me.GroupBox4.Controls.Add(Me.TBUrlHttpXML)
        Me.GroupBox4.Controls.Add(Me.TBCameraIdXML)
        Me.GroupBox4.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(187, Byte), Integer), CType(CType(187, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.GroupBox4.Location = New System.Drawing.Point(16, 180)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(520, 109)
        Me.GroupBox4.TabIndex = 20
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Send results through HTTP-POST XML"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(124, 66)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(40, 23)
        Me.Label3.TabIndex = 57
        Me.Label3.Text = "URL"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(97, 38)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(69, 23)
        Me.Label5.TabIndex = 57
        Me.Label5.Text = "Camera ID"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CBEnableHttpPostXML
        '
        Me.CBEnableHttpPostXML.AutoSize = True
        Me.CBEnableHttpPostXML.BackColor = System.Drawing.Color.Transparent
        Me.CBEnableHttpPostXML.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBEnableHttpPostXML.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.CBEnableHttpPostXML.Location = New System.Drawing.Point(19, 42)
        Me.CBEnableHttpPostXML.Name = "CBEnableHttpPostXML"
        Me.CBEnableHttpPostXML.Size = New System.Drawing.Size(78, 25)
        Me.CBEnableHttpPostXML.TabIndex = 42
        Me.CBEnableHttpPostXML.Text = "Enable"
        Me.CBEnableHttpPostXML.UseVisualStyleBackColor = False
        '
        'TBUrlHttpXML
        '
        Me.TBUrlHttpXML.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.TBUrlHttpXML.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBUrlHttpXML.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBUrlHttpXML.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.TBUrlHttpXML.Location = New System.Drawing.Point(172, 67)
        Me.TBUrlHttpXML.Name = "TBUrlHttpXML"
        Me.TBUrlHttpXML.Size = New System.Drawing.Size(329, 20)
        Me.TBUrlHttpXML.TabIndex = 43
        '
        'TBCameraIdXML
        '
        Me.TBCameraIdXML.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.TBCameraIdXML.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBCameraIdXML.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBCameraIdXML.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.TBCameraIdXML.Location = New System.Drawing.Point(172, 38)
        Me.TBCameraIdXML.Name = "TBCameraIdXML"
        Me.TBCameraIdXML.Size = New System.Drawing.Size(329, 20)
        Me.TBCameraIdXML.TabIndex = 43
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.CBEnablePelrarixProtocol)
        Me.GroupBox2.Controls.Add(Me.TBPelrarixProtocolPort)
        Me.GroupBox2.Controls.Add(Me.TBPelrarixProtocolIP)
        Me.GroupBox2.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(187, Byte), Integer), CType(CType(187, Byte), Integer), CType(CType(187, Byte), Integer))
        Me.GroupBox2.Location = New System.Drawing.Point(16, 86)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(520, 88)
        Me.GroupBox2.TabIndex = 20
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Send results through TCP/IP "
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(342, 39)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(78, 23)
        Me.Label2.TabIndex = 57
        Me.Label2.Text = "Port Number"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(97, 39)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(69, 23)
        Me.Label1.TabIndex = 57
        Me.Label1.Text = "IP Address"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CBEnablePelrarixProtocol
        '
        Me.CBEnablePelrarixProtocol.AutoSize = True
        Me.CBEnablePelrarixProtocol.BackColor = System.Drawing.Color.Transparent
        Me.CBEnablePelrarixProtocol.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CBEnablePelrarixProtocol.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.CBEnablePelrarixProtocol.Location = New System.Drawing.Point(19, 41)
        Me.CBEnablePelrarixProtocol.Name = "CBEnablePelrarixProtocol"
        Me.CBEnablePelrarixProtocol.Size = New System.Drawing.Size(78, 25)
        Me.CBEnablePelrarixProtocol.TabIndex = 42
        Me.CBEnablePelrarixProtocol.Text = "Enable"
        Me.CBEnablePelrarixProtocol.UseVisualStyleBackColor = False
        '
        'TBPelrarixProtocolPort
        '
        Me.TBPelrarixProtocolPort.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.TBPelrarixProtocolPort.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBPelrarixProtocolPort.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBPelrarixProtocolPort.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.TBPelrarixProtocolPort.Location = New System.Drawing.Point(426, 39)
        Me.TBPelrarixProtocolPort.Name = "TBPelrarixProtocolPort"
        Me.TBPelrarixProtocolPort.Size = New System.Drawing.Size(75, 20)
        Me.TBPelrarixProtocolPort.TabIndex = 43
        '
        'TBPelrarixProtocolIP
        '
        Me.TBPelrarixProtocolIP.BackColor = System.Drawing.Color.FromArgb(CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer), CType(CType(34, Byte), Integer))
        Me.TBPelrarixProtocolIP.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TBPelrarixProtocolIP.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TBPelrarixProtocolIP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.TBPelrarixProtocolIP.Location = New System.Drawing.Point(174, 39)
        Me.TBPelrarixProtocolIP.Name = "TBPelrarixProtocolIP"
        Me.TBPelrarixProtocolIP.Size = New System.Drawing.Size(153, 20)
        Me.TBPelrarixProtocolIP.TabIndex = 43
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
        Me.ButtonCancel.Location = New System.Drawing.Point(484, 529)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(80, 42)
        Me.ButtonCancel.TabIndex = 77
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
        Me.ButtonOk.Location = New System.Drawing.Point(392, 529)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(80, 42)
        Me.ButtonOk.TabIndex = 76
        Me.ButtonOk.UseVisualStyleBackColor = False
        '
        'FormResults
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 19.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(576, 581)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GBResults)
        Me.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FormResults"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Publish Results"
        Me.GBResults.ResumeLayout(False)
        Me.GBResults.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GBResults As GroupBox
    Friend WithEvents CBEnableSaveResults As CheckBox
    Friend WithEvents TBOutputDir As TextBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents TBVaxALPRPortNumber As TextBox
    Friend WithEvents Label51 As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents CBEnablePelrarixProtocol As CheckBox
    Friend WithEvents TBPelrarixProtocolIP As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents TBPelrarixProtocolPort As TextBox
    Friend WithEvents ButtonCancel As Button
    Friend WithEvents ButtonOk As Button
    Friend WithEvents ButtonDirectory As Button
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents CBEnableHttpPostJSON As CheckBox
    Friend WithEvents TBUrlHttpJSON As TextBox
    Friend WithEvents TBCameraIdJSON As TextBox
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents CBEnableHttpPostXML As CheckBox
    Friend WithEvents TBUrlHttpXML As TextBox
    Friend WithEvents TBCameraIdXML As TextBox
End Class
