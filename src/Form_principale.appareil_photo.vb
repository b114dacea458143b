Imports TrombinoCommun

Partial Public Class Form_principale
    Inherits TrombinoCommun.Form_principale

#Region "appareil photo"

    ''' <summary>
    ''' Ferme la connexion à l'appareil photo (MTP ou WIA)
    ''' </summary>
    Private Sub fermer_connexion_appareil(ByVal afficher_etat As Boolean)
        Try
            'appareil MTP
            If Cl_Commun.wpd_command IsNot Nothing Then
                RemoveHandler Cl_Commun.wpd_command.MtpEvent, AddressOf callback_appareil_photo_wpd
                Cl_Commun.wpd_command.Close()
                Cl_Commun.wpd_command = Nothing
            End If
            'appareil WIA
            If Cl_Commun.handle_appareil_photo IsNot Nothing Then
                wiaManager.UnregisterEvent(WIA.EventID.wiaEventItemCreated, Cl_Commun.handle_appareil_photo.DeviceID)
                Cl_Commun.handle_appareil_photo = Nothing
            End If
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurFermetureConnectionAppareil"), ex.Message, "fermer_connexion_appareil", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Pré-détection : liste les périphériques branchés puis lance la détection
    ''' </summary>
    Private Sub pre_detecter_appareil_delegate()
        Try
            'pre_detecter_appareil a vidé le répertoire surveillé : on arrête sa surveillance
            If Cl_Commun.thread_chemin_appareil_photo IsNot Nothing Then Cl_Commun.thread_chemin_appareil_photo.Abort()
            listePeripheriques = New Peripheriques()
            detecter_appareil()
        Catch ex As Exception
            afficher_erreur_connection_appareil()
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurDetectionAppareilPhotos"), ex.Message, "pre_detecter_appareil_delegate", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Détection automatique : connexion au premier périphérique MTP, sinon au premier appareil WIA
    ''' </summary>
    Private Sub detecter_appareil_delegate()
        Try
            If listePeripheriques.connecter() Then
                'appareil MTP : ses événements arrivent dans callback_appareil_photo_wpd
                AddHandler Cl_Commun.wpd_command.MtpEvent, AddressOf callback_appareil_photo_wpd
                Cl_Commun.thread_test_connexion_wpd = New Threading.Thread(AddressOf tester_connexion_wpd_active) With {.IsBackground = True}
                Cl_Commun.thread_test_connexion_wpd.Start()
            Else
                'appareil WIA : ses nouvelles photos arrivent dans wiaManager_OnEvent
                For Each infos_appareil As WIA.DeviceInfo In wiaManager.DeviceInfos
                    Cl_Commun.handle_appareil_photo = infos_appareil.Connect()
                    wiaManager.RegisterEvent(WIA.EventID.wiaEventItemCreated, infos_appareil.DeviceID)
                    Exit For
                Next
            End If
            If listePeripheriques.APeripheriqueConnecte() Or Cl_Commun.handle_appareil_photo IsNot Nothing Then
                btn_appareil.Text = Cl_Commun.langue.get_texte("appareilConnecte")
                btn_appareil.BackColor = Cl_Commun.couleur_detection_ok
            Else
                afficher_erreur_connection_appareil()
            End If
            selectionner_liste_eleves()
        Catch ex As Exception
            afficher_erreur_connection_appareil()
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurDetectionAppareilPhotos"), ex.Message, "detecter_appareil_delegate", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Nouvelle photo sur l'appareil WIA : elle est recopiée en arrière-plan pour l'élève sélectionné
    ''' </summary>
    Private Sub wiaManager_OnEvent(ByVal EventID As String, ByVal DeviceID As String, ByVal ItemID As String) Handles wiaManager.OnEvent
        Try
            If EventID = WIA.EventID.wiaEventItemCreated And Cl_Commun.handle_appareil_photo IsNot Nothing And TrombinoCommun.Cl_Commun.base_eleve IsNot Nothing Then
                If TrombinoCommun.Cl_Commun.infos_application.est_demo And Cl_Commun.nb_photos_prises >= Cl_Commun.nb_photos_prises_max Then
                    Cl_Fonctions.affiche_information(TrombinoCommun.Cl_Commun.langue.get_texte("versionDeDemoDe") & " " & TrombinoCommun.Cl_Commun.infos_application.titre_application & " " & TrombinoCommun.Cl_Commun.langue.get_texte("nePermetPasPlusDe") & " " & CStr(Cl_Commun.nb_photos_prises_max) & " " & TrombinoCommun.Cl_Commun.langue.get_texte("photos"), "wiaManager_OnEvent", Me.Name)
                Else
                    'comme avec MTP : l'élève qui a déjà toutes ses photos ne reçoit la nouvelle que si l'on remplace la dernière
                    Dim eleve As Cl_Eleve = get_eleve_selectionne()
                    Dim reponse As Integer = MsgBoxResult.Yes
                    If eleve.photo_existe(Cl_Commun.nb_photos_par_eleve, TrombinoCommun.Cl_Commun.TypePhoto.grand) Then
                        reponse = MsgBox(TrombinoCommun.Cl_Commun.langue.get_texte("attentionEleveADejaPhoto"), MsgBoxStyle.YesNo, TrombinoCommun.Cl_Commun.langue.get_texte("photoExistante"))
                        If reponse = MsgBoxResult.Yes Then supprimer_photo_eleve_thread(Cl_Commun.nb_photos_par_eleve, False)
                    End If
                    If reponse = MsgBoxResult.Yes Then
                        Dim recopier_photo As New delegate_type_recopier_photo(AddressOf recopier_photo_delegate_asynchrone)
                        recopier_photo.BeginInvoke(Cl_Commun.handle_appareil_photo.GetItem(ItemID), eleve, Sub(resultat) recopier_photo_wia_callback(resultat, eleve), recopier_photo)
                        Cl_Commun.nb_photos_prises = Cl_Commun.nb_photos_prises + 1
                    End If
                End If
            End If
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurCapturePhoto"), ex.Message, "wiaManager_OnEvent", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Fin de la copie d'une photo WIA (hors du fil de la fenêtre) : comme avec MTP, les onglets de la classe sont mis à jour
    ''' puis le défilement automatique passe à l'élève suivant
    ''' </summary>
    Private Sub recopier_photo_wia_callback(ByVal result As System.IAsyncResult, ByVal eleve As Cl_Eleve)
        Try
            recopier_photo_callback(result)
            Me.Invoke(New delegate_type_rechercher_classe_finie(AddressOf rechercher_classe_commencee), New Object() {eleve.classe, True})
            Me.Invoke(New delegate_type_rechercher_classe_finie(AddressOf rechercher_classe_finie), New Object() {eleve.classe, True})
            faire_defilement_auto()
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurFinCopiePhoto"), ex.Message, "recopier_photo_wia_callback", Me.Name, True)
        End Try
    End Sub

#End Region

End Class
