Imports TrombinoCommun

Public Class Cl_Photo
    Inherits UserControl

    Public Event evt_click_droit_absent(ByVal sender As Object, ByVal e As EventArgs)
    Public Event evt_click_droit_ignorer(ByVal sender As Object, ByVal e As EventArgs)
    Public Event evt_click_droit_pas_de_photo(ByVal sender As Object, ByVal e As EventArgs)
    Public Property chemin_fichier As String
    Public Property texte_tooltip As String

    Public Sub New(ByVal numero As Integer, ByVal chemin_fichier As String, ByVal nom_eleve As String, ByVal texte_tooltip As String, ByVal p5 As Boolean, ByVal largeur_conteneur As Integer, ByVal dimension As Integer, ByVal rotation As Integer)
        Throw New NotImplementedException("Photos of a pupil: display, delete, absent, best photo, rotate, zoom, histogram, class photo, folder import, photo export")
    End Sub
End Class
