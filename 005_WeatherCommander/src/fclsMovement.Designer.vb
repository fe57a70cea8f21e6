<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fclsMovement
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
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblMoveSpd = New System.Windows.Forms.Label()
        Me.trbMoveSpd = New System.Windows.Forms.TrackBar()
        Me.lblMoveDir = New System.Windows.Forms.Label()
        Me.dlcMoveDir = New SOLDERA.Controls.DialControl()
        Me.grpMovement = New System.Windows.Forms.GroupBox()
        CType(Me.trbMoveSpd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpMovement.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(235, 381)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(12, 381)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblMoveSpd
        '
        Me.lblMoveSpd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMoveSpd.Font = New System.Drawing.Font("Arial", 20.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMoveSpd.Location = New System.Drawing.Point(99, 151)
        Me.lblMoveSpd.Name = "lblMoveSpd"
        Me.lblMoveSpd.Size = New System.Drawing.Size(100, 32)
        Me.lblMoveSpd.TabIndex = 129
        Me.lblMoveSpd.Text = "0 kts"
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
        '
        'lblMoveDir
        '
        Me.lblMoveDir.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMoveDir.Font = New System.Drawing.Font("Arial", 20.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMoveDir.Location = New System.Drawing.Point(99, 116)
        Me.lblMoveDir.Name = "lblMoveDir"
        Me.lblMoveDir.Size = New System.Drawing.Size(100, 32)
        Me.lblMoveDir.TabIndex = 128
        Me.lblMoveDir.Text = "0 deg"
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
        Me.dlcMoveDir.Location = New System.Drawing.Point(30, 28)
        Me.dlcMoveDir.Maximum = 359
        Me.dlcMoveDir.Minimum = 0
        Me.dlcMoveDir.Level = 0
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
        'grpMovement
        '
        Me.grpMovement.Controls.Add(Me.lblMoveDir)
        Me.grpMovement.Controls.Add(Me.lblMoveSpd)
        Me.grpMovement.Controls.Add(Me.trbMoveSpd)
        Me.grpMovement.Controls.Add(Me.dlcMoveDir)
        Me.grpMovement.Location = New System.Drawing.Point(12, 12)
        Me.grpMovement.Name = "grpMovement"
        Me.grpMovement.Size = New System.Drawing.Size(298, 363)
        Me.grpMovement.TabIndex = 2
        Me.grpMovement.TabStop = False
        Me.grpMovement.Text = "Movement"
        '
        'fclsMovement
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(322, 416)
        Me.Controls.Add(Me.grpMovement)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fclsMovement"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Movement"
        CType(Me.trbMoveSpd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpMovement.ResumeLayout(False)
        Me.grpMovement.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblMoveSpd As System.Windows.Forms.Label
    Friend WithEvents trbMoveSpd As System.Windows.Forms.TrackBar
    Friend WithEvents lblMoveDir As System.Windows.Forms.Label
    Friend WithEvents dlcMoveDir As SOLDERA.Controls.DialControl
    Friend WithEvents grpMovement As System.Windows.Forms.GroupBox
End Class
