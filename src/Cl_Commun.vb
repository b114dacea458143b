Imports TrombinoCommun
Imports WpdMtpLib

''' <summary>
''' Holds the settings and state for DraneDor. Every field is Shared, so the whole process
''' sees a single copy.
''' </summary>
Public Class Cl_Commun
    Inherits Cl_InfosApplication

    ''' <summary>
    ''' Takes no arguments and sets nothing, because all state here is Shared.
    ''' </summary>
    Public Sub New()

    End Sub

#Region "Titre de l'application"
    ''' <summary>
    ''' Renvoie le titre de DraneDor
    ''' </summary>
    Public Overrides ReadOnly Property titre_application As String
        Get
            Return "DraneDor"
        End Get
    End Property
    ''' <summary>
    ''' This is always False for this application.
    ''' </summary>
    Public Overrides ReadOnly Property est_trombino_scolaire As Boolean
        Get
            Return False
        End Get
    End Property
#End Region

#Region "Version de l'application"
    Public Overrides ReadOnly Property version As String
        Get
            Return "4.0"
        End Get
    End Property
    Public Overrides ReadOnly Property compile_version_demo() As Boolean
        Get
            Return True
        End Get
    End Property
#End Region

#Region "Titre de la fenêtre"
    ''' <summary>
    ''' Séparateur entre le titre de l'application et le nom du fichier (Trombino - sauv1.tro)
    ''' </summary>
    Public Shared ReadOnly titre_separateur As String = " - "
#End Region

#Region "Fichiers de configuration"
    Public Shared ReadOnly nom_fichier_configuration As String = "dranedor.ini"
#End Region

#Region "Appareil photo"
    ''' <summary>
    ''' Nombre maximal d'images prises avant que l'utilisateur doive choisir une des images (capacité maximale de la mémoire tampon)
    ''' </summary>
    Public Shared ReadOnly nb_photos_prises_max As Integer = 5

    ''' <summary>
    ''' Indique le nombre de photos qui ont été prises et qui sont en attente dans l'appareil photo
    ''' </summary>
    Public Shared nb_photos_prises As Integer = 0

    ''' <summary>
    ''' Indique le nombre de copies supplémentaires de la photo originale. (Vidage du PictureBox)
    ''' </summary>
    Public Shared nb_copie_photo_originale_en_cours As Integer = 0
    ''' <summary>
    ''' Indique si une photo est en cours de suppression pour ne pas lancer une double suppression
    ''' </summary>
    Public Shared suppression_photo_en_cours As Boolean = False
#End Region

#Region "Couleurs icônes"
    Public Shared ReadOnly couleur_detection_erreur As Color = Color.Red
    Public Shared ReadOnly couleur_detection_en_cours As Color = Color.Yellow
    Public Shared ReadOnly couleur_detection_ok As Color = Color.GreenYellow
    ''' <summary>
    ''' Color.Empty is not a real color, so IsEmpty tells this neutral state apart from the three
    ''' detection states.
    ''' </summary>
    Public Shared ReadOnly couleur_detection_default As Color = Color.Empty
#End Region

#Region "Fenêtre chargement"
    Public Shared texte_chargement As String = ""
    Public Shared ReadOnly caractere_attente As String = "."
#End Region

#Region "Chemin de la photo de l'appareil photo"
    Public Shared chemin_appareil_photo As String = ""
#End Region

#Region "Fichiers miniatures"
    Public Shared fichiers_mini_a_supprimer As New ArrayList
#End Region

#Region "Gestion des erreurs"
    Public Shared ReadOnly delai_restart_service_wia As Integer = 5
#End Region

#Region "Police utilisée pour les listes"
    Public Shared espace_entre_photos_eleve As Integer = 10
#End Region

#Region "Export permanent"
    Public Shared ReadOnly frm_export_permanent As Form_exporter_photos
    ''' <summary>
    ''' This field is ReadOnly, so the permanent export always uses this naming pattern.
    ''' </summary>
    Public Shared ReadOnly format_export_permanent As String = "[Nom] [Prenom]"
    Public Shared creer_sous_repertoire_export_permanent As Boolean = True
#End Region

#Region "POSITION CADRE"
    ''' <summary>
    ''' These fields have no starting value, so the student is Nothing and the positions and margins
    ''' are 0 until they are assigned.
    ''' </summary>
    Public Shared eleve_en_cours As Cl_Eleve
    Public Shared position_cadre_eleve_x As Integer
    Public Shared position_cadre_eleve_y As Integer
    Public Shared position_cadre_eleve_marge_x As Integer
    Public Shared position_cadre_eleve_marge_y As Integer
#End Region

#Region "Photo élève absent"
    ''' <summary>
    ''' Both paths are fixed once, when the class is first used, from the folder the application
    ''' started in.
    ''' </summary>
    Public Shared ReadOnly nom_image_pour_listes As String = Application.StartupPath & "\Tpictures.dll"
    ''' <summary>
    ''' TrombinoCommun.Cl_Commun must be fully qualified because this class is also named Cl_Commun.
    ''' The parts are joined with no separator added, so each one has to bring its own backslash.
    ''' </summary>
    Public Shared ReadOnly photo_eleve_absent As String = Application.StartupPath & TrombinoCommun.Cl_Commun.repertoire_images & TrombinoCommun.Cl_Commun.nom_fichier_photo_eleve_absent
#End Region

#Region "Thread"
    ''' <summary>
    ''' Each thread handle stays Nothing until its thread is created.
    ''' </summary>
    Public Shared thread_pre_detection_appareil As Threading.Thread
    Public Shared thread_detection_appareil As Threading.Thread
    Public Shared thread_chemin_appareil_photo As Threading.Thread
    Public Shared thread_fermer_connexion_wpd As Threading.Thread
    Public Shared thread_supprimer_imgs_photos_eleve As Threading.Thread
    Public Shared thread_afficher_photos_eleve As Threading.Thread
    Public Shared thread_test_connexion_wpd As Threading.Thread
#End Region

#Region "Dimensions min et max fenêtre"
    ''' <summary>
    ''' These are the two camera connections: MTP commands through WpdMtpLib and a WIA device. Both
    ''' stay Nothing until a connection sets them.
    ''' </summary>
    Public Shared wpd_command As MtpCommand
    Public Shared handle_appareil_photo As WIA.Device
#End Region

#Region "Compteur de boitier pour compléter les listes"
    Public Shared boitiers_complement As New ArrayList
#End Region

#Region "Liste des photos prises dans le boitier"
    ''' <summary>
    ''' Unlike boitiers_complement, this list is not created here and stays Nothing until something
    ''' assigns it, so it must be set before it is read or added to.
    ''' </summary>
    Public Shared photos_dans_appareil As ArrayList
#End Region

#Region "Sauvegarde photos"
    ''' <summary>
    ''' Collection des sous-répertoires de film (21T-2)
    ''' </summary>
    Public Shared sous_repertoires_complement As ArrayList
#End Region

End Class
