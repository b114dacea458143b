Imports TrombinoCommun

Public Class Form_zoom
    Inherits Form

    Public Sub New(ByVal chemin_photo As String, ByVal x As Integer, ByVal y As Integer, ByVal largeur As Integer, ByVal hauteur As Integer)
        Throw New NotImplementedException("Photos of a pupil: display, delete, absent, best photo, rotate, zoom, histogram, class photo, folder import, photo export")
    End Sub

    Public Sub New(ByVal image As Image, ByVal x As Integer, ByVal y As Integer, ByVal largeur As Integer, ByVal hauteur As Integer)
        Throw New NotImplementedException("Photos of a pupil: display, delete, absent, best photo, rotate, zoom, histogram, class photo, folder import, photo export")
    End Sub
End Class
