Imports System.Reflection

''' <summary>
''' Je Aufgabe des Spiels ein Test: das Hauptfenster wird wie in Main erzeugt und gezeigt, Menüs
''' werden mit PerformClick gewählt und Mausereignisse am Spielfeld ausgelöst, das Load anlegt.
''' </summary>
Public Class VierGewinntTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new instance of the test class for each test, so every test gets its own
    ''' window, and Dispose closes it afterwards.
    ''' </summary>
    Private ReadOnly Fenster As New VierGewinnt
    Private ReadOnly Feld As VierGewinntFeld

    Public Sub New()
        Fenster.Show()
        ' This has to come after Show, because the field only becomes the first control of Panel
        ' once Load has run. Every helper below reads and drives this Feld.
        Feld = CType(Fenster.Panel.Controls(0), VierGewinntFeld)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Fenster.Dispose()
    End Sub

#Region "Hilfen"

    ''' <summary>
    ''' Reads a non-public instance field by reflection. If the name is misspelled, GetField returns
    ''' Nothing and the call fails with a NullReferenceException.
    ''' </summary>
    Private Shared Function Wert(Ziel As Object, Name As String) As Object
        Return Ziel.GetType().GetField(Name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Ziel)
    End Function

    ''' <summary>
    ''' Invokes a non-public (including protected) instance method with exactly one argument. This
    ''' lets the tests raise mouse, popup and key handlers without real input.
    ''' </summary>
    Private Shared Sub Aufruf(Ziel As Object, Methode As String, Argument As Object)
        Ziel.GetType().GetMethod(Methode, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Ziel, {Argument})
    End Sub

    ''' <summary>
    ''' Reads the field's array again on each call. It is indexed (column, row), and row 0 is the
    ''' bottom row, as Zellmitte shows.
    ''' </summary>
    Private Function Zelle(Spalte As Integer, Zeile As Integer) As VierGewinntFeld.ZellenStatus
        Return CType(Wert(Feld, "Spielfeld"), VierGewinntFeld.ZellenStatus(,))(Spalte, Zeile)
    End Function

    ''' <summary>
    ''' Cast flattens the two-dimensional array, so the count covers every cell of the board.
    ''' </summary>
    Private Function Anzahl(Status As VierGewinntFeld.ZellenStatus) As Integer
        Return CType(Wert(Feld, "Spielfeld"), VierGewinntFeld.ZellenStatus(,)).Cast(Of VierGewinntFeld.ZellenStatus).Count(Function(z) z = Status)
    End Function

    ''' <summary>Spalten durch Kommas getrennt, Steine von unten nach oben: C Computer, P Spieler.</summary>
    Private Sub Stellung(Spalten As String)
        ' Each comma-separated group is one column, starting at column 0, and its letters are
        ' stacked upward with SetzeFeld. Any letter other than C becomes a player stone, and an
        ' empty group leaves its column empty. For example, "P,P,,P" puts player stones in the
        ' bottom row of columns 0, 1 and 3.
        For Spalte As Integer = 0 To Spalten.Split(","c).Length - 1
            For Each Stein In Spalten.Split(","c)(Spalte)
                Feld.SetzeFeld(Spalte, If(Stein = "C"c, VierGewinntFeld.ZellenStatus.ComputerZelle, VierGewinntFeld.ZellenStatus.SpielerZelle), True)
            Next
        Next
    End Sub

    ''' <summary>Mitte der Zelle auf dem Bildschirm; Spalte -1 liegt links neben dem Feld.</summary>
    Private Function Zellmitte(Spalte As Integer, Zeile As Integer) As Point
        ' X grows with the column. Y is mirrored, because row 0 is drawn at the bottom: y = FeldY0
        ' + (MaxZeile - Zeile) * DXY + DXY \ 2. With DXY = 40, column -1 gives FeldX0 - 20, which
        ' is outside the field.
        Dim DXY = CInt(Wert(Feld, "FeldDXY"))
        Return New Point(CInt(Wert(Feld, "FeldX0")) + Spalte * DXY + DXY \ 2, CInt(Wert(Feld, "FeldY0")) + (VierGewinntFeld.MaxZeile - Zeile) * DXY + DXY \ 2)
    End Function

    ''' <summary>Löst OnMouseMove oder OnMouseUp über der untersten Zelle der Spalte aus.</summary>
    Private Sub Maus(Methode As String, Spalte As Integer)
        ' Always aims at the bottom row. The coordinates are relative to Feld, as its mouse
        ' handlers receive them.
        Dim Mitte = Zellmitte(Spalte, 0)
        Aufruf(Feld, Methode, New MouseEventArgs(MouseButtons.Left, 1, Mitte.X, Mitte.Y, 0))
    End Sub

    ''' <summary>
    ''' Works together with Bild: both use Feld's own coordinates, so a cell center can be looked up
    ''' in the rendered bitmap.
    ''' </summary>
    Private Function Pixel(Bild As Bitmap, Spalte As Integer, Zeile As Integer) As Integer
        Dim Mitte = Zellmitte(Spalte, Zeile)
        Return Bild.GetPixel(Mitte.X, Mitte.Y).ToArgb()
    End Function

    ''' <summary>
    ''' The function name serves as the result variable. The whole control is rendered at (0,0) at
    ''' its own size.
    ''' </summary>
    Private Function Bild() As Bitmap
        Bild = New Bitmap(Feld.Width, Feld.Height)
        Feld.DrawToBitmap(Bild, New Rectangle(0, 0, Feld.Width, Feld.Height))
    End Function

    ''' <summary>
    ''' Führt Aktion aus und reicht jedes Fenster, das sie modal öffnet, an Behandle (sonst Close),
    ''' das es schließen muss; ist es beim nächsten Takt noch offen, wird es geschlossen und der Test scheitert.
    ''' </summary>
    Private Sub Modal(Aktion As Action, Optional Behandle As Action(Of Form) = Nothing)
        ' Gesehen holds the dialogs found on earlier ticks. A dialog found a second time was not
        ' closed by Behandle, which sets OffenGeblieben and forces it closed. The Tick handler
        ' also runs inside the message loop of a modal dialog while Aktion is still blocked.
        Dim Gesehen As New List(Of Form), OffenGeblieben As Boolean
        Dim Uhr As New Timer With {.Interval = 200}
        AddHandler Uhr.Tick, Sub()
                                 ' The main window is left out. ToList takes a snapshot, because
                                 ' closing a form changes OpenForms during the loop.
                                 For Each Offen In Application.OpenForms.Cast(Of Form).Where(Function(f) f IsNot Fenster).ToList()
                                     OffenGeblieben = OffenGeblieben Or Gesehen.Contains(Offen)
                                     Gesehen.Add(Offen)
                                     ' Without Behandle, a dialog is closed the first time it is
                                     ' found.
                                     If Behandle Is Nothing Or OffenGeblieben Then Offen.Close() Else Behandle(Offen)
                                 Next
                             End Sub
        Uhr.Start()
        Try
            Aktion()
        Finally
            ' Disposing in Finally stops the timer even when Aktion throws, so it cannot act on
            ' dialogs opened later in the test.
            Uhr.Dispose()
        End Try
        Assert.False(OffenGeblieben)
    End Sub

    ''' <summary>Stellt die Stellung auf, lässt den Spieler in Klick ziehen und gibt die Spalte der Antwort zurück.</summary>
    Private Function ComputerSpalte(Spalten As String, Klick As Integer) As Integer
        ' A new human game leaves the board empty, so after Stellung only the position given and
        ' the two new moves differ.
        Fenster.NeuMensch.PerformClick()
        Stellung(Spalten)
        ' Records the lowest free row of every column before the click.
        Dim Vorher = Enumerable.Range(0, VierGewinntFeld.Spalten).Select(AddressOf Feld.UntersteFreieZeile).ToArray()
        Modal(Sub() Maus("OnMouseUp", Klick))
        ' Exactly one column must have risen by one beyond the player's own stone. If the player
        ' clicks column 1 and the computer also answers in 1, that column rose by 2, and 2 - 1 =
        ' 1. Single throws if the computer made no move.
        Return Enumerable.Range(0, VierGewinntFeld.Spalten).Single(Function(s) Feld.UntersteFreieZeile(s) - Vorher(s) - If(s = Klick, 1, 0) = 1)
    End Function

#End Region

    <Fact> Public Sub StartZeigtLeeresFeldUndVorausberechnenMenu()
        ' 42 is the size of the empty board, 7 columns × 6 rows as the other tests index it. The
        ' depth menu has entries 1 to 9, and 3 is checked at start.
        Assert.Equal(42, Feld.FreieFelder)
        Assert.Equal("Klicken Sie auf ein Feld oder lassen Sie den Computer beginnen.", Fenster.StatusBar.Text)
        Dim Eintraege = Fenster.VorausberechnenMenu.MenuItems.Cast(Of MenuItem)
        Assert.Equal(Enumerable.Range(1, 9).Select(Function(i) "&" & i & If(i = 1, " Zug", " Züge")), Eintraege.Select(Function(m) m.Text))
        Assert.Equal(Enumerable.Range(1, 9).Select(Function(i) i = 3), Eintraege.Select(Function(m) m.Checked))
    End Sub

    <Fact> Public Sub NeuMenschLeertDasFeld()
        Stellung("CP")
        Fenster.NeuMensch.PerformClick()
        Assert.Equal(42, Anzahl(VierGewinntFeld.ZellenStatus.LeereZelle))
        Assert.Equal(42, Feld.FreieFelder)
        Assert.Equal("Ziehen Sie!", Fenster.StatusBar.Text)
    End Sub

    <Fact> Public Sub NeuComputerLeertDasFeldUndZieht()
        Stellung("PP")
        Fenster.NeuComputer.PerformClick()
        Assert.Equal(1, Anzahl(VierGewinntFeld.ZellenStatus.ComputerZelle))
        Assert.Equal(41, Anzahl(VierGewinntFeld.ZellenStatus.LeereZelle))
        Assert.Equal(41, Feld.FreieFelder)
        Assert.Equal("Zug 1 - Ziehen Sie!", Fenster.StatusBar.Text)
    End Sub

    <Fact> Public Sub KlickSetztSteinUndComputerAntwortet()
        ' Column 0 is filled, and column 3 gets the player's stone in row 2. The computer then has
        ' 3 + 1 stones, plus its answer, which makes 5. Free cells: 42 - 8 - 2 = 32.
        Stellung("CPCPCP,,,PC")
        Maus("OnMouseUp", 3)
        Assert.Equal(VierGewinntFeld.ZellenStatus.SpielerZelle, Zelle(3, 2))
        Assert.Equal(5, Anzahl(VierGewinntFeld.ZellenStatus.ComputerZelle))
        Assert.Equal(32, Feld.FreieFelder)
        Assert.Equal("Zug 2 - Ziehen Sie!", Fenster.StatusBar.Text)

        ' Ein Klick in die volle Spalte ändert nichts.
        Maus("OnMouseUp", 0)
        Assert.Equal(32, Feld.FreieFelder)
        Assert.Equal("Zug 2 - Ziehen Sie!", Fenster.StatusBar.Text)
    End Sub

    <Fact> Public Sub MarkierungFolgtDerMausUndZaehltNicht()
        ' Player stones at the bottom of columns 0 to 2, and column 6 full. The mark at (3,0) must
        ' not complete a row, and it must not reduce the free count of 42 - 9 = 33.
        Stellung("P,P,P,,,,CPCPCP")
        Maus("OnMouseMove", 3)
        Assert.Equal(VierGewinntFeld.ZellenStatus.SpielerMarkierungsZelle, Zelle(3, 0))
        Assert.False(Feld.VierInEinerReihe(0, 0))
        Assert.Equal(33, Feld.FreieFelder)

        Maus("OnMouseMove", -1)
        Assert.Equal(VierGewinntFeld.ZellenStatus.LeereZelle, Zelle(3, 0))

        Maus("OnMouseMove", 5)
        Assert.Equal(VierGewinntFeld.ZellenStatus.SpielerMarkierungsZelle, Zelle(5, 0))
        ' Leaving the control also removes the mark.
        Aufruf(Feld, "OnMouseLeave", EventArgs.Empty)
        Assert.Equal(VierGewinntFeld.ZellenStatus.LeereZelle, Zelle(5, 0))

        ' Über der vollen Spalte wird nichts markiert.
        Maus("OnMouseMove", 6)
        Assert.Equal(0, Anzahl(VierGewinntFeld.ZellenStatus.SpielerMarkierungsZelle))
    End Sub

    <Fact> Public Sub VorausberechnenBestimmtDieTiefe()
        ' Tiefe 1 sieht nur die drei Spielersteine in Spalte 1 und blockt; Tiefe 2 sieht ihre
        ' doppelte Drohung 3-4-5 und zieht 4; Tiefe 3 sieht den Sieg des Spielers wieder.
        For Each Fall In {(Tiefe:=2, Spalte:=4), (Tiefe:=1, Spalte:=1), (Tiefe:=3, Spalte:=1)}
            ' The cases run in the order 2, 1, 3, so each click moves the check away from the one
            ' set before. In this position the player's click makes three stones in column 1.
            Fenster.VorausberechnenMenu.MenuItems(Fall.Tiefe - 1).PerformClick()
            Assert.Equal(Enumerable.Range(1, 9).Select(Function(i) i = Fall.Tiefe), Fenster.VorausberechnenMenu.MenuItems.Cast(Of MenuItem).Select(Function(m) m.Checked))
            Assert.Equal(Fall.Spalte, ComputerSpalte(",PP,,C,,C,", 1))
        Next

        ' Der eigene Sieg geht vor, sonst wird der Sieg des Spielers geblockt.
        Assert.Equal(3, ComputerSpalte("C,C,C,,PP,,", 4))
        ' With no win of its own available, the computer blocks column 4 on top of the player's
        ' three stones.
        Assert.Equal(4, ComputerSpalte("C,,,,PP,,C", 4))
    End Sub

    <Fact> Public Sub SpielendeBeiVierInEinerReiheOderVollemFeld()
        ' Der neue Stein liegt in der Reihe, mit Steinen auf beiden Seiten.
        Stellung("P,P,,P")
        ' Playing column 2 closes the bottom row 0 to 3 from the middle, which is one winning row.
        Modal(Sub() Maus("OnMouseUp", 2))
        Assert.True(Feld.SpielIstFertig)
        Assert.Equal("Sie haben nach 2 Zügen gewonnen.", Fenster.StatusBar.Text)
        Assert.Equal(1, CType(Wert(Feld, "Gewinnreihen"), Collection).Count)
        ' After the game has ended, a click adds nothing, and 42 - 3 - 1 = 38 stays.
        Maus("OnMouseUp", 5)
        Assert.Equal(38, Feld.FreieFelder)

        ComputerSpalte("C,C,C,,PP,,", 4)
        Assert.Equal("Der Computer hat nach 2 Zügen gewonnen.", Fenster.StatusBar.Text)

        Fenster.NeuMensch.PerformClick()
        ' 41 stones leave one cell free at the top of column 6, and filling it ends the game
        ' without a row.
        Stellung("PPCCPP,CCPPCC,PPCCPP,CCPPCC,PPCCPP,CCPPCC,PPCCP")
        Modal(Sub() Maus("OnMouseUp", 6))
        Assert.Equal("Unentschieden nach 2 Zügen", Fenster.StatusBar.Text)
    End Sub

    <Fact> Public Sub ReihenregelKenntDiagonalenUndBrauchtVier()
        ' Computer stones at (0,0), (1,1), (2,2) and (3,3) form a rising diagonal. Column 6 holds
        ' only three player stones, so (6,2) is not a win.
        Stellung("C,PC,CPC,PCPC,,,PPP")
        Assert.True(Feld.VierInEinerReihe(2, 2))
        Assert.False(Feld.VierInEinerReihe(6, 2))
        Fenster.NeuMensch.PerformClick()
        ' Computer stones at (0,3), (1,2), (2,1) and (3,0) form the falling diagonal.
        Stellung("PCPC,CPC,PC,C")
        Assert.True(Feld.VierInEinerReihe(1, 2))
    End Sub

    <Fact> Public Sub ComputerZugAendertNurSeinFeldUndMeidetVolleSpalten()
        ' Der Spieler droht doppelt, so läge jede freie Spalte unter der 0 einer vollen.
        Stellung(",P,P,P,,,CPCPCP")
        ' The array is cloned, so later changes to the board do not affect this snapshot.
        Dim Vorher = CType(CType(Wert(Feld, "Spielfeld"), Array).Clone(), VierGewinntFeld.ZellenStatus(,))
        Feld.ComputerZug(3)
        ' Index i maps to column i Mod 7 and row i \ 7. A change in the bottom row therefore gives
        ' an index equal to the column.
        Dim Neu = Enumerable.Range(0, 42).Where(Function(i) Zelle(i Mod 7, i \ 7) <> Vorher(i Mod 7, i \ 7)).Single()
        Assert.Contains(Neu, {0, 4})
        Assert.Equal(VierGewinntFeld.ZellenStatus.ComputerZelle, Zelle(Neu, 0))
        ' 42 - 9 existing stones - 1 new stone = 32.
        Assert.Equal(32, Feld.FreieFelder)
    End Sub

    <Fact> Public Sub SiegzellenEinrahmenSchaltetHakenUndRahmen()
        ' The entry starts checked, so the first click turns it off and the second turns it on
        ' again.
        For Each Erwartet In {False, True}
            Fenster.SiegzellenEinrahmen.PerformClick()
            Assert.Equal(Erwartet, Fenster.SiegzellenEinrahmen.Checked)
            Assert.Equal(Erwartet, Feld.Siegrahmen)
        Next
    End Sub

    <Fact> Public Sub TerminaldiensteBestimmenHintergrundUndFarben()
        Stellung("C")
        ' The array order lets Eintraege be indexed by the enum value: aus 0, mittel 1, stark 2.
        Dim Eintraege = {Fenster.TerminalAus, Fenster.TerminalMittel, Fenster.TerminalStark}
        For Each Stufe In {VierGewinntFeld.TerminalOptimierungen.mittel, VierGewinntFeld.TerminalOptimierungen.stark, VierGewinntFeld.TerminalOptimierungen.aus}
            Eintraege(Stufe).PerformClick()
            Assert.Equal(Stufe, Feld.TerminalOptimierung)
            ' The checks are compared only after OnPopup has run.
            Aufruf(Fenster.MenuTerminaldienste, "OnPopup", EventArgs.Empty)
            Assert.Equal({0, 1, 2}.Select(Function(i) i = Stufe), Eintraege.Select(Function(m) m.Checked))

            Dim Gemalt = Bild()
            Dim Ecken = {Gemalt.GetPixel(1, 1).ToArgb(), Gemalt.GetPixel(Feld.Width - 2, Feld.Height - 2).ToArgb()}
            ' The corners stay blue in every mode except aus, and only stark paints the computer
            ' stone at (0,0) yellow.
            Assert.Equal(Stufe = VierGewinntFeld.TerminalOptimierungen.aus, Ecken.Any(Function(p) p <> Color.Blue.ToArgb()))
            Assert.Equal(Stufe = VierGewinntFeld.TerminalOptimierungen.stark, Pixel(Gemalt, 0, 0) = Color.Yellow.ToArgb())
        Next
    End Sub

    <Fact> Public Sub InfoZeigtVersionUndSchliesstMitOKEnterUndEsc()
        ' Keys.None stands for clicking OK, and the other two are sent through ProcessDialogKey.
        ' The text is captured while the dialog is still open.
        For Each Taste In {Keys.None, Keys.Enter, Keys.Escape}
            Dim Text As String = Nothing
            Modal(AddressOf Fenster.Info.PerformClick,
                  Sub(Dialog)
                      Text = CType(Dialog, InfoDialog).VersionsLabel.Text
                      If Taste = Keys.None Then CType(Dialog, InfoDialog).OKButton.PerformClick() Else Aufruf(Dialog, "ProcessDialogKey", Taste)
                  End Sub)
            Assert.Equal("Version " & GetType(InfoDialog).Assembly.GetName().Version.ToString(3), Text)
        Next
    End Sub

    <Fact> Public Sub BeendenSchliesstDasFenster()
        Fenster.Beenden.PerformClick()
        Assert.True(Fenster.IsDisposed)
    End Sub

    <Fact> Public Sub ComputerSteinBlinktUndKlickBeendetBlinken()
        ' A computer stone placed in stark mode is drawn white first. Its column is the one whose
        ' lowest free row is 1.
        Fenster.TerminalStark.PerformClick()
        Fenster.NeuComputer.PerformClick()
        Dim Spalte = Enumerable.Range(0, VierGewinntFeld.Spalten).Single(Function(s) Feld.UntersteFreieZeile(s) = 1)
        Assert.Equal(Color.White.ToArgb(), Pixel(Bild(), Spalte, 0))
        Dim Ende = Now.AddSeconds(5)
        ' DoEvents lets the blink timer run until the counter reaches 0 or 5 seconds pass. The
        ' stone must then be yellow.
        Do While CInt(Wert(Feld, "BlinkZaehler")) > 0 And Now < Ende
            Application.DoEvents()
        Loop
        Assert.Equal(Color.Yellow.ToArgb(), Pixel(Bild(), Spalte, 0))

        Fenster.NeuComputer.PerformClick()
        ' The column next to the computer's stone is filled with six stones, so the click below
        ' lands in a full column and still must stop the blinking.
        Spalte = (Enumerable.Range(0, VierGewinntFeld.Spalten).Single(Function(s) Feld.UntersteFreieZeile(s) = 1) + 1) Mod VierGewinntFeld.Spalten
        Stellung(New String(","c, Spalte) & "CPCPCP")
        Maus("OnMouseUp", Spalte)
        Assert.Equal(0, CInt(Wert(Feld, "BlinkZaehler")))
        Assert.False(CType(Wert(Feld, "_BlinkTimer"), Timer).Enabled)
    End Sub

End Class
