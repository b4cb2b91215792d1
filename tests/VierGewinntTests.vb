Imports System.Reflection

''' <summary>
''' Je Aufgabe des Spiels ein Test: das Hauptfenster wird wie in Main erzeugt und gezeigt, Menüs
''' werden mit PerformClick gewählt und Mausereignisse am Spielfeld ausgelöst, das Load anlegt.
''' </summary>
Public Class VierGewinntTests
    Implements IDisposable

    Private ReadOnly Fenster As New VierGewinnt
    Private ReadOnly Feld As VierGewinntFeld

    Public Sub New()
        Fenster.Show()
        Feld = CType(Fenster.Panel.Controls(0), VierGewinntFeld)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Fenster.Dispose()
    End Sub

    <Fact> Public Sub StartZeigtLeeresFeldUndVorausberechnenMenu()
        Assert.Equal(42, Feld.FreieFelder)
        Assert.Equal("Klicken Sie auf ein Feld oder lassen Sie den Computer beginnen.", Fenster.StatusBar.Text)
        Dim Eintraege = Fenster.VorausberechnenMenu.MenuItems.Cast(Of MenuItem)
        Assert.Equal(Enumerable.Range(1, 9).Select(Function(i) "&" & i & If(i = 1, " Zug", " Züge")), Eintraege.Select(Function(m) m.Text))
        Assert.Equal(Enumerable.Range(1, 9).Select(Function(i) i = 3), Eintraege.Select(Function(m) m.Checked))
    End Sub

End Class
