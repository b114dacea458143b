Imports System.IO
Imports System.Drawing.Imaging
Imports System.Data.OleDb
Imports TrombinoCommun

Partial Public Class Form_principale
    Inherits TrombinoCommun.Form_principale

#Region "Imports Standards"
#Region "Trombinoscopes"

    Public Sub imprimer_trombinoscope_generique_thread(ByVal est_trombinoscope_general As Boolean, _
                                                       ByVal noms_classes As List(Of String), _
                                                       ByVal est_qualite_normale As Boolean, _
                                                       ByVal largeur_page As Integer, _
                                                       ByVal hauteur_page As Integer, _
                                                       ByVal nb_eleves_par_ligne As Integer, _
                                                       ByVal nb_lignes As Integer)
        Dim xmlString = "<document>"
        Try
            Dim xmlPiedDePage As String
            Dim numero_page = 0
            Dim indice_eleve_total As Integer = 0
            Dim indice_eleve_par_classe As Integer = 0
            Dim indice_colonne As Integer = 0
            Dim nb_eleves_dans_classe As Integer
            Dim nom_classe_requete As String
            Dim reader_classe As OleDbDataReader
            Dim eleves = New Cl_Eleves()
            Dim nb_colonnes_page As Integer
            Dim nb_lignes_page As Integer
            Dim largeur_cellule As Integer
            Dim hauteur_cellule As Integer
            Dim taille_police_nom As Integer

            xmlPiedDePage = get_xml_pied_de_page(largeur_page, hauteur_page)

            If est_trombinoscope_general = True Then
                nom_classe_requete = "SELECT " + ControlChars.Quote + Cl_Eleve.toutes_les_classes + ControlChars.Quote + " as classe FROM (SELECT TOP 1 classe as laclasse FROM eleves) ORDER BY laclasse;"
            Else
                nom_classe_requete = "SELECT laclasse as classe FROM (SELECT DISTINCT classe as laclasse FROM eleves WHERE classe IN ("
                If noms_classes.Count > 0 Then
                    For Each nom_classe As String In noms_classes
                        nom_classe_requete = nom_classe_requete + "'" + nom_classe.Replace("'", "") + "',"
                    Next
                    nom_classe_requete = nom_classe_requete.Substring(0, nom_classe_requete.Length - 1)
                    nom_classe_requete = nom_classe_requete + ")) ORDER BY laclasse;"
                End If
            End If


            reader_classe = Cl_Fonctions.ExecuterSQLRetour(Cl_Commun.base_eleve, nom_classe_requete, False)

            Do While reader_classe.Read()
                indice_eleve_total = 0
                indice_colonne = 0
                numero_page = numero_page + 1
                indice_eleve_par_classe = 0
                If est_trombinoscope_general = True Then
                    eleves.ChargerElevesClasses(noms_classes, Cl_Commun.base_eleve, Cl_Eleve.champ.plage_matin, Cl_Eleve.champ.emploi_du_temps, Cl_Eleve.champ.aucun, Cl_Eleve.champ.aucun)
                Else
                    eleves.ChargerElevesClasse(reader_classe("classe").ToString, Cl_Commun.base_eleve, Cl_Eleve.champ.plage_matin, Cl_Eleve.champ.emploi_du_temps, Cl_Eleve.champ.aucun, Cl_Eleve.champ.aucun)
                End If
                nb_eleves_dans_classe = eleves.Count
                If nb_eleves_dans_classe > 0 Then
                    xmlString = xmlString + "<page>"
                    xmlString = xmlString & "<table halign=" & ControlChars.Quote & "center" & ControlChars.Quote & " valign=" & ControlChars.Quote & "top" & ControlChars.Quote & " width=" & ControlChars.Quote & (largeur_page - (Cl_Commun.marge_gauche_droite_impression * 2)) & ControlChars.Quote & ">"
                    xmlString = xmlString + get_xml_titre_page(reader_classe("classe").ToString, largeur_page)
                    If (nb_eleves_par_ligne = 0) Or (nb_lignes = 0) Then
                        get_nb_eleves_ligne_colonne(largeur_page, hauteur_page, nb_eleves_dans_classe, Not est_trombinoscope_general, nb_lignes_page, nb_colonnes_page)
                        ajuster_nb_eleves_ligne_colonne(largeur_page, hauteur_page, nb_eleves_dans_classe, nb_lignes_page, nb_colonnes_page, Not est_trombinoscope_general)
                    Else
                        nb_colonnes_page = nb_eleves_par_ligne
                        nb_lignes_page = nb_lignes
                    End If
                    get_largeur_hauteur_cellule(largeur_page, hauteur_page, nb_lignes_page, nb_colonnes_page, largeur_cellule, hauteur_cellule)
                    taille_police_nom = get_taille_police_nom_eleve_xml(largeur_cellule, eleves)
                    For Each eleve In eleves
                        indice_colonne = indice_colonne + 1
                        indice_eleve_par_classe = indice_eleve_par_classe + 1
                        indice_eleve_total = indice_eleve_total + 1
                        'Mettre une première ligne
                        If indice_colonne = 1 Then
                            xmlString = xmlString & "<tr height=" & ControlChars.Quote & hauteur_cellule & ControlChars.Quote & ">"
                        End If
                        'Mettre l'eleve
                        xmlString = xmlString + get_xml_un_eleve(eleve, largeur_cellule, hauteur_cellule, est_qualite_normale, est_trombinoscope_general, taille_police_nom)
                        If (indice_eleve_par_classe = nb_colonnes_page * nb_lignes_page) And (Not (indice_eleve_total = nb_eleves_dans_classe)) Then
                            'Si on a fini mais on en a pas tous mis dans la page alors il faut fermer la ligne du dernier eleve
                            indice_eleve_par_classe = 0
                            indice_colonne = 0
                            xmlString = xmlString + "</tr>"
                            xmlString = xmlString + "</table>"
                            xmlString = xmlString + xmlPiedDePage
                            If Cl_Commun.infos_application.est_demo Then
                                If Not File.Exists(Cl_Commun.nom_image_pour_listes) Then
                                    Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("impossibleAfficherListe") + " " + Cl_Commun.nom_image_pour_listes + " " + Cl_Commun.langue.get_texte("estNecessaire") + " " + Cl_Commun.infos_application.titre_application + ".", "", "afficher_liste_classe_simplifiee", Me.Name, True)
                                    Exit Try
                                Else
                                    xmlString = xmlString & "<img height=" & ControlChars.Quote & hauteur_page & ControlChars.Quote & " width=" & ControlChars.Quote & largeur_page & ControlChars.Quote & " src=" & ControlChars.Quote & Cl_Commun.nom_image_pour_listes & ControlChars.Quote & "/>"
                                End If
                            End If
                            xmlString = xmlString + "</page>"
                            numero_page = numero_page + 1
                            xmlString = xmlString + "<page>"
                            If Cl_Commun.infos_application.est_demo Then
                                If Not File.Exists(Cl_Commun.nom_image_pour_listes) Then
                                    Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("impossibleAfficherListe") + " " + Cl_Commun.nom_image_pour_listes + " " + Cl_Commun.langue.get_texte("estNecessaire") + " " + Cl_Commun.infos_application.titre_application + ".", "", "afficher_liste_classe_simplifiee", Me.Name, True)
                                    Exit Try
                                Else
                                    xmlString = xmlString & "<img height=" & ControlChars.Quote & hauteur_page & ControlChars.Quote & " width=" & ControlChars.Quote & largeur_page & ControlChars.Quote & " src=" & ControlChars.Quote & Cl_Commun.nom_image_pour_listes & ControlChars.Quote & "/>"
                                End If
                            End If
                            xmlString = xmlString + "<table halign=" + ControlChars.Quote + "center" + ControlChars.Quote + " valign=" + ControlChars.Quote + "top" + ControlChars.Quote + ">"
                            xmlString = xmlString + get_xml_titre_page(reader_classe("classe").ToString, largeur_page, numero_page.ToString)
                        End If
                        'S'il a atteint la ligne max danger! on ferme la ligne
                        If (indice_colonne = nb_colonnes_page) And (Not (indice_eleve_total = nb_eleves_dans_classe)) Then
                            xmlString = xmlString + "</tr>"
                            indice_colonne = 0
                        End If
                    Next
                    If Not xmlString.EndsWith("</page>") Then
                        While indice_colonne < nb_colonnes_page
                            xmlString = xmlString + get_xml_un_eleve(Nothing, largeur_cellule, hauteur_cellule, est_qualite_normale, est_trombinoscope_general, taille_police_nom)
                            indice_colonne = indice_colonne + 1
                        End While
                        xmlString = xmlString + "</tr>"
                        xmlString = xmlString + "</table>"
                        xmlString = xmlString + xmlPiedDePage
                        If Cl_Commun.infos_application.est_demo Then
                            If Not File.Exists(Cl_Commun.nom_image_pour_listes) Then
                                Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("impossibleAfficherListe") + " " + Cl_Commun.nom_image_pour_listes + " " + Cl_Commun.langue.get_texte("estNecessaire") + " " + Cl_Commun.infos_application.titre_application + ".", "", "afficher_liste_classe_simplifiee", Me.Name, True)
                                Exit Try
                            Else
                                xmlString = xmlString & "<img height=" & ControlChars.Quote & hauteur_page & ControlChars.Quote & " width=" & ControlChars.Quote & largeur_page & ControlChars.Quote & " src=" & ControlChars.Quote & Cl_Commun.nom_image_pour_listes & ControlChars.Quote & "/>"
                            End If
                        End If
                        xmlString = xmlString + "</page>"
                    End If
                End If
            Loop
            reader_classe.Close()
            xmlString = xmlString + "</document>"

            Dim report = New XMLReport(xmlString, Cl_Commun.impression_portrait, largeur_page, hauteur_page)
        Catch ex As Exception
            Logger.info(Me.Name, "imprimer_trombinoscope_classe_thread", "catch xmlString=" + xmlString, Logger.TypeLog.info)
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurGenerationTrombiGenerique"), ex.Message, "imprimer_trombinoscope_generique_thread", Me.Name, True)
        End Try
        Me.Invoke(New delegate_type(AddressOf cacher_lbl_ouverture_liste))
    End Sub
    Private Function get_xml_titre_page(ByVal nom_classe As String, ByVal largeur_page As Integer, Optional ByVal numero_page As String = "") As String
        Dim xmlString As String = ""
        Try
            xmlString = xmlString & ("<tr height=" & ControlChars.Quote & Cl_Commun.hauteur_titre_page & ControlChars.Quote & ">" & "<td width=" & ControlChars.Quote & "100%" & ControlChars.Quote & " valign=" & ControlChars.Quote & "top" & ControlChars.Quote & " halign=" & ControlChars.Quote & "center" & ControlChars.Quote & ">" & "<font font-style=" & ControlChars.Quote & "italic" & ControlChars.Quote & " size=" & ControlChars.Quote & "14" & ControlChars.Quote & ">" & IIf(nom_classe = Cl_Eleve.pas_de_classe, String.Empty, nom_classe) & "</font>")
            If Not String.IsNullOrEmpty(numero_page) Then
                xmlString = xmlString + "<font size=" + ControlChars.Quote + "8" + ControlChars.Quote + ">" + Cl_Commun.langue.get_texte("page") + " " + numero_page + "</font>"
            End If
            xmlString = xmlString + "</td></tr>"
        Catch ex As Exception
            xmlString = ""
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurGenerationTitreTrombi"), ex.Message, "get_xml_titre_page", Me.Name, True)
        End Try
        Return xmlString
    End Function
    Private Function get_xml_pied_de_page(ByVal largeur_page As Integer, ByVal hauteur_page As Integer) As String
        Dim xmlString As String = ""
        Try
            Dim reader_annee As OleDbDataReader
            Dim commande_infos_annee As String

            commande_infos_annee = "SELECT * FROM infos_etablissement;"
            reader_annee = Cl_Fonctions.ExecuterSQLRetour(Cl_Commun.base_eleve, commande_infos_annee, False)

            If reader_annee.Read Then
                xmlString = xmlString + "<table>"
                xmlString = xmlString & "<tr height=" & ControlChars.Quote & (hauteur_page - (Cl_Commun.marge_haut_bas_impression * 2)) & ControlChars.Quote & "><td width=" & ControlChars.Quote & (largeur_page - (Cl_Commun.marge_gauche_droite_impression * 2)) & ControlChars.Quote & " valign=" & ControlChars.Quote & "bottom" & ControlChars.Quote & ">"
                xmlString = xmlString & ("<font>" & IIf(reader_annee("libelle").Equals(DBNull.Value), "", reader_annee("libelle").ToString) & " - " _
                                           & IIf(reader_annee("ville").Equals(DBNull.Value), "", reader_annee("ville").ToString) & "</font>")
                xmlString = xmlString & ("<font>" & Cl_Commun.langue.get_texte("anneeScolaire") & " " _
                                           & IIf(reader_annee("annee_scolaire").Equals(DBNull.Value), "", reader_annee("annee_scolaire").ToString) & "</font>")
                xmlString = xmlString + "</td></tr></table>"
            End If
            reader_annee.Close()
        Catch ex As Exception
            xmlString = ""
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurGenerationXMLPiedPageTrombi"), ex.Message, "get_xml_pied_de_page", Me.Name, True)
        End Try
        Return xmlString
    End Function

    Private Function get_xml_un_eleve(ByVal eleve As Cl_Eleve _
                                      , ByVal largeur_cellule As Integer _
                                      , ByVal hauteur_cellule As Integer _
                                      , ByVal est_qualite_normale As Boolean _
                                      , ByVal afficher_classe As Boolean _
                                      , ByVal taille_police As Integer) As String
        Dim xmlString As String = ""
        Try
            Dim largeur_cellule_utile As Integer
            Dim hauteur_noms As Integer
            Dim hauteur_espace_photo As Integer
            Dim largeur_photo_x As Integer
            Dim hauteur_photo_x As Integer
            Dim taille_police_courante As Integer

            largeur_cellule_utile = largeur_cellule - Cl_Commun.marge_horizontale_entre_cellules
            hauteur_noms = get_hauteur_noms(afficher_classe, hauteur_cellule)
            hauteur_espace_photo = hauteur_cellule - hauteur_noms - IIf(afficher_classe, hauteur_noms, 0) - Cl_Commun.marge_verticale_entre_cellules
            xmlString = xmlString + "<td halign=" + ControlChars.Quote + "center" + ControlChars.Quote + " width=" + ControlChars.Quote + largeur_cellule.ToString + ControlChars.Quote + ">"
            xmlString = xmlString + "<table width=" + ControlChars.Quote + largeur_cellule_utile.ToString + ControlChars.Quote + ">"
            If Cl_Commun.marge_verticale_entre_cellules > 0 Then
                xmlString = xmlString + "<tr height=" + ControlChars.Quote + (Cl_Commun.marge_verticale_entre_cellules / 2).ToString + ControlChars.Quote + ">"
                xmlString = xmlString + "<td> </td></tr>"
            End If
            xmlString = xmlString + "<tr height=" + ControlChars.Quote + hauteur_espace_photo.ToString + ControlChars.Quote + ">"
            xmlString = xmlString + "<td halign=" + ControlChars.Quote + "center" + ControlChars.Quote + " valign=" + ControlChars.Quote + "top" + ControlChars.Quote + ">"
            If eleve IsNot Nothing Then
                xmlString = xmlString & ("<table width=" & ControlChars.Quote & largeur_cellule_utile.ToString & ControlChars.Quote & " " & IIf(eleve IsNot Nothing, "border-width=" & ControlChars.Quote & "1" & ControlChars.Quote, "") & ">")
                xmlString = xmlString + "<tr height=" + ControlChars.Quote + hauteur_espace_photo.ToString + ControlChars.Quote + ">"
                xmlString = xmlString + "<td halign=" + ControlChars.Quote + "center" + ControlChars.Quote + " valign=" + ControlChars.Quote + "middle" + ControlChars.Quote + ">"

                Dim chemin_photo As String
                If est_qualite_normale Then
                    chemin_photo = eleve.get_chemin_photo(Cl_Commun.TypePhoto.normale, 1)
                Else
                    chemin_photo = eleve.get_chemin_photo(Cl_Commun.TypePhoto.fidentite, 1)
                End If
                If File.Exists(chemin_photo) Then
                    Dim tmp = Image.FromStream(New MemoryStream(File.ReadAllBytes(chemin_photo)))
                    Dim hauteur_param = ""
                    Dim largeur_param = ""
                    Dim hauteur = tmp.Height
                    Dim largeur = tmp.Width
                    tmp.Dispose()

                    largeur_photo_x = largeur_cellule_utile
                    hauteur_photo_x = hauteur_espace_photo

                    If largeur > largeur_cellule_utile Or hauteur > hauteur_espace_photo Then
                        If hauteur_espace_photo < hauteur * (largeur_cellule_utile / largeur) Then
                            hauteur_photo_x = hauteur_espace_photo
                            largeur_photo_x = largeur * hauteur_photo_x / hauteur
                        ElseIf largeur_cellule_utile < largeur * (hauteur_espace_photo / hauteur) Then
                            largeur_photo_x = largeur_cellule_utile
                            hauteur_photo_x = hauteur * largeur_photo_x / largeur
                        Else
                            If largeur_cellule_utile / largeur > hauteur_espace_photo / hauteur Then
                                hauteur_photo_x = hauteur_espace_photo
                                largeur_photo_x = largeur * hauteur_photo_x / hauteur
                            Else
                                largeur_photo_x = largeur_cellule_utile
                                hauteur_photo_x = hauteur * largeur_photo_x / largeur
                            End If
                        End If

                        hauteur_param = "height=" & ControlChars.Quote & hauteur_photo_x & ControlChars.Quote
                        largeur_param = "width=" & ControlChars.Quote & largeur_photo_x & ControlChars.Quote
                    End If
                    xmlString = xmlString + "<img " + hauteur_param + " " + largeur_param + " src=" + ControlChars.Quote + chemin_photo + ControlChars.Quote + "/>"
                End If
                taille_police_courante = taille_police
                If (eleve.nom + " " + eleve.prenom).Length > 40 And taille_police_courante > 0 Then
                    taille_police_courante = taille_police_courante - 1
                End If
                xmlString = xmlString + "</td>"
                xmlString = xmlString + "</tr>"
                xmlString = xmlString & "<tr height=" & ControlChars.Quote & hauteur_noms & ControlChars.Quote & ">"
                xmlString = xmlString + "<td halign=" + ControlChars.Quote + "center" + ControlChars.Quote + ">"

                xmlString = xmlString + "<font size=" + ControlChars.Quote + taille_police_courante.ToString + ControlChars.Quote + ">" + eleve.nom + " " + eleve.prenom + "</font>"
                xmlString = xmlString + "</td>"
                xmlString = xmlString + "</tr>"
                If afficher_classe Then
                    taille_police_courante = taille_police
                    If eleve.classe.Length > 30 And taille_police_courante > 0 Then
                        taille_police_courante = taille_police_courante - 1
                    End If
                    xmlString = xmlString & "<tr height=" & ControlChars.Quote & hauteur_noms & ControlChars.Quote & ">"
                    xmlString = xmlString + "<td halign=" + ControlChars.Quote + "center" + ControlChars.Quote + ">"
                    xmlString = xmlString + "<font size=" + ControlChars.Quote + taille_police_courante.ToString + ControlChars.Quote + ">" + eleve.classe + "</font>"
                    xmlString = xmlString + "</td>"
                    xmlString = xmlString + "</tr>"
                End If
                xmlString = xmlString + "</table>"
            End If
            xmlString = xmlString + "</td></tr></table>"
            xmlString = xmlString + "</td>"
        Catch ex As Exception
            xmlString = ""
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurGenerationXMLEleve"), ex.Message, "get_xml_un_eleve", Me.Name, True)
        End Try
        Return xmlString
    End Function

    Private Function get_nb_eleves_max_par_page(ByVal largeur_page As Integer _
                                                , ByVal hauteur_page As Integer _
                                                , ByVal nb_eleves As Integer _
                                                , ByVal est_fixe As Boolean) As Integer
        Dim nb_photos_par_page As Integer
        Try
            If est_fixe Then
                Dim taille_page As Integer
                '4000*4000=16000000
                '2400*2000=4800000
                taille_page = largeur_page * hauteur_page
                nb_photos_par_page = Math.Floor(taille_page / 18000)
                nb_photos_par_page = nb_photos_par_page + nb_photos_par_page Mod 5
                While nb_photos_par_page - 5 >= nb_eleves
                    nb_photos_par_page = nb_photos_par_page - 5
                End While
            Else
                nb_photos_par_page = nb_eleves
            End If
        Catch ex As Exception
            nb_photos_par_page = 40
        End Try
        Return nb_photos_par_page
    End Function

    Private Sub get_nb_eleves_ligne_colonne(ByVal largeur_page As Integer _
                                            , ByVal hauteur_page As Integer _
                                            , ByVal nb_eleves As Integer _
                                            , ByVal est_fixe As Boolean _
                                            , ByRef nb_lignes As Integer _
                                            , ByRef nb_colonnes As Integer)
        Dim nb_eleves_par_page As Integer
        Dim ratio_largeur_hauteur_page As Double
        Dim racine_nb_eleves_par_page As Double
        Dim ratio_lig_col_cellule As Double
        Dim rapport As Double
        Try
            nb_eleves_par_page = get_nb_eleves_max_par_page(largeur_page, hauteur_page, nb_eleves, est_fixe)

            ratio_largeur_hauteur_page = IIf(largeur_page > hauteur_page, hauteur_page / largeur_page, largeur_page / hauteur_page)
            racine_nb_eleves_par_page = Math.Sqrt(nb_eleves_par_page)

            ratio_lig_col_cellule = Cl_Commun.ratio_hauteur_largeur_cellule
            If largeur_page > 4000 Then
                ratio_lig_col_cellule = 0.9 * Cl_Commun.ratio_hauteur_largeur_cellule
            End If
            If largeur_page >= hauteur_page Then
                rapport = racine_nb_eleves_par_page / ratio_lig_col_cellule
            Else
                rapport = racine_nb_eleves_par_page * ratio_largeur_hauteur_page / Cl_Commun.ratio_hauteur_largeur_cellule
            End If
            nb_colonnes = Math.Floor(rapport)
            nb_lignes = Math.Ceiling(nb_eleves_par_page / nb_colonnes)
        Catch ex As Exception
            nb_lignes = 8
            nb_colonnes = 5
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurGenerationXMLNbLignesColonnes"), ex.Message, "get_nb_eleves_ligne_colonne", Me.Name, True)
        End Try
    End Sub

    Private Sub get_largeur_hauteur_cellule(ByVal largeur_page As Integer _
                                            , ByVal hauteur_page As Integer _
                                            , ByVal nb_lignes As Integer _
                                            , ByVal nb_colonnes As Integer _
                                            , ByRef largeur_cellule As Integer _
                                            , ByRef hauteur_cellule As Integer)

        Try
            largeur_cellule = (largeur_page - (2 * Cl_Commun.marge_gauche_droite_impression)) / nb_colonnes
            hauteur_cellule = (hauteur_page - Cl_Commun.hauteur_titre_page - Cl_Commun.hauteur_pied_de_page - (2 * Cl_Commun.marge_haut_bas_impression)) / nb_lignes
        Catch ex As Exception
            largeur_cellule = 150
            hauteur_cellule = 200
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurGenerationXMLLargeurHauteur"), ex.Message, "get_largeur_hauteur_cellule", Me.Name, True)
        End Try
    End Sub

    Private Sub ajuster_nb_eleves_ligne_colonne(ByVal largeur_page As Integer _
                                                , ByVal hauteur_page As Integer _
                                                , ByVal nb_eleves_dune_classe As Integer _
                                                , ByRef nb_lignes As Integer _
                                                , ByRef nb_colonnes As Integer _
                                                , ByVal est_fixe As Boolean)
        Dim nb_eleves_par_page As Integer
        Dim nb_eleves_max As Integer
        Try
            nb_eleves_par_page = get_nb_eleves_max_par_page(largeur_page, hauteur_page, nb_eleves_dune_classe, est_fixe)
            nb_eleves_max = nb_lignes * nb_colonnes
            'mise a plus forte raison pour ajuster au mieux pour chaque classe
            While nb_eleves_max - nb_lignes >= nb_eleves_dune_classe
                nb_colonnes = nb_colonnes - 1
                nb_eleves_max = nb_lignes * nb_colonnes
            End While
            'on calcule pour la derniere page qu'il faut qu'il y ait le minimum de places libres
            If nb_eleves_dune_classe > nb_eleves_par_page Then
                nb_eleves_max = nb_eleves_par_page
            Else
                nb_eleves_max = nb_eleves_dune_classe
            End If
            If (nb_eleves_max Mod nb_colonnes > 0) And (nb_colonnes - (nb_eleves_max Mod nb_colonnes) > nb_lignes - 1) Then
                nb_colonnes = nb_colonnes - 1
                nb_eleves_max = nb_lignes * nb_colonnes
            End If
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurGenerationXMLAjusterNbs"), ex.Message, "ajuster_nb_eleves_ligne_colonne", Me.Name, True)
        End Try
    End Sub

#End Region


    Private Function get_taille_police_nom_eleve_xml(ByVal largeur_cellule As Integer, ByVal eleves As Cl_Eleves) As Integer
        Dim taille_police_nom As Integer = 7
        Dim nbcar As Integer = 14
        Dim nbcar2 As Integer = 16
        Try
            If largeur_cellule < 10 Then
                taille_police_nom = 1
                nbcar = 7
                nbcar2 = 9
            ElseIf largeur_cellule < 30 Then
                taille_police_nom = 2
                nbcar = 8
                nbcar2 = 10
            ElseIf largeur_cellule < 50 Then
                taille_police_nom = 3
                nbcar = 9
                nbcar2 = 11
            ElseIf largeur_cellule < 60 Then
                taille_police_nom = 4
                nbcar = 10
                nbcar2 = 12
            ElseIf largeur_cellule < 70 Then
                taille_police_nom = 5
                nbcar = 11
                nbcar2 = 13
            ElseIf largeur_cellule < 80 Then
                taille_police_nom = 6
                nbcar = 12
                nbcar2 = 14
            End If

            Dim eleve As Cl_Eleve
            For Each eleve In eleves
                If eleves IsNot Nothing Then
                    If eleve.nom.Length >= nbcar2 Then
                        taille_police_nom = taille_police_nom - 2
                        Exit For
                    ElseIf eleve.nom.Length >= nbcar Then
                        taille_police_nom = taille_police_nom - 1
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            taille_police_nom = 7
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurGenerationXMLTaillePolice"), ex.Message, "get_taille_police_nom_eleve_xml", Me.Name, True)
        End Try
        Return taille_police_nom
    End Function

    Private Function get_hauteur_noms(ByVal afficher_classe As Boolean, ByVal hauteur_cellule As Integer) As Integer
        Dim resultat As Integer = Cl_Commun.hauteur_nom
        Try
            If afficher_classe Then
                If resultat > hauteur_cellule * 0.1 Then
                    resultat = hauteur_cellule * 0.1
                End If
            Else
                If resultat > hauteur_cellule * 0.2 Then
                    resultat = hauteur_cellule * 0.2
                End If
            End If
        Catch ex As Exception

        End Try

        Return resultat
    End Function

    Private Sub cacher_lbl_ouverture_liste()
        Try
            pnl_ouverture_liste.Visible = False
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurMasquageMessageAttente"), ex.Message, "cacher_lbl_ouverture_liste", Me.Name, True)
        End Try
    End Sub
    Private Sub selectionner_liste_eleves()
        Try
            CheckForIllegalCrossThreadCalls = False
            lst_eleves.Focus()
            CheckForIllegalCrossThreadCalls = True
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurFocusListeEleves"), ex.Message, "selectionner_liste_eleves", Me.Name, True)
        End Try
    End Sub

#End Region

End Class
