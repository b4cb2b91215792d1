Partial Class VierGewinnt
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Sie kann mit dem Windows Form-Designer modifiziert werden. Verwenden Sie nicht den
    'Code-Editor zur Bearbeitung.
    Friend WithEvents SpielMenu As System.Windows.Forms.MenuItem
    Friend WithEvents NeuMensch As System.Windows.Forms.MenuItem
    Friend WithEvents NeuComputer As System.Windows.Forms.MenuItem
    Friend WithEvents Beenden As System.Windows.Forms.MenuItem
    Friend WithEvents VorausberechnenMenu As System.Windows.Forms.MenuItem
    Friend WithEvents Info As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu As System.Windows.Forms.MainMenu
    Friend WithEvents Panel As System.Windows.Forms.Panel
    Friend WithEvents StatusBar As System.Windows.Forms.StatusBar
    Friend WithEvents SiegzellenEinrahmen As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuTerminaldienste As System.Windows.Forms.MenuItem
    Friend WithEvents TerminalAus As System.Windows.Forms.MenuItem
    Friend WithEvents TerminalMittel As System.Windows.Forms.MenuItem
    Friend WithEvents TerminalStark As System.Windows.Forms.MenuItem
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(VierGewinnt))
        Me.MainMenu = New System.Windows.Forms.MainMenu
        Me.SpielMenu = New System.Windows.Forms.MenuItem
        Me.NeuMensch = New System.Windows.Forms.MenuItem
        Me.NeuComputer = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.SiegzellenEinrahmen = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.Info = New System.Windows.Forms.MenuItem
        Me.Beenden = New System.Windows.Forms.MenuItem
        Me.VorausberechnenMenu = New System.Windows.Forms.MenuItem
        Me.StatusBar = New System.Windows.Forms.StatusBar
        Me.Panel = New System.Windows.Forms.Panel
        Me.MenuTerminaldienste = New System.Windows.Forms.MenuItem
        Me.TerminalAus = New System.Windows.Forms.MenuItem
        Me.TerminalMittel = New System.Windows.Forms.MenuItem
        Me.TerminalStark = New System.Windows.Forms.MenuItem
        Me.SuspendLayout()
        '
        'MainMenu
        '
        Me.MainMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.SpielMenu, Me.VorausberechnenMenu})
        '
        'SpielMenu
        '
        Me.SpielMenu.Index = 0
        Me.SpielMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.NeuMensch, Me.NeuComputer, Me.MenuItem3, Me.SiegzellenEinrahmen, Me.MenuTerminaldienste, Me.MenuItem1, Me.Info, Me.Beenden})
        Me.SpielMenu.Text = "&Spiel"
        '
        'NeuMensch
        '
        Me.NeuMensch.Index = 0
        Me.NeuMensch.Shortcut = System.Windows.Forms.Shortcut.CtrlM
        Me.NeuMensch.Text = "Neu (&Mensch beginnt)"
        '
        'NeuComputer
        '
        Me.NeuComputer.Index = 1
        Me.NeuComputer.Shortcut = System.Windows.Forms.Shortcut.CtrlC
        Me.NeuComputer.Text = "Neu (&Computer beginnt)"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 2
        Me.MenuItem3.Text = "-"
        '
        'SiegzellenEinrahmen
        '
        Me.SiegzellenEinrahmen.Checked = True
        Me.SiegzellenEinrahmen.Index = 3
        Me.SiegzellenEinrahmen.Text = "&Siegzellen einrahmen"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 5
        Me.MenuItem1.Text = "-"
        '
        'Info
        '
        Me.Info.Index = 6
        Me.Info.Text = "&Info..."
        '
        'Beenden
        '
        Me.Beenden.Index = 7
        Me.Beenden.Shortcut = System.Windows.Forms.Shortcut.AltF4
        Me.Beenden.Text = "&Beenden"
        '
        'VorausberechnenMenu
        '
        Me.VorausberechnenMenu.Index = 1
        Me.VorausberechnenMenu.Text = "&Vorausberechnen"
        '
        'StatusBar
        '
        Me.StatusBar.Location = New System.Drawing.Point(0, 328)
        Me.StatusBar.Name = "StatusBar"
        Me.StatusBar.Size = New System.Drawing.Size(381, 18)
        Me.StatusBar.TabIndex = 0
        Me.StatusBar.Text = "Klicken Sie auf ein Feld oder lassen Sie den Computer beginnen."
        '
        'Panel
        '
        Me.Panel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel.Location = New System.Drawing.Point(0, 0)
        Me.Panel.Name = "Panel"
        Me.Panel.Size = New System.Drawing.Size(381, 328)
        Me.Panel.TabIndex = 1
        '
        'MenuTerminaldienste
        '
        Me.MenuTerminaldienste.Index = 4
        Me.MenuTerminaldienste.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.TerminalAus, Me.TerminalMittel, Me.TerminalStark})
        Me.MenuTerminaldienste.Text = "&Optimierung für Terminaldienste"
        '
        'TerminalAus
        '
        Me.TerminalAus.Index = 0
        Me.TerminalAus.Text = "&aus"
        '
        'TerminalMittel
        '
        Me.TerminalMittel.Index = 1
        Me.TerminalMittel.Text = "&mittel"
        '
        'TerminalStark
        '
        Me.TerminalStark.Index = 2
        Me.TerminalStark.Text = "&stark"
        '
        'VierGewinnt
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.ClientSize = New System.Drawing.Size(381, 346)
        Me.Controls.Add(Me.Panel)
        Me.Controls.Add(Me.StatusBar)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu
        Me.Name = "VierGewinnt"
        Me.Text = "Vier gewinnt!"
        Me.ResumeLayout(False)

    End Sub

End Class
