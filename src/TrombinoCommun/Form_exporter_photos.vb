Namespace Global.TrombinoCommun

    Public Class Form_exporter_photos
        Inherits Form

        Public Sub New(ByVal frm_principale As Form_principale, ByVal infos_application As Cl_InfosApplication)
            Throw New NotImplementedException("Photos of a pupil: display, delete, absent, best photo, rotate, zoom, histogram, class photo, folder import, photo export")
        End Sub
        Public Sub charger_formulaire()
        End Sub
        Public Sub cocher_tous_les_eleves()
        End Sub
        Public Sub cocher_eleve_en_cours()
        End Sub
        Public Sub active_coche_toutes_les_classes(ByVal etat As Boolean)
        End Sub
        Public Sub exporter_photos_format(ByVal format_nom As String, ByVal repertoire_destination As String, ByVal p3 As Boolean, ByVal valeur_eleve As String, ByVal nom_classe As String, ByVal creer_sous_repertoire As Boolean, ByVal p7 As Boolean)
        End Sub
        Public Sub supprimer_photos_draratro(ByVal eleve As Cl_Eleve, ByVal index_photo As Integer)
        End Sub
    End Class

End Namespace
