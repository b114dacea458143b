' Stand-in for HistogramaDesenat, a third-party histogram control that no registry serves.
' Filled by "Photos of a pupil: display, delete, absent, best photo, rotate, zoom, histogram, ...".
Public Class HistogramaDesenat
    Inherits UserControl

    Public Property DisplayColor As Color = Color.Black
    Public Property Offset As Integer = 20

    Public Sub DrawHistogram(ByVal values As Long())
    End Sub

End Class
