''' <summary>
''' Klasse, die das Programm "Vier gewinnt" realisiert
''' </summary>
Partial Public Class VierGewinnt

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        System.Windows.Forms.Application.EnableVisualStyles()
    End Sub

    ''' <summary>
    ''' Kleinste Tiefe für die Berechnungen
    ''' </summary>
    Private Const MinRechentiefe As Integer = 1
    ''' <summary>
    ''' Größte Tiefe für die Berechnungen
    ''' </summary>
    Private Const MaxRechentiefe As Integer = 9
    ''' <summary>
    ''' Tiefe für die Berechnungen
    ''' </summary>
    Private Rechentiefe As Integer = 3

    ''' <summary>
    ''' Bewertung einer Spalte
    ''' </summary>
    Private Structure SpaltenBewertung
        'Spalte, für die diese Bewertung gilt
        Public Spalte As Integer
        'gespeicherte Bewertung
        Public Bewertung As Integer
    End Structure
    ''' <summary>
    ''' WithEvents lets the Handles clauses below bind to this board. It is assigned only in
    ''' VierGewinnt_Load, so none of the board handlers run before the form has loaded.
    ''' </summary>
    Private WithEvents Feld As VierGewinntFeld

    ''' <summary>
    ''' Accepts only depths where 0 &lt; Tiefe &lt; Log(2^31)/Log(8) ≈ 10.33, so 1 to 10 pass and
    ''' anything else is silently ignored. It then ticks the menu item whose 1-based position equals
    ''' the new depth.
    ''' </summary>
    Private Sub SetzeRechentiefe(ByRef Tiefe As Integer)
        Dim mnuItem As MenuItem, Tiefenzaehler As Integer
        If Tiefe > 0 And Tiefe < Math.Log(2147483648.0) / Math.Log(8) Then
            Rechentiefe = Tiefe
            Tiefenzaehler = 1
            For Each mnuItem In Me.VorausberechnenMenu.MenuItems
                ' Item n stands for depth n. This relies on the items being added in order
                ' starting at 1, as VierGewinnt_Load does.
                mnuItem.Checked = (Rechentiefe = Tiefenzaehler)
                Tiefenzaehler += 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Lässt den Computer einen Zug ausrechnen und wählt das entsprechende Feld
    ''' </summary>
    Private Sub ComputerZug()
        'bei langen Berechnungszeiten:
        StatusBar.Text = "Ich überlege..."
        ' The "Ich überlege..." text is set before this possibly long call. Feld_BerechnungLaeuft
        ' replaces it with a percentage whenever that event is raised.
        Feld.ComputerZug(Rechentiefe)
    End Sub

    ''' <summary>
    ''' Windows Forms requires a single-threaded apartment, and Run keeps the message loop going
    ''' until the form closes.
    ''' </summary>
    <STAThread()> Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New VierGewinnt)
    End Sub

    ''' <summary>
    ''' Creates the board and builds the depth menu with one item per depth, each wired to the
    ''' shared RechentiefeSetzen_Click handler.
    ''' </summary>
    Private Sub VierGewinnt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim mnuitm As MenuItem, mnuTxt As String, i As Integer
        Feld = New VierGewinntFeld
        Feld.Dock = DockStyle.Fill
        Panel.Controls.Add(Feld)

        'RechentiefenMenu
        Me.SetzeRechentiefe(3)
        mnuTxt = " Zug"

        For i = MinRechentiefe To MaxRechentiefe
            mnuitm = New MenuItem("&" & i.ToString & mnuTxt, New EventHandler(AddressOf Me.RechentiefeSetzen_Click))
            ' The tick for depth 3 is set by hand because the earlier SetzeRechentiefe(3) call
            ' found no items to check.
            If i = 3 Then mnuitm.Checked = True
            Me.VorausberechnenMenu.MenuItems.Add(mnuitm)
            ' The text changes only after item 1 has been created, giving "&1 Zug" and then "&2
            ' Züge" through "&9 Züge". The "&" makes the digit the access key.
            If i = 1 Then mnuTxt = " Züge"
        Next

    End Sub

#Region "Ereignisbehandlungen für das Feld"

    Private Sub Feld_ComputerHatGewonnen() Handles Feld.ComputerHatGewonnen
        StatusBar.Text = "Der Computer hat nach " & Feld.ZugAnzahl.ToString _
            & " Zügen gewonnen."
        MessageBox.Show("Ätsch! Verloren!", "Vier gewinnt!", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub Feld_MenschHatGewonnen() Handles Feld.MenschHatGewonnen
        StatusBar.Text = "Sie haben nach " & Feld.ZugAnzahl.ToString _
            & " Zügen gewonnen."
        MessageBox.Show("Gratuliere! Gewonnen!", "Vier gewinnt!", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub


    Private Sub Feld_MenschHatGezogen() Handles Feld.MenschHatGezogen
        ' Each human move immediately triggers the computer's answer, so the two sides alternate.
        ComputerZug()
    End Sub

    Private Sub Feld_Unentschieden() Handles Feld.Unentschieden
        StatusBar.Text = "Unentschieden nach " & Feld.ZugAnzahl.ToString & " Zügen"
        MessageBox.Show("Unentschieden!", "Vier gewinnt!", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub Feld_ComputerHatGezogen() Handles Feld.ComputerHatGezogen
        StatusBar.Text = "Zug " & Feld.ZugAnzahl.ToString & " - Ziehen Sie!"
    End Sub


    Private Sub Feld_BerechnungLaeuft(ByVal Prozent As Long) Handles Feld.BerechnungLaeuft
        StatusBar.Text = "Ich überlege... " + Prozent.ToString + " %"
    End Sub

#End Region

#Region "Ereignisbehandlungen für das Menu"

    Private Sub NeuMensch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NeuMensch.Click
        Feld.LeereSpielfeld()
        StatusBar.Text = "Ziehen Sie!"
    End Sub

    Private Sub NeuComputer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NeuComputer.Click
        ' Same as NeuMensch_Click, except that the computer opens the new game.
        Feld.LeereSpielfeld()
        ComputerZug()
    End Sub

    Private Sub SiegzellenEinrahmen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SiegzellenEinrahmen.Click
        ' A MenuItem does not toggle itself, so the check is flipped here and the board's
        ' Siegrahmen follows it.
        SiegzellenEinrahmen.Checked = Not SiegzellenEinrahmen.Checked
        Feld.Siegrahmen = SiegzellenEinrahmen.Checked
    End Sub

    Private Sub MenuTerminaldienste_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuTerminaldienste.Popup
        ' The three items are re-ticked from the board's current value each time the submenu
        ' opens. This is why the click handlers below only set the board value and leave the ticks
        ' alone.
        TerminalAus.Checked = (Feld.TerminalOptimierung = VierGewinntFeld.TerminalOptimierungen.aus)
        TerminalMittel.Checked = (Feld.TerminalOptimierung = VierGewinntFeld.TerminalOptimierungen.mittel)
        TerminalStark.Checked = (Feld.TerminalOptimierung = VierGewinntFeld.TerminalOptimierungen.stark)
    End Sub

    Private Sub TerminalAus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TerminalAus.Click
        Feld.TerminalOptimierung = VierGewinntFeld.TerminalOptimierungen.aus
    End Sub

    Private Sub TerminalMittel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TerminalMittel.Click
        Feld.TerminalOptimierung = VierGewinntFeld.TerminalOptimierungen.mittel
    End Sub

    Private Sub TerminalStark_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TerminalStark.Click
        Feld.TerminalOptimierung = VierGewinntFeld.TerminalOptimierungen.stark
    End Sub


    Private Sub Info_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Info.Click
        ' Using disposes the dialog once its modal display ends.
        Using dlgAbout As New InfoDialog
            dlgAbout.ShowDialog()
        End Using
    End Sub

    Private Sub Beenden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Beenden.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Shared by every depth item. The sender's position in the menu gives the depth, so clicking
    ''' the third item sets depth 3. Every menu depth (1 to 9) lies inside SetzeRechentiefe's
    ''' accepted range.
    ''' </summary>
    Private Sub RechentiefeSetzen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim mnuItem As MenuItem, Tiefenzaehler As Integer = 1
        For Each mnuItem In Me.VorausberechnenMenu.MenuItems
            If mnuItem Is sender Then
                mnuItem.Checked = True
                Me.SetzeRechentiefe(Tiefenzaehler)
            Else
                mnuItem.Checked = False
            End If
            Tiefenzaehler += 1
        Next
    End Sub


#End Region


End Class
