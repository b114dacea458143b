' Stand-in for HistogramaDesenat, a third-party histogram control that no registry serves.
' Draws the values it is given as vertical bars (one per value, scaled to the largest) in DisplayColor,
' inside a margin of Offset pixels, over a horizontal axis.
Public Class HistogramaDesenat
    Inherits UserControl

    Public Property DisplayColor As Color = Color.Black
    Public Property Offset As Integer = 20

    Private valeurs As Long() = {}

    Public Sub New()
        DoubleBuffered = True
        BackColor = Color.White
        SetStyle(ControlStyles.Selectable, False)
    End Sub

    ''' <summary>
    ''' Draws the histogram of these values
    ''' </summary>
    Public Sub DrawHistogram(ByVal values As Long())
        valeurs = values
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim largeur As Single = Width - 2 * Offset
        Dim hauteur As Single = Height - 2 * Offset
        e.Graphics.DrawLine(Pens.Gray, Offset, Height - Offset, Width - Offset, Height - Offset)
        If valeurs.Length = 0 OrElse valeurs.Max() = 0 OrElse largeur <= 0 OrElse hauteur <= 0 Then
            Return
        End If
        Dim pas As Single = largeur / valeurs.Length
        Dim maximum As Long = valeurs.Max()
        Using pinceau As New SolidBrush(DisplayColor)
            For i As Integer = 0 To valeurs.Length - 1
                Dim h As Single = CSng(valeurs(i) / maximum * hauteur)
                e.Graphics.FillRectangle(pinceau, Offset + i * pas, Height - Offset - h, Math.Max(pas, 1), h)
            Next
        End Using
    End Sub

End Class
