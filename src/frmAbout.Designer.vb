<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbout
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAbout))
        Me.TextCopyright = New System.Windows.Forms.Label()
        Me.TextVersion = New System.Windows.Forms.Label()
        Me.TextInformation = New System.Windows.Forms.Label()
        Me.TextLicensee = New System.Windows.Forms.Label()
        Me.TextOEM = New System.Windows.Forms.Label()
        Me.EndButton = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TextWarning = New System.Windows.Forms.Label()
        Me.SIButton = New System.Windows.Forms.Button()
        Me.PictureBox = New System.Windows.Forms.PictureBox()
        Me.TextWebVisit = New System.Windows.Forms.LinkLabel()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TextCopyright
        '
        Me.TextCopyright.AutoSize = True
        Me.TextCopyright.Location = New System.Drawing.Point(9, 93)
        Me.TextCopyright.Name = "TextCopyright"
        Me.TextCopyright.Size = New System.Drawing.Size(362, 13)
        Me.TextCopyright.TabIndex = 4
        Me.TextCopyright.Text = "Copyright © 2002 - 2009  SelsaVia.  All rights reserved."
        '
        'TextVersion
        '
        Me.TextVersion.AutoSize = True
        Me.TextVersion.Location = New System.Drawing.Point(9, 119)
        Me.TextVersion.Name = "TextVersion"
        Me.TextVersion.Size = New System.Drawing.Size(105, 13)
        Me.TextVersion.TabIndex = 5
        Me.TextVersion.Text = "Version 1.0.01.5600"
        '
        'TextInformation
        '
        Me.TextInformation.AutoSize = True
        Me.TextInformation.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextInformation.Location = New System.Drawing.Point(9, 171)
        Me.TextInformation.Name = "TextInformation"
        Me.TextInformation.Size = New System.Drawing.Size(156, 13)
        Me.TextInformation.TabIndex = 7
        Me.TextInformation.Text = "This product is licensed to:"
        '
        'TextLicensee
        '
        Me.TextLicensee.AutoSize = True
        Me.TextLicensee.Location = New System.Drawing.Point(9, 197)
        Me.TextLicensee.Name = "TextLicensee"
        Me.TextLicensee.Size = New System.Drawing.Size(148, 13)
        Me.TextLicensee.TabIndex = 8
        Me.TextLicensee.Text = "Welvitec Educational Pack"
        '
        'TextOEM
        '
        Me.TextOEM.AutoSize = True
        Me.TextOEM.Location = New System.Drawing.Point(9, 223)
        Me.TextOEM.Name = "TextOEM"
        Me.TextOEM.Size = New System.Drawing.Size(143, 13)
        Me.TextOEM.TabIndex = 9
        Me.TextOEM.Text = "22700-0014376-OEM-30492"
        '
        'EndButton
        '
        Me.EndButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.EndButton.Location = New System.Drawing.Point(437, 286)
        Me.EndButton.Name = "EndButton"
        Me.EndButton.Size = New System.Drawing.Size(93, 29)
        Me.EndButton.TabIndex = 2
        Me.EndButton.Text = "&Close"
        Me.EndButton.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TextWarning)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 238)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(422, 77)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        '
        'TextWarning
        '
        Me.TextWarning.Location = New System.Drawing.Point(8, 16)
        Me.TextWarning.Name = "TextWarning"
        Me.TextWarning.Size = New System.Drawing.Size(408, 57)
        Me.TextWarning.TabIndex = 11
        Me.TextWarning.Text = resources.GetString("TextWarning.Text")
        '
        'SIButton
        '
        Me.SIButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.SIButton.Location = New System.Drawing.Point(437, 254)
        Me.SIButton.Name = "SIButton"
        Me.SIButton.Size = New System.Drawing.Size(93, 29)
        Me.SIButton.TabIndex = 3
        Me.SIButton.Text = "&System Info"
        Me.SIButton.UseVisualStyleBackColor = True
        '
        'PictureBox
        '
        Me.PictureBox.Enabled = False
        Me.PictureBox.Image = CType(resources.GetObject("PictureBox.Image"), System.Drawing.Image)
        Me.PictureBox.Location = New System.Drawing.Point(-1, 0)
        Me.PictureBox.Name = "PictureBox"
        Me.PictureBox.Size = New System.Drawing.Size(545, 79)
        Me.PictureBox.TabIndex = 0
        Me.PictureBox.TabStop = False
        '
        'TextWebVisit
        '
        Me.TextWebVisit.AutoSize = True
        Me.TextWebVisit.Location = New System.Drawing.Point(9, 145)
        Me.TextWebVisit.Name = "TextWebVisit"
        Me.TextWebVisit.Size = New System.Drawing.Size(99, 13)
        Me.TextWebVisit.TabIndex = 6
        Me.TextWebVisit.TabStop = True
        Me.TextWebVisit.Tag = ""
        Me.TextWebVisit.Text = "Visit us on the Web"
        '
        'frmAbout
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.EndButton
        Me.ClientSize = New System.Drawing.Size(538, 322)
        Me.Controls.Add(Me.TextWebVisit)
        Me.Controls.Add(Me.SIButton)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.EndButton)
        Me.Controls.Add(Me.TextOEM)
        Me.Controls.Add(Me.TextLicensee)
        Me.Controls.Add(Me.TextInformation)
        Me.Controls.Add(Me.TextVersion)
        Me.Controls.Add(Me.TextCopyright)
        Me.Controls.Add(Me.PictureBox)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAbout"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "About Welvitec Basic Calculator 1.0"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.PictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TextCopyright As System.Windows.Forms.Label
    Friend WithEvents TextVersion As System.Windows.Forms.Label
    Friend WithEvents TextInformation As System.Windows.Forms.Label
    Friend WithEvents TextLicensee As System.Windows.Forms.Label
    Friend WithEvents TextOEM As System.Windows.Forms.Label
    Friend WithEvents EndButton As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TextWarning As System.Windows.Forms.Label
    Friend WithEvents SIButton As System.Windows.Forms.Button
    Friend WithEvents PictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents TextWebVisit As System.Windows.Forms.LinkLabel
End Class
