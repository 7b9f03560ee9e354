<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormRoi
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
        Me.components = New System.ComponentModel.Container()
        Me.ButtonAddRoi = New System.Windows.Forms.Button()
        Me.ButtonDeleteROI = New System.Windows.Forms.Button()
        Me.ButtonReset = New System.Windows.Forms.Button()
        Me.ButtonEditRoi = New System.Windows.Forms.Button()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonMovePoints = New System.Windows.Forms.Button()
        Me.LabelVideoLive = New System.Windows.Forms.Label()
        Me.PanelImage = New System.Windows.Forms.Panel()
        Me.PBImageRoi = New System.Windows.Forms.PictureBox()
        Me.LabelZoomLevel = New System.Windows.Forms.Label()
        Me.LabelMousePosition = New System.Windows.Forms.Label()
        Me.ButtonZoomIn = New System.Windows.Forms.Button()
        Me.ButtonZoomOut = New System.Windows.Forms.Button()
        Me.RBRoiInclusion = New System.Windows.Forms.RadioButton()
        Me.RBRoiExclusion = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ToolTipSetup = New System.Windows.Forms.ToolTip(Me.components)
        Me.ButtonRoiColors = New System.Windows.Forms.Button()
        Me.PanelImage.SuspendLayout()
        CType(Me.PBImageRoi, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ButtonAddRoi
        '
        Me.ButtonAddRoi.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonAddRoi.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonAddRoi.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonAddRoi.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonAddRoi.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonAddRoi.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonAddRoi.ForeColor = System.Drawing.Color.Black
        Me.ButtonAddRoi.Image = My.Resources.Resources.Add
        Me.ButtonAddRoi.Location = New System.Drawing.Point(20, 50)
        Me.ButtonAddRoi.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ButtonAddRoi.Name = "ButtonAddRoi"
        Me.ButtonAddRoi.Size = New System.Drawing.Size(107, 52)
        Me.ButtonAddRoi.TabIndex = 0
        Me.ToolTipSetup.SetToolTip(Me.ButtonAddRoi, "Add new region of interest")
        Me.ButtonAddRoi.UseVisualStyleBackColor = False
        '
        'ButtonDeleteROI
        '
        Me.ButtonDeleteROI.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonDeleteROI.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonDeleteROI.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonDeleteROI.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonDeleteROI.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonDeleteROI.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonDeleteROI.ForeColor = System.Drawing.Color.Black
        Me.ButtonDeleteROI.Image = My.Resources.Resources.Delete
        Me.ButtonDeleteROI.Location = New System.Drawing.Point(20, 110)
        Me.ButtonDeleteROI.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ButtonDeleteROI.Name = "ButtonDeleteROI"
        Me.ButtonDeleteROI.Size = New System.Drawing.Size(107, 52)
        Me.ButtonDeleteROI.TabIndex = 1
        Me.ToolTipSetup.SetToolTip(Me.ButtonDeleteROI, "Select and remove region of interest")
        Me.ButtonDeleteROI.UseVisualStyleBackColor = False
        '
        'ButtonReset
        '
        Me.ButtonReset.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonReset.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonReset.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonReset.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonReset.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonReset.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonReset.ForeColor = System.Drawing.Color.Black
        Me.ButtonReset.Image = My.Resources.Resources.Redo_v2
        Me.ButtonReset.Location = New System.Drawing.Point(20, 287)
        Me.ButtonReset.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ButtonReset.Name = "ButtonReset"
        Me.ButtonReset.Size = New System.Drawing.Size(107, 52)
        Me.ButtonReset.TabIndex = 5
        Me.ToolTipSetup.SetToolTip(Me.ButtonReset, "Remove all region of interest")
        Me.ButtonReset.UseVisualStyleBackColor = False
        '
        'ButtonEditRoi
        '
        Me.ButtonEditRoi.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonEditRoi.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonEditRoi.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonEditRoi.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonEditRoi.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonEditRoi.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonEditRoi.ForeColor = System.Drawing.Color.Black
        Me.ButtonEditRoi.Image = My.Resources.Resources.Edit
        Me.ButtonEditRoi.Location = New System.Drawing.Point(20, 228)
        Me.ButtonEditRoi.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ButtonEditRoi.Name = "ButtonEditRoi"
        Me.ButtonEditRoi.Size = New System.Drawing.Size(107, 52)
        Me.ButtonEditRoi.TabIndex = 4
        Me.ToolTipSetup.SetToolTip(Me.ButtonEditRoi, "Edit region of interest ID")
        Me.ButtonEditRoi.UseVisualStyleBackColor = False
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
        Me.ButtonOk.Location = New System.Drawing.Point(991, 647)
        Me.ButtonOk.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(107, 52)
        Me.ButtonOk.TabIndex = 8
        Me.ButtonOk.UseVisualStyleBackColor = False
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
        Me.ButtonCancel.Location = New System.Drawing.Point(1105, 647)
        Me.ButtonCancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(107, 52)
        Me.ButtonCancel.TabIndex = 9
        Me.ButtonCancel.UseVisualStyleBackColor = False
        '
        'ButtonMovePoints
        '
        Me.ButtonMovePoints.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonMovePoints.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonMovePoints.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonMovePoints.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonMovePoints.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonMovePoints.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonMovePoints.ForeColor = System.Drawing.Color.Black
        Me.ButtonMovePoints.Image = My.Resources.Resources.Color
        Me.ButtonMovePoints.Location = New System.Drawing.Point(20, 169)
        Me.ButtonMovePoints.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ButtonMovePoints.Name = "ButtonMovePoints"
        Me.ButtonMovePoints.Size = New System.Drawing.Size(107, 52)
        Me.ButtonMovePoints.TabIndex = 3
        Me.ToolTipSetup.SetToolTip(Me.ButtonMovePoints, "Move points in a region of interest")
        Me.ButtonMovePoints.UseVisualStyleBackColor = False
        '
        'LabelVideoLive
        '
        Me.LabelVideoLive.AutoSize = True
        Me.LabelVideoLive.Font = New System.Drawing.Font("Calibri", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelVideoLive.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.LabelVideoLive.Location = New System.Drawing.Point(144, 25)
        Me.LabelVideoLive.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelVideoLive.Name = "LabelVideoLive"
        Me.LabelVideoLive.Size = New System.Drawing.Size(229, 23)
        Me.LabelVideoLive.TabIndex = 86
        Me.LabelVideoLive.Text = "Video Resolution 0x0 / 0 FPS"
        '
        'PanelImage
        '
        Me.PanelImage.AutoScroll = True
        Me.PanelImage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelImage.Controls.Add(Me.PBImageRoi)
        Me.PanelImage.Location = New System.Drawing.Point(144, 50)
        Me.PanelImage.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PanelImage.Name = "PanelImage"
        Me.PanelImage.Size = New System.Drawing.Size(1067, 589)
        Me.PanelImage.TabIndex = 87
        '
        'PBImageRoi
        '
        Me.PBImageRoi.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.PBImageRoi.Cursor = System.Windows.Forms.Cursors.Cross
        Me.PBImageRoi.Location = New System.Drawing.Point(0, 0)
        Me.PBImageRoi.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PBImageRoi.Name = "PBImageRoi"
        Me.PBImageRoi.Size = New System.Drawing.Size(199, 129)
        Me.PBImageRoi.TabIndex = 4
        Me.PBImageRoi.TabStop = False
        '
        'LabelZoomLevel
        '
        Me.LabelZoomLevel.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelZoomLevel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.LabelZoomLevel.Location = New System.Drawing.Point(144, 645)
        Me.LabelZoomLevel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelZoomLevel.Name = "LabelZoomLevel"
        Me.LabelZoomLevel.Size = New System.Drawing.Size(128, 16)
        Me.LabelZoomLevel.TabIndex = 88
        Me.LabelZoomLevel.Text = "Zoom: 1.00X"
        Me.LabelZoomLevel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelMousePosition
        '
        Me.LabelMousePosition.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelMousePosition.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.LabelMousePosition.Location = New System.Drawing.Point(144, 666)
        Me.LabelMousePosition.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelMousePosition.Name = "LabelMousePosition"
        Me.LabelMousePosition.Size = New System.Drawing.Size(243, 16)
        Me.LabelMousePosition.TabIndex = 89
        Me.LabelMousePosition.Text = "Cursor: (1000,1000)"
        Me.LabelMousePosition.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ButtonZoomIn
        '
        Me.ButtonZoomIn.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonZoomIn.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonZoomIn.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonZoomIn.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonZoomIn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonZoomIn.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonZoomIn.ForeColor = System.Drawing.Color.Black
        Me.ButtonZoomIn.Image = My.Resources.Resources.Zoom_in
        Me.ButtonZoomIn.Location = New System.Drawing.Point(20, 346)
        Me.ButtonZoomIn.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ButtonZoomIn.Name = "ButtonZoomIn"
        Me.ButtonZoomIn.Size = New System.Drawing.Size(107, 52)
        Me.ButtonZoomIn.TabIndex = 6
        Me.ToolTipSetup.SetToolTip(Me.ButtonZoomIn, "Zoom in")
        Me.ButtonZoomIn.UseVisualStyleBackColor = False
        '
        'ButtonZoomOut
        '
        Me.ButtonZoomOut.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonZoomOut.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonZoomOut.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonZoomOut.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonZoomOut.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonZoomOut.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonZoomOut.ForeColor = System.Drawing.Color.Black
        Me.ButtonZoomOut.Image = My.Resources.Resources.Zoom_out
        Me.ButtonZoomOut.Location = New System.Drawing.Point(20, 405)
        Me.ButtonZoomOut.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ButtonZoomOut.Name = "ButtonZoomOut"
        Me.ButtonZoomOut.Size = New System.Drawing.Size(107, 52)
        Me.ButtonZoomOut.TabIndex = 7
        Me.ToolTipSetup.SetToolTip(Me.ButtonZoomOut, "Zoom out")
        Me.ButtonZoomOut.UseVisualStyleBackColor = False
        '
        'RBRoiInclusion
        '
        Me.RBRoiInclusion.AutoSize = True
        Me.RBRoiInclusion.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RBRoiInclusion.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.RBRoiInclusion.Location = New System.Drawing.Point(20, 569)
        Me.RBRoiInclusion.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.RBRoiInclusion.Name = "RBRoiInclusion"
        Me.RBRoiInclusion.Size = New System.Drawing.Size(93, 25)
        Me.RBRoiInclusion.TabIndex = 90
        Me.RBRoiInclusion.TabStop = True
        Me.RBRoiInclusion.Text = "Inclusion"
        Me.ToolTipSetup.SetToolTip(Me.RBRoiInclusion, "OCR analytics takes place inside the regions of interest")
        Me.RBRoiInclusion.UseVisualStyleBackColor = True
        '
        'RBRoiExclusion
        '
        Me.RBRoiExclusion.AutoSize = True
        Me.RBRoiExclusion.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RBRoiExclusion.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.RBRoiExclusion.Location = New System.Drawing.Point(20, 597)
        Me.RBRoiExclusion.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.RBRoiExclusion.Name = "RBRoiExclusion"
        Me.RBRoiExclusion.Size = New System.Drawing.Size(95, 25)
        Me.RBRoiExclusion.TabIndex = 90
        Me.RBRoiExclusion.TabStop = True
        Me.RBRoiExclusion.Text = "Exclusion"
        Me.ToolTipSetup.SetToolTip(Me.RBRoiExclusion, "OCR analytics takes place outside the regions of interest")
        Me.RBRoiExclusion.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer), CType(CType(221, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(16, 539)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(128, 22)
        Me.Label1.TabIndex = 88
        Me.Label1.Text = "ROI Mode"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolTipSetup
        '
        Me.ToolTipSetup.AutoPopDelay = 5000
        Me.ToolTipSetup.InitialDelay = 100
        Me.ToolTipSetup.ReshowDelay = 100
        Me.ToolTipSetup.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTipSetup.ToolTipTitle = "OCR help"
        '
        'ButtonRoiColors
        '
        Me.ButtonRoiColors.BackColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.ButtonRoiColors.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(68, Byte), Integer))
        Me.ButtonRoiColors.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ButtonRoiColors.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.ButtonRoiColors.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonRoiColors.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonRoiColors.ForeColor = System.Drawing.Color.Black
        Me.ButtonRoiColors.Image = My.Resources.Resources.Palette
        Me.ButtonRoiColors.Location = New System.Drawing.Point(20, 464)
        Me.ButtonRoiColors.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ButtonRoiColors.Name = "ButtonRoiColors"
        Me.ButtonRoiColors.Size = New System.Drawing.Size(107, 52)
        Me.ButtonRoiColors.TabIndex = 7
        Me.ToolTipSetup.SetToolTip(Me.ButtonRoiColors, "Configure ROI colors")
        Me.ButtonRoiColors.UseVisualStyleBackColor = False
        '
        'FormRoi
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1232, 710)
        Me.Controls.Add(Me.RBRoiExclusion)
        Me.Controls.Add(Me.RBRoiInclusion)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LabelZoomLevel)
        Me.Controls.Add(Me.LabelMousePosition)
        Me.Controls.Add(Me.PanelImage)
        Me.Controls.Add(Me.LabelVideoLive)
        Me.Controls.Add(Me.ButtonEditRoi)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.ButtonRoiColors)
        Me.Controls.Add(Me.ButtonZoomOut)
        Me.Controls.Add(Me.ButtonZoomIn)
        Me.Controls.Add(Me.ButtonReset)
        Me.Controls.Add(Me.ButtonMovePoints)
        Me.Controls.Add(Me.ButtonDeleteROI)
        Me.Controls.Add(Me.ButtonAddRoi)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "FormRoi"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Region of Interest (ROI) Configuration"
        Me.PanelImage.ResumeLayout(False)
        CType(Me.PBImageRoi, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ButtonAddRoi As Button
    Friend WithEvents ButtonDeleteROI As Button
    Friend WithEvents ButtonReset As Button
    Friend WithEvents ButtonEditRoi As Button
    Friend WithEvents ButtonOk As Button
    Friend WithEvents ButtonCancel As Button
    Friend WithEvents ButtonMovePoints As Button
    Friend WithEvents LabelVideoLive As Label
    Friend WithEvents PanelImage As Panel
    Friend WithEvents PBImageRoi As PictureBox
    Friend WithEvents LabelZoomLevel As Label
    Friend WithEvents LabelMousePosition As Label
    Friend WithEvents ButtonZoomIn As Button
    Friend WithEvents ButtonZoomOut As Button
    Friend WithEvents RBRoiInclusion As RadioButton
    Friend WithEvents RBRoiExclusion As RadioButton
    Friend WithEvents Label1 As Label
    Friend WithEvents ToolTipSetup As ToolTip
    Friend WithEvents ButtonRoiColors As Button
End Class
