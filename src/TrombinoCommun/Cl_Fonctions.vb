Imports System.Data.OleDb

Namespace Global.TrombinoCommun

    ''' <summary>
    ''' Fonctions communes : messages, base de données, fichiers photo, impression.
    ''' Hérite de Cl_Commun pour que Cl_Fonctions.X atteigne aussi les constantes partagées.
    ''' </summary>
    Public Class Cl_Fonctions
        Inherits Cl_Commun

#Region "Declaration des variables"
        Private Shared ReadOnly name As String = "Cl_Fonctions"
        Private Shared ReadOnly extensions_images As String() = {".jpg", ".jpeg", ".png", ".bmp", ".gif"}
        Private Shared dernier_numero_genere As String = ""
#End Region

#Region "Messages"
        ''' <summary>
        ''' Journalise une erreur et l'affiche ; le message technique est ajouté si afficher_detail vaut True.
        ''' </summary>
        Public Shared Sub affiche_erreur(ByVal message As String, ByVal message_technique As String, ByVal nom_methode As String, ByVal nom_fenetre As String, Optional ByVal afficher_detail As Boolean = False)
            Logger.info(nom_fenetre, nom_methode, "ERREUR " & message & " : " & message_technique, Logger.TypeLog.INFORMATION)
            Dim texte As String = message
            If afficher_detail AndAlso message_technique <> "" Then
                texte &= vbCrLf & vbCrLf & message_technique
            End If
            afficher_message(texte, MessageBoxIcon.Error)
        End Sub

        ''' <summary>
        ''' Affiche une information à l'utilisateur
        ''' </summary>
        Public Shared Sub affiche_information(ByVal message As String, ByVal nom_methode As String, ByVal nom_fenetre As String)
            Logger.info(nom_fenetre, nom_methode, message, Logger.TypeLog.INFORMATION)
            afficher_message(message, MessageBoxIcon.Information)
        End Sub

        ''' <summary>
        ''' Affiche le message sur le fil de la dernière fenêtre ouverte quand il vient d'un autre fil (transfert,
        ''' impression) : sous Mono, une boîte modale ouverte sur un autre fil touche aux autres fenêtres
        ''' </summary>
        Private Shared Sub afficher_message(ByVal texte As String, ByVal icone As MessageBoxIcon)
            Dim fenetre As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible)
            If fenetre IsNot Nothing AndAlso fenetre.InvokeRequired Then
                fenetre.Invoke(New Action(Of String, MessageBoxIcon)(AddressOf afficher_message), texte, icone)
            Else
                MessageBox.Show(texte, titre_messages(), MessageBoxButtons.OK, icone)
            End If
        End Sub

        Private Shared Function titre_messages() As String
            If infos_application Is Nothing Then
                Return ""
            End If
            Return infos_application.titre_application
        End Function
#End Region

#Region "Base de données"
        ''' <summary>
        ''' Ouvre la base d'élèves (fichier .mdb)
        ''' </summary>
        Public Shared Function ouvrir_connexion_access(ByVal nom_fichier As String) As OleDbConnection
            Dim connexion As New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & nom_fichier)
            connexion.Open()
            Return connexion
        End Function

        ''' <summary>
        ''' Exécute une requête sans résultat
        ''' </summary>
        Public Shared Sub ExecuterSQL(ByVal connexion As OleDbConnection, ByVal requete As String)
            Logger.info(name, "ExecuterSQL", requete, Logger.TypeLog.INFO)
            Using commande As New OleDbCommand(requete, connexion)
                commande.ExecuteNonQuery()
            End Using
        End Sub

        ''' <summary>
        ''' Exécute une requête et renvoie son lecteur. Une erreur est affichée et Nothing renvoyé,
        ''' sauf si propager_erreur vaut True : l'exception remonte alors à l'appelant.
        ''' </summary>
        Public Shared Function ExecuterSQLRetour(ByVal connexion As OleDbConnection, ByVal requete As String, Optional ByVal propager_erreur As Boolean = False) As OleDbDataReader
            Logger.info(name, "ExecuterSQLRetour", requete, Logger.TypeLog.INFO)
            Try
                Dim commande As New OleDbCommand(requete, connexion)
                Return commande.ExecuteReader()
            Catch ex As Exception
                If propager_erreur Then
                    Throw
                End If
                affiche_erreur(langue.get_texte("erreurRequete"), ex.Message & vbCrLf & requete, "ExecuterSQLRetour", name, True)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Génère un numéro d'élève unique (horodatage), différent du précédent numéro généré
        ''' </summary>
        Public Shared Function generer_numero_eleve(Optional ByVal connexion As OleDbConnection = Nothing) As String
            Dim numero As String = Now.ToString("yyMMddHHmmssff")
            While String.Compare(numero, dernier_numero_genere) <= 0
                numero = (CLng(dernier_numero_genere) + 1).ToString()
            End While
            dernier_numero_genere = numero
            Return numero
        End Function
#End Region

#Region "Textes"
        ''' <summary>
        ''' Met la première lettre en majuscule et le reste en minuscules
        ''' </summary>
        Public Shared Function premiere_lettre_majuscule(ByVal texte As String) As String
            If String.IsNullOrEmpty(texte) Then
                Return texte
            End If
            Return texte.Substring(0, 1).ToUpper() & texte.Substring(1).ToLower()
        End Function

        ''' <summary>
        ''' Enlève d'un texte les caractères interdits dans un nom de fichier ou de répertoire
        ''' </summary>
        Public Shared Function enlever_caracteres_speciaux(ByVal texte As String) As String
            Dim resultat As New System.Text.StringBuilder
            For Each caractere As Char In texte
                If Array.IndexOf(IO.Path.GetInvalidFileNameChars(), caractere) < 0 AndAlso "\/:*?""<>|".IndexOf(caractere) < 0 Then
                    resultat.Append(caractere)
                End If
            Next
            Return resultat.ToString().Trim()
        End Function

        Public Shared Function transforme_booleen(ByVal valeur As Boolean) As Integer
            Return If(valeur, 1, 0)
        End Function

        Public Shared Function transforme_booleen_inverse(ByVal valeur As String) As Boolean
            Return valeur = "1"
        End Function
#End Region

#Region "Impression"
        ''' <summary>
        ''' Convertit des millimètres en unités d'impression
        ''' </summary>
        Public Shared Function get_nombre_pixels(ByVal mm As Double) As Integer
            Return CInt(mm * ratio_mm_pixel)
        End Function

        ''' <summary>
        ''' Taille de police d'une liste : la taille prévue, ajustée du réglage de taille des polices des listes
        ''' (taille_reference ; 5 est la taille normale), au moins 1
        ''' </summary>
        Public Shared Function get_taille_police(ByVal taille As Integer, ByVal taille_reference As Integer) As Integer
            Return Math.Max(taille + taille_reference - 5, 1)
        End Function

        ''' <summary>
        ''' Indique si un élève de la classe ("" : toutes les classes), du numéro et du nom donnés ("" : tous) a sa photo normale
        ''' </summary>
        Public Shared Function existe_photos_normales(ByVal nom_classe As String, ByVal numero As String, ByVal connexion As OleDbConnection, ByVal nom As String) As Boolean
            Return existe_photos(TypePhoto.NORMALE, nom_classe, numero, connexion, nom)
        End Function

        ''' <summary>
        ''' Indique si un élève de la classe ("" : toutes les classes), du numéro et du nom donnés ("" : tous) a sa photo réduite
        ''' </summary>
        Public Shared Function existe_photos_reduites(ByVal nom_classe As String, ByVal numero As String, ByVal connexion As OleDbConnection, ByVal nom As String) As Boolean
            Return existe_photos(TypePhoto.REDUITE, nom_classe, numero, connexion, nom)
        End Function

        Private Shared Function existe_photos(ByVal type_photo As TypePhoto, ByVal nom_classe As String, ByVal numero As String, ByVal connexion As OleDbConnection, ByVal nom As String) As Boolean
            Dim eleves As New Cl_Eleves
            eleves.ChargerElevesClasses(If(nom_classe = "", New List(Of String), New List(Of String) From {nom_classe}), If(connexion, base_eleve), Cl_Eleve.champ.AUCUN, Cl_Eleve.champ.AUCUN, Cl_Eleve.champ.AUCUN)
            Return eleves.Any(Function(e) (numero = "" OrElse e.numero = numero) AndAlso (nom = "" OrElse e.nom = nom) AndAlso IO.File.Exists(e.get_chemin_photo(type_photo, 1)))
        End Function
#End Region

#Region "Fichiers"
        Public Shared Sub creer_repertoire(ByVal chemin As String)
            If Not IO.Directory.Exists(chemin) Then
                IO.Directory.CreateDirectory(chemin)
            End If
        End Sub

        ''' <summary>
        ''' Ouvre un fichier ou une adresse web avec l'application par défaut du poste. Sous Linux, Process.Start
        ''' de Mono ne passe pas un document à xdg-open : on l'appelle directement, avec un chemin en /.
        ''' </summary>
        Public Shared Sub ouvrir_avec_application_par_defaut(ByVal chemin As String)
            If Environment.OSVersion.Platform = PlatformID.Unix Then
                Process.Start("xdg-open", """" & chemin.Replace("\", "/") & """")
            Else
                Process.Start(chemin)
            End If
        End Sub

        ''' <summary>
        ''' Suffixe du nom de fichier d'un type de photo
        ''' </summary>
        Public Shared Function get_nom_type_photo(ByVal type_photo As TypePhoto) As String
            Select Case type_photo
                Case TypePhoto.NORMALE
                    Return "_normale"
                Case TypePhoto.REDUITE
                    Return "_reduite"
                Case TypePhoto.MINIATURE
                    Return "_miniature"
                Case TypePhoto.EXTERNE
                    Return "_externe"
                Case Else
                    Return ""
            End Select
        End Function

        ''' <summary>
        ''' Index d'une photo d'après son nom de fichier [cle]-[index]_[type][extension]
        ''' </summary>
        Public Shared Function get_index_photo(ByVal nom_fichier As String) As Integer
            Dim debut As Integer = nom_fichier.LastIndexOf("-"c) + 1
            Dim fin As Integer = nom_fichier.IndexOf("_"c, debut)
            If debut = 0 OrElse fin < 0 Then
                Return -1
            End If
            Dim index As Integer = -1
            Integer.TryParse(nom_fichier.Substring(debut, fin - debut), index)
            Return index
        End Function

        ''' <summary>
        ''' Liste (FileInfo) des images d'un répertoire, et de ses sous-répertoires si recursif vaut True
        ''' </summary>
        Public Shared Function get_fichiers_images_dans_repertoire(ByVal repertoire As String, ByVal recursif As Boolean) As ArrayList
            Return New ArrayList(lister_images(repertoire, "*", recursif))
        End Function

        ''' <summary>
        ''' Liste (chemins complets) des images d'un répertoire dont le nom correspond au filtre
        ''' </summary>
        Public Shared Function get_fichiers_images_dans_repertoire_filtre(ByVal repertoire As String, ByVal filtre As String, ByVal recursif As Boolean) As ArrayList
            Return New ArrayList(lister_images(repertoire, filtre, recursif).Select(Function(fichier) fichier.FullName).ToList())
        End Function

        Private Shared Function lister_images(ByVal repertoire As String, ByVal filtre As String, ByVal recursif As Boolean) As List(Of IO.FileInfo)
            If Not IO.Directory.Exists(repertoire) Then
                Return New List(Of IO.FileInfo)
            End If
            Return New IO.DirectoryInfo(repertoire).GetFiles(filtre, If(recursif, IO.SearchOption.AllDirectories, IO.SearchOption.TopDirectoryOnly)).Where(Function(fichier) Array.IndexOf(extensions_images, fichier.Extension.ToLower()) >= 0).ToList()
        End Function

        ''' <summary>
        ''' Liste (chemins complets) des sous-répertoires d'un répertoire
        ''' </summary>
        Public Shared Function get_sous_repertoires_dans_repertoire(ByVal repertoire As String, ByVal recursif As Boolean) As ArrayList
            Dim repertoires As New ArrayList
            If IO.Directory.Exists(repertoire) Then
                repertoires.AddRange(IO.Directory.GetDirectories(repertoire, "*", If(recursif, IO.SearchOption.AllDirectories, IO.SearchOption.TopDirectoryOnly)))
            End If
            Return repertoires
        End Function

        ''' <summary>
        ''' Trie une liste de FileInfo
        ''' </summary>
        Public Shared Function trier_fichiers(ByVal fichiers As ArrayList, ByVal critere As CritereTri) As ArrayList
            Dim tries As List(Of IO.FileInfo) = fichiers.Cast(Of IO.FileInfo)().OrderBy(Function(f) f.Name, StringComparer.OrdinalIgnoreCase).ToList()
            Return New ArrayList(tries)
        End Function

        ''' <summary>
        ''' Indique si un fichier est encore ouvert par un autre programme (en cours d'écriture)
        ''' </summary>
        Public Shared Function EstFichierVerrouille(ByVal fichier As IO.FileInfo) As Boolean
            Try
                Using flux As IO.FileStream = fichier.Open(IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None)
                End Using
                Return False
            Catch ex As IO.IOException
                Return True
            End Try
        End Function

        ''' <summary>
        ''' Donne à un bouton ou une image l'image du répertoire des images qui porte son nom
        ''' (ou le nom donné)
        ''' </summary>
        Public Shared Sub init_image_bouton(ByVal controle As Control, ByVal nom_image As String)
            If nom_image = "" Then
                nom_image = controle.Name & ".png"
            End If
            Dim chemin As String = System.Windows.Forms.Application.StartupPath & repertoire_images & nom_image
            If Not IO.File.Exists(chemin) Then
                Return
            End If
            Dim image_bouton As Image = Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes(chemin)))
            If TypeOf controle Is PictureBox Then
                DirectCast(controle, PictureBox).Image = image_bouton
            Else
                controle.BackgroundImage = image_bouton
                controle.BackgroundImageLayout = ImageLayout.Zoom
            End If
        End Sub
#End Region

    End Class

End Namespace
