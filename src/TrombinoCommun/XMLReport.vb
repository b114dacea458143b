Imports System.Drawing.Printing
Imports System.Xml.Linq

Namespace Global.TrombinoCommun

    ''' <summary>
    ''' Rapport décrit en XML (document, page, table, tr, td, font, img), mis en page avec System.Drawing
    ''' et affiché dans l'aperçu avant impression dès sa construction.
    ''' Les dimensions sont en centièmes de pouce, l'unité de l'imprimante.
    ''' Dans une page, chaque table est placée dans la zone imprimable selon ses halign et valign, et le
    ''' tout est réduit si une table déborde ; une image de la page est centrée sur la page, par-dessus.
    ''' Dans une cellule, les éléments sont empilés de haut en bas ; la dernière cellule d'une ligne
    ''' incomplète s'étend jusqu'au bord droit de la table.
    ''' </summary>
    Public Class XMLReport

#Region "Declaration des variables"
        Public ReadOnly pages As List(Of XElement)
        Public ReadOnly document_impression As New PrintDocument
        Private page_en_cours As Integer
        ''' <summary>
        ''' Réduction des textes sur l'imprimante sous Mono (voir dessiner_cellule)
        ''' </summary>
        Private echelle_texte As Single = 1
        ''' <summary>
        ''' Réduction des pages du document pour que toutes ses tables tiennent dans la zone imprimable (0 : à calculer)
        ''' </summary>
        Private echelle As Single
#End Region

#Region "Constructeur"
        ''' <summary>
        ''' Prépare le document et l'affiche dans l'aperçu. Si largeur_page et hauteur_page sont données,
        ''' la page a ces dimensions (celles de la mise en page de l'appelant) ; sinon c'est une page A4
        ''' en portrait ou en paysage selon est_portrait.
        ''' </summary>
        Public Sub New(ByVal xml As String, ByVal est_portrait As Boolean, ByVal largeur_page As Integer, ByVal hauteur_page As Integer)
            pages = XDocument.Parse(xml, LoadOptions.PreserveWhitespace).Root.Elements("page").ToList()
            If largeur_page <= 0 OrElse hauteur_page <= 0 Then
                largeur_page = Cl_Fonctions.get_nombre_pixels(Math.Min(Cl_Commun.largeur_page_A4_mm, Cl_Commun.hauteur_page_A4_mm))
                hauteur_page = Cl_Fonctions.get_nombre_pixels(Math.Max(Cl_Commun.largeur_page_A4_mm, Cl_Commun.hauteur_page_A4_mm))
                If Not est_portrait Then
                    Dim largeur As Integer = largeur_page
                    largeur_page = hauteur_page
                    hauteur_page = largeur
                End If
            End If
            'la feuille est donnée déjà tournée : l'aperçu de Mono ne tient pas compte de Landscape
            document_impression.DefaultPageSettings.PaperSize = New PaperSize(If(largeur_page > hauteur_page, "Paysage", "Portrait"), largeur_page, hauteur_page)
            AddHandler document_impression.BeginPrint, Sub(sender As Object, e As PrintEventArgs)
                                                           page_en_cours = 0
                                                           echelle = 0
                                                       End Sub
            AddHandler document_impression.PrintPage, AddressOf imprimer_page

            'les trombinoscopes sont préparés hors du fil de la fenêtre principale : l'aperçu s'ouvre sur son fil
            Dim fenetre As Form = Application.OpenForms.OfType(Of Form_principale)().FirstOrDefault()
            If fenetre IsNot Nothing AndAlso fenetre.InvokeRequired Then
                fenetre.Invoke(New MethodInvoker(AddressOf afficher_apercu))
            Else
                afficher_apercu()
            End If
        End Sub

        Private Sub afficher_apercu()
            Using apercu As New PrintPreviewDialog
                apercu.Document = document_impression
                apercu.Size = Screen.PrimaryScreen.WorkingArea.Size
                'le bouton Imprimer de l'aperçu de Mono (une ToolBar, le bouton de Tag 0) n'imprime rien : il imprime ici sur l'imprimante,
                'l'aperçu ayant laissé au document son contrôleur d'aperçu
                For Each barre As ToolBar In apercu.Controls.OfType(Of ToolBar)()
                    AddHandler barre.ButtonClick, Sub(sender As Object, e As ToolBarButtonClickEventArgs)
                                                      If Equals(e.Button.Tag, 0) Then
                                                          document_impression.PrintController = New StandardPrintController
                                                          document_impression.Print()
                                                      End If
                                                  End Sub
                Next
                apercu.ShowDialog()
            End Using
        End Sub
#End Region

#Region "Pages"
        Private Sub imprimer_page(ByVal sender As Object, ByVal e As PrintPageEventArgs)
            Try
                echelle_texte = If(Type.GetType("Mono.Runtime") IsNot Nothing AndAlso Not document_impression.PrintController.IsPreview, 72 / 100, 1)
                dessiner_page(e.Graphics, page_en_cours, e.PageBounds.Size)
            Catch ex As Exception
                Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurAffichageListeEleves"), ex.Message, "imprimer_page", "XMLReport", True)
            End Try
            page_en_cours = page_en_cours + 1
            e.HasMorePages = page_en_cours < pages.Count
        End Sub

        ''' <summary>
        ''' Dessine la page numero_page (à partir de 0) sur g, en centièmes de pouce, pour une page de cette taille
        ''' </summary>
        Public Sub dessiner_page(ByVal g As Graphics, ByVal numero_page As Integer, ByVal taille_page As SizeF)
            If numero_page >= pages.Count Then
                Exit Sub
            End If
            Dim zone As New RectangleF(Cl_Commun.marge_gauche_droite_impression, Cl_Commun.marge_haut_bas_impression, taille_page.Width - 2 * Cl_Commun.marge_gauche_droite_impression, taille_page.Height - 2 * Cl_Commun.marge_haut_bas_impression)
            If echelle = 0 Then
                'une seule réduction pour tout le document : celle de la page dont une table déborde le plus
                echelle = Math.Min(1, pages.Min(Function(p) p.Elements("table").Select(Function(t) mesurer_table(g, t, zone.Width).Item3).Select(Function(t) Math.Min(zone.Width / Math.Max(t.Width, 1), zone.Height / Math.Max(t.Height, 1))).DefaultIfEmpty(1).Min()))
            End If
            Dim largeur As Single = zone.Width / echelle
            Dim hauteur As Single = zone.Height / echelle

            Dim etat = g.Save()
            g.TranslateTransform(zone.X, zone.Y)
            g.ScaleTransform(echelle, echelle)
            For Each table As XElement In pages(numero_page).Elements("table")
                Dim taille As SizeF = mesurer_table(g, table, largeur).Item3
                dessiner_table(g, table, position(table, "halign", largeur, taille.Width), position(table, "valign", hauteur, taille.Height), largeur)
            Next
            g.Restore(etat)

            For Each image As XElement In pages(numero_page).Elements("img")
                Dim taille As SizeF = mesurer(g, image, taille_page.Width)
                dessiner_image(g, image, New RectangleF((taille_page.Width - taille.Width) / 2, (taille_page.Height - taille.Height) / 2, taille.Width, taille.Height))
            Next
        End Sub
#End Region

#Region "Tables"
        ''' <summary>
        ''' Largeurs des colonnes, hauteurs des lignes et taille d'une table dans la largeur disponible
        ''' </summary>
        Private Function mesurer_table(ByVal g As Graphics, ByVal table As XElement, ByVal largeur_disponible As Single) As Tuple(Of Single(), Single(), SizeF)
            Dim lignes As List(Of XElement) = table.Elements("tr").ToList()
            Dim nb_colonnes As Integer = lignes.Select(Function(l) l.Elements("td").Count()).DefaultIfEmpty(0).Max()
            Dim largeur_table As Single = longueur(table, "width", largeur_disponible)
            Dim largeurs(nb_colonnes - 1) As Single
            Dim fixes(nb_colonnes - 1) As Boolean

            'largeurs données par les lignes complètes, sinon largeur du contenu
            For Each ligne As XElement In lignes.Where(Function(l) l.Elements("td").Count() = nb_colonnes)
                Dim cellules As List(Of XElement) = ligne.Elements("td").ToList()
                For j As Integer = 0 To nb_colonnes - 1
                    Dim largeur As Single = longueur(cellules(j), "width", If(largeur_table > 0, largeur_table, largeur_disponible))
                    If largeur > 0 Then
                        largeurs(j) = If(fixes(j), Math.Max(largeurs(j), largeur), largeur)
                        fixes(j) = True
                    ElseIf Not fixes(j) Then
                        largeurs(j) = Math.Max(largeurs(j), mesurer_cellule(g, cellules(j), largeur_disponible).Width)
                    End If
                Next
            Next
            'le reste de la largeur de la table se partage entre les colonnes sans largeur donnée
            Dim nb_libres As Integer = fixes.Count(Function(f) Not f)
            If largeur_table > 0 AndAlso nb_libres > 0 Then
                Dim reste As Single = largeur_table - Enumerable.Range(0, nb_colonnes).Where(Function(j) fixes(j)).Sum(Function(j) largeurs(j))
                For j As Integer = 0 To nb_colonnes - 1
                    If Not fixes(j) Then
                        largeurs(j) = Math.Max(reste / nb_libres, 0)
                    End If
                Next
            End If
            largeur_table = Math.Max(largeur_table, largeurs.Sum())

            Dim hauteurs(lignes.Count - 1) As Single
            For i As Integer = 0 To lignes.Count - 1
                Dim cellules As List(Of XElement) = lignes(i).Elements("td").ToList()
                hauteurs(i) = Math.Max(longueur(lignes(i), "height", 0), cellules.Select(Function(c) longueur(c, "height", 0)).DefaultIfEmpty(0).Max())
                If hauteurs(i) <= 0 Then
                    For j As Integer = 0 To cellules.Count - 1
                        hauteurs(i) = Math.Max(hauteurs(i), mesurer_cellule(g, cellules(j), largeur_cellule(largeurs, j, cellules.Count, largeur_table)).Height)
                    Next
                End If
            Next
            Return Tuple.Create(largeurs, hauteurs, New SizeF(largeur_table, Math.Max(longueur(table, "height", 0), hauteurs.Sum())))
        End Function

        ''' <summary>
        ''' Largeur de la cellule j d'une ligne de nb_cellules : la dernière va jusqu'au bord de la table
        ''' </summary>
        Private Function largeur_cellule(ByVal largeurs As Single(), ByVal j As Integer, ByVal nb_cellules As Integer, ByVal largeur_table As Single) As Single
            If j = nb_cellules - 1 Then
                Return largeur_table - largeurs.Take(j).Sum()
            End If
            Return largeurs(j)
        End Function

        Private Sub dessiner_table(ByVal g As Graphics, ByVal table As XElement, ByVal x As Single, ByVal y As Single, ByVal largeur_disponible As Single)
            Dim mesure = mesurer_table(g, table, largeur_disponible)
            Dim lignes As List(Of XElement) = table.Elements("tr").ToList()
            Dim y_ligne As Single = y
            For i As Integer = 0 To lignes.Count - 1
                Dim cellules As List(Of XElement) = lignes(i).Elements("td").ToList()
                Dim x_cellule As Single = x
                For j As Integer = 0 To cellules.Count - 1
                    Dim largeur As Single = largeur_cellule(mesure.Item1, j, cellules.Count, mesure.Item3.Width)
                    dessiner_cellule(g, cellules(j), New RectangleF(x_cellule, y_ligne, largeur, mesure.Item2(i)))
                    x_cellule = x_cellule + largeur
                Next
                y_ligne = y_ligne + mesure.Item2(i)
            Next
            dessiner_bordures(g, table, New RectangleF(x, y, mesure.Item3.Width, mesure.Item3.Height))
        End Sub
#End Region

#Region "Cellules"
        ''' <summary>
        ''' Taille du contenu d'une cellule : ses éléments empilés
        ''' </summary>
        Private Function mesurer_cellule(ByVal g As Graphics, ByVal cellule As XElement, ByVal largeur_disponible As Single) As SizeF
            Dim tailles As List(Of SizeF) = contenu(cellule).Select(Function(n) mesurer(g, n, largeur_disponible)).ToList()
            Return New SizeF(tailles.Select(Function(t) t.Width).DefaultIfEmpty(0).Max(), tailles.Sum(Function(t) t.Height))
        End Function

        Private Sub dessiner_cellule(ByVal g As Graphics, ByVal cellule As XElement, ByVal rect As RectangleF)
            Dim elements As List(Of XNode) = contenu(cellule)
            Dim tailles As List(Of SizeF) = elements.Select(Function(n) mesurer(g, n, rect.Width)).ToList()
            Dim y As Single = rect.Y + position(cellule, "valign", rect.Height, tailles.Sum(Function(t) t.Height))
            For i As Integer = 0 To elements.Count - 1
                Dim x As Single = rect.X + position(cellule, "halign", rect.Width, tailles(i).Width)
                Dim element As XElement = TryCast(elements(i), XElement)
                If element Is Nothing OrElse element.Name = "font" Then
                    'à l'impression sous Mono, un texte dans un rectangle ou découpé n'apparaît pas, et le point donné à
                    'DrawString et la taille du texte sont comptés 100/72 fois : le texte est écrit en (0, 0) d'un repère
                    'déplacé en (x, y) et réduit d'autant
                    Dim etat = g.Save()
                    g.TranslateTransform(x, y)
                    g.ScaleTransform(echelle_texte, echelle_texte)
                    Using police As Font = get_police(element), format As New StringFormat(StringFormatFlags.NoWrap)
                        g.DrawString(texte(elements(i)), police, Brushes.Black, 0, 0, format)
                    End Using
                    g.Restore(etat)
                ElseIf element.Name = "img" Then
                    dessiner_image(g, element, New RectangleF(x, y, tailles(i).Width, tailles(i).Height))
                ElseIf element.Name = "table" Then
                    dessiner_table(g, element, x, y, rect.Width)
                End If
                y = y + tailles(i).Height
            Next
            dessiner_bordures(g, cellule, rect)
        End Sub

        ''' <summary>
        ''' Éléments d'une cellule : font, img, table et texte non vide
        ''' </summary>
        Private Function contenu(ByVal cellule As XElement) As List(Of XNode)
            Return cellule.Nodes().Where(Function(n) TypeOf n Is XElement OrElse CType(n, XText).Value.Trim() <> "").ToList()
        End Function

        Private Function mesurer(ByVal g As Graphics, ByVal noeud As XNode, ByVal largeur_disponible As Single) As SizeF
            Dim element As XElement = TryCast(noeud, XElement)
            If element IsNot Nothing AndAlso element.Name = "table" Then
                Return mesurer_table(g, element, largeur_disponible).Item3
            ElseIf element IsNot Nothing AndAlso element.Name = "img" Then
                Dim largeur As Single = longueur(element, "width", largeur_disponible)
                Dim hauteur As Single = longueur(element, "height", 0)
                If (largeur <= 0 OrElse hauteur <= 0) AndAlso IO.File.Exists(element.@src) Then
                    Using image As Image = charger_image(element.@src)
                        Return New SizeF(image.Width, image.Height)
                    End Using
                End If
                Return New SizeF(Math.Max(largeur, 0), Math.Max(hauteur, 0))
            End If
            Using police As Font = get_police(element)
                Return g.MeasureString(texte(noeud), police, New PointF(0, 0), New StringFormat(StringFormatFlags.NoWrap))
            End Using
        End Function

        Private Sub dessiner_image(ByVal g As Graphics, ByVal element As XElement, ByVal rect As RectangleF)
            If IO.File.Exists(element.@src) Then
                Using image As Image = charger_image(element.@src)
                    g.DrawImage(image, rect)
                End Using
            End If
        End Sub

        Private Function charger_image(ByVal chemin As String) As Image
            Return Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes(chemin)))
        End Function

        ''' <summary>
        ''' Bordures d'une table ou d'une cellule : border-width, que border-left/right/bottom-width remplacent
        ''' </summary>
        Private Sub dessiner_bordures(ByVal g As Graphics, ByVal element As XElement, ByVal rect As RectangleF)
            Dim largeur As Single = longueur(element, "border-width", 0)
            Dim cotes = {Tuple.Create("border-width", rect.Left, rect.Top, rect.Right, rect.Top),
                         Tuple.Create("border-bottom-width", rect.Left, rect.Bottom, rect.Right, rect.Bottom),
                         Tuple.Create("border-left-width", rect.Left, rect.Top, rect.Left, rect.Bottom),
                         Tuple.Create("border-right-width", rect.Right, rect.Top, rect.Right, rect.Bottom)}
            For Each cote In cotes
                Dim epaisseur As Single = If(element.Attribute(cote.Item1) Is Nothing, largeur, longueur(element, cote.Item1, 0))
                If epaisseur > 0 Then
                    Using crayon As New Pen(Color.Black, epaisseur)
                        g.DrawLine(crayon, cote.Item2, cote.Item3, cote.Item4, cote.Item5)
                    End Using
                End If
            Next
        End Sub
#End Region

#Region "Attributs"
        ''' <summary>
        ''' Longueur d'un attribut, en centièmes de pouce ou en % de la référence ; 0 s'il est absent
        ''' </summary>
        Private Function longueur(ByVal element As XElement, ByVal attribut As String, ByVal reference As Single) As Single
            Dim valeur As String = If(element.Attribute(attribut) Is Nothing, "", element.Attribute(attribut).Value.Trim().Replace(",", "."))
            If valeur.EndsWith("%") Then
                Return CSng(Val(valeur) * reference / 100)
            End If
            Return CSng(Val(valeur))
        End Function

        ''' <summary>
        ''' Décalage d'un élément de cette taille dans l'espace disponible selon l'alignement (left/top, center/middle, right/bottom)
        ''' </summary>
        Private Function position(ByVal element As XElement, ByVal attribut As String, ByVal disponible As Single, ByVal taille As Single) As Single
            Select Case element.Attribute(attribut)?.Value
                Case "center", "middle"
                    Return (disponible - taille) / 2
                Case "right", "bottom"
                    Return disponible - taille
                Case Else
                    Return 0
            End Select
        End Function

        ''' <summary>
        ''' Police d'un élément font (family, size en points, font-style italic ou bold)
        ''' </summary>
        Private Function get_police(ByVal element As XElement) As Font
            Dim style As FontStyle = FontStyle.Regular
            Dim taille As Single = 10
            Dim famille As String = Cl_Commun.police_listes
            If element IsNot Nothing Then
                If element.@size <> "" Then
                    taille = Math.Max(CSng(Val(element.@size)), 1)
                End If
                If element.@family <> "" Then
                    famille = element.@family
                End If
                If element.Attribute("font-style")?.Value = "italic" Then
                    style = FontStyle.Italic
                ElseIf element.Attribute("font-style")?.Value = "bold" Then
                    style = FontStyle.Bold
                End If
            End If
            Return New Font(famille, taille, style, GraphicsUnit.Point)
        End Function

        Private Function texte(ByVal noeud As XNode) As String
            If TypeOf noeud Is XElement Then
                Return CType(noeud, XElement).Value
            End If
            Return CType(noeud, XText).Value
        End Function
#End Region

    End Class

End Namespace
