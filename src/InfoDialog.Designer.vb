Option Strict On
Option Explicit On 

Partial Class InfoDialog
    Inherits System.Windows.Forms.Form

    'Form überschreibt den Löschvorgang der Basisklasse, um Komponenten zu bereinigen.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents WebLink As System.Windows.Forms.LinkLabel
    Friend WithEvents MailLink As System.Windows.Forms.LinkLabel
    Friend WithEvents VersionsLabel As System.Windows.Forms.Label
    Friend WithEvents PictureBox As System.Windows.Forms.PictureBox

    <System.Diagnostics.DebuggerStepThrough()> Private _
    Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(InfoDialog))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.WebLink = New System.Windows.Forms.LinkLabel
        Me.MailLink = New System.Windows.Forms.LinkLabel
        Me.OKButton = New System.Windows.Forms.Button
        Me.VersionsLabel = New System.Windows.Forms.Label
        Me.PictureBox = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(72, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(137, 18)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Musterfirma .NET Vier gewinnt!"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label2.Location = New System.Drawing.Point(72, 69)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(184, 18)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "(c) 2003 Musterfirma"
        '
        'WebLink
        '
        Me.WebLink.AutoSize = True
        Me.WebLink.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.WebLink.Location = New System.Drawing.Point(72, 101)
        Me.WebLink.Name = "WebLink"
        Me.WebLink.Size = New System.Drawing.Size(183, 18)
        Me.WebLink.TabIndex = 3
        Me.WebLink.TabStop = True
        Me.WebLink.Text = "http://www.musterfirma.example/"
        '
        'MailLink
        '
        Me.MailLink.AutoSize = True
        Me.MailLink.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.MailLink.Location = New System.Drawing.Point(72, 120)
        Me.MailLink.Name = "MailLink"
        Me.MailLink.Size = New System.Drawing.Size(140, 18)
        Me.MailLink.TabIndex = 4
        Me.MailLink.TabStop = True
        Me.MailLink.Text = "info@musterfirma.example"
        '
        'OKButton
        '
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.OKButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.OKButton.Location = New System.Drawing.Point(270, 13)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(72, 25)
        Me.OKButton.TabIndex = 2
        Me.OKButton.Text = "OK"
        '
        'VersionsLabel
        '
        Me.VersionsLabel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.VersionsLabel.Location = New System.Drawing.Point(72, 38)
        Me.VersionsLabel.Name = "VersionsLabel"
        Me.VersionsLabel.Size = New System.Drawing.Size(174, 18)
        Me.VersionsLabel.TabIndex = 5
        '
        'PictureBox
        '
        Me.PictureBox.Image = CType(resources.GetObject("PictureBox.Image"), System.Drawing.Image)
        Me.PictureBox.Location = New System.Drawing.Point(12, 13)
        Me.PictureBox.Name = "PictureBox"
        Me.PictureBox.Size = New System.Drawing.Size(24, 25)
        Me.PictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox.TabIndex = 6
        Me.PictureBox.TabStop = False
        '
        'InfoDialog
        '
        Me.AcceptButton = Me.OKButton
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.CancelButton = Me.OKButton
        Me.ClientSize = New System.Drawing.Size(355, 148)
        Me.Controls.Add(Me.PictureBox)
        Me.Controls.Add(Me.VersionsLabel)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.MailLink)
        Me.Controls.Add(Me.WebLink)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "InfoDialog"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Info"
        Me.ResumeLayout(False)

    End Sub

End Class
