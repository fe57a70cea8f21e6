<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fclsBasics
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
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblWindSpdGood_50 = New System.Windows.Forms.Label()
        Me.lblWindSpdGood_40 = New System.Windows.Forms.Label()
        Me.lblWindSpdGood_10 = New System.Windows.Forms.Label()
        Me.lblWindSpdGood_0 = New System.Windows.Forms.Label()
        Me.lblWindSpdGood_20 = New System.Windows.Forms.Label()
        Me.lblWindSpdGood_30 = New System.Windows.Forms.Label()
        Me.lblMoveSpd = New System.Windows.Forms.Label()
        Me.trbMoveSpd = New System.Windows.Forms.TrackBar()
        Me.lblMoveDir = New System.Windows.Forms.Label()
        Me.dlcMoveDir = New SOLDERA.Controls.DialControl()
        Me.grpMapDirSpd = New System.Windows.Forms.GroupBox()
        Me.grpContrialLayer = New System.Windows.Forms.GroupBox()
        Me.btnClayerDefault = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.trbIncl = New System.Windows.Forms.TrackBar()
        Me.trbPoor = New System.Windows.Forms.TrackBar()
        Me.trbFair = New System.Windows.Forms.TrackBar()
        Me.trbSunny = New System.Windows.Forms.TrackBar()
        Me.lblInclFull = New System.Windows.Forms.Label()
        Me.lblPoorFull = New System.Windows.Forms.Label()
        Me.lblFairFull = New System.Windows.Forms.Label()
        Me.lblSunnyFull = New System.Windows.Forms.Label()
        Me.lblIncl = New System.Windows.Forms.Label()
        Me.lblPoor = New System.Windows.Forms.Label()
        Me.lblFair = New System.Windows.Forms.Label()
        Me.lblSunny = New System.Windows.Forms.Label()
        Me.lblMoveFrom = New System.Windows.Forms.Label()
        CType(Me.trbMoveSpd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpMapDirSpd.SuspendLayout()
        Me.grpContrialLayer.SuspendLayout()
        CType(Me.trbIncl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trbPoor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trbFair, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.trbSunny, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(715, 412)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(12, 412)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblWindSpdGood_50
        '
        Me.lblWindSpdGood_50.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWindSpdGood_50.Location = New System.Drawing.Point(250, 296)
        Me.lblWindSpdGood_50.Name = "lblWindSpdGood_50"
        Me.lblWindSpdGood_50.Size = New System.Drawing.Size(20, 13)
        Me.lblWindSpdGood_50.TabIndex = 136
        Me.lblWindSpdGood_50.Text = "50"
        '
        'lblWindSpdGood_40
        '
        Me.lblWindSpdGood_40.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWindSpdGood_40.Location = New System.Drawing.Point(204, 296)
        Me.lblWindSpdGood_40.Name = "lblWindSpdGood_40"
        Me.lblWindSpdGood_40.Size = New System.Drawing.Size(20, 13)
        Me.lblWindSpdGood_40.TabIndex = 135
        Me.lblWindSpdGood_40.Text = "40"
        '
        'lblWindSpdGood_10
        '
        Me.lblWindSpdGood_10.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWindSpdGood_10.Location = New System.Drawing.Point(67, 296)
        Me.lblWindSpdGood_10.Name = "lblWindSpdGood_10"
        Me.lblWindSpdGood_10.Size = New System.Drawing.Size(20, 13)
        Me.lblWindSpdGood_10.TabIndex = 134
        Me.lblWindSpdGood_10.Text = "10"
        '
        'lblWindSpdGood_0
        '
        Me.lblWindSpdGood_0.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWindSpdGood_0.Location = New System.Drawing.Point(24, 297)
        Me.lblWindSpdGood_0.Name = "lblWindSpdGood_0"
        Me.lblWindSpdGood_0.Size = New System.Drawing.Size(20, 13)
        Me.lblWindSpdGood_0.TabIndex = 131
        Me.lblWindSpdGood_0.Text = "0"
        '
        'lblWindSpdGood_20
        '
        Me.lblWindSpdGood_20.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWindSpdGood_20.Location = New System.Drawing.Point(113, 296)
        Me.lblWindSpdGood_20.Name = "lblWindSpdGood_20"
        Me.lblWindSpdGood_20.Size = New System.Drawing.Size(20, 13)
        Me.lblWindSpdGood_20.TabIndex = 133
        Me.lblWindSpdGood_20.Text = "20"
        '
        'lblWindSpdGood_30
        '
        Me.lblWindSpdGood_30.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWindSpdGood_30.Location = New System.Drawing.Point(157, 296)
        Me.lblWindSpdGood_30.Name = "lblWindSpdGood_30"
        Me.lblWindSpdGood_30.Size = New System.Drawing.Size(20, 13)
        Me.lblWindSpdGood_30.TabIndex = 132
        Me.lblWindSpdGood_30.Text = "30"
        '
        'lblMoveSpd
        '
        Me.lblMoveSpd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMoveSpd.Font = New System.Drawing.Font("Arial", 20.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMoveSpd.Location = New System.Drawing.Point(99, 151)
        Me.lblMoveSpd.Name = "lblMoveSpd"
        Me.lblMoveSpd.Size = New System.Drawing.Size(100, 32)
        Me.lblMoveSpd.TabIndex = 129
        Me.lblMoveSpd.Text = "30 kts"
        Me.lblMoveSpd.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'trbMoveSpd
        '
        Me.trbMoveSpd.Location = New System.Drawing.Point(17, 264)
        Me.trbMoveSpd.Maximum = 50
        Me.trbMoveSpd.Name = "trbMoveSpd"
        Me.trbMoveSpd.Size = New System.Drawing.Size(254, 45)
        Me.trbMoveSpd.TabIndex = 130
        Me.trbMoveSpd.TickFrequency = 10
        Me.trbMoveSpd.Value = 10
        '
        'lblMoveDir
        '
        Me.lblMoveDir.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMoveDir.Font = New System.Drawing.Font("Arial", 20.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMoveDir.Location = New System.Drawing.Point(99, 116)
        Me.lblMoveDir.Name = "lblMoveDir"
        Me.lblMoveDir.Size = New System.Drawing.Size(100, 32)
        Me.lblMoveDir.TabIndex = 128
        Me.lblMoveDir.Text = "360 deg"
        Me.lblMoveDir.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'dlcMoveDir
        '
        Me.dlcMoveDir.Angle = 360!
        Me.dlcMoveDir.BackColor = System.Drawing.Color.WhiteSmoke
        Me.dlcMoveDir.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dlcMoveDir.DialColor = System.Drawing.Color.WhiteSmoke
        Me.dlcMoveDir.DialHeight = 1
        Me.dlcMoveDir.ForeColor = System.Drawing.Color.LimeGreen
        Me.dlcMoveDir.Intervals = 360
        Me.dlcMoveDir.Level = 90
        Me.dlcMoveDir.Location = New System.Drawing.Point(30, 28)
        Me.dlcMoveDir.Maximum = 359
        Me.dlcMoveDir.Minimum = 0
        Me.dlcMoveDir.Name = "dlcMoveDir"
        Me.dlcMoveDir.NeedleColor = System.Drawing.Color.LimeGreen
        Me.dlcMoveDir.NeedleLength = 30
        Me.dlcMoveDir.NeedleWidth = 3
        Me.dlcMoveDir.RangeIndicator = True
        Me.dlcMoveDir.RangeIndicatorColor = System.Drawing.Color.LimeGreen
        Me.dlcMoveDir.RangeIndicatorWidth = 5
        Me.dlcMoveDir.RangeOutIndicatorColor = System.Drawing.Color.LimeGreen
        Me.dlcMoveDir.ShowLevel = True
        Me.dlcMoveDir.Size = New System.Drawing.Size(241, 230)
        Me.dlcMoveDir.TabIndex = 127
        Me.dlcMoveDir.TextAlign = SOLDERA.Controls.TextAlign.Left
        Me.dlcMoveDir.TextFormat = ""
        '
        'grpMapDirSpd
        '
        Me.grpMapDirSpd.Controls.Add(Me.lblMoveFrom)
        Me.grpMapDirSpd.Controls.Add(Me.lblWindSpdGood_50)
        Me.grpMapDirSpd.Controls.Add(Me.lblMoveDir)
        Me.grpMapDirSpd.Controls.Add(Me.lblWindSpdGood_40)
        Me.grpMapDirSpd.Controls.Add(Me.lblWindSpdGood_10)
        Me.grpMapDirSpd.Controls.Add(Me.lblMoveSpd)
        Me.grpMapDirSpd.Controls.Add(Me.lblWindSpdGood_0)
        Me.grpMapDirSpd.Controls.Add(Me.lblWindSpdGood_30)
        Me.grpMapDirSpd.Controls.Add(Me.lblWindSpdGood_20)
        Me.grpMapDirSpd.Controls.Add(Me.trbMoveSpd)
        Me.grpMapDirSpd.Controls.Add(Me.dlcMoveDir)
        Me.grpMapDirSpd.Location = New System.Drawing.Point(12, 12)
        Me.grpMapDirSpd.Name = "grpMapDirSpd"
        Me.grpMapDirSpd.Size = New System.Drawing.Size(298, 363)
        Me.grpMapDirSpd.TabIndex = 137
        Me.grpMapDirSpd.TabStop = False
        Me.grpMapDirSpd.Text = "Map movement"
        '
        'grpContrialLayer
        '
        Me.grpContrialLayer.Controls.Add(Me.btnClayerDefault)
        Me.grpContrialLayer.Controls.Add(Me.Label5)
        Me.grpContrialLayer.Controls.Add(Me.Label4)
        Me.grpContrialLayer.Controls.Add(Me.Label3)
        Me.grpContrialLayer.Controls.Add(Me.Label2)
        Me.grpContrialLayer.Controls.Add(Me.Label1)
        Me.grpContrialLayer.Controls.Add(Me.trbIncl)
        Me.grpContrialLayer.Controls.Add(Me.trbPoor)
        Me.grpContrialLayer.Controls.Add(Me.trbFair)
        Me.grpContrialLayer.Controls.Add(Me.trbSunny)
        Me.grpContrialLayer.Controls.Add(Me.lblInclFull)
        Me.grpContrialLayer.Controls.Add(Me.lblPoorFull)
        Me.grpContrialLayer.Controls.Add(Me.lblFairFull)
        Me.grpContrialLayer.Controls.Add(Me.lblSunnyFull)
        Me.grpContrialLayer.Controls.Add(Me.lblIncl)
        Me.grpContrialLayer.Controls.Add(Me.lblPoor)
        Me.grpContrialLayer.Controls.Add(Me.lblFair)
        Me.grpContrialLayer.Controls.Add(Me.lblSunny)
        Me.grpContrialLayer.Location = New System.Drawing.Point(316, 12)
        Me.grpContrialLayer.Name = "grpContrialLayer"
        Me.grpContrialLayer.Size = New System.Drawing.Size(474, 363)
        Me.grpContrialLayer.TabIndex = 138
        Me.grpContrialLayer.TabStop = False
        Me.grpContrialLayer.Text = "Contrial Layers"
        '
        'btnClayerDefault
        '
        Me.btnClayerDefault.Location = New System.Drawing.Point(399, 332)
        Me.btnClayerDefault.Name = "btnClayerDefault"
        Me.btnClayerDefault.Size = New System.Drawing.Size(62, 23)
        Me.btnClayerDefault.TabIndex = 139
        Me.btnClayerDefault.Text = "Default"
        Me.btnClayerDefault.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(11, 264)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(58, 23)
        Me.Label5.TabIndex = 24
        Me.Label5.Text = "25k"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(11, 138)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(58, 23)
        Me.Label4.TabIndex = 23
        Me.Label4.Text = "35k"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(11, 200)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(58, 23)
        Me.Label3.TabIndex = 22
        Me.Label3.Text = "30k"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(11, 332)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(58, 23)
        Me.Label2.TabIndex = 21
        Me.Label2.Text = "20k"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(11, 66)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 23)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "40k"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'trbIncl
        '
        Me.trbIncl.Location = New System.Drawing.Point(348, 65)
        Me.trbIncl.Maximum = 400
        Me.trbIncl.Minimum = 200
        Me.trbIncl.Name = "trbIncl"
        Me.trbIncl.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.trbIncl.Size = New System.Drawing.Size(45, 290)
        Me.trbIncl.TabIndex = 19
        Me.trbIncl.TickFrequency = 50
        Me.trbIncl.Value = 200
        '
        'trbPoor
        '
        Me.trbPoor.Location = New System.Drawing.Point(262, 65)
        Me.trbPoor.Maximum = 400
        Me.trbPoor.Minimum = 200
        Me.trbPoor.Name = "trbPoor"
        Me.trbPoor.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.trbPoor.Size = New System.Drawing.Size(45, 290)
        Me.trbPoor.TabIndex = 18
        Me.trbPoor.TickFrequency = 50
        Me.trbPoor.Value = 200
        '
        'trbFair
        '
        Me.trbFair.Location = New System.Drawing.Point(170, 65)
        Me.trbFair.Maximum = 400
        Me.trbFair.Minimum = 200
        Me.trbFair.Name = "trbFair"
        Me.trbFair.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.trbFair.Size = New System.Drawing.Size(45, 290)
        Me.trbFair.TabIndex = 17
        Me.trbFair.TickFrequency = 50
        Me.trbFair.Value = 200
        '
        'trbSunny
        '
        Me.trbSunny.Location = New System.Drawing.Point(75, 65)
        Me.trbSunny.Maximum = 400
        Me.trbSunny.Minimum = 200
        Me.trbSunny.Name = "trbSunny"
        Me.trbSunny.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.trbSunny.Size = New System.Drawing.Size(45, 290)
        Me.trbSunny.TabIndex = 16
        Me.trbSunny.TickFrequency = 50
        Me.trbSunny.Value = 200
        '
        'lblInclFull
        '
        Me.lblInclFull.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInclFull.Location = New System.Drawing.Point(339, 39)
        Me.lblInclFull.Name = "lblInclFull"
        Me.lblInclFull.Size = New System.Drawing.Size(58, 23)
        Me.lblInclFull.TabIndex = 15
        Me.lblInclFull.Text = "40.000"
        '
        'lblPoorFull
        '
        Me.lblPoorFull.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPoorFull.Location = New System.Drawing.Point(251, 39)
        Me.lblPoorFull.Name = "lblPoorFull"
        Me.lblPoorFull.Size = New System.Drawing.Size(58, 23)
        Me.lblPoorFull.TabIndex = 12
        Me.lblPoorFull.Text = "40.000"
        '
        'lblFairFull
        '
        Me.lblFairFull.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFairFull.Location = New System.Drawing.Point(162, 39)
        Me.lblFairFull.Name = "lblFairFull"
        Me.lblFairFull.Size = New System.Drawing.Size(58, 23)
        Me.lblFairFull.TabIndex = 9
        Me.lblFairFull.Text = "40.000"
        '
        'lblSunnyFull
        '
        Me.lblSunnyFull.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSunnyFull.Location = New System.Drawing.Point(71, 39)
        Me.lblSunnyFull.Name = "lblSunnyFull"
        Me.lblSunnyFull.Size = New System.Drawing.Size(58, 23)
        Me.lblSunnyFull.TabIndex = 6
        Me.lblSunnyFull.Text = "40.000"
        '
        'lblIncl
        '
        Me.lblIncl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIncl.Location = New System.Drawing.Point(326, 16)
        Me.lblIncl.Name = "lblIncl"
        Me.lblIncl.Size = New System.Drawing.Size(84, 23)
        Me.lblIncl.TabIndex = 3
        Me.lblIncl.Text = "Inclement"
        Me.lblIncl.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblPoor
        '
        Me.lblPoor.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPoor.Location = New System.Drawing.Point(236, 16)
        Me.lblPoor.Name = "lblPoor"
        Me.lblPoor.Size = New System.Drawing.Size(84, 23)
        Me.lblPoor.TabIndex = 2
        Me.lblPoor.Text = "Poor"
        Me.lblPoor.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblFair
        '
        Me.lblFair.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFair.Location = New System.Drawing.Point(146, 16)
        Me.lblFair.Name = "lblFair"
        Me.lblFair.Size = New System.Drawing.Size(84, 23)
        Me.lblFair.TabIndex = 1
        Me.lblFair.Text = "Fair"
        Me.lblFair.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblSunny
        '
        Me.lblSunny.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSunny.Location = New System.Drawing.Point(56, 16)
        Me.lblSunny.Name = "lblSunny"
        Me.lblSunny.Size = New System.Drawing.Size(84, 23)
        Me.lblSunny.TabIndex = 0
        Me.lblSunny.Text = "Sunny"
        Me.lblSunny.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblMoveFrom
        '
        Me.lblMoveFrom.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMoveFrom.Location = New System.Drawing.Point(108, 96)
        Me.lblMoveFrom.Name = "lblMoveFrom"
        Me.lblMoveFrom.Size = New System.Drawing.Size(81, 18)
        Me.lblMoveFrom.TabIndex = 137
        Me.lblMoveFrom.Text = "Move from"
        '
        'fclsBasics
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(806, 455)
        Me.Controls.Add(Me.grpContrialLayer)
        Me.Controls.Add(Me.grpMapDirSpd)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fclsBasics"
        Me.ShowIcon = False
        Me.Text = "Basics"
        CType(Me.trbMoveSpd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpMapDirSpd.ResumeLayout(False)
        Me.grpMapDirSpd.PerformLayout()
        Me.grpContrialLayer.ResumeLayout(False)
        Me.grpContrialLayer.PerformLayout()
        CType(Me.trbIncl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trbPoor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trbFair, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.trbSunny, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblWindSpdGood_50 As System.Windows.Forms.Label
    Friend WithEvents lblWindSpdGood_40 As System.Windows.Forms.Label
    Friend WithEvents lblWindSpdGood_10 As System.Windows.Forms.Label
    Friend WithEvents lblWindSpdGood_0 As System.Windows.Forms.Label
    Friend WithEvents lblWindSpdGood_20 As System.Windows.Forms.Label
    Friend WithEvents lblWindSpdGood_30 As System.Windows.Forms.Label
    Friend WithEvents lblMoveSpd As System.Windows.Forms.Label
    Friend WithEvents trbMoveSpd As System.Windows.Forms.TrackBar
    Friend WithEvents lblMoveDir As System.Windows.Forms.Label
    Friend WithEvents dlcMoveDir As SOLDERA.Controls.DialControl
    Friend WithEvents grpMapDirSpd As System.Windows.Forms.GroupBox
    Friend WithEvents grpContrialLayer As System.Windows.Forms.GroupBox
    Friend WithEvents lblIncl As System.Windows.Forms.Label
    Friend WithEvents lblPoor As System.Windows.Forms.Label
    Friend WithEvents lblFair As System.Windows.Forms.Label
    Friend WithEvents lblSunny As System.Windows.Forms.Label
    Friend WithEvents lblInclFull As System.Windows.Forms.Label
    Friend WithEvents lblPoorFull As System.Windows.Forms.Label
    Friend WithEvents lblFairFull As System.Windows.Forms.Label
    Friend WithEvents lblSunnyFull As System.Windows.Forms.Label
    Friend WithEvents trbSunny As System.Windows.Forms.TrackBar
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents trbIncl As System.Windows.Forms.TrackBar
    Friend WithEvents trbPoor As System.Windows.Forms.TrackBar
    Friend WithEvents trbFair As System.Windows.Forms.TrackBar
    Friend WithEvents btnClayerDefault As System.Windows.Forms.Button
    Friend WithEvents lblMoveFrom As System.Windows.Forms.Label
End Class
