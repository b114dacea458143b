Imports System.Data.OleDb
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Management

Imports TrombinoCommun

Partial Public Class Form_principale
    Inherits TrombinoCommun.Form_principale

    Private Sub lister_eleves_homonymes()
        Try
            Dim liste_eleves As New TrombinoCommun.Cl_Eleves

            liste_eleves.ChargerElevesHomonymes(TrombinoCommun.Cl_Commun.base_eleve, TrombinoCommun.Cl_Eleve.champ.nom, TrombinoCommun.Cl_Eleve.champ.prenom, TrombinoCommun.Cl_Eleve.champ.classe, TrombinoCommun.Cl_Eleve.champ.AUCUN)
            If liste_eleves.Count = 0 Then
                TrombinoCommun.Cl_Fonctions.affiche_information(TrombinoCommun.Cl_Commun.langue.get_texte("erreurAucunEleveHomonyme"), "lister_eleves_homonymes", Me.Name)
                Exit Sub
            End If

            Dim xmlstring As String
            xmlstring = "<document>"

            Dim titre As String = TrombinoCommun.Cl_Commun.langue.get_texte("titreHomonymes")
            Dim compteur As Integer = 0
            Dim compteur_page As Integer = 63
            Dim taille_hauteur_ligne As Integer = 15
            Dim nb_pages As Integer = 1
            Dim largeur_page As Integer = TrombinoCommun.Cl_Fonctions.get_nombre_pixels(TrombinoCommun.Cl_Commun.largeur_page_A4_mm)
            Dim hauteur_page As Integer = TrombinoCommun.Cl_Fonctions.get_nombre_pixels(TrombinoCommun.Cl_Commun.hauteur_page_A4_mm)
            Dim hauteur_ligne As Integer = 35 + TrombinoCommun.Cl_Commun.taille_polices_listes
            Dim hauteur_ligne_saut As Integer = 30 + TrombinoCommun.Cl_Commun.taille_polices_listes
            Dim largeur_photo As Integer = 600
            Dim largeur_numero As Integer = 90
            Dim largeur_nom As Integer = 180
            Dim largeur_prenom As Integer = 180
            Dim largeur_classe As Integer = 150

            Dim requete As String
            Dim data_reader As OleDbDataReader

            requete = "select libelle, ville, annee_scolaire from infos_etablissement;"

            data_reader = TrombinoCommun.Cl_Fonctions.ExecuterSQLRetour(TrombinoCommun.Cl_Commun.base_eleve, requete, False)

            Dim chaine_header_footer As String = ""

            If data_reader.Read() Then
                chaine_header_footer = "<table width=""" & largeur_page & """ height=""" & hauteur_ligne_saut & """ halign=""center"" valign=""bottom"">"

                chaine_header_footer = chaine_header_footer & "<tr><td>"
                chaine_header_footer = chaine_header_footer & "<font family=""" & TrombinoCommun.Cl_Commun.police_listes & """ size=""" & Cl_Fonctions.get_taille_police(8, Cl_Commun.taille_polices_listes) & """>" & IIf(data_reader("libelle").Equals(DBNull.Value), "", data_reader("libelle").ToString) & " - " & IIf(data_reader("ville").Equals(DBNull.Value), "", data_reader("ville").ToString) & "</font>"
                chaine_header_footer = chaine_header_footer & "<font family=""" & TrombinoCommun.Cl_Commun.police_listes & """ size=""" & Cl_Fonctions.get_taille_police(8, Cl_Commun.taille_polices_listes) & """>" & TrombinoCommun.Cl_Commun.langue.get_texte("anneeScolaire") & " " & IIf(data_reader("annee_scolaire").Equals(DBNull.Value), "", data_reader("annee_scolaire").ToString) & "</font>"
                chaine_header_footer = chaine_header_footer & "</td></tr></table>"
            End If
            data_reader.Close()

            xmlstring = xmlstring & "<page>"

            xmlstring = xmlstring & "<table halign=""center"" valign=""top"">"
            xmlstring = xmlstring & "<tr height=""" & hauteur_ligne & """><td width=""" & largeur_page & """ valign=""top"" halign=""center""><font font-style=""italic"" family=""" & TrombinoCommun.Cl_Commun.police_listes & """ size=""" & Cl_Fonctions.get_taille_police(14, Cl_Commun.taille_polices_listes) & """>" & titre & "</font>"
            xmlstring = xmlstring & "</td></tr>"
            xmlstring = xmlstring & "<tr>"
            xmlstring = xmlstring & "<td valign=""middle"" width=""" & largeur_numero & """ height=""20"" border-width=""1""><font font-style=""bold""> Numero</font></td>"
            xmlstring = xmlstring & "<td valign=""middle"" width=""" & largeur_nom & """ border-width=""1""><font font-style=""bold""> Nom</font></td>"
            xmlstring = xmlstring & "<td valign=""middle"" width=""" & largeur_prenom & """ border-width=""1""><font font-style=""bold""> Prenom</font></td>"
            xmlstring = xmlstring & "<td valign=""middle"" width=""" & largeur_classe & """ border-width=""1""><font font-style=""bold""> Classe</font></td>"
            xmlstring = xmlstring & "</tr>"

            For Each eleve In liste_eleves

                xmlstring = xmlstring & "<tr>"

                Dim bordure_bas As String

                If compteur = liste_eleves.Count - 1 Or (compteur + 1) Mod compteur_page = 0 Then
                    bordure_bas = "border-bottom-width=""1"""
                Else
                    bordure_bas = "border-bottom-width=""0"""
                End If

                xmlstring = xmlstring & "<td width=""" & largeur_numero & """ " & bordure_bas & " border-left-width=""1"" valign=""middle"" border-width=""0"" height=""" & taille_hauteur_ligne & """><font family=""" & TrombinoCommun.Cl_Commun.police_listes & """ size=""" & Cl_Fonctions.get_taille_police(8, Cl_Commun.taille_polices_listes) & """> " & eleve.numero & "</font></td>"
                xmlstring = xmlstring & "<td width=""" & largeur_nom & """ " & bordure_bas & " border-left-width=""1"" valign=""middle"" border-width=""0""><font family=""" & TrombinoCommun.Cl_Commun.police_listes & """ size=""" & Cl_Fonctions.get_taille_police(8, Cl_Commun.taille_polices_listes) & """> " & eleve.nom & "</font></td>"
                xmlstring = xmlstring & "<td width=""" & largeur_prenom & """ " & bordure_bas & " border-left-width=""1"" valign=""middle"" border-width=""0""><font family=""" & TrombinoCommun.Cl_Commun.police_listes & """ size=""" & Cl_Fonctions.get_taille_police(8, Cl_Commun.taille_polices_listes) & """> " & eleve.prenom & "</font></td>"
                xmlstring = xmlstring & "<td width=""" & largeur_classe & """ " & bordure_bas & " border-left-width=""1"" border-right-width=""1"" valign=""middle"" border-width=""0""><font family=""" & TrombinoCommun.Cl_Commun.police_listes & """ size=""" & Cl_Fonctions.get_taille_police(8, Cl_Commun.taille_polices_listes) & """> " & eleve.classe & "</font></td>"

                xmlstring = xmlstring & "</tr>"

                If (compteur + 1) Mod compteur_page = 0 Then
                    'ajout footer et header 
                    xmlstring = xmlstring & "</table>"

                    xmlstring = xmlstring & chaine_header_footer

                    If TrombinoCommun.Cl_Commun.infos_application.est_demo Then
                        If Not File.Exists(Cl_Commun.nom_image_pour_listes) Then
                            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("impossibleAfficherListe") & " " & Cl_Commun.nom_image_pour_listes & " " & TrombinoCommun.Cl_Commun.langue.get_texte("estNecessaire") & " " & TrombinoCommun.Cl_Commun.infos_application.titre_application & ".", "", "afficher_liste_complete_thread", Me.Name, True)
                            Exit Sub
                        Else
                            xmlstring = xmlstring & "<img height=""" & "1100" & """ width=""" & "650" & """ src=""" & Cl_Commun.nom_image_pour_listes & """/>"
                        End If
                    End If

                    xmlstring = xmlstring & "</page>"

                End If

                compteur = compteur + 1
                compteur_page = compteur_page + 1

            Next

            If Not xmlstring.EndsWith("</page>") Then
                xmlstring = xmlstring & "</table>"
                xmlstring = xmlstring & chaine_header_footer

                If TrombinoCommun.Cl_Commun.infos_application.est_demo Then
                    If Not File.Exists(Cl_Commun.nom_image_pour_listes) Then
                        TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("impossibleAfficherListe") & " " & Cl_Commun.nom_image_pour_listes & " " & TrombinoCommun.Cl_Commun.langue.get_texte("estNecessaire") & " " & TrombinoCommun.Cl_Commun.infos_application.titre_application & ".", "", "afficher_liste_complete_thread", Me.Name, True)
                        Exit Sub
                    Else
                        xmlstring = xmlstring & "<img height=""" & "1100" & """ width=""" & "650" & """ src=""" & Cl_Commun.nom_image_pour_listes & """/>"
                    End If
                End If

                xmlstring = xmlstring & "</page>"
            End If

            xmlstring = xmlstring & "</document>"
            Dim rapport_xml As New XMLReport(xmlstring, False, 0, 0)

        Catch ex As Exception
            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurListeHomonymesEleve"), ex.Message, "lister_eleves_homonyes", Me.Name, True)
        End Try
    End Sub

    Private Sub exporter_liste_eleves()
        Try
            If TrombinoCommun.Cl_Commun.base_eleve Is Nothing Then
                TrombinoCommun.Cl_Fonctions.affiche_information(TrombinoCommun.Cl_Commun.langue.get_texte("aucuneBDDEleveSelectionnee"), "exporter_liste_eleves", Me.Name)
                Exit Sub
            End If

            Dim f = New TrombinoCommun.Form_exporter_eleves(Me, TrombinoCommun.Cl_Commun.infos_application)
            f.ShowDialog()
        Catch ex As Exception
            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurExporterListeEleve"), ex.Message, "exporter_liste_eleves", Me.Name, True)
        End Try
    End Sub

    Private Sub rechercher_eleve()
        Try
            If TrombinoCommun.Cl_Commun.base_eleve Is Nothing Then
                TrombinoCommun.Cl_Fonctions.affiche_information(TrombinoCommun.Cl_Commun.langue.get_texte("aucuneBDDEleveSelectionnee"), "", "rechercher_eleve")
                Exit Sub
            End If
            Dim f As New TrombinoCommun.Form_rechercher(Me)
            f.ShowDialog()
        Catch ex As Exception
            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurOuvertureFenetre") & " """ & TrombinoCommun.Cl_Commun.langue.get_texte("titreRechercher") & """. " & TrombinoCommun.Cl_Commun.langue.get_texte("veuillezRecommencer"), ex.Message, "rechercher_eleve", Me.Name, True)
        End Try
    End Sub

    Private Sub ouvrir_informations_etablissement()
        Try
            If TrombinoCommun.Cl_Commun.base_eleve Is Nothing Then
                TrombinoCommun.Cl_Fonctions.affiche_information(TrombinoCommun.Cl_Commun.langue.get_texte("aucuneBDDEleveSelectionnee"), "", "rechercher_eleve")
                Exit Sub
            End If
            Dim f As New TrombinoCommun.Form_etablissement
            f.ShowDialog()
        Catch ex As Exception
            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurOuvertureFenetre") & " """ & TrombinoCommun.Cl_Commun.langue.get_texte("informationsEtablissement") & """. " & TrombinoCommun.Cl_Commun.langue.get_texte("veuillezRecommencer"), ex.Message, "afficher_informations_etablissement", Me.Name, True)
        End Try
    End Sub

    Private Sub imprimer_liste_classe()
        Dim xmlstring As String = "<document>"

        Try
            If TrombinoCommun.Cl_Commun.base_eleve Is Nothing Then
                TrombinoCommun.Cl_Fonctions.affiche_information(TrombinoCommun.Cl_Commun.langue.get_texte("aucuneBDDEleveSelectionnee"), "", "imprimer_classe")
                Exit Sub
            End If

            Dim liste_eleves As New TrombinoCommun.Cl_Eleves
            Dim liste_eleves_classe_accueil As New TrombinoCommun.Cl_Eleves
            Dim compteur As Integer = 1
            Dim page_courante As Integer = 1
            Dim largeur_page As Integer = TrombinoCommun.Cl_Fonctions.get_nombre_pixels(TrombinoCommun.Cl_Commun.hauteur_page_A4_mm)
            Dim hauteur_page As Integer = TrombinoCommun.Cl_Fonctions.get_nombre_pixels(TrombinoCommun.Cl_Commun.largeur_page_A4_mm)
            Dim compteur_max_eleves As Integer = 35
            If Not TrombinoCommun.Cl_Commun.impression_portrait Then
                hauteur_page = TrombinoCommun.Cl_Fonctions.get_nombre_pixels(TrombinoCommun.Cl_Commun.hauteur_page_A4_mm)
                largeur_page = TrombinoCommun.Cl_Fonctions.get_nombre_pixels(TrombinoCommun.Cl_Commun.largeur_page_A4_mm)
                compteur_max_eleves = 35
            End If
            Dim taille_hauteur_ligne As Integer = 25

            liste_eleves.ChargerElevesClasses(New List(Of String), TrombinoCommun.Cl_Commun.base_eleve, TrombinoCommun.Cl_Eleve.champ.classe, TrombinoCommun.Cl_Eleve.champ.nom, TrombinoCommun.Cl_Eleve.champ.prenom, TrombinoCommun.Cl_Eleve.champ.AUCUN)

            Dim classe_en_cours As String = ""
            Dim numero_page_classe As Integer = 1
            For Each eleve In liste_eleves

                If classe_en_cours <> eleve.classe Or compteur > compteur_max_eleves Then

                    If numero_page_classe <> 1 Then
                        xmlstring = xmlstring & "</table>"

                        xmlstring = xmlstring & "<table valign=""bottom"" halign=""right"">"
                        xmlstring = xmlstring & "<tr>"
                        xmlstring = xmlstring & "<td border-width=""1"">"
                        xmlstring = xmlstring & "<font>" & TrombinoCommun.Cl_Commun.langue.get_texte("page") & " " & numero_page_classe - 1 & "</font>"
                        xmlstring = xmlstring & "</td>"
                        xmlstring = xmlstring & "</tr>"
                        xmlstring = xmlstring & "</table>"

                        If TrombinoCommun.Cl_Commun.infos_application.est_demo Then
                            If Not File.Exists(Cl_Commun.nom_image_pour_listes) Then
                                TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("impossibleAfficherListe") & " " & Cl_Commun.nom_image_pour_listes & " " & TrombinoCommun.Cl_Commun.langue.get_texte("estNecessaire") & " " & TrombinoCommun.Cl_Commun.infos_application.titre_application & ".", "", "imprimer_classe", Me.Name, True)
                                Exit Sub
                            Else
                                xmlstring = xmlstring & "<img height=""" & "1100" & """ width=""" & "650" & """ src=""" & Cl_Commun.nom_image_pour_listes & """/>"
                            End If
                        End If

                        xmlstring = xmlstring & "</page>"

                    End If

                    xmlstring = xmlstring & "<page>"

                    xmlstring = xmlstring & "<table height=""10%"" width=""100%"" valign=""top"">"
                    xmlstring = xmlstring & "<tr>"
                    xmlstring = xmlstring & "<td height=""50"" valign=""top"" halign=""center"">"
                    xmlstring = xmlstring & "<font size=""14"">" & TrombinoCommun.Cl_Commun.langue.get_texte("listeElevesTri") & "</font>"
                    xmlstring = xmlstring & "</td>"
                    xmlstring = xmlstring & "</tr>"

                    liste_eleves_classe_accueil.ChargerElevesClasse(eleve.classe, TrombinoCommun.Cl_Commun.base_eleve, TrombinoCommun.Cl_Eleve.champ.AUCUN, TrombinoCommun.Cl_Eleve.champ.AUCUN, TrombinoCommun.Cl_Eleve.champ.AUCUN, TrombinoCommun.Cl_Eleve.champ.AUCUN)
                    Dim nb_eleves_classe As Integer = liste_eleves_classe_accueil.Count

                    xmlstring = xmlstring & "<tr><td height=""" & taille_hauteur_ligne.ToString & """>"
                    Dim chaine_eleves As String = ""
                    chaine_eleves = " (" & nb_eleves_classe & " " & TrombinoCommun.Cl_Commun.langue.get_texte("eleves") & ")"
                    xmlstring = xmlstring & "<font>" & TrombinoCommun.Cl_Commun.langue.get_texte("classeLibelle") & " : " & eleve.classe & chaine_eleves & "</font>"
                    xmlstring = xmlstring & "</td></tr>"

                    xmlstring = xmlstring & "<tr>"
                    xmlstring = xmlstring & "<td valign=""middle"" height=""20"" border-width=""1""><font> " & TrombinoCommun.Cl_Commun.langue.get_texte("nomLibelle").ToUpper & "</font></td>"
                    xmlstring = xmlstring & "<td valign=""middle"" border-width=""1""><font> " & TrombinoCommun.Cl_Commun.langue.get_texte("prenomLibelle").ToUpper & "</font></td>"
                    xmlstring = xmlstring & "<td valign=""middle"" border-width=""1""><font> " & TrombinoCommun.Cl_Commun.langue.get_texte("numeroLibelle").ToUpper & "</font></td>"
                    xmlstring = xmlstring & "<td valign=""middle"" border-width=""1""><font> " & TrombinoCommun.Cl_Commun.langue.get_texte("numeroPhotoLibelle").ToUpper & "</font></td>"
                    xmlstring = xmlstring & "</tr>"

                    numero_page_classe = numero_page_classe + 1
                    compteur = 1

                End If

                xmlstring = xmlstring & "<tr>"

                xmlstring = xmlstring & "<td valign=""middle"" height=""" & taille_hauteur_ligne & """ border-width=""1"">"
                xmlstring = xmlstring & "<font> " & eleve.nom & "</font>"
                xmlstring = xmlstring & "</td>"

                xmlstring = xmlstring & "<td valign=""middle"" border-width=""1"">"
                xmlstring = xmlstring & "<font> " & eleve.prenom & "</font>"
                xmlstring = xmlstring & "</td>"

                xmlstring = xmlstring & "<td valign=""middle"" border-width=""1"">"
                xmlstring = xmlstring & "<font> " & eleve.numero & "</font>"
                xmlstring = xmlstring & "</td>"

                xmlstring = xmlstring & "<td valign=""middle"" border-width=""1"">"
                xmlstring = xmlstring & "<font> " & eleve.numero_photo & "</font>"
                xmlstring = xmlstring & "</td>"

                xmlstring = xmlstring & "</tr>"

                classe_en_cours = eleve.classe
                compteur = compteur + 1

            Next

            xmlstring = xmlstring & "</table>"

            xmlstring = xmlstring & "<table valign=""bottom"" halign=""right"">"
            xmlstring = xmlstring & "<tr>"
            xmlstring = xmlstring & "<td border-width=""1"">"
            xmlstring = xmlstring & "<font>Page " & numero_page_classe - 1 & "</font>"
            xmlstring = xmlstring & "</td>"
            xmlstring = xmlstring & "</tr>"
            xmlstring = xmlstring & "</table>"

            If TrombinoCommun.Cl_Commun.infos_application.est_demo Then
                If Not File.Exists(Cl_Commun.nom_image_pour_listes) Then
                    TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("impossibleAfficherListe") & " " & Cl_Commun.nom_image_pour_listes & " " & TrombinoCommun.Cl_Commun.langue.get_texte("estNecessaire") & " " & TrombinoCommun.Cl_Commun.infos_application.titre_application & ".", "", "imprimer_classe", Me.Name, True)
                    Exit Sub
                Else
                    xmlstring = xmlstring & "<img height=""" & "1100" & """ width=""" & "650" & """ src=""" & Cl_Commun.nom_image_pour_listes & """/>"
                End If
            End If

            xmlstring = xmlstring & "</page>"
            page_courante = page_courante + 1

            xmlstring = xmlstring & "</document>"

            Dim rapport_xml As New XMLReport(xmlstring, False, 0, 0)

        Catch ex As Exception
            Logger.info(Me.Name, "imprimer_liste_classe", "xmlString=" & xmlstring, Logger.TypeLog.INFO)

            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurAffichageListeElevesClasse"), ex.Message, "imprimer_classe", Me.Name, True)
        End Try
    End Sub

    Private Sub imprimer_liste_classes()
        Dim xmlstring As String = "<document>"

        Try
            If TrombinoCommun.Cl_Commun.base_eleve Is Nothing Then
                TrombinoCommun.Cl_Fonctions.affiche_information(TrombinoCommun.Cl_Commun.langue.get_texte("aucuneBDDEleveSelectionnee"), "", "imprimer_classes")
                Exit Sub
            End If

            Dim liste_eleves As New TrombinoCommun.Cl_Eleves

            Dim compteur As Integer = 0
            Dim page_courante As Integer = 1
            Dim compteur_eleves_total As Integer = 0

            Dim largeur_page As Integer = TrombinoCommun.Cl_Fonctions.get_nombre_pixels(TrombinoCommun.Cl_Commun.largeur_page_A4_mm)
            Dim nombre_colonnes As Integer = 3
            Dim compteur_max_eleves As Integer = 35
            If Not TrombinoCommun.Cl_Commun.impression_portrait Then
                largeur_page = TrombinoCommun.Cl_Fonctions.get_nombre_pixels(TrombinoCommun.Cl_Commun.hauteur_page_A4_mm)
                compteur_max_eleves = 26
            End If

            Dim taille_hauteur_ligne As Integer = 25

            Dim largeur_colonne As Integer = largeur_page / nombre_colonnes

            Dim titre As String = TrombinoCommun.Cl_Commun.langue.get_texte("listeElevesClasses")

            liste_eleves.ChargerElevesClasses(New List(Of String), TrombinoCommun.Cl_Commun.base_eleve, TrombinoCommun.Cl_Eleve.champ.nom, TrombinoCommun.Cl_Eleve.champ.prenom, TrombinoCommun.Cl_Eleve.champ.AUCUN, TrombinoCommun.Cl_Eleve.champ.AUCUN)

            compteur_eleves_total = liste_eleves.Count

            For Each eleve In liste_eleves

                If compteur Mod compteur_max_eleves = 0 Then

                    xmlstring = xmlstring & "<page>"

                    xmlstring = xmlstring & "<table  width=""100%"" halign=""center"" valign=""top"">"
                    xmlstring = xmlstring & "<tr height=""45""><td valign=""top"" halign=""center""><font size=""14"">" & titre & "</font>"
                    xmlstring = xmlstring & "<font size=""8"">" & TrombinoCommun.Cl_Commun.langue.get_texte("page") & " " & page_courante & "/" & Math.Ceiling(compteur_eleves_total / compteur_max_eleves) & "</font></td></tr>"

                    xmlstring = xmlstring & "<tr>"
                    xmlstring = xmlstring & "<td valign=""middle"" height=""20"" border-width=""1""><font> " & TrombinoCommun.Cl_Commun.langue.get_texte("nomLibelle").ToUpper & "</font></td>"
                    xmlstring = xmlstring & "<td valign=""middle"" border-width=""1""><font> " & TrombinoCommun.Cl_Commun.langue.get_texte("prenomLibelle").ToUpper & "</font></td>"
                    xmlstring = xmlstring & "<td valign=""middle"" border-width=""1""><font> " & TrombinoCommun.Cl_Commun.langue.get_texte("classeLibelle").ToUpper & "</font></td>"
                    xmlstring = xmlstring & "<td valign=""middle"" border-width=""1""><font> " & TrombinoCommun.Cl_Commun.langue.get_texte("numeroLibelle").ToUpper & "</font></td>"
                    xmlstring = xmlstring & "<td valign=""middle"" border-width=""1""><font> " & TrombinoCommun.Cl_Commun.langue.get_texte("numeroPhotoLibelle").ToUpper & "</font></td>"
                    xmlstring = xmlstring & "</tr>"

                    page_courante = page_courante + 1

                End If

                xmlstring = xmlstring & "<tr>"

                xmlstring = xmlstring & "<td valign=""middle"" border-width=""1"" height=""" & taille_hauteur_ligne & """><font> " & eleve.nom & "</font></td>"
                xmlstring = xmlstring & "<td valign=""middle"" border-width=""1""><font> " & eleve.prenom & "</font></td>"
                xmlstring = xmlstring & "<td valign=""middle"" border-width=""1""><font> " & eleve.classe & "</font></td>"
                xmlstring = xmlstring & "<td valign=""middle"" border-width=""1""><font> " & eleve.numero & "</font></td>"
                xmlstring = xmlstring & "<td valign=""middle"" border-width=""1""><font> " & eleve.numero_photo & "</font></td>"

                xmlstring = xmlstring & "</tr>"

                If (compteur + 1) Mod compteur_max_eleves = 0 Then

                    xmlstring = xmlstring & "</table>"

                    If TrombinoCommun.Cl_Commun.infos_application.est_demo Then
                        If Not File.Exists(Cl_Commun.nom_image_pour_listes) Then
                            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("impossibleAfficherListe") & " " & Cl_Commun.nom_image_pour_listes & " " & TrombinoCommun.Cl_Commun.langue.get_texte("estNecessaire") & " " & TrombinoCommun.Cl_Commun.infos_application.titre_application & ".", "", "imprimer_classes", Me.Name, True)
                            Exit Sub
                        Else
                            xmlstring = xmlstring & "<img height=""" & "1100" & """ width=""" & "650" & """ src=""" & Cl_Commun.nom_image_pour_listes & """/>"
                        End If
                    End If

                    xmlstring = xmlstring & "</page>"
                End If

                compteur = compteur + 1

            Next

            If Not xmlstring.EndsWith("</page>") Then
                xmlstring = xmlstring & "</table>"

                If TrombinoCommun.Cl_Commun.infos_application.est_demo Then
                    If Not File.Exists(Cl_Commun.nom_image_pour_listes) Then
                        TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("impossibleAfficherListe") & " " & Cl_Commun.nom_image_pour_listes & " " & TrombinoCommun.Cl_Commun.langue.get_texte("estNecessaire") & " " & Cl_Commun.infos_application.titre_application & ".", "", "imprimer_classes", Me.Name, True)
                        Exit Sub
                    Else
                        xmlstring = xmlstring & "<img height=""" & "1100" & """ width=""" & "650" & """ src=""" & Cl_Commun.nom_image_pour_listes & """/>"
                    End If
                End If

                xmlstring = xmlstring & "</page>"

            End If

            xmlstring = xmlstring & "</document>"

            Dim rapport_xml As New XMLReport(xmlstring, False, 0, 0)

        Catch ex As Exception
            Logger.info(Me.Name, "imprimer_liste_classes", "xmlString=" & xmlstring, Logger.TypeLog.INFO)
            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurAffichageListeEleves"), ex.Message, "imprimer_classes", Me.Name, True)
        End Try
    End Sub

End Class
