Imports System.Drawing.Printing
Imports System.Reflection
Imports System.Xml.Linq

''' <summary>
''' Impression : le XML que le programme construit d'une base de test, et les pages que XMLReport en tire
''' </summary>
Public Class Impression_Tests
    Implements IDisposable

    Private frm As DraneDor.Form_principale
    Private nombre_eleves As Integer

#Region "Préparation"
    ''' <summary>
    ''' Base neuve ouverte comme le fait le programme, avec son établissement
    ''' </summary>
    Private Sub creer_base()
        Dim repertoire As String = Path.GetDirectoryName(Outils.nouvelle_base("Collège Test", "Lyon", "2026-2027", "0690000A"))
        Directory.CreateDirectory(Path.Combine(repertoire, "photos"))
        Cl_Commun.impression_portrait = True
        'la fenêtre principale, créée sur le fil du test : les impressions y reviennent par Invoke
        frm = New DraneDor.Form_principale
        Dim poignee As IntPtr = frm.Handle
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        frm?.Dispose()
        Cl_Commun.base_eleve?.Close()
    End Sub

    ''' <summary>
    ''' Ajoute des élèves nom_classe_i ; les types de photos donnés sont créés (une image unie de cette couleur)
    ''' </summary>
    Private Sub ajouter(ByVal classe As String, ByVal nombre As Integer, ByVal couleur As Color, ParamArray ByVal types As Cl_Commun.TypePhoto())
        For i As Integer = 1 To nombre
            nombre_eleves = nombre_eleves + 1
            Dim eleve As New Cl_Eleve With {.numero = classe & "-" & nombre_eleves, .nom = "Nom" & classe & i.ToString("00"), .prenom = "Prenom" & i, .classe = classe, .numero_photo = i.ToString()}
            eleve.Inserer(Cl_Commun.base_eleve)
            For Each type_photo As Cl_Commun.TypePhoto In types
                Using image As New Bitmap(60, 80), flux As New MemoryStream
                    Graphics.FromImage(image).Clear(couleur)
                    image.Save(flux, Imaging.ImageFormat.Jpeg)
                    File.WriteAllBytes(eleve.get_chemin_photo(type_photo, 1), flux.ToArray())
                End Using
            Next
        Next
    End Sub

    ''' <summary>
    ''' Exécute une impression du programme ; l'aperçu qu'elle ouvre est fermé et son rapport renvoyé
    ''' (la cible du gestionnaire PrintPage de son document)
    ''' </summary>
    Private Function rapport(ByVal action As Action, Optional ByRef textes As List(Of String) = Nothing) As XMLReport
        Dim resultat As XMLReport = Nothing
        textes = Outils.executer_avec_dialogues(action, Sub(fenetre As Form)
                                                            If TypeOf fenetre Is PrintPreviewDialog Then
                                                                Dim document As PrintDocument = CType(fenetre, PrintPreviewDialog).Document
                                                                resultat = CType(CType(GetType(PrintDocument).GetField("PrintPage", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(document), [Delegate]).Target, XMLReport)
                                                            End If
                                                            fenetre.Close()
                                                        End Sub)
        Return resultat
    End Function

    Private Sub appeler(ByVal cible As Object, ByVal methode As String, ParamArray ByVal arguments As Object())
        cible.GetType().GetMethod(methode, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(cible, arguments)
    End Sub

    ''' <summary>
    ''' Page n du rapport dessinée sur une image à 100 points par pouce (1 pixel = 1 centième de pouce)
    ''' </summary>
    Private Function image_page(ByVal r As XMLReport, ByVal n As Integer) As Bitmap
        Dim papier As PaperSize = r.document_impression.DefaultPageSettings.PaperSize
        Dim image As New Bitmap(papier.Width, papier.Height)
        image.SetResolution(100, 100)
        Using g As Graphics = Graphics.FromImage(image)
            g.Clear(Color.White)
            r.dessiner_page(g, n, New SizeF(papier.Width, papier.Height))
        End Using
        Return image
    End Function

    Private Function taille(ByVal r As XMLReport) As Size
        Return New Size(r.document_impression.DefaultPageSettings.PaperSize.Width, r.document_impression.DefaultPageSettings.PaperSize.Height)
    End Function

    Private Function textes_page(ByVal page As XElement) As List(Of String)
        Return page.Descendants("font").Select(Function(f) f.Value.Trim()).ToList()
    End Function

    ''' <summary>
    ''' Chaque page porte le filigrane de la démo
    ''' </summary>
    Private Sub verifier_filigrane(ByVal r As XMLReport)
        Assert.True(Cl_Commun.infos_application.est_demo)
        Assert.All(r.pages, Sub(p) Assert.Contains(p.Elements("img"), Function(i) i.@src = DraneDor.Cl_Commun.nom_image_pour_listes))
    End Sub
#End Region

#Region "Travaux"
    <Fact>
    Public Sub trombinoscope_classe_une_cellule_par_eleve_avec_sa_photo()
        creer_base()
        ajouter("6A", 2, Color.Red, Cl_Commun.TypePhoto.NORMALE)
        ajouter("6B", 1, Color.Blue, Cl_Commun.TypePhoto.NORMALE, Cl_Commun.TypePhoto.REDUITE)
        ajouter("6A", 1, Color.Empty)
        'la question de la qualité n'est posée que si la classe a les deux sortes de photos
        Assert.True(Cl_Fonctions.existe_photos_normales("6A", "", Nothing, ""))
        Assert.False(Cl_Fonctions.existe_photos_reduites("6A", "", Nothing, ""))
        Assert.True(Cl_Fonctions.existe_photos_reduites("", "", Nothing, ""))

        Dim r As XMLReport = rapport(Sub() appeler(frm, "imprimer_trombinoscope_classe_thread", New List(Of String) From {"6A"}, True))

        Assert.Single(r.pages)
        Assert.Equal("6A", textes_page(r.pages(0))(0))
        Assert.Contains("Nom6A01 Prenom1", textes_page(r.pages(0)))
        Assert.Contains("Nom6A02 Prenom2", textes_page(r.pages(0)))
        Assert.Equal(2, r.pages(0).Descendants("img").Count(Function(i) i.@src.EndsWith("_normale.jpg")))
        verifier_filigrane(r)
        'portrait demandé : la page est plus haute que large, et les photos rouges y sont dessinées
        Using page As Bitmap = image_page(r, 0)
            Assert.True(page.Height > page.Width)
            Assert.True(Enumerable.Range(0, page.Width \ 4).Any(Function(x) Enumerable.Range(0, page.Height \ 4).Any(Function(y) page.GetPixel(x * 4, y * 4).R > 200 AndAlso page.GetPixel(x * 4, y * 4).G < 60)))
        End Using
    End Sub

    <Fact>
    Public Sub trombinoscopes_des_classes_une_serie_de_pages_par_classe()
        creer_base()
        ajouter("6A", 3, Color.Red, Cl_Commun.TypePhoto.REDUITE)
        ajouter("6B", 2, Color.Empty)
        Cl_Commun.impression_portrait = False

        Dim r As XMLReport = rapport(Sub() appeler(frm, "imprimer_trombinoscope_classe_thread", New List(Of String) From {"6A", "6B"}, False))

        Assert.Equal({"6A", "6B"}, r.pages.Select(Function(p) textes_page(p)(0)))
        Assert.Equal(3, r.pages(0).Descendants("img").Count(Function(i) i.@src.EndsWith("_reduite.jpg")))
        Using page As Bitmap = image_page(r, 1)
            Assert.True(page.Width > page.Height)
        End Using
    End Sub

    <Fact>
    Public Sub trombinoscope_general_une_feuille_aux_dimensions_choisies()
        creer_base()
        ajouter("6A", 4, Color.Empty)
        ajouter("6B", 3, Color.Empty)
        Dim general As New DraneDor.Form_trombinoscope_general(frm)
        Dim champ = Function(nom As String) CType(GetType(DraneDor.Form_trombinoscope_general).GetProperty(nom, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(general), Control)
        CType(champ("rbt_dimensions_globales"), RadioButton).Checked = True
        champ("txt_largeur_globale").Text = "300,5"
        champ("txt_hauteur_globale").Text = "200"
        Dim textes As List(Of String) = Outils.executer_avec_dialogues(Sub() appeler(general, "generer_trombinoscope"))
        Assert.Contains(textes, Function(t) t.Contains(Cl_Commun.langue.get_texte("saisieLargeurInvalide")))
        'une largeur trop grande pour la page : le message d'erreur
        champ("txt_largeur_globale").Text = "2000000000"
        textes = Outils.executer_avec_dialogues(Sub() appeler(general, "generer_trombinoscope"))
        Assert.Contains(textes, Function(t) t.Contains(Cl_Commun.langue.get_texte("erreurGenerationTrombiGenerique")))

        'la feuille que la fenêtre demande pour 300 x 200 mm
        Dim r As XMLReport = rapport(Sub() frm.imprimer_trombinoscope_generique_thread(True, New List(Of String) From {"6A", "6B"}, True, CInt(Math.Floor(300 * Cl_Commun.ratio_mm_pixel)), CInt(Math.Floor(200 * Cl_Commun.ratio_mm_pixel)), 0, 0))
        Assert.Single(r.pages)
        Assert.Equal(New Size(1181, 787), taille(r))
        Assert.Equal(4, textes_page(r.pages(0)).Where(Function(t) t = "6A").Count())
        Assert.Equal(3, textes_page(r.pages(0)).Where(Function(t) t = "6B").Count())
    End Sub

    <Fact>
    Public Sub trombinoscope_sans_classe_choisie_le_message_puis_l_impression_suivante_est_acceptee()
        Dim fenetre As DraneDor.Form_principale = Outils.ouvrir_principale({New Cl_Eleve With {.numero = "1", .nom = "Nom", .classe = "6A"}})
        fenetre.get_objet_lst_classes().SelectedIndex = -1
        For Each essai As Integer In {1, 2}
            Dim textes As List(Of String) = Outils.executer_avec_dialogues(Sub() appeler(fenetre, "imprimer_trombinoscope_classe"))
            Assert.Contains(Cl_Commun.langue.get_texte("erreurPreparationAffichageCalrovioscope"), textes.Single())
        Next
        fenetre.fermer_connexion_base_eleves()
        fenetre.Hide()
    End Sub

    <Fact>
    Public Sub liste_par_classe_35_eleves_par_page_numerotees()
        creer_base()
        ajouter("6A", 37, Color.Empty)
        ajouter("6B", 2, Color.Empty)

        Dim r As XMLReport = rapport(Sub() appeler(frm, "imprimer_liste_classe"))

        Assert.Equal(3, r.pages.Count)
        Assert.Equal({35, 2, 2}, r.pages.Select(Function(p) p.Descendants("tr").Count(Function(l) l.Elements("td").Count() = 4) - 1))
        Assert.Equal({(Cl_Commun.langue.get_texte("page") & " 1").Trim(), (Cl_Commun.langue.get_texte("page") & " 2").Trim(), "Page 3"}, r.pages.Select(Function(p) textes_page(p).Last()))
        Assert.Contains("Nom6B01", textes_page(r.pages(2)))
        verifier_filigrane(r)
        Using page As Bitmap = image_page(r, 0)
            Assert.True(page.Width > page.Height)
        End Using
    End Sub

    <Fact>
    Public Sub liste_des_classes_pagination_selon_l_orientation()
        creer_base()
        ajouter("6A", 40, Color.Empty)
        ajouter("5B", 20, Color.Empty)
        Dim r As XMLReport = rapport(Sub() appeler(frm, "imprimer_liste_classes"))
        Assert.Equal(2, r.pages.Count)
        Assert.Contains((Cl_Commun.langue.get_texte("page") & " 2/2").Trim(), textes_page(r.pages(1)))

        Cl_Commun.impression_portrait = False
        r = rapport(Sub() appeler(frm, "imprimer_liste_classes"))
        Assert.Equal({26, 26, 8}, r.pages.Select(Function(p) p.Descendants("tr").Count() - 2))
        Assert.Equal(5, r.pages(0).Descendants("tr").Last().Elements("td").Count())
    End Sub

    <Fact>
    Public Sub homonymes_listes_ou_message()
        creer_base()
        ajouter("6A", 2, Color.Empty)
        Dim textes As List(Of String) = Nothing
        Dim r As XMLReport = rapport(Sub() appeler(frm, "lister_eleves_homonymes"), textes)
        Assert.Null(r)
        Assert.Contains(textes, Function(t) t.Contains(Cl_Commun.langue.get_texte("erreurAucunEleveHomonyme")))

        Dim homonyme As New Cl_Eleve With {.numero = "X1", .nom = "Nom6A01", .prenom = "Prenom1", .classe = "5B"}
        homonyme.Inserer(Cl_Commun.base_eleve)
        r = rapport(Sub() appeler(frm, "lister_eleves_homonymes"))
        Assert.Single(r.pages)
        Assert.Equal({"6A-1", "X1"}, r.pages(0).Descendants("tr").Where(Function(l) l.Elements("td").Count() = 4).Skip(1).Select(Function(l) l.Elements("td").First().Value.Trim()).OrderBy(Function(n) n))
        verifier_filigrane(r)
    End Sub
#End Region

#Region "Règles"
    ''' <summary>
    ''' Sans dimensions, une page A4 portrait ou paysage ; dans la page, les tables placées selon halign et valign,
    ''' la page réduite si une table déborde, et la dernière cellule d'une ligne courte étendue au bord de la table
    ''' </summary>
    <Fact>
    Public Sub mise_en_page_orientation_alignements_et_reduction()
        Outils.nouvelle_configuration()
        Dim xml As String = "<document><page><table valign=""bottom"" halign=""right"" border-width=""6""><tr height=""100""><td width=""200""></td></tr></table>" &
                            "<table><tr><td width=""100"" height=""2000"" border-width=""6""> </td><td width=""50""></td></tr><tr><td border-width=""1""></td></tr></table></page></document>"
        Dim r As XMLReport = Nothing
        Outils.executer_avec_dialogues(Sub() r = New XMLReport(xml, False, 0, 0))
        Assert.Equal(New Size(1169, 827), taille(r))
        Outils.executer_avec_dialogues(Sub() Assert.Equal(New Size(827, 1169), taille(New XMLReport(xml, True, 0, 0))))

        Using page As Bitmap = image_page(r, 0)
            Dim noir = Function(x As Integer, y As Integer) Enumerable.Range(-1, 3).Any(Function(d) page.GetPixel(x + d, y).GetBrightness() < 0.7 OrElse page.GetPixel(x, y + d).GetBrightness() < 0.7)
            'la table de 2000 de haut tient dans les 747 de la zone : réduction 747/2000, commune à toute la page
            Dim echelle As Double = 747 / 2000
            Assert.True(noir(40 + CInt(50 * echelle), 40 + 747 - 1))
            'la table du bas à droite : son bord droit au bord droit de la zone, son bas au bas de la zone
            Assert.True(noir(1169 - 40 - 1, 827 - 40 - CInt(50 * echelle)))
            Assert.False(noir(1169 - 40 - CInt(250 * echelle), 827 - 40 - CInt(50 * echelle)))
        End Using
    End Sub
#End Region

End Class
