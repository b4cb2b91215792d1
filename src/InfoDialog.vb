Option Strict On
Option Explicit On 

''' <summary>
''' OKButton is both AcceptButton and CancelButton, so Enter and Esc also close the dialog.
''' </summary>
Public Class InfoDialog
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

    End Sub

    'Öffnet den Web-Browser und ruft die Webseite auf
    Private Sub WebLink_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles WebLink.LinkClicked
        System.Diagnostics.Process.Start("http://www.musterfirma.example/")
    End Sub

    'Öffnet das Mail Programm und erstellt eine neue Nachricht
    Private Sub MailLink_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles MailLink.LinkClicked
        System.Diagnostics.Process.Start("mailto:info@musterfirma.example")
    End Sub

    'Fügt die Versionsnummer als Text zum Versionslabel hinzu
    Private Sub InfoDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The designer leaves VersionsLabel empty, so the version is filled in at load time
        ' and shows the running assembly's version.
        VersionsLabel.Text = "Version " & Application.ProductVersion
    End Sub
End Class
