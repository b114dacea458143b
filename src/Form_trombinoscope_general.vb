' Collects the export settings for the general photo board and launches its generation on the main
' form. On load it fills the labels, sets the default choices and lists the classes, each ticked.
' Clicking Générer checks only the fields of the chosen dimension mode and turns millimetre
' entries into pixel sizes with Cl_Commun.ratio_mm_pixel. It then hands the classes, quality and
' sizes to the main form's imprimer_trombinoscope_generique_thread through an asynchronous
' delegate call. Each step catches its own exceptions and reports them through
' Cl_Fonctions.affiche_erreur, so a failure never closes the window.
Imports TrombinoCommun

''' <summary>
''' Fenêtre d'accès aux paramètres d'export du trombinoscope "général"
''' </summary>
Public Partial Class Form_trombinoscope_general

  ' Déclaration des variables
  ' -------------------------

  Private frm_principale As Form_principale

  ''' <summary>
  ''' The signature must match frm_principale.imprimer_trombinoscope_generique_thread exactly, in
  ''' the same order, because generer_trombinoscope binds the delegate to that method and calls it
  ''' through BeginInvoke.
  ''' </summary>
  Private Delegate Sub delegate_type_imprime(ByVal est_trombinoscope_general As Boolean, ByVal noms_classes As List(Of String), ByVal est_qualite_normale As Boolean, ByVal largeur_page As Integer, ByVal hauteur_page As Integer, ByVal nb_eleves_par_ligne As Integer, ByVal nb_lignes As Integer)

#Region "Initialisation de la fenêtre"

  ''' <summary>
  ''' The main form passed in is kept so that generer_trombinoscope can bind the print delegate to
  ''' it; the window has no other way to start a print.
  ''' </summary>
  Public Sub New(ByRef frm_principale_param As Form_principale)
    ' Cet appel est requis par le Concepteur Windows Form.
    InitializeComponent()
    frm_principale = frm_principale_param
  End Sub 'New

  Private Sub Form_trombinoscope_general_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
    charger_formulaire()
  End Sub 'Form_trombinoscope_general_Load

  ''' <summary>
  ''' btn_generer and btn_annuler are custom buttons that raise evenement_click rather than the
  ''' standard Click event.
  ''' </summary>
  Private Sub btn_generer_Click(sender As Object, e As EventArgs) Handles btn_generer.evenement_click
    generer_trombinoscope()
  End Sub

  Private Sub btn_annuler_Click(sender As Object, e As EventArgs) Handles btn_annuler.evenement_click
    annuler()
  End Sub

  Private Sub chk_tout_coche_CheckedChanged(sender As Object, e As EventArgs) Handles chk_tout_coche.CheckedChanged
    cocher_decocher()
  End Sub

  Private Sub rbt_dimensions_par_photo_CheckedChanged(sender As Object, e As EventArgs) Handles rbt_dimensions_par_photo.CheckedChanged
    afficher_pnl_dimensions_par_photo()
  End Sub

  Private Sub rbt_dimensions_globales_CheckedChanged(sender As Object, e As EventArgs) Handles rbt_dimensions_globales.CheckedChanged
    afficher_pnl_dimensions_globales()
  End Sub

  ''' <summary>
  ''' Order matters: the box is ticked before charger_liste_classes runs, because each class is
  ''' added with the box's state and so starts ticked.
  ''' </summary>
  Private Sub charger_formulaire()
    Try
      ' Boutons
      btn_annuler.initialiser()
      btn_generer.initialiser()
      ' Libellés
      charger_libelles()

      ' Sélection radio et checkbox
      rbt_qualite_normale.Checked = True

      ' Setting Checked raises CheckedChanged, so cocher_decocher also runs over whatever items
      ' the list holds at that moment.
      chk_tout_coche.Checked = True
      charger_liste_classes()

      ' Setting Checked raises CheckedChanged only when the value changes, so the explicit call
      ' below still shows the right panel if the radio was already checked.
      rbt_dimensions_globales.Checked = True
      rbt_dimensions_par_photo.Checked = False
      afficher_pnl_dimensions_globales()
    Catch ex As Exception
      Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurChargementFenetre"), ex.Message, "charger_formulaire", Name, True)
    End Try
  End Sub

  Private Sub annuler()
    Try
      Close()
    Catch ex As Exception
      Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurFermetureFenetre"), ex.Message, "annuler", Name, True)
    End Try
  End Sub

  ''' <summary>
  ''' Copies the master box's state onto every class, so unticking it leaves no class selected until
  ''' some are ticked again by hand.
  ''' </summary>
  Private Sub cocher_decocher()
    Try
      Dim i As Integer
      For i = 0 To lst_coch_classes.Items.Count - 1
        Call lst_coch_classes.SetItemChecked(i, chk_tout_coche.Checked)
      Next
    Catch ex As Exception
      Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurCocheDecoche"), ex.Message, "cocher_decocher", Name, True)
    End Try
  End Sub

  ''' <summary>
  ''' The two panels are shown one at a time. Generation decides the mode from which radio is
  ''' checked, not from which panel is visible.
  ''' </summary>
  Private Sub afficher_pnl_dimensions_globales()
    Try
      pnl_dimensions_par_photo.Visible = False
      pnl_dimensions_globales.Visible = True
    Catch ex As Exception
      Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurAfficheDimensionsGlobales"), ex.Message, "afficher_pnl_dimensions_globales", Name, True)
    End Try
  End Sub

  Private Sub afficher_pnl_dimensions_par_photo()
    Try
      pnl_dimensions_globales.Visible = False
      pnl_dimensions_par_photo.Visible = True
    Catch ex As Exception
      Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurAfficheDimensionsParPhoto"), ex.Message, "afficher_pnl_dimensions_par_photo", Name, True)
    End Try
  End Sub

  ''' <summary>
  ''' Validates the fields of the active mode, builds the list of ticked classes, works out the page
  ''' size in pixels and starts printing without waiting for it.
  ''' </summary>
  Private Sub generer_trombinoscope()
    Try
      Dim validation As Boolean
      validation = True
      Dim noms_classes As New List(Of String)
      Dim est_qualite_normale As Boolean

      'verification de la saisie du formulaire
      Dim entier As Integer
      ' IsNumeric accepts decimals, but the Integer.TryParse after it does not, so only whole
      ' numbers above 0 get through. The ElseIf chain stops at the first bad field, so one error is shown
      ' at a time.
      If rbt_dimensions_globales.Checked Then
        ' The fields are checked height first, then width, then the photo count in per-photo mode.
        ' The fields of the other mode are never checked.
        If String.IsNullOrEmpty(txt_hauteur_globale.Text) Then
          Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("saisieHauteurInvalide"), String.Empty, "generer_trombinoscope", Name, False)
          validation = False
        ElseIf Not IsNumeric(txt_hauteur_globale.Text) Then
          Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("saisieHauteurInvalide"), String.Empty, "generer_trombinoscope", Name, False)
          validation = False
        ElseIf Not Integer.TryParse(txt_hauteur_globale.Text, entier) OrElse entier <= 0 Then
          Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("saisieHauteurInvalide"), String.Empty, "generer_trombinoscope", Name, False)
          validation = False
        ElseIf String.IsNullOrEmpty(txt_largeur_globale.Text) Then
          Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("saisieLargeurInvalide"), String.Empty, "generer_trombinoscope", Name, False)
          validation = False
        ElseIf Not IsNumeric(txt_largeur_globale.Text) Then
          Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("saisieLargeurInvalide"), String.Empty, "generer_trombinoscope", Name, False)
          validation = False
        ElseIf Not Integer.TryParse(txt_largeur_globale.Text, entier) OrElse entier <= 0 Then
          Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("saisieLargeurInvalide"), String.Empty, "generer_trombinoscope", Name, False)
          validation = False
        End If
      Else
        If String.IsNullOrEmpty(txt_hauteur_photo.Text) Then
          Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("saisieHauteurInvalide"), String.Empty, "generer_trombinoscope", Name, False)
          validation = False
        ElseIf Not IsNumeric(txt_hauteur_photo.Text) Then
          Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("saisieHauteurInvalide"), String.Empty, "generer_trombinoscope", Name, False)
          validation = False
        ElseIf Not Integer.TryParse(txt_hauteur_photo.Text, entier) OrElse entier <= 0 Then
          Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("saisieHauteurInvalide"), String.Empty, "generer_trombinoscope", Name, False)
          validation = False
        ElseIf String.IsNullOrEmpty(txt_largeur_photo.Text) Then
          Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("saisieLargeurInvalide"), String.Empty, "generer_trombinoscope", Name, False)
          validation = False
        ElseIf Not IsNumeric(txt_largeur_photo.Text) Then
          Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("saisieLargeurInvalide"), String.Empty, "generer_trombinoscope", Name, False)
          validation = False
        ElseIf Not Integer.TryParse(txt_largeur_photo.Text, entier) OrElse entier <= 0 Then
          Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("saisieLargeurInvalide"), String.Empty, "generer_trombinoscope", Name, False)
          validation = False
        ElseIf String.IsNullOrEmpty(txt_nb_photos_par_ligne.Text) Then
          Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("saisieNombrePhotosInvalide"), String.Empty, "generer_trombinoscope", Name, False)
          validation = False
        ElseIf Not IsNumeric(txt_nb_photos_par_ligne.Text) Then
          Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("saisieNombrePhotosInvalide"), String.Empty, "generer_trombinoscope", Name, False)
          validation = False
        ElseIf Not Integer.TryParse(txt_nb_photos_par_ligne.Text, entier) Then
          Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("saisieNombrePhotosInvalide"), String.Empty, "generer_trombinoscope", Name, False)
          validation = False
        ElseIf entier <= 0 Then
          Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("saisieNombrePhotosInvalide"), String.Empty, "generer_trombinoscope", Name, False)
          validation = False
        End If
      End If

      If validation Then
        ' Classes are taken in their list order. If no class is ticked, an empty list is still
        ' passed on.
        For Each nom_classe As String In lst_coch_classes.CheckedItems
          noms_classes.Add(nom_classe)
        Next
        est_qualite_normale = rbt_qualite_normale.Checked

        ' Students are loaded only in per-photo mode, where their count sets the number of rows.
        Dim eleves As New Cl_Eleves
        Dim largeur_page As Integer
        Dim hauteur_page As Integer
        Dim nombre_par_ligne As Integer
        Dim nombre_lignes As Integer
        If rbt_dimensions_globales.Checked Then
          Dim largeur As Double
          Dim hauteur As Double
          ' The text has already passed Integer.TryParse, so Double.Parse gets a whole number of
          ' millimetres. Floor only matters when the ratio is fractional: with a ratio of 3.78,
          ' 210 mm gives Floor(793.8) = 793 pixels.
          largeur = Double.Parse(txt_largeur_globale.Text)
          hauteur = Double.Parse(txt_hauteur_globale.Text)
          largeur_page = CInt(Math.Floor(largeur * Cl_Commun.ratio_mm_pixel))
          hauteur_page = CInt(Math.Floor(hauteur * Cl_Commun.ratio_mm_pixel))
          ' In the whole-page mode no grid is computed, so both counts are passed as 0.
          nombre_par_ligne = 0
          nombre_lignes = 0
        Else
          Dim largeur As Double
          Dim hauteur As Double
          largeur = Double.Parse(txt_largeur_photo.Text)
          hauteur = Double.Parse(txt_hauteur_photo.Text)
          nombre_par_ligne = Integer.Parse(txt_nb_photos_par_ligne.Text)

          ' Loads the students of the ticked classes from Cl_Commun.base_eleve with the class,
          ' idnatio, name and first-name fields.
          eleves.ChargerElevesClasses(noms_classes, Cl_Commun.base_eleve,
                                       Cl_Eleve.champ.classe,
                                       Cl_Eleve.champ.idnatio,
                                       Cl_Eleve.champ.nom,
                                       Cl_Eleve.champ.prenom)
          Dim nb_eleves As Integer = eleves.Count
          ' The division here is a Double division, so Ceiling rounds up any partial row. For
          ' example, 25 students at 4 per line gives 6.25, which becomes 7 rows. With no students,
          ' the result is 0 rows and a page height of 0.
          nombre_lignes = CInt(Math.Ceiling(nb_eleves / nombre_par_ligne))
          ' Each photo cell is floored to whole pixels before it is multiplied, so the page is an
          ' exact multiple of the cell. For example, with a ratio of 3.78, a 35 mm photo gives a
          ' 132 px cell, and 4 per line gives 528 px.
          largeur_page = CInt(Math.Floor(largeur * Cl_Commun.ratio_mm_pixel) * nombre_par_ligne)
          hauteur_page = CInt(Math.Floor(hauteur * Cl_Commun.ratio_mm_pixel) * nombre_lignes)
        End If

        ' Appel de la fonction d'impression
        Dim appel_delegue_imprime As New delegate_type_imprime(AddressOf frm_principale.imprimer_trombinoscope_generique_thread)
        ' The first argument True selects the general board. With no callback and no state object,
        ' the result is never collected and this method returns at once. Exceptions raised inside
        ' the print routine therefore do not reach the Catch below, and the window stays open.
        appel_delegue_imprime.BeginInvoke(True, noms_classes, est_qualite_normale, largeur_page, hauteur_page, nombre_par_ligne, nombre_lignes, Nothing, Nothing)
      End If
    Catch ex As Exception
      Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurGenerationTrombiGenerique"), ex.Message, "generer_trombinoscope", Name, True)
    End Try
  End Sub

  ''' <summary>
  ''' Every caption comes from the language resource by key, so a missing key shows whatever
  ''' get_texte returns for it.
  ''' </summary>
  Private Sub charger_libelles()
    lbl_titre.Text = Cl_Commun.langue.get_texte("genererTrombinoGeneral")
    Text = Cl_Commun.langue.get_texte("genererTrombinoGeneralTitre")
    lbl_classes.Text = Cl_Commun.langue.get_texte("listeClasses")
    btn_annuler.Texte = Cl_Commun.langue.get_texte("annuler")
    btn_generer.Texte = Cl_Commun.langue.get_texte("btnGenerer")

    chk_tout_coche.Text = Cl_Commun.langue.get_texte("toutCoche")

    lbl_qualite_photos.Text = Cl_Commun.langue.get_texte("qualitePhotos")
    ' rbt_qualite_normale shows the "maximale" caption, and its Checked value is what generation
    ' passes on as est_qualite_normale.
    rbt_qualite_normale.Text = Cl_Commun.langue.get_texte("maximale")
    rbt_qualite_reduite.Text = Cl_Commun.langue.get_texte("reduite")

    rbt_dimensions_globales.Text = Cl_Commun.langue.get_texte("dimensionsGlobales")
    rbt_dimensions_par_photo.Text = Cl_Commun.langue.get_texte("dimensionsParPhoto")
    lbl_largeur_globale.Text = Cl_Commun.langue.get_texte("largeurGlobale")
    lbl_hauteur_globale.Text = Cl_Commun.langue.get_texte("hauteurGlobale")
    lbl_largeur_photo.Text = Cl_Commun.langue.get_texte("largeurPhoto")
    lbl_hauteur_photo.Text = Cl_Commun.langue.get_texte("hauteurPhoto")
    lbl_nb_photos_par_ligne.Text = Cl_Commun.langue.get_texte("nombrePhotosParLigne")
  End Sub 'charger_libelles

  ''' <summary>
  ''' Class names come from GetClasses with Nothing as its second argument. The list is cleared
  ''' first so that a second call does not duplicate entries.
  ''' </summary>
  Private Sub charger_liste_classes()
    Try
      Dim eleves As New Cl_Eleves
      Dim classes As List(Of String) = eleves.GetClasses(Cl_Commun.base_eleve, Nothing)
      lst_coch_classes.Items.Clear()
      For Each classe As String In classes
        lst_coch_classes.Items.Add(classe, chk_tout_coche.Checked)
      Next
    Catch ex As Exception
      Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurChargementClasses"), ex.Message, "charger_liste_classes", Name, True)
    End Try
  End Sub
#End Region

End Class
