<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AboutMelneNiaForm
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
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AboutMelneNiaForm))
        Me.UltraPanel1 = New Infragistics.Win.Misc.UltraPanel()
        Me.OwnerLbl = New Infragistics.Win.Misc.UltraLabel()
        Me.UltraLabel5 = New Infragistics.Win.Misc.UltraLabel()
        Me.GraphVer = New Infragistics.Win.Misc.UltraLabel()
        Me.engVer = New Infragistics.Win.Misc.UltraLabel()
        Me.appVer = New Infragistics.Win.Misc.UltraLabel()
        Me.UltraLabel4 = New Infragistics.Win.Misc.UltraLabel()
        Me.UltraLabel3 = New Infragistics.Win.Misc.UltraLabel()
        Me.UltraLabel2 = New Infragistics.Win.Misc.UltraLabel()
        Me.lblSoftwareName = New Infragistics.Win.Misc.UltraLabel()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.UltraFormattedLinkLabel1 = New Infragistics.Win.FormattedLinkLabel.UltraFormattedLinkLabel()
        Me.lblContactEmail = New System.Windows.Forms.Label()
        Me.lblContactPhone = New System.Windows.Forms.Label()
        Me.LogoPictureBox = New System.Windows.Forms.PictureBox()
        Me.UltraPanel1.ClientArea.SuspendLayout()
        Me.UltraPanel1.SuspendLayout()
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UltraPanel1
        '
        '
        'UltraPanel1.ClientArea
        '
        Me.UltraPanel1.ClientArea.Controls.Add(Me.lblContactPhone)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.lblContactEmail)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.UltraFormattedLinkLabel1)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.OwnerLbl)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.UltraLabel5)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.GraphVer)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.engVer)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.appVer)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.UltraLabel4)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.UltraLabel3)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.UltraLabel2)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.lblSoftwareName)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.LogoPictureBox)
        Me.UltraPanel1.ClientArea.Controls.Add(Me.OKButton)
        Me.UltraPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraPanel1.Location = New System.Drawing.Point(2, 2)
        Me.UltraPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.UltraPanel1.Name = "UltraPanel1"
        Me.UltraPanel1.Size = New System.Drawing.Size(434, 390)
        Me.UltraPanel1.TabIndex = 1
        '
        'OwnerLbl
        '
        Me.OwnerLbl.Location = New System.Drawing.Point(237, 173)
        Me.OwnerLbl.Name = "OwnerLbl"
        Me.OwnerLbl.Size = New System.Drawing.Size(193, 22)
        Me.OwnerLbl.TabIndex = 11
        '
        'UltraLabel5
        '
        Me.UltraLabel5.Location = New System.Drawing.Point(22, 173)
        Me.UltraLabel5.Name = "UltraLabel5"
        Me.UltraLabel5.Size = New System.Drawing.Size(217, 22)
        Me.UltraLabel5.TabIndex = 10
        Me.UltraLabel5.Text = "This package is licensed to:"
        '
        'GraphVer
        '
        Me.GraphVer.Location = New System.Drawing.Point(236, 143)
        Me.GraphVer.Name = "GraphVer"
        Me.GraphVer.Size = New System.Drawing.Size(127, 23)
        Me.GraphVer.TabIndex = 9
        '
        'engVer
        '
        Me.engVer.Location = New System.Drawing.Point(236, 124)
        Me.engVer.Name = "engVer"
        Me.engVer.Size = New System.Drawing.Size(152, 23)
        Me.engVer.TabIndex = 8
        '
        'appVer
        '
        Me.appVer.Location = New System.Drawing.Point(234, 104)
        Me.appVer.Name = "appVer"
        Me.appVer.Size = New System.Drawing.Size(172, 23)
        Me.appVer.TabIndex = 7
        '
        'UltraLabel4
        '
        Me.UltraLabel4.Location = New System.Drawing.Point(22, 144)
        Me.UltraLabel4.Name = "UltraLabel4"
        Me.UltraLabel4.Size = New System.Drawing.Size(216, 23)
        Me.UltraLabel4.TabIndex = 6
        Me.UltraLabel4.Text = "Graphics Engine Version: "
        '
        'UltraLabel3
        '
        Me.UltraLabel3.Location = New System.Drawing.Point(22, 123)
        Me.UltraLabel3.Name = "UltraLabel3"
        Me.UltraLabel3.Size = New System.Drawing.Size(221, 23)
        Me.UltraLabel3.TabIndex = 5
        Me.UltraLabel3.Text = "Engineering Calculations Engine Version: "
        '
        'UltraLabel2
        '
        Me.UltraLabel2.Location = New System.Drawing.Point(22, 104)
        Me.UltraLabel2.Name = "UltraLabel2"
        Me.UltraLabel2.Size = New System.Drawing.Size(213, 26)
        Me.UltraLabel2.TabIndex = 4
        Me.UltraLabel2.Text = "Application Version: "
        '
        'lblSoftwareName
        '
        Appearance1.TextHAlignAsString = "Center"
        Me.lblSoftwareName.Appearance = Appearance1
        Me.lblSoftwareName.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblSoftwareName.Location = New System.Drawing.Point(0, 75)
        Me.lblSoftwareName.Name = "lblSoftwareName"
        Me.lblSoftwareName.Size = New System.Drawing.Size(430, 23)
        Me.lblSoftwareName.TabIndex = 3
        Me.lblSoftwareName.Text = "Sellanex Steel Composite Metal Deck Design Software"
        '
        'OKButton
        '
        Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.OKButton.Location = New System.Drawing.Point(371, 362)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(60, 25)
        Me.OKButton.TabIndex = 1
        Me.OKButton.Text = "&OK"
        '
        'UltraFormattedLinkLabel1
        '
        Appearance2.FontData.BoldAsString = "False"
        Appearance2.FontData.ItalicAsString = "False"
        Appearance2.FontData.Name = "Tahoma"
        Appearance2.FontData.SizeInPoints = 8.0!
        Appearance2.FontData.StrikeoutAsString = "False"
        Appearance2.FontData.UnderlineAsString = "False"
        Me.UltraFormattedLinkLabel1.Appearance = Appearance2
        Me.UltraFormattedLinkLabel1.Location = New System.Drawing.Point(47, 205)
        Me.UltraFormattedLinkLabel1.Name = "UltraFormattedLinkLabel1"
        Me.UltraFormattedLinkLabel1.Size = New System.Drawing.Size(341, 22)
        Me.UltraFormattedLinkLabel1.TabIndex = 12
        Me.UltraFormattedLinkLabel1.TabStop = True
        Me.UltraFormattedLinkLabel1.Value = "Queries relating to the use of the software should be directed to:"
        '
        'lblContactEmail
        '
        Me.lblContactEmail.Location = New System.Drawing.Point(67, 224)
        Me.lblContactEmail.Name = "lblContactEmail"
        Me.lblContactEmail.Size = New System.Drawing.Size(242, 23)
        Me.lblContactEmail.TabIndex = 13
        Me.lblContactEmail.Text = "Label1"
        Me.lblContactEmail.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblContactPhone
        '
        Me.lblContactPhone.Location = New System.Drawing.Point(67, 247)
        Me.lblContactPhone.Name = "lblContactPhone"
        Me.lblContactPhone.Size = New System.Drawing.Size(242, 23)
        Me.lblContactPhone.TabIndex = 13
        Me.lblContactPhone.Text = "Label1"
        Me.lblContactPhone.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LogoPictureBox
        '
        Me.LogoPictureBox.BackColor = System.Drawing.Color.Transparent
        Me.LogoPictureBox.Image = CType(resources.GetObject("LogoPictureBox.Image"), System.Drawing.Image)
        Me.LogoPictureBox.Location = New System.Drawing.Point(3, 3)
        Me.LogoPictureBox.Name = "LogoPictureBox"
        Me.LogoPictureBox.Size = New System.Drawing.Size(428, 63)
        Me.LogoPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.LogoPictureBox.TabIndex = 2
        Me.LogoPictureBox.TabStop = False
        '
        'AboutMelneNiaForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(438, 394)
        Me.Controls.Add(Me.UltraPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AboutMelneNiaForm"
        Me.Padding = New System.Windows.Forms.Padding(2)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "AboutMelneNiaForm"
        Me.UltraPanel1.ClientArea.ResumeLayout(False)
        Me.UltraPanel1.ResumeLayout(False)
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UltraPanel1 As Infragistics.Win.Misc.UltraPanel
    Friend WithEvents UltraLabel4 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel3 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel2 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblSoftwareName As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents LogoPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents OwnerLbl As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel5 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents GraphVer As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents engVer As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents appVer As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraFormattedLinkLabel1 As Infragistics.Win.FormattedLinkLabel.UltraFormattedLinkLabel
    Friend WithEvents lblContactPhone As System.Windows.Forms.Label
    Friend WithEvents lblContactEmail As System.Windows.Forms.Label

End Class
