''' <summary>
''' Recherche d'une mise à jour au démarrage : demande la dernière version à l'adresse de mise à jour
''' et affiche le bandeau de la fenêtre principale quand elle est plus récente que la version installée.
''' </summary>
Public Class Cl_MiseAJour

#Region "Declaration des variables"
    Private Shared ReadOnly name As String = "Cl_MiseAJour"
    Private frm As Form_principale
#End Region

#Region "Procedures et fonctions"
    ''' <summary>
    ''' Constructeur : lance la recherche dans un thread pour ne pas retarder le démarrage
    ''' </summary>
    Public Sub New(ByVal frm_principale As Form_principale)
        Try
            If Not TrombinoCommun.Cl_Commun.mise_a_jour_auto Then
                Return
            End If
            frm = frm_principale
            Dim thread_mise_a_jour As New System.Threading.Thread(AddressOf rechercher_mise_a_jour)
            thread_mise_a_jour.IsBackground = True
            thread_mise_a_jour.Start()
        Catch ex As Exception
            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurAffichageInfosMiseAJour"), ex.Message, "New", name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Affiche le bandeau si une version plus récente existe. Un serveur qui ne répond pas laisse le bandeau caché.
    ''' </summary>
    Private Sub rechercher_mise_a_jour()
        Try
            If est_version_plus_recente(lire_derniere_version()) Then
                frm.afficher_mise_a_jour(True)
            End If
        Catch ex As Exception
            TrombinoCommun.Logger.info(name, "rechercher_mise_a_jour", ex.Message, TrombinoCommun.Logger.TypeLog.INFORMATION)
        End Try
    End Sub

    ''' <summary>
    ''' Renvoie la dernière version publiée, lue à l'adresse de mise à jour
    ''' </summary>
    Public Shared Function lire_derniere_version() As String
        Using client As New System.Net.WebClient()
            Return client.DownloadString(TrombinoCommun.Cl_Commun.adresse_mise_a_jour).Trim()
        End Using
    End Function

    ''' <summary>
    ''' Indique si la version donnée (ex. 4.1 ou 4.0.2) est plus récente que la version installée
    ''' </summary>
    Public Shared Function est_version_plus_recente(ByVal derniere_version As String) As Boolean
        Return lire_version(derniere_version) > lire_version(TrombinoCommun.Cl_Commun.infos_application.version)
    End Function

    ''' <summary>
    ''' Lit un numéro de version dont les parties absentes valent 0 (4.0 et 4.0.0 sont la même version)
    ''' </summary>
    Private Shared Function lire_version(ByVal texte As String) As Version
        Dim version_lue As New Version(texte)
        Return New Version(version_lue.Major, version_lue.Minor, Math.Max(version_lue.Build, 0), Math.Max(version_lue.Revision, 0))
    End Function
#End Region

End Class
