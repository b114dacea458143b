Namespace Global.TrombinoCommun

    ''' <summary>
    ''' Etat et paramètres partagés par les applications de la gamme. Tous les membres sont Shared :
    ''' le processus n'en voit qu'une copie, quel que soit le nom de classe par lequel on y accède.
    ''' </summary>
    Public Class Cl_Commun

#Region "Types"
        ''' <summary>
        ''' Types de fichiers photo d'un élève ou d'une classe. Plusieurs noms désignent le même
        ''' fichier : la photo en taille normale, sa version réduite, la miniature temporaire,
        ''' la copie externe et la photo nominative.
        ''' </summary>
        Public Enum TypePhoto
            NORMALE = 1
            grand = 1
            photo_eleve = 1
            ELEVE = 1
            trombine = 1
            photo = 1
            photo_de_classe = 1
            REDUITE = 2
            reduit = 2
            photo_reduit = 2
            fidentite = 2
            reference = 2
            THUMBNAIL = 2
            MINIATURE = 3
            mini = 3
            EXTERNE = 4
            nominative = 5
        End Enum

        ''' <summary>
        ''' Critères de tri des listes de fichiers
        ''' </summary>
        Public Enum CritereTri
            nom_fichier_croissant = 0
        End Enum
#End Region

#Region "Données partagées"
        Public Shared base_eleve As System.Data.OleDb.OleDbConnection
        Public Shared langue As Cl_Langue
        Public Shared infos_application As Cl_InfosApplication
        Public Shared mode_debug As Boolean = False
#End Region

#Region "Répertoires et fichiers"
        ''' <summary>
        ''' Répertoire de travail (se termine par \)
        ''' </summary>
        Public Shared repertoire_travail As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments) & "\Trombino\"
        ''' <summary>
        ''' Les constantes de répertoire portent leurs propres séparateurs : elles sont concaténées telles quelles.
        ''' </summary>
        Public Shared ReadOnly repertoire_photos As String = "\photos\"
        Public Shared ReadOnly sous_repertoire_photos_classes As String = "classes\"
        Public Shared ReadOnly repertoire_photos_nominatives As String = "\nominatives\"
        Public Shared ReadOnly repertoire_images As String = "\images\"
        Public Shared ReadOnly extension_photos As String = ".jpg"
        Public Shared ReadOnly extension_langues As String = ".lng"
        Public Shared ReadOnly nom_fichier_photo_eleve_absent As String = "absent.jpg"
        Public Shared ReadOnly nom_img_nouvelle_fenetre As String = "nouvelle_fenetre.png"
        Public Shared ReadOnly nom_img_loupe As String = "loupe.png"
        Public Shared ReadOnly nom_img_supprimer As String = "supprimer.png"
        Public Shared ReadOnly nom_img_rotation_gauche As String = "rotation_gauche.png"
        Public Shared ReadOnly nom_img_rotation_droite As String = "rotation_droite.png"
        Public Shared ReadOnly nom_img_histogramme As String = "histogramme.png"
        Public Shared ReadOnly nom_img_choix_photo As String = "choix_photo.png"
        Public Shared ReadOnly aide_trombino As String = System.Windows.Forms.Application.StartupPath & "\aide\aide.html"
        Public Shared chemin_fichier_configuration As String = ""
#End Region

#Region "Base de registre"
        Public Shared ReadOnly repertoire_bdr As String = "Software\"
        Public Shared ReadOnly bdr_nom_licence As String = "nom_licence"
        Public Shared ReadOnly bdr_chaine_unique As String = "chaine_unique"
        Public Shared ReadOnly bdr_cle_activation As String = "cle_activation"
        Public Shared ReadOnly bdr_version_logiciel_encodee As String = "version_logiciel"
#End Region

#Region "Adresses"
        ''' <summary>
        ''' Adresses lues dans le fichier de configuration de l'application (app.config)
        ''' </summary>
        Public Shared ReadOnly site_calrovio As String = System.Configuration.ConfigurationManager.AppSettings("site")
        Public Shared ReadOnly email_support As String = System.Configuration.ConfigurationManager.AppSettings("email_support")
        ''' <summary>
        ''' Adresse qui répond la dernière version publiée, et adresse de réception des journaux de diagnostic
        ''' </summary>
        Public Shared adresse_mise_a_jour As String = System.Configuration.ConfigurationManager.AppSettings("adresse_mise_a_jour")
        Public Shared adresse_envoi_debug As String = System.Configuration.ConfigurationManager.AppSettings("adresse_envoi_debug")
#End Region

#Region "Paramètres utilisateur"
        Public Shared mise_a_jour_auto As Boolean = True
        Public Shared separateur_csv As String = ";"
        Public Shared export_formats_personnalises As New List(Of String)
        Public Shared titre_version_demo As String = ""
        ''' <summary>
        ''' Indique si l'utilisateur a activé le défilement automatique ou non (sauvegarder dans le fichier de config)
        ''' </summary>
        Public Shared defilement_auto As Boolean = False
        ''' <summary>
        ''' Indique le temps du défilement automatique (sauvegarder dans le fichier de config)
        ''' </summary>
        Public Shared temps_defilement_auto As Integer = 2
        ''' <summary>
        ''' Indique la qualité de la photo (1 à 100) lors de la prise
        ''' </summary>
        Public Shared qualite_photo As Integer = 100
        Public Shared qualite_photo_reduit As Integer = 25
        ''' <summary>
        ''' Indique la valeur de la rotation de la photo
        ''' </summary>
        Public Shared rotation_photo As Integer = 0
        ''' <summary>
        ''' Indique le nombre d'élèves précédents à afficher en gris
        ''' </summary>
        Public Shared nb_eleves_precedents As Integer = 1
        ''' <summary>
        ''' Indique le nombre d'élèves suivants à afficher en gris
        ''' </summary>
        Public Shared nb_eleves_suivants As Integer = 1
        ''' <summary>
        ''' Indique si l'utilisateur veut que les photos du complément de liste soit supprimées dès le démarrage de l'application
        ''' </summary>
        Public Shared supprimer_photos_complement As Boolean = False
        ''' <summary>
        ''' Indique le niveau de luminosité des photos
        ''' </summary>
        Public Shared luminosite_photos As Single = 0.0F
        Public Shared impression_portrait As Boolean = True
        ''' <summary>
        ''' Indique le nombre de photos par élève
        ''' </summary>
        Public Shared nb_photos_par_eleve As Integer = 1
        ''' <summary>
        ''' Indique si l'utilisateur veut avoir que le choix final pour chaque élève
        ''' </summary>
        Public Shared supprimer_autres_photos_que_choix As Boolean = False
        Public Shared jouer_son_quand_change_eleve_auto As Boolean = False
        Public Shared afficher_histogramme As Boolean = False
#End Region

#Region "Impression"
        Public Shared police_listes As String = "Arial"
        Public Shared taille_polices_listes As Integer = 5
        Public Shared espace_entre_labels_nom_prenom As Integer = 20
        ''' <summary>
        ''' Côtés de la feuille A4 couchée (paysage) : les appelants les échangent pour le portrait
        ''' </summary>
        Public Shared ReadOnly largeur_page_A4_mm As Double = 297
        Public Shared ReadOnly hauteur_page_A4_mm As Double = 210
        ''' <summary>
        ''' Nombre de pixels (au centième de pouce de l'impression) par millimètre
        ''' </summary>
        Public Shared ReadOnly ratio_mm_pixel As Double = 100 / 25.4
        ''' <summary>
        ''' Le nombre de colonnes d'un trombinoscope est la racine du nombre d'élèves par page divisée par ce
        ''' rapport (corrigé du format de la feuille en portrait) : 0,7 donne sur A4 des cellules à peu près
        ''' aussi hautes que larges, la photo au-dessus du nom
        ''' </summary>
        Public Shared ReadOnly ratio_hauteur_largeur_cellule As Double = 0.7
        Public Shared ReadOnly marge_gauche_droite_impression As Integer = 40
        Public Shared ReadOnly marge_haut_bas_impression As Integer = 40
        Public Shared ReadOnly marge_horizontale_entre_cellules As Integer = 10
        Public Shared ReadOnly marge_verticale_entre_cellules As Integer = 10
        Public Shared ReadOnly hauteur_titre_page As Integer = 50
        Public Shared ReadOnly hauteur_pied_de_page As Integer = 30
        Public Shared ReadOnly hauteur_nom As Integer = 30
#End Region

    End Class

End Namespace
