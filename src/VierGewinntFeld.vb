' Runs a Connect Four board as a Windows Forms control on which a human plays against the
' computer. The board state lives in Spielfeld, indexed by column and row with row 0 at the
' bottom, and _UntersteFreieZeile holds the next free row of each column; SetzeFeld and
' EntferneFeld keep both in step with _FreieFelder. Mouse handlers show a hover marker and drop
' the human's stone, check for four in a row and raise events. ComputerZug, called from outside,
' searches moves by placing and removing stones, then plays the chosen column through
' SetzeComputerZug. Paint draws every cell from the array, flashes the last computer stone by way
' of a blink timer, and overlays the recorded winning lines.
Option Explicit On 

Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Public Class VierGewinntFeld
    Inherits System.Windows.Forms.Control

    ''' <summary>
    ''' Double buffering with all painting in WM_PAINT lets Paint redraw the whole board without
    ''' flicker; the board starts empty without raising any event.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'DoubleBuffering, um Flackern zu vermeiden
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        SetStyle(ControlStyles.DoubleBuffer, True)
        SetStyle(ControlStyles.UserPaint, True)

        LeereSpielfeldIntern()
    End Sub

#Region "Konstanten und Typedefinitionen"

    ''' <summary>
    ''' MaxSpalte and MaxZeile are the highest valid indexes and serve as the bounds in the range
    ''' checks below.
    ''' </summary>
    Public Const Spalten As Integer = 7
    Public Const Zeilen As Integer = 6

    Public Const MaxSpalte As Integer = Spalten - 1
    Public Const MaxZeile As Integer = Zeilen - 1

    ''' <summary>
    ''' Means that no hover marker is shown; the code tests MarkierungsSpalte &gt;= 0 rather than
    ''' comparing with this value.
    ''' </summary>
    Public Const KeineMarkierungsSpalte As Integer = -1

    ''' <summary>
    ''' The timer ticks every 100 ms and runs for five ticks; Paint uses the parity of the remaining
    ''' count to hide or show the stone.
    ''' </summary>
    Public Const BlinkIntervall As Integer = 100
    Public Const BlinkAnzahl As Integer = 5

    ''' <summary>
    ''' SpielerMarkierungsZelle is a hover marker written at a column's lowest free row without
    ''' advancing that column's counter, so the next SetzeFeld in that column overwrites it.
    ''' </summary>
    Public Enum ZellenStatus
        LeereZelle
        ComputerZelle
        SpielerZelle
        SpielerMarkierungsZelle
    End Enum

    ''' <summary>
    ''' aus paints gradients for both background and stones; mittel keeps gradient stones on a plain
    ''' blue background limited to the clip rectangle; stark also draws the stones in solid colours.
    ''' </summary>
    Public Enum TerminalOptimierungen
        aus
        mittel
        stark
    End Enum


#End Region

#Region "Variablen und Objekte"

    ''' <summary>
    ''' StarteBlinken assigns a new instance to this field; because it is declared WithEvents,
    ''' BlinkTimer_Tick is attached to each new timer.
    ''' </summary>
    Private WithEvents BlinkTimer As New Timer
    Private BlinkZeile As Integer
    Private BlinkSpalte As Integer
    ''' <summary>
    ''' Counts the remaining blink ticks. Zero means no blink is running, and an odd value hides the
    ''' blinking cell in Paint.
    ''' </summary>
    Private BlinkZaehler As Integer = 0

    ''' <summary>
    ''' Holds the GewinnReihe objects recorded when a win is marked. Paint draws every entry, and
    ''' clearing the board replaces the whole collection.
    ''' </summary>
    Private Gewinnreihen As Collection
    Private Spielfeld(Spalten - 1, Zeilen - 1) As ZellenStatus
    ''' <summary>
    ''' Per column, the number of stones, which is also the row the next stone lands in; a value of
    ''' Zeilen means the column is full.
    ''' </summary>
    Private _UntersteFreieZeile(Spalten - 1) As Integer

    Private _FreieFelder As Integer
    Private MarkierungsSpalte As Integer

    Private _SpielIstFertig As Boolean

    ''' <summary>
    ''' Set by BerechneSpielfeldMasse on Resize: the top-left corner of the grid, the square cell
    ''' size and the inner margin. They stay 0 until the first Resize, and Paint draws nothing while
    ''' FeldDXY is 0.
    ''' </summary>
    Private FeldX0 As Integer
    Private FeldY0 As Integer
    Private FeldDXY As Integer
    Private Rand As Integer

    Private _Siegrahmen As Boolean = True

    ''' <summary>
    ''' Starts at 1; only the human's move in MouseUp increments it.
    ''' </summary>
    Private _ZugAnzahl As Integer = 1

    Private _TerminalOptimierung As TerminalOptimierungen = TerminalOptimierungen.aus

#End Region

#Region "Ereignisse"

    Public Event ComputerHatGezogen()
    Public Event BerechnungLaeuft(ByVal Prozent As Long)
    Public Event ComputerHatGewonnen()
    Public Event Unentschieden()
    Public Event MenschHatGezogen()
    Public Event MenschHatGewonnen()

#End Region

#Region "Hilfsfunktionen"

    ''' <summary>
    ''' Cells are square, so the smaller of width per column and height per row sets their size, and
    ''' the grid is centred along the other axis. Example: a 700x400 client gives 100 against 66, so
    ''' FeldDXY = 66, FeldX0 = (700 - 462) \ 2 = 119, FeldY0 = 0 and Rand = 3.
    ''' </summary>
    Private Sub BerechneSpielfeldMasse()

        If Me.ClientSize.Width \ Spalten < Me.ClientSize.Height \ Zeilen Then
            'Breite ist begrenzender Teil
            FeldDXY = Me.ClientSize.Width \ Spalten
            FeldX0 = 0
            FeldY0 = (Me.ClientSize.Height - Zeilen * FeldDXY) \ 2
        Else
            'Höhe ist begrenzender Teil
            FeldDXY = Me.ClientSize.Height \ Zeilen
            FeldX0 = (Me.ClientSize.Width - Spalten * FeldDXY) \ 2
            FeldY0 = 0
        End If

        Rand = FeldDXY \ 20
        ' The margin is a twentieth of a cell, but at least one pixel once cells are larger than 2
        ' pixels, so the marker ring and the win outline keep a nonzero pen width.
        If Rand = 0 And FeldDXY > 2 Then Rand = 1

    End Sub

    ' private version (no raise event to avoid inheritance troubles)
    Private Sub LeereSpielfeldIntern()
        Dim i, j As Integer

        For i = 0 To Spalten - 1
            For j = 0 To Zeilen - 1
                Spielfeld(i, j) = ZellenStatus.LeereZelle
            Next

            ' Each column's counter goes back to the bottom row together with its cells.
            _UntersteFreieZeile(i) = 0

        Next

        _FreieFelder = Spalten * Zeilen
        MarkierungsSpalte = KeineMarkierungsSpalte
        _SpielIstFertig = False

        'Gewinnreihen löschen
        Gewinnreihen = New Collection

        'Zugzähler zurücksetzen
        _ZugAnzahl = 1
    End Sub

    Private Sub StarteBlinken(ByVal Zeile As Integer, ByVal Spalte As Integer)

        BlinkZeile = Zeile
        BlinkSpalte = Spalte

        ' The counter starts at 5, which is odd, so a paint before the first tick already shows
        ' the new stone's cell as empty.
        BlinkTimer = New Timer
        BlinkTimer.Interval = BlinkIntervall
        BlinkZaehler = BlinkAnzahl
        BlinkTimer.Enabled = True

        'BlinkIntervall Millisekunden später wird das Feld invalidiert

    End Sub

    ''' <summary>
    ''' Zeile is read before SetzeFeld because SetzeFeld advances the column counter past the placed
    ''' stone.
    ''' </summary>
    Private Sub SetzeComputerZug(ByVal Spalte As Integer)
        Dim Zeile As Integer

        Zeile = UntersteFreieZeile(Spalte)

        'Figur setzen
        SetzeFeld(Spalte, ZellenStatus.ComputerZelle, True)

        'Sieg ?
        If VierInEinerReihe(Spalte, Zeile) Then
            'Reihen wiederholen, damit sie gezeichnet wird
            VierInEinerReiheIntern(Spalte, Zeile, True, False)

            ' After a win no blink starts and neither the draw check nor the move event runs.
            _SpielIstFertig = True
            RaiseEvent ComputerHatGewonnen()

            Exit Sub

        End If

        ' unterste freie Zeile blinken lassen
        StarteBlinken(Zeile, Spalte)

        ' The draw check comes after the win check, so a last stone that completes four is
        ' reported as a win.
        If FreieFelder = 0 Then
            ' Unentschieden
            _SpielIstFertig = True
            RaiseEvent Unentschieden()
        Else
            'Computer hat gezogen
            RaiseEvent ComputerHatGezogen()
        End If

    End Sub

    ''' <summary>
    ''' Invalidates only that cell's square; rows are flipped because row 0 is drawn at the bottom.
    ''' </summary>
    Private Sub InvalidateSpalteZeile(ByVal Spalte As Integer, ByVal Zeile As Integer)

        ' convert row index das in DisplayRectangle i.e. index 0 in bottom-left corner of screen
        Invalidate(New Rectangle(FeldX0 + Spalte * FeldDXY, _
                                 FeldY0 + (Zeilen - 1 - Zeile) * FeldDXY, _
                                 FeldDXY, _
                                 FeldDXY))

    End Sub

    Private Sub EntferneMarkierung()

        If MarkierungsSpalte >= 0 Then
            ' The column counter was never advanced for the marker, so clearing the cell is all
            ' that has to be undone.
            Spielfeld(MarkierungsSpalte, UntersteFreieZeile(MarkierungsSpalte)) = ZellenStatus.LeereZelle
            InvalidateSpalteZeile(MarkierungsSpalte, UntersteFreieZeile(MarkierungsSpalte))
            MarkierungsSpalte = KeineMarkierungsSpalte
        End If

    End Sub

    Private Function CursorIstInSpalte(ByVal MouseX As Integer, ByRef Spalte As Integer) As Boolean

        ' Only the x position matters, and Spalte is written only when True is returned. Example:
        ' with FeldX0 = 119 and FeldDXY = 66, MouseX = 250 gives (250 - 119) \ 66 = column 1.
        If MouseX < FeldX0 Or MouseX >= FeldX0 + Spalten * FeldDXY Then
            Return False
        End If

        Spalte = (MouseX - FeldX0) \ FeldDXY
        Return True

    End Function

#End Region

#Region "Eigenschaften"

    Public Property Siegrahmen() As Boolean
        Get
            Return _Siegrahmen
        End Get
        Set(ByVal Value As Boolean)
            If _Siegrahmen <> Value Then
                _Siegrahmen = Value

                ' Repaints only if there is a winning line whose outline would change.
                If Gewinnreihen.Count > 0 Then
                    'Neu anzeigen
                    Invalidate()
                End If
            End If
        End Set
    End Property

    Public Property TerminalOptimierung() As TerminalOptimierungen
        Get
            Return _TerminalOptimierung
        End Get
        Set(ByVal Value As TerminalOptimierungen)
            If Value <> _TerminalOptimierung Then
                _TerminalOptimierung = Value

                'neu zeichnen
                Invalidate()
            End If
        End Set
    End Property

    Public ReadOnly Property ZugAnzahl() As Integer
        Get
            Return _ZugAnzahl
        End Get
    End Property

    Public ReadOnly Property SpielIstFertig() As Boolean
        Get
            Return _SpielIstFertig
        End Get
    End Property

    Public ReadOnly Property FreieFelder() As Long
        Get
            Return _FreieFelder
        End Get
    End Property

#End Region

#Region "Methoden"

    Public Sub LeereSpielfeld()
        LeereSpielfeldIntern()
        Invalidate()
    End Sub

    ''' <summary>
    ''' Returns Zeilen for a full column; callers compare the result with MaxZeile before they place
    ''' a stone.
    ''' </summary>
    Public Function UntersteFreieZeile(ByVal Spalte As Integer) As Integer
        Return _UntersteFreieZeile(Spalte)
    End Function

    Public Sub SetzeFeld(ByVal Spalte As Integer, ByVal Farbe As ZellenStatus, ByVal Anzeigen As Boolean)

        ' The column is not checked for space here, so callers must check it first. The cell is
        ' invalidated at the row before the counter advances.
        Spielfeld(Spalte, UntersteFreieZeile(Spalte)) = Farbe
        If Anzeigen Then
            InvalidateSpalteZeile(Spalte, UntersteFreieZeile(Spalte))
        End If
        _UntersteFreieZeile(Spalte) = _UntersteFreieZeile(Spalte) + 1
        _FreieFelder = _FreieFelder - 1

    End Sub

    Public Sub EntferneFeld(ByRef Spalte As Integer)

        ' The exact inverse of SetzeFeld: the counter steps back first, then that cell is cleared.
        ' A SetzeFeld and EntferneFeld pair therefore leaves board, counters and _FreieFelder as
        ' they were.
        _UntersteFreieZeile(Spalte) = _UntersteFreieZeile(Spalte) - 1
        Spielfeld(Spalte, UntersteFreieZeile(Spalte)) = ZellenStatus.LeereZelle
        _FreieFelder = _FreieFelder + 1

    End Sub

    Public Function VierInEinerReihe(ByRef AusgangsSpalte As Integer, ByRef AusgangsZeile As Integer) As Boolean
        Return VierInEinerReiheIntern(AusgangsSpalte, AusgangsZeile, False, False)
    End Function

    ''' <summary>
    ''' Checks vertical, horizontal and both diagonals through the cell. All four checks run even
    ''' after a hit, so every winning line through the cell is recorded when Markieren is True.
    ''' </summary>
    Private Function VierInEinerReiheIntern(ByRef AusgangsSpalte As Integer, ByRef AusgangsZeile As Integer, ByVal Markieren As Boolean, ByVal Hell As Boolean) As Boolean
        Dim gewonnen As Boolean

        ' PruefeReihe only ever sets gewonnen to True, so it has to start as False.
        gewonnen = False

        PruefeReihe(AusgangsSpalte, AusgangsZeile, 0, 1, gewonnen, Markieren, Hell)
        PruefeReihe(AusgangsSpalte, AusgangsZeile, 1, 0, gewonnen, Markieren, Hell)
        PruefeReihe(AusgangsSpalte, AusgangsZeile, 1, 1, gewonnen, Markieren, Hell)
        PruefeReihe(AusgangsSpalte, AusgangsZeile, 1, -1, gewonnen, Markieren, Hell)

        If gewonnen And Markieren Then Invalidate()

        Return gewonnen

    End Function

    ''' <summary>
    ''' Counts equal cells on both sides of the start cell, not counting the start cell itself, so a
    ''' sum of 3 means four or more in a row. Example: a stone at column 3, row 0, with equal stones
    ''' at columns 4, 5 and 2, gives 2 + 1 = 3, a win running from (5,0) to (2,0).
    ''' </summary>
    Private Sub PruefeReihe(ByVal AusgangsSpalte As Integer, ByVal AusgangsZeile As Integer, ByVal dx As Integer, ByVal dy As Integer, ByRef gewonnen As Boolean, ByVal Markieren As Boolean, ByVal Hell As Boolean)
        Dim Farbe As ZellenStatus
        Dim Reihenlaenge1, Reihenlaenge2 As Integer

        ' The colour comes from the start cell, which callers have just filled with the stone
        ' being tested.
        Farbe = Spielfeld(AusgangsSpalte, AusgangsZeile)

        'Wieviele haben wir in einer Reihe ?
        AddiereGleiche(AusgangsSpalte, AusgangsZeile, dx, dy, Farbe, Reihenlaenge1)
        AddiereGleiche(AusgangsSpalte, AusgangsZeile, -dx, -dy, Farbe, Reihenlaenge2)

        'mindestens vier ?
        If Reihenlaenge1 + Reihenlaenge2 >= 3 Then

            gewonnen = True

            If Markieren Then
                ' The endpoints are the last equal cells in each direction, so a run longer than
                ' four is stored at its full length.
                Gewinnreihen.Add(New GewinnReihe(AusgangsSpalte + dx * Reihenlaenge1 _
                                        , AusgangsZeile + dy * Reihenlaenge1 _
                                        , AusgangsSpalte - dx * Reihenlaenge2 _
                                        , AusgangsZeile - dy * Reihenlaenge2))
            End If

        End If

    End Sub

    Private Sub AddiereGleiche(ByVal Spalte As Integer, ByVal Zeile As Integer, ByVal dx As Integer, ByVal dy As Integer, ByVal Farbe As ZellenStatus, ByRef Anzahl As Integer)

        ' Walks outward from the cell in steps of (dx,dy) and stops at the board edge or at the
        ' first cell with another status, so a hover marker also ends a run.
        Anzahl = 0
        Do
            Spalte = Spalte + dx
            Zeile = Zeile + dy

            If Spalte < 0 OrElse Spalte > MaxSpalte OrElse Zeile < 0 OrElse Zeile > MaxZeile OrElse Spielfeld(Spalte, Zeile) <> Farbe Then Exit Sub

            Anzahl = Anzahl + 1
        Loop

    End Sub

    Private Class GewinnReihe

        Private x1, y1, x2, y2 As Integer

        Sub New(ByVal xAnfang As Integer, ByVal yAnfang As Integer, ByVal xEnde As Integer, ByVal yEnde As Integer)
            ' Orders the endpoints so that x1 <= x2; equal x values take the else branch and are
            ' swapped. Once ordered, a diagonal with y1 < y2 rises to the right.
            If xAnfang < xEnde Then
                x1 = xAnfang
                y1 = yAnfang
                x2 = xEnde
                y2 = yEnde
            Else
                x1 = xEnde
                y1 = yEnde
                x2 = xAnfang
                y2 = yAnfang
            End If
        End Sub

        Private Sub FillOrDraw(ByVal g As Graphics, ByVal FeldDXY As Integer, ByVal FeldX0 As Integer, ByVal FeldY0 As Integer, ByVal Rand As Integer, ByVal Fill As Boolean)
            Dim StartWinkel As Integer
            Dim Pfad As New GraphicsPath
            Dim dxy As Integer
            Dim Ecke1, Ecke2, Ecke3, Ecke4 As Point
            'ergeben eine Box um die Verbinungslinie

            dxy = FeldDXY \ 2 + Rand \ 2
            ' Builds a rounded band around the line: half circles on the outer side of the two end
            ' cells, which the path joins with straight edges. Nothing is drawn when the
            ' half-width works out to 0.
            If dxy > 0 Then

                If x1 <> x2 And y1 <> y2 Then
                    'Für Schräge Linie ist Breite zu groß:
                    dxy = CInt(dxy / Math.Sqrt(2))
                End If

                'untere linke Ecke
                Ecke1 = New Point(FeldX0 + FeldDXY * x1 + FeldDXY \ 2, FeldY0 + FeldDXY * (Zeilen - 1 - y1) + FeldDXY \ 2)
                Ecke3 = New Point(Ecke1.X, Ecke1.Y)

                'obere rechte Ecke
                Ecke2 = New Point(FeldX0 + FeldDXY * x2 + FeldDXY \ 2, FeldY0 + FeldDXY * (Zeilen - 1 - y2) + FeldDXY \ 2)
                Ecke4 = New Point(Ecke2.X, Ecke2.Y)

                If x1 = x2 Then
                    'Vertikal
                    Ecke1.X = Ecke1.X + dxy
                    Ecke2.X = Ecke2.X + dxy
                    Ecke3.X = Ecke3.X - dxy
                    Ecke4.X = Ecke4.X - dxy
                    StartWinkel = 0
                ElseIf y1 = y2 Then
                    'Horizontal
                    Ecke1.Y = Ecke1.Y + dxy
                    Ecke2.Y = Ecke2.Y + dxy
                    Ecke3.Y = Ecke3.Y - dxy
                    Ecke4.Y = Ecke4.Y - dxy
                    StartWinkel = 90
                ElseIf y1 < y2 Then
                    'Aufsteigend
                    Ecke1.X = Ecke1.X + dxy
                    Ecke1.Y = Ecke1.Y + dxy
                    Ecke2.X = Ecke2.X + dxy
                    Ecke2.Y = Ecke2.Y + dxy
                    Ecke3.X = Ecke3.X - dxy
                    Ecke3.Y = Ecke3.Y - dxy
                    Ecke4.X = Ecke4.X - dxy
                    Ecke4.Y = Ecke4.Y - dxy
                    StartWinkel = 45
                Else
                    'Absteigend
                    Ecke1.X = Ecke1.X - dxy
                    Ecke1.Y = Ecke1.Y + dxy
                    Ecke2.X = Ecke2.X - dxy
                    Ecke2.Y = Ecke2.Y + dxy
                    Ecke3.X = Ecke3.X + dxy
                    Ecke3.Y = Ecke3.Y - dxy
                    Ecke4.X = Ecke4.X + dxy
                    Ecke4.Y = Ecke4.Y - dxy
                    StartWinkel = 135
                End If

                ' GDI+ angles run clockwise from the positive x axis, and a sweep of -180 turns
                ' counterclockwise. With start angle 0 for a vertical line, the arc at the upper
                ' end (x2,y2) covers the top half of that cell, and the arc at (x1,y1), starting
                ' at 180, covers the bottom half.
                Pfad.AddArc(FeldX0 + x2 * FeldDXY + Rand, FeldY0 + (Zeilen - 1 - y2) * FeldDXY + Rand, FeldDXY - 2 * Rand, FeldDXY - 2 * Rand, StartWinkel, -180)
                Pfad.AddArc(FeldX0 + x1 * FeldDXY + Rand, FeldY0 + (Zeilen - 1 - y1) * FeldDXY + Rand, FeldDXY - 2 * Rand, FeldDXY - 2 * Rand, StartWinkel + 180, -180)

                Pfad.CloseAllFigures()

                ' The fill is half-transparent white to brighten the stones underneath; the
                ' outline is a dark green pen Rand pixels wide and is skipped when Rand is 0.
                If Fill Then
                    Using Pinsel As New SolidBrush(Color.FromArgb(128, 255, 255, 255))
                        g.FillPath(Pinsel, Pfad)
                    End Using
                ElseIf Rand > 0 Then
                    Using Stift As New Pen(Color.DarkGreen, Rand)
                        g.DrawPath(Stift, Pfad)
                    End Using
                End If

            End If
            Pfad.Dispose()
        End Sub

        Sub Draw(ByVal g As Graphics, ByVal FeldDXY As Integer, ByVal FeldX0 As Integer, ByVal FeldY0 As Integer, ByVal Rand As Integer)
            FillOrDraw(g, FeldDXY, FeldX0, FeldY0, Rand, False)
        End Sub

        Sub Fill(ByVal g As Graphics, ByVal FeldDXY As Integer, ByVal FeldX0 As Integer, ByVal FeldY0 As Integer, ByVal Rand As Integer)
            FillOrDraw(g, FeldDXY, FeldX0, FeldY0, Rand, True)
        End Sub

    End Class

#Region "Computer Zug Berechnung"

    ' zu Bewertungszwecken die eigene Farbe an der Spalte Spalte setzen und prüfen ob gewonnen
    Private Sub BewerteSpalte(ByVal Spalte As Integer, ByRef Bewertung As Integer, ByVal Vorzeichen As Integer, ByVal TiefenFaktor As Integer, ByVal EigeneFarbe As ZellenStatus, ByVal GegnerFarbe As ZellenStatus)
        ' Tries a move for EigeneFarbe and adds Vorzeichen times TiefenFaktor if it wins.
        ' Otherwise it tries every column for the other side with the sign flipped and the factor
        ' divided by Spalten+1, and it always removes the stone again.
        Dim TestS As Integer

        If _UntersteFreieZeile(Spalte) > MaxZeile Then Exit Sub

        SetzeFeld(Spalte, EigeneFarbe, False)

        ' The stone just placed sits one row below the advanced counter.
        If VierInEinerReihe(Spalte, _UntersteFreieZeile(Spalte) - 1) Then

            ' Sieg
            Bewertung += (Vorzeichen * TiefenFaktor)

        ElseIf TiefenFaktor > 1 Then

            ' nächste Spalte
            For TestS = 0 To Spalten - 1
                ' Example with Rechentiefe 2: the factor is 64 for the computer's move, 8 for the
                ' human's reply and 1 for the computer's next move, where recursion stops because
                ' 1 is not greater than 1. Each level weighs Spalten+1 times the next, so seven
                ' direct wins one level down add at most 7/8 of a win found one level up.
                BewerteSpalte(TestS, Bewertung, -Vorzeichen, TiefenFaktor \ (Spalten + 1), GegnerFarbe, EigeneFarbe)
            Next

        End If

        ' Figur entfernen.
        EntferneFeld(Spalte)

    End Sub


    ''' <summary>
    ''' Scores every playable column, keeps all the columns that share the best score, plays one of
    ''' them at random, and reports progress through BerechnungLaeuft.
    ''' </summary>
    Public Sub ComputerZug(ByVal Rechentiefe As Long)
        ' BesteSpalte is the index of the last filled slot in this array of tied best columns.
        Dim BesteSpalten(Spalten) As Integer
        Dim BesteSpalte As Integer
        Dim TestSpalte As Integer
        Dim Bewertung As Integer
        Dim BesteBewertung As Integer
        Dim Random As New Random

        'Auf Form nachziehen
        Update()

        ' The search runs synchronously on the UI thread; the preceding Update paints any pending
        ' change first.
        Cursor = Cursors.WaitCursor

        ' Suche beste Spalte
        BesteSpalte = -1
        ' Only a starting value: the first playable column always replaces it, because BesteSpalte
        ' is still below 0 then.
        BesteBewertung = 0


        For TestSpalte = 0 To Spalten - 1

            ' Reports 0, 14, 29, 43, 57, 71 and 86 percent, before each column is scored.
            RaiseEvent BerechnungLaeuft(CInt(TestSpalte / Spalten * 100))

            ' Kann Spalten gesetzt werden ?
            If _UntersteFreieZeile(TestSpalte) <= MaxZeile Then

                ' Bewertung berechnen
                Bewertung = 0
                ' A positive score favours the computer, because the first level adds with sign
                ' +1.
                BewerteSpalte(TestSpalte, Bewertung, 1, CInt((Spalten + 1) ^ Rechentiefe), ZellenStatus.ComputerZelle, ZellenStatus.SpielerZelle)

                ' A tie appends the column and a higher score restarts the list. Example: scores
                ' 3, 5 and 5 for columns 0, 1 and 2 put column 0 in slot 0, then column 1 in slot
                ' 0, then column 2 in slot 1, so the random pick falls on column 1 or 2.
                If BesteSpalte < 0 Or Bewertung >= BesteBewertung Then
                    ' neue beste Spalte gefunden
                    If BesteSpalte >= 0 And Bewertung > BesteBewertung Then
                        BesteSpalte = 0
                    Else
                        BesteSpalte += 1
                    End If
                    BesteSpalten(BesteSpalte) = TestSpalte
                    BesteBewertung = Bewertung
                End If

            End If

        Next TestSpalte

        ' Wenn mehrere Spalten gleichgut Spalten, dann eine zufällig wählen
        BesteSpalte = BesteSpalten(Random.Next(BesteSpalte + 1))

        ' The cursor is restored before SetzeComputerZug, whose events may start further work.
        Cursor = Cursors.Default

        SetzeComputerZug(BesteSpalte)

    End Sub

#End Region


#End Region


#Region "Eventhandlers"

    ''' <summary>
    ''' Each tick decrements the counter and repaints the blink cell, so 5 walks to 4, 3, 2, 1 and
    ''' 0. Odd values are painted empty, the final 0 leaves the stone shown, and then the timer
    ''' stops.
    ''' </summary>
    Private Sub BlinkTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BlinkTimer.Tick

        If BlinkZaehler > 0 Then

            BlinkZaehler = BlinkZaehler - 1

            InvalidateSpalteZeile(BlinkSpalte, BlinkZeile)

        End If

        If BlinkZaehler < 1 Then
            ' Stop Timer
            BlinkTimer.Enabled = False
        End If

    End Sub

    Private Sub VierGewinntFeld_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        EntferneMarkierung()
    End Sub

    Private Sub VierGewinntFeld_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Dim Spalte As Integer

        ' The marker moves only when the cursor enters another column. A full column gets no
        ' marker and a No cursor; outside the grid, or after the game ends, the marker is removed.
        If Not SpielIstFertig AndAlso CursorIstInSpalte(e.X, Spalte) Then

            If MarkierungsSpalte <> Spalte Then

                EntferneMarkierung()

                If UntersteFreieZeile(Spalte) <= MaxZeile Then

                    MarkierungsSpalte = Spalte

                    ' The marker is written straight into the array without advancing the counter.
                    Spielfeld(MarkierungsSpalte, UntersteFreieZeile(MarkierungsSpalte)) = ZellenStatus.SpielerMarkierungsZelle
                    InvalidateSpalteZeile(MarkierungsSpalte, UntersteFreieZeile(MarkierungsSpalte))

                    Cursor = Cursors.Default
                Else

                    Cursor = Cursors.No

                End If
            End If

        Else

            EntferneMarkierung()

        End If

    End Sub

    Private Sub VierGewinntFeld_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        Dim Spalte, Zeile As Integer

        If Not SpielIstFertig AndAlso CursorIstInSpalte(e.X, Spalte) Then

            EntferneMarkierung()

            ' Cuts a running blink short; the counter 0 is even, so the computer's last stone is
            ' drawn normally.
            If BlinkZaehler > 0 Then
                BlinkZaehler = 0
                BlinkTimer.Enabled = False
                InvalidateSpalteZeile(BlinkSpalte, BlinkZeile)
            End If

            Zeile = UntersteFreieZeile(Spalte)

            If Zeile <= MaxZeile Then

                EntferneMarkierung()
                SetzeFeld(Spalte, ZellenStatus.SpielerZelle, True)

                ' Only human moves are counted.
                _ZugAnzahl = _ZugAnzahl + 1

                ' Paints the new stone at once, before the win check and the event handlers run,
                ' since a handler may start the computer's search.
                Update()

                If VierInEinerReihe(Spalte, Zeile) Then
                    ' The check is repeated with marking to record the winning lines for Paint.
                    VierInEinerReiheIntern(Spalte, Zeile, True, True)

                    _SpielIstFertig = True
                    RaiseEvent MenschHatGewonnen()

                Else

                    If FreieFelder = 0 Then
                        _SpielIstFertig = True
                        RaiseEvent Unentschieden()
                    Else
                        RaiseEvent MenschHatGezogen()
                    End If

                End If

            End If

        End If

    End Sub

    Private Sub VierGewinntFeld_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        ' The only place the layout is computed, so the grid follows every change of size.
        BerechneSpielfeldMasse()
        Invalidate()
    End Sub

    Private Sub VierGewinntFeld_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

        If FeldDXY > 0 Then

            Dim Brush As Brush
            Dim Reihe As GewinnReihe
            Dim Zelle As ZellenStatus
            Dim R As Rectangle

            'Hintergrund
            If _TerminalOptimierung = TerminalOptimierungen.aus Then
                ' In aus mode the gradient fills the whole control whatever the clip; the other
                ' modes fill only the clip rectangle with solid blue.
                Using Verlauf As New LinearGradientBrush(New Point(0, 0), New Point(Width, Height), Color.Blue, Color.DarkBlue)
                    e.Graphics.FillRectangle(Verlauf, 0, 0, Width, Height)
                End Using
            Else
                e.Graphics.FillRectangle(Brushes.Blue, e.ClipRectangle)
            End If

            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias

            R = New Rectangle(FeldX0, FeldY0, FeldDXY - 2 * Rand, FeldDXY - 2 * Rand)
            For Zeile As Integer = 0 To Zeilen - 1
                ' Row 0 is drawn at the bottom of the grid.
                R.Y = FeldY0 + (MaxZeile - Zeile) * FeldDXY + Rand


                For Spalte As Integer = 0 To Spalten - 1
                    R.X = FeldX0 + Spalte * FeldDXY + Rand

                    'Blinkst gerade aus ?
                    If BlinkZaehler Mod 2 = 0 Or Zeile <> BlinkZeile Or Spalte <> BlinkSpalte Then
                        ' Only the blink cell is affected, and only while the counter is odd; an
                        ' even counter, including 0 when no blink is running, shows the real
                        ' status.
                        Zelle = Spielfeld(Spalte, Zeile)
                    Else
                        Zelle = ZellenStatus.LeereZelle
                    End If

                    Select Case Zelle
                        ' A marker cell is painted as an empty hole; only the red ring drawn below
                        ' tells it apart.
                        Case ZellenStatus.LeereZelle, ZellenStatus.SpielerMarkierungsZelle
                            Brush = Brushes.White
                        Case ZellenStatus.ComputerZelle
                            If _TerminalOptimierung = TerminalOptimierungen.stark Then
                                Brush = Brushes.Yellow
                            Else
                                ' The gradient runs from white at the cell's top-left to the stone
                                ' colour across one full cell.
                                Brush = New LinearGradientBrush(New Point(R.X, R.Y), New Point(R.X + FeldDXY, R.Y + FeldDXY), Color.White, Color.Yellow)
                            End If
                        Case ZellenStatus.SpielerZelle
                            If _TerminalOptimierung = TerminalOptimierungen.stark Then
                                Brush = Brushes.Red
                            Else
                                Brush = New LinearGradientBrush(New Point(R.X, R.Y), New Point(R.X + FeldDXY, R.Y + FeldDXY), Color.White, Color.Red)
                            End If

                    End Select

                    e.Graphics.FillEllipse(Brush, R)
                    ' Only the gradient brushes are new; the stock Brushes stay.
                    If TypeOf Brush Is LinearGradientBrush Then Brush.Dispose()

                    ' The ring needs Rand > 0 because Rand is its pen width.
                    If Zelle = ZellenStatus.SpielerMarkierungsZelle And Rand > 0 Then
                        Using Stift As New Pen(Color.Red, Rand)
                            e.Graphics.DrawEllipse(Stift, R)
                        End Using
                    End If

                Next
            Next

            'Gewinnmarkierung (grüner Kreis)
            For Each Reihe In Gewinnreihen
                ' Every line is filled before any outline is drawn, so with Siegrahmen on, the
                ' outlines lie on top of all the fills.
                Reihe.Fill(e.Graphics, FeldDXY, FeldX0, FeldY0, Rand)
            Next

            If _Siegrahmen Then
                For Each Reihe In Gewinnreihen
                    Reihe.Draw(e.Graphics, FeldDXY, FeldX0, FeldY0, Rand)
                Next
            End If

        End If

    End Sub

#End Region

End Class
