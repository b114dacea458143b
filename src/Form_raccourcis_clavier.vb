''' <summary>
''' Dialog that lists the application's keyboard shortcuts in the current language and closes on
''' Escape, Enter or its close button. On load, charger_formulaire initialises the close button,
''' fills the title, explanation and button texts, then builds the shortcut list by reusing the
''' localized texts of the matching menu items and buttons. Every step catches its own exceptions
''' and reports them through the shared affiche_erreur routine, passing a localized message, the
''' method name and the form name.
''' </summary>
Public Class Form_raccourcis_clavier
    Private click_gauche As Boolean

    Private Sub Form_raccourcis_clavier_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' All setup happens once here, before the form is shown.
        charger_formulaire()
    End Sub

    Private Sub btn_fermer_Click(sender As Object, e As EventArgs) Handles btn_fermer.evenement_click
        ' The close button raises its own evenement_click event instead of the standard Click.
        fermer()
    End Sub

    Private Sub Form_raccourcis_clavier_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress
        ' Each character typed on the form goes to touches_raccourci, which only reacts to Escape
        ' and Enter.
        touches_raccourci(e)
    End Sub


#Region " Formulaire "

    ''' <summary>
    ''' Initialise la fenêtre
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub charger_formulaire()
        Try
            'initialise la fenêtre
            btn_fermer.initialiser()
            ' Labels are filled before the shortcut list, and both come after the button is
            ' initialised.
            charger_libelles()
            charger_raccourcis()
        Catch ex As Exception
            Call TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurChargementFenetre"), ex.Message, "charger_formulaire", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Charge tout les libellés
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub charger_libelles()
        lbl_titre.Text = TrombinoCommun.Cl_Commun.langue.get_texte("titreRaccourcisClavier")
        lbl_explications.Text = TrombinoCommun.Cl_Commun.langue.get_texte("explicationsRaccourcisClavier")
        Me.Text = TrombinoCommun.Cl_Commun.langue.get_texte("titreRaccourcisClavier")
        btn_fermer.Texte = TrombinoCommun.Cl_Commun.langue.get_texte("fermer")
    End Sub

    ''' <summary>
    ''' Charge les raccourcis claviers
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub charger_raccourcis()
        Try
            ' Clearing first means that calling this again rebuilds the list instead of adding to
            ' it.
            lbl_raccourcis.Text = String.Empty
            ' Menu captions carry "&" mnemonic markers and a trailing "...", and both are removed
            ' here, so "&Ouvrir..." would become "Ouvrir".
            lbl_raccourcis.Text &= "Ctrl+O : " & TrombinoCommun.Cl_Commun.langue.get_texte("menuFichierOuvrir").Replace("&", "").Replace("...", "") & Environment.NewLine
            lbl_raccourcis.Text &= "Ctrl+I : " & TrombinoCommun.Cl_Commun.langue.get_texte("menuFichierImporter").Replace("&", "").Replace("...", "") & Environment.NewLine
            lbl_raccourcis.Text &= "Ctrl+N : " & TrombinoCommun.Cl_Commun.langue.get_texte("menuFichierNouveau").Replace("&", "").Replace("...", "") & Environment.NewLine
            lbl_raccourcis.Text &= "Ctrl+F : " & TrombinoCommun.Cl_Commun.langue.get_texte("rechercherEleve").Replace("&", "").Replace("...", "") & Environment.NewLine
            ' Key names come from localized texts, and the "<" and ">" arrows are stripped from
            ' the previous and next button captions.
            lbl_raccourcis.Text &= TrombinoCommun.Cl_Commun.langue.get_texte("pageHaut") & " : " & TrombinoCommun.Cl_Commun.langue.get_texte("btnElevePrecedent").Replace(">", "").Replace("<", "") & Environment.NewLine
            lbl_raccourcis.Text &= TrombinoCommun.Cl_Commun.langue.get_texte("pageBas") & " : " & TrombinoCommun.Cl_Commun.langue.get_texte("btnEleveSuivante").Replace(">", "").Replace("<", "") & Environment.NewLine
            lbl_raccourcis.Text &= TrombinoCommun.Cl_Commun.langue.get_texte("supprDel") & " : " & TrombinoCommun.Cl_Commun.langue.get_texte("menuPhotosSupprimerPhoto").Replace("&", "").Replace("...", "") & Environment.NewLine
            ' This caption is used as it is, with no characters stripped.
            lbl_raccourcis.Text &= "F8 : " & TrombinoCommun.Cl_Commun.langue.get_texte("menuClicPhotoEleveAbsent") & Environment.NewLine
            lbl_raccourcis.Text &= "Ctrl+T : " & TrombinoCommun.Cl_Commun.langue.get_texte("menuEleveImprimerTrombiClasse").Replace("&", "").Replace("...", "") & Environment.NewLine
        Catch ex As Exception
            ' Lines appended before the failure stay in the label.
            Call TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurChargementListeRaccourcis"), ex.Message, "charger_raccourcis", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' ferme la fenêtre
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub fermer()
        Try
            Me.Close()
        Catch ex As Exception
            Call TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurFermetureFenetre"), ex.Message, "fermer", Me.Name, True)
        End Try
    End Sub

#End Region

#Region " Toucher raccourci "

    ''' <summary>
    ''' Analyser les raccourcis clavier
    ''' </summary>
    ''' <param name="touche"></param>
    ''' <remarks></remarks>
    Private Sub touches_raccourci(ByVal touche As KeyPressEventArgs)
        Try
            ' Asc gives the character code, and Keys.Escape (27) and Keys.Enter (13) equal the ESC
            ' and carriage-return codes. Setting Handled stops any further handling of the key.
            If Asc(touche.KeyChar) = Keys.Escape Then
                touche.Handled = True
                fermer()
            ElseIf Asc(touche.KeyChar) = Keys.Enter Then
                touche.Handled = True
                fermer()
            End If
        Catch ex As Exception
            Call TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurAccesToucheRaccourci"), ex.Message, "touches_raccourci", Me.Name, True)
        End Try
    End Sub

#End Region

End Class
