Namespace Global.TrombinoCommun

    ''' <summary>
    ''' Fenêtre principale commune de la gamme : ce que chaque application doit fournir pour que
    ''' les fenêtres communes (recherche, exports, configuration) travaillent avec elle.
    ''' </summary>
    Public MustInherit Class Form_principale
        Inherits Form

        Public MustOverride Sub ouvrir_base_eleve(ByVal nom_fichier As String, ByVal charger_donnees As Boolean)
        Public MustOverride Sub fermer_connexion_base_eleves()
        Public MustOverride Function get_objet_lst_classes() As ComboBox
        Public MustOverride Function get_objet_lst_eleves() As ComboBox
        Public MustOverride Sub generer_fichier_configuration()
        Public MustOverride Sub remplir_liste_classes()
        Public MustOverride Sub afficher_mise_a_jour(ByVal etat As Boolean)
        Public MustOverride Sub afficher_lbl_ouverture(ByVal etat As Boolean)

    End Class

End Namespace
