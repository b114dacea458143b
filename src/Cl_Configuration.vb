''' <summary>
''' Reads and writes the settings as KEY=VALUE lines. The constructor first clears langue, then
''' either creates the file with current values (first run) or loads it, and in both cases
''' leaves langue set.
''' </summary>
Public Class Cl_Configuration

#Region "Declaration des variables"
    ''' <summary>
    ''' Class name passed to affiche_erreur to locate errors.
    ''' </summary>
    Private Shared ReadOnly name As String = "Cl_Configuration"

#End Region

#Region "Procedures et fonctions"
    ''' <summary>
    ''' Constructeur
    ''' </summary>
    Sub New()

        ' Tout d'abord on reinitialise cette variable a chaque lancement 
        ' Car ca aurait pu etre fait dans Cl_Fonctions.creer_repertoire_temp()
        ' Mais si toutefois on supprime ce repertoire ca fait tout planter sur la création du repertoire temp 
        ' Donc pour reprendre le contrôle et ré-initialiser les versions de release, on le fait dans le constructeur de classe
        TrombinoCommun.Cl_Commun.langue = Nothing

        ' Si c'est la premiere execution (fichier de parametre n'existant pas)
        If Cl_Commun.chemin_fichier_configuration = "" Then
            ' Alors il faut le créer
            ' On le crée dans Environment.SpecialFolder.ApplicationData
            ' Lui meme dans un repertoire nommé comme dans titre_application
            Dim repertoire_configuration As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\" & TrombinoCommun.Cl_Commun.infos_application.titre_application

            ' The folder must exist before generer_fichier_configuration creates the file in
            ' it.
            If Not System.IO.Directory.Exists(repertoire_configuration) Then
                System.IO.Directory.CreateDirectory(repertoire_configuration)
            End If

            ' Guarantees the separator before the file name is appended.
            If Not repertoire_configuration.EndsWith("\") Then
                repertoire_configuration &= "\"
            End If

            ' On sauvegarde donc le chemin complet
            Cl_Commun.chemin_fichier_configuration = repertoire_configuration & Cl_Commun.nom_fichier_configuration
        End If

        ' Si le fichier n'existe pas
        If Not System.IO.File.Exists(Cl_Commun.chemin_fichier_configuration) Then
            ' C'est un nouveau lancement 

            ' On commence donc par créer le repertoire
            TrombinoCommun.Cl_Fonctions.creer_repertoire(TrombinoCommun.Cl_Commun.repertoire_travail)

            ' Au premier demarrage, on force à français
            TrombinoCommun.Cl_Commun.langue = New TrombinoCommun.Cl_Langue("francais", TrombinoCommun.Cl_Commun.infos_application.titre_application)

            ' On genere le fichier de configuration
            generer_fichier_configuration()
        Else
            ' Sinon alors on charge le fichier de configuration
            charger_configuration()

            ' On verifie que l'on a bien chargé une langue lors du chargement de la configuration
            ' (car si le fichier de configuration existe, cette version de release va foirer)
            ' Cette ligne a un intérêt lors du premier passage a cette version de release
            If IsNothing(TrombinoCommun.Cl_Commun.langue) Then
                ' Si la langue chargée est vide, alors pas le choix, on force à français
                TrombinoCommun.Cl_Commun.langue = New TrombinoCommun.Cl_Langue("francais", TrombinoCommun.Cl_Commun.infos_application.titre_application)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Procedure de chargement de la configuration
    ''' </summary>
    Private Sub charger_configuration()

        ' Any exception ends the read. Keys already processed keep their new values and the
        ' others keep their current ones.
        Try
            ' Ouverture du fichier INI
            Dim fichier As System.IO.StreamReader = System.IO.File.OpenText(Cl_Commun.chemin_fichier_configuration)

            ' Lecture du fichier ligne par ligne
            Dim donnees As String = fichier.ReadLine()

            Dim cle As String
            Dim valeur As String

            While Not donnees Is Nothing

                ' On verifie qu'il y a un = et s'il y a une cle d'au moins 2 caracteres
                Dim position_equal As Integer = donnees.IndexOf("=")

                ' IndexOf returns -1 when there is no "=", so such lines are skipped, as are
                ' keys of 0 or 1 character. For example, "AB=1" has its "=" at 2 and is read,
                ' while "A=1" is not. The value is everything after the first "=", so it may
                ' itself contain "=".
                If position_equal > 1 Then

                    ' Extraction de la cle
                    cle = donnees.Substring(0, position_equal)

                    ' Extraction de la valeur
                    valeur = donnees.Substring(position_equal + 1)

                    ' On gere les differentes cles dans un simple switch
                    Select Case cle

                        ' The folder from the file is used only if it exists. Otherwise the
                        ' current repertoire_travail is created and kept, and any error falls
                        ' back to the same.
                        Case "REPERTOIRE_TRAVAIL"

                            Try
                                ' Si le chemin du fichier existe
                                If System.IO.Directory.Exists(valeur) Then

                                    ' Alors on verifie que le repertoire n'est pas en lecture seule
                                    Dim repertoire As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(valeur)
                                    Dim attributes As System.IO.FileSystemInfo() = repertoire.GetFileSystemInfos()

                                    If Not attributes.IsReadOnly Then
                                        TrombinoCommun.Cl_Commun.repertoire_travail = valeur
                                    Else
                                        TrombinoCommun.Cl_Fonctions.creer_repertoire(TrombinoCommun.Cl_Commun.repertoire_travail)
                                    End If

                                Else
                                    ' sinon on crée le repertoire par defaut (d'ou cette modification dans cette classe de configuration)
                                    TrombinoCommun.Cl_Fonctions.creer_repertoire(TrombinoCommun.Cl_Commun.repertoire_travail)
                                End If

                                ' Sauvegarde du repertoire travail pour eviter de le recuperer a chaque fois
                                If Not TrombinoCommun.Cl_Commun.repertoire_travail.EndsWith("\") Then
                                    ' This runs after either branch, so the path always ends
                                    ' with "\" and file names can be appended directly.
                                    TrombinoCommun.Cl_Commun.repertoire_travail &= "\"
                                End If

                            Catch ex As Exception
                                TrombinoCommun.Cl_Fonctions.creer_repertoire(TrombinoCommun.Cl_Commun.repertoire_travail)
                            End Try

                        ' The language is loaded only when StartupPath holds valeur plus
                        ' extension_langues. Otherwise langue keeps its value, and the
                        ' constructor replaces it with French if it is still Nothing. Errors
                        ' are swallowed so the remaining keys are still read.
                        Case "LANGUE"
                            Try
                                ' Cas particulier : default est un nouveau nom de langue (designation de la langue d'origine)
                                If valeur = "defaut" Then
                                    valeur = "francais"
                                End If

                                ' Si le fichier de langue existe, il faut le charger
                                If System.IO.File.Exists(System.Windows.Forms.Application.StartupPath & "\" & valeur & TrombinoCommun.Cl_Commun.extension_langues) Then
                                    TrombinoCommun.Cl_Commun.langue = New TrombinoCommun.Cl_Langue(valeur, TrombinoCommun.Cl_Commun.infos_application.titre_application)
                                End If
                            Catch ex As Exception
                            End Try

                        ' transforme_booleen_inverse reads back what transforme_booleen writes
                        ' in generer_fichier_configuration.
                        Case "DEFILEMENT_AUTO"
                            ' Dans le mode de stockage, c'est un booleen, donc il faut le tranformer
                            Cl_Commun.defilement_auto = TrombinoCommun.Cl_Fonctions.transforme_booleen_inverse(valeur)

                        ' Non-numeric or out-of-range values are ignored and the current value
                        ' stays. CInt rounds, so "10.4" passes and is stored as 10.
                        Case "TEMPS_DEFILEMENT_AUTO"
                            If IsNumeric(valeur) Then
                                If CInt(valeur) >= 0 And CInt(valeur) <= 10 Then
                                    Cl_Commun.temps_defilement_auto = CInt(valeur)
                                End If
                            End If

                        ' Kept between 1 and 100; other values leave the current setting.
                        Case "QUALITE_PHOTO"
                            If IsNumeric(valeur) Then
                                If CInt(valeur) >= 1 And CInt(valeur) <= 100 Then
                                    Cl_Commun.qualite_photo = CInt(valeur)
                                End If
                            End If

                        ' Kept between 1 and 100; other values leave the current setting.
                        Case "QUALITE_PHOTO_REDUITE"
                            If IsNumeric(valeur) Then
                                If CInt(valeur) >= 1 And CInt(valeur) <= 100 Then
                                    Cl_Commun.qualite_photo_reduit = CInt(valeur)
                                End If
                            End If

                        ' Only 90 and -90 are accepted; 0, 180 or any other angle leaves the
                        ' current value.
                        Case "ROTATION_PHOTO"
                            If IsNumeric(valeur) Then
                                If CInt(valeur) = 90 Or CInt(valeur) = -90 Then
                                    Cl_Commun.rotation_photo = CInt(valeur)
                                End If
                            End If


                        ' Between 1 and 5; otherwise the current value stays.
                        Case "NB_ELEVES_PRECEDENTS"
                            If IsNumeric(valeur) Then
                                If CInt(valeur) >= 1 And CInt(valeur) <= 5 Then
                                    Cl_Commun.nb_eleves_precedents = CInt(valeur)
                                End If
                            End If


                        ' Between 1 and 5; otherwise the current value stays.
                        Case "NB_ELEVES_SUIVANTS"
                            If IsNumeric(valeur) Then
                                If CInt(valeur) >= 1 And CInt(valeur) <= 5 Then
                                    Cl_Commun.nb_eleves_suivants = CInt(valeur)
                                End If
                            End If

                        Case "MISE_A_JOUR_AUTO"
                            ' Dans le mode de stockage, c'est un booleen, donc il faut le tranformer
                            TrombinoCommun.Cl_Commun.mise_a_jour_auto = TrombinoCommun.Cl_Fonctions.transforme_booleen_inverse(valeur)

                        Case "SUPPRIMER_PHOTO_COMPLEMENT"
                            Cl_Commun.supprimer_photos_complement = TrombinoCommun.Cl_Fonctions.transforme_booleen_inverse(valeur)


                        ' The bound test rounds to Integer, but the Single is what gets
                        ' stored. So anything strictly between -1.5 and 1.5 passes: "1.4"
                        ' rounds to 1 and is stored as 1.4, while "1.5" rounds to 2 and is
                        ' ignored.
                        Case "LUMINOSITE"
                            If IsNumeric(valeur) Then
                                If CInt(valeur) >= -1 And CInt(valeur) <= 1 Then
                                    Cl_Commun.luminosite_photos = CSng(valeur)
                                End If
                            End If

                        Case "IMPRESSION_PORTRAIT"
                            Cl_Commun.impression_portrait = TrombinoCommun.Cl_Fonctions.transforme_booleen_inverse(valeur)


                        ' Between 1 and 10; otherwise the current value stays.
                        Case "NB_PHOTOS_PAR_ELEVE"
                            If IsNumeric(valeur) Then
                                If CInt(valeur) >= 1 And CInt(valeur) <= 10 Then
                                    Cl_Commun.nb_photos_par_eleve = CInt(valeur)
                                End If
                            End If


                        ' Must be exactly one character; an empty or longer value keeps the
                        ' current separator.
                        Case "SEPARATEUR_CSV"
                            If valeur.Length = 1 Then
                                TrombinoCommun.Cl_Commun.separateur_csv = valeur
                            End If

                        ' Only "1" changes the flag. "0" or any other value leaves it as it
                        ' was, so a "0" line never switches it off.
                        Case "SUPPRIMER_AUTRES_PHOTOS_QUE_CHOIX"
                            If IsNumeric(valeur) Then
                                If valeur = "1" Then
                                    Cl_Commun.supprimer_autres_photos_que_choix = True
                                End If
                            End If


                        ' Same rule: only "1" sets the flag, other values leave it unchanged.
                        Case "SON_QUAND_CHANGE_ELEVE_AUTO"
                            If IsNumeric(valeur) Then
                                If valeur = "1" Then
                                    Cl_Commun.jouer_son_quand_change_eleve_auto = True
                                End If
                            End If

                        ' A new list replaces the previous one. Names are joined with "|" on
                        ' write, so a name containing "|" comes back as two, and an empty
                        ' value gives a list with one empty string.
                        Case "EXPORT_FORMATS_PERSONNALISES"
                            TrombinoCommun.Cl_Commun.export_formats_personnalises = New List(Of String)
                            TrombinoCommun.Cl_Commun.export_formats_personnalises.AddRange(valeur.Split("|"))

                        ' Same rule: only "1" sets the flag, other values leave it unchanged.
                        Case "AFFICHER_HISTOGRAMME"
                            If IsNumeric(valeur) Then
                                If valeur = "1" Then
                                    Cl_Commun.afficher_histogramme = True
                                End If
                            End If


                    End Select

                End If

                ' Lecture ligne suivante
                donnees = fichier.ReadLine()

            End While

            fichier.Close()

        Catch ex As Exception

            ' The constructor has just reset langue to Nothing, and only a LANGUE line sets it
            ' again. So the message falls back to the fixed French text when no language or no
            ' translation is available yet.
            If TrombinoCommun.Cl_Commun.langue Is Nothing OrElse TrombinoCommun.Cl_Commun.langue.get_texte("erreurChargementParametrage") = "" Then
                TrombinoCommun.Cl_Fonctions.affiche_erreur("Erreur du chargement du parametrage. Veuillez fermer et ré-ouvrir le logiciel. Si le problème persiste, supprimez le fichier " & Cl_Commun.chemin_fichier_configuration, ex.Message, "charger_configuration", name, True)
            Else
                TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurChargementParametrage") & " " & Cl_Commun.chemin_fichier_configuration, ex.Message, "charger_configuration", name, True)
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Procedure d'ecriture du fichier de configuration
    ''' </summary>
    Public Shared Sub generer_fichier_configuration()

        ' The file is rewritten in full. A key missing here is absent on the next load, and
        ' its setting keeps its startup value. Each key must match a Case in
        ' charger_configuration.
        Try
            ' Creation du fichier
            Dim fichier As System.IO.StreamWriter = System.IO.File.CreateText(Cl_Commun.chemin_fichier_configuration)

            ' Ecriture des donnees
            fichier.WriteLine("REPERTOIRE_TRAVAIL=" & TrombinoCommun.Cl_Commun.repertoire_travail)
            fichier.WriteLine("DEFILEMENT_AUTO=" & CStr(TrombinoCommun.Cl_Fonctions.transforme_booleen(Cl_Commun.defilement_auto)))
            fichier.WriteLine("TEMPS_DEFILEMENT_AUTO=" & CStr(Cl_Commun.temps_defilement_auto))
            fichier.WriteLine("QUALITE_PHOTO=" & CStr(Cl_Commun.qualite_photo))
            fichier.WriteLine("QUALITE_PHOTO_REDUITE=" & CStr(Cl_Commun.qualite_photo_reduit))
            fichier.WriteLine("ROTATION_PHOTO=" & CStr(Cl_Commun.rotation_photo))
            fichier.WriteLine("NB_ELEVES_PRECEDENTS=" & CStr(Cl_Commun.nb_eleves_precedents))
            fichier.WriteLine("NB_ELEVES_SUIVANTS=" & CStr(Cl_Commun.nb_eleves_suivants))
            fichier.WriteLine("MISE_A_JOUR_AUTO=" & CStr(TrombinoCommun.Cl_Fonctions.transforme_booleen(TrombinoCommun.Cl_Commun.mise_a_jour_auto)))

            fichier.WriteLine("LANGUE=" & TrombinoCommun.Cl_Langue.code)

            fichier.WriteLine("SUPPRIMER_PHOTO_COMPLEMENT=" & CStr(TrombinoCommun.Cl_Fonctions.transforme_booleen(Cl_Commun.supprimer_photos_complement)))
            ' CStr uses the current culture, as do IsNumeric and CSng when reading, so the
            ' decimal separator matches only under the same culture.
            fichier.WriteLine("LUMINOSITE=" & CStr(Cl_Commun.luminosite_photos))
            fichier.WriteLine("IMPRESSION_PORTRAIT=" & CStr(TrombinoCommun.Cl_Fonctions.transforme_booleen(Cl_Commun.impression_portrait)))
            fichier.WriteLine("NB_PHOTOS_PAR_ELEVE=" & CStr(Cl_Commun.nb_photos_par_eleve))
            fichier.WriteLine("SEPARATEUR_CSV=" & TrombinoCommun.Cl_Commun.separateur_csv)
            ' Written as "1" or "0" to match the "1" test when reading.
            fichier.WriteLine("SUPPRIMER_AUTRES_PHOTOS_QUE_CHOIX=" & CStr(IIf(Cl_Commun.supprimer_autres_photos_que_choix, "1", "0")))
            fichier.WriteLine("SON_QUAND_CHANGE_ELEVE_AUTO=" & CStr(IIf(Cl_Commun.jouer_son_quand_change_eleve_auto, "1", "0")))

            ' export_formats_personnalises must not be Nothing here.
            fichier.WriteLine("EXPORT_FORMATS_PERSONNALISES=" & String.Join("|", TrombinoCommun.Cl_Commun.export_formats_personnalises.ToArray()))

            fichier.WriteLine("AFFICHER_HISTOGRAMME=" & CStr(IIf(Cl_Commun.afficher_histogramme, "1", "0")))

            ' Fermeture du fichier
            fichier.Close()

        Catch ex As Exception
            ' There is no fallback text here, so langue must already be set; on first run the
            ' constructor sets it before calling.
            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurEcritureConfiguration") & " " & Cl_Commun.chemin_fichier_configuration, ex.Message, "generer_fichier_configuration", name, True)
        End Try

    End Sub

#End Region



End Class
