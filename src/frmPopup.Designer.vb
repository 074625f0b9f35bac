<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPopup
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPopup))
        Me.btnOK = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lblText = New System.Windows.Forms.Label()
        Me.lnklblURL = New System.Windows.Forms.LinkLabel()
        Me.btnDescription = New System.Windows.Forms.Button()
        Me.picWarning = New System.Windows.Forms.PictureBox()
        Me.picInfo = New System.Windows.Forms.PictureBox()
        Me.prgBar = New System.Windows.Forms.ProgressBar()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picWarning, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnOK.FlatAppearance.BorderSize = 3
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.Location = New System.Drawing.Point(349, 199)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(76, 30)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(285, 5)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(176, 45)
        Me.PictureBox1.TabIndex = 3
        Me.PictureBox1.TabStop = False
        '
        'lblText
        '
        Me.lblText.Font = New System.Drawing.Font("Maiandra GD", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblText.Location = New System.Drawing.Point(36, 76)
        Me.lblText.Name = "lblText"
        Me.lblText.Size = New System.Drawing.Size(389, 72)
        Me.lblText.TabIndex = 4
        Me.lblText.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lnklblURL
        '
        Me.lnklblURL.AutoSize = True
        Me.lnklblURL.Location = New System.Drawing.Point(36, 150)
        Me.lnklblURL.Name = "lnklblURL"
        Me.lnklblURL.Size = New System.Drawing.Size(0, 13)
        Me.lnklblURL.TabIndex = 5
        '
        'btnDescription
        '
        Me.btnDescription.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnDescription.FlatAppearance.BorderSize = 3
        Me.btnDescription.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDescription.Location = New System.Drawing.Point(39, 199)
        Me.btnDescription.Name = "btnDescription"
        Me.btnDescription.Size = New System.Drawing.Size(108, 30)
        Me.btnDescription.TabIndex = 6
        Me.btnDescription.Text = "Description..."
        Me.btnDescription.UseVisualStyleBackColor = True
        Me.btnDescription.Visible = False
        '
        'picWarning
        '
        Me.picWarning.Image = CType(resources.GetObject("picWarning.Image"), System.Drawing.Image)
        Me.picWarning.Location = New System.Drawing.Point(12, 5)
        Me.picWarning.Name = "picWarning"
        Me.picWarning.Size = New System.Drawing.Size(65, 58)
        Me.picWarning.TabIndex = 7
        Me.picWarning.TabStop = False
        '
        'picInfo
        '
        Me.picInfo.Image = CType(resources.GetObject("picInfo.Image"), System.Drawing.Image)
        Me.picInfo.Location = New System.Drawing.Point(12, 5)
        Me.picInfo.Name = "picInfo"
        Me.picInfo.Size = New System.Drawing.Size(65, 58)
        Me.picInfo.TabIndex = 8
        Me.picInfo.TabStop = False
        '
        'prgBar
        '
        Me.prgBar.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.prgBar.Location = New System.Drawing.Point(154, 97)
        Me.prgBar.Name = "prgBar"
        Me.prgBar.Size = New System.Drawing.Size(145, 23)
        Me.prgBar.TabIndex = 9
        Me.prgBar.Visible = False
        '
        'frmPopup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ClientSize = New System.Drawing.Size(462, 241)
        Me.ControlBox = False
        Me.Controls.Add(Me.prgBar)
        Me.Controls.Add(Me.picInfo)
        Me.Controls.Add(Me.picWarning)
        Me.Controls.Add(Me.btnDescription)
        Me.Controls.Add(Me.lnklblURL)
        Me.Controls.Add(Me.lblText)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.btnOK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmPopup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Ralrato Notifications"
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picWarning, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblText As System.Windows.Forms.Label
    Friend WithEvents lnklblURL As System.Windows.Forms.LinkLabel
    Friend WithEvents btnDescription As System.Windows.Forms.Button
    Friend WithEvents picWarning As System.Windows.Forms.PictureBox
    Friend WithEvents picInfo As System.Windows.Forms.PictureBox
    Friend WithEvents prgBar As System.Windows.Forms.ProgressBar
End Class
