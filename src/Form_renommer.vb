Imports TrombinoCommun
Imports System.Data.OleDb

''' <summary>
''' Dialog that renames one class for every pupil and then refreshes the main window it was given in
''' the constructor.
''' </summary>
Public Class Form_renommer

    '================================================================================
    'Nom de la classe modifiée
    '================================================================================
    Private classe_modifiee As String

    '================================================================================
    'Constructeur
    '================================================================================
    Public Sub New(ByVal une_classe As String, ByRef frm_principale_param As Form_principale)

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()

        'Classe modifiée dans le formulaire
        Me.classe_modifiee = une_classe

        'Formulaire pricnipal
        Me.frm_principale = frm_principale_param

    End Sub

    '================================================================================
    'Rappel sur la fenêtre principale
    '================================================================================
    Private frm_principale As Form_principale

#Region " Code généré par le Concepteur Windows Form "

    Private Sub Form_renommer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        charger_formulaire()
    End Sub

    ''' <summary>
    ''' Cl_Bouton raises evenement_click, not the standard Click event.
    ''' </summary>
    Private Sub btn_annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_annuler.evenement_click
        annuler()
    End Sub

    Private Sub btn_modifier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_modifier.evenement_click
        renommer_classe()
    End Sub

    Private Sub txt_nom_classe_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_nom_classe.KeyPress
        ' Escape and Enter in the new-name box act as the Cancel and Rename buttons.
        Call touches_raccourci(e)
    End Sub

#End Region

    '==================================================================================================================================================================
    'Routine   : charger_formulaire
    'But       : Chargment des options du formulaire
    'Entrée(s) : 
    'Sortie(s) : 
    '==================================================================================================================================================================
    Private Sub charger_formulaire()

        Try

            'Initialisation du bouton
            btn_annuler.initialiser()
            btn_modifier.initialiser()

            'Charge les libellés de la fenêtre
            charger_libelles()

            'Charge la classe et ses informations
            charger_classe()

        Catch ex As Exception
            ' The error is shown, but the dialog is still displayed with whatever was loaded
            ' before the failure.
            Call Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurChargementFenetre"), ex.Message, "charger_formulaire", Me.Name, True)
        End Try

    End Sub

    '==================================================================================================================================================================
    'Nom   : annuler
    'But   : Ferme la fenêtre sans appliquer les modifications
    'Entrée(s) : 
    'Sortie(s) :
    '==================================================================================================================================================================
    Private Sub annuler()

        Try

            ' Closing here writes nothing, so the database is left as it was.
            Me.Close()

        Catch ex As Exception
            Call Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurFermetureFenetre"), ex.Message, "annuler", Me.Name, True)
        End Try

    End Sub

    '==================================================================================================================================================================
    'Routine   : renommer_classe
    'But       : Sauvegarde les modifications de nom de classe dans la base de données
    'Entrée(s) : 
    'Sortie(s) : 
    '==================================================================================================================================================================
    Private Sub renommer_classe()

        Dim resultSQL As OleDbDataReader
        Dim requeteSQL As String
        Dim nombre_eleves As Integer
        Dim renommage_ok As Boolean
        Dim nouvelle_classe As String

        ' Any failure, including from the database, goes to the handler below. Steps after the
        ' failing one do not run, and the dialog is not closed.
        Try

            'Contrôle la saisie du nom de la classe
            If (Me.txt_nom_classe.Text.Trim = "") Then

                ' An empty name or one made only of spaces is refused before any query runs.
                Call Cl_Fonctions.affiche_information(Cl_Commun.langue.get_texte("saisirClasseDifferente"), "renommer_classe", Me.Name)
                'Si le nom de classe est différent de l'ancienne classe
            ElseIf Me.txt_nom_classe.Text.Trim = Me.classe_modifiee Then

                ' A rename to the current name would change nothing, so it gets the same message
                ' as an empty entry.
                Call Cl_Fonctions.affiche_information(Cl_Commun.langue.get_texte("saisirClasseDifferente"), "renommer_classe", Me.Name)
            Else

                'Enregistrement de la nouvelle classe
                nouvelle_classe = Me.txt_nom_classe.Text.Trim

                'Traitement de la fenêtre qui ne se ferme pas pour le moment
                renommage_ok = True

                'Regarde s'il existe déjà des élèves dans la classe saisie
                requeteSQL = "SELECT COUNT(*) as nb_eleves " & _
                             "FROM eleves " & _
                             "WHERE classe = '" & nouvelle_classe.Replace("'", "''") & "';"

                ' Counts the pupils who already have the new name. If there are any, the user must
                ' confirm the merge; the first button ("No") cancels the rename and leaves the
                ' dialog open.
                resultSQL = Cl_Fonctions.ExecuterSQLRetour(Cl_Commun.base_eleve, requeteSQL, False)

                ' COUNT(*) with no GROUP BY always returns exactly one row, so Read finds it even
                ' when the count is zero.
                If resultSQL.Read Then

                    'Recupére le nombre d'élèves dans la classe à renommer
                    nombre_eleves = Integer.Parse(resultSQL("nb_eleves").ToString)

                    'Vérifie que le nombre d'élèves n'est pas nul
                    If nombre_eleves > 0 Then

                        'Variable pour autoriser la création de la classe ou non
                        'Déclaration de classe dans la boite de dialogue si le résultat est nul 
                        Dim msgbox_classes As New Form_MsgBox(Cl_Commun.langue.get_texte("RenommerClasseDejaExistante"), Cl_Commun.langue.get_texte("RenommerClasseDejaExistanteTitre"), Cl_Commun.langue.get_texte("valeurNon"), Cl_Commun.langue.get_texte("valeurOui"), "")
                        'Bouton cliqué
                        If msgbox_classes.boutonClick = Form_MsgBox.bouton1 Then

                            'S'il n'y a pas création, la classe ne peut pas être crée
                            renommage_ok = False
                        End If
                    End If

                End If
                ' Runs whether or not a row was read, so the count query is finished before the
                ' UPDATE below changes the same table.
                resultSQL.Close()

                'S'il n'y a pas création, la classe ne peut pas être crée
                If renommage_ok = True Then

                    'Requête de mise à jour de l'élève
                    requeteSQL = "UPDATE eleves SET " &
                                   "classe = '" & nouvelle_classe.Replace("'", "''") & "' " &
                                "WHERE classe = '" & Me.classe_modifiee.Replace("'", "''") & "';"
                    ' Moves every pupil stored under the old name to the new one. Pupils who
                    ' already had the new name stay, so the two classes merge and the old name
                    ' stops existing. The main window is then refilled, the new class is selected,
                    ' and the pupil selection is restored by list position, not by pupil.
                    Cl_Fonctions.ExecuterSQL(Cl_Commun.base_eleve, requeteSQL)

                    'Enregistrement du numéro du dernier élève actuellement sélectionné (avant le renommage de l'ancienne classe)
                    Dim numero_eleve_actuel As Integer = Me.frm_principale.lst_eleves.SelectedIndex

                    'Remplit la liste des classes
                    Me.frm_principale.remplir_liste_classes()
                    'Réaffiche le nom de la classe
                    Me.frm_principale.lst_classes.Text = nouvelle_classe
                    'Se place sur l'élève qui était sélectionné avant le renommage de l'ancienne classe
                    Me.frm_principale.lst_eleves.SelectedIndex = numero_eleve_actuel

                    'Ferme la fenêtre
                    Me.Close()

                End If

            End If

        Catch ex As Exception
            ' The dialog stays open, so the user can correct the name and try again.
            Call Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurMiseAJourClasse"), ex.Message, "renommer_classe", Me.Name, True)
        End Try

    End Sub

    '==================================================================================================================================================================
    'Routine   : touches_raccourci
    'But       : Gestion des touches de raccourci de la fenêtre
    'Entrée(s) : Touche
    'Sortie(s) :
    '==================================================================================================================================================================
    Private Sub touches_raccourci(ByVal touche As Windows.Forms.KeyPressEventArgs)

        ' KeyPress delivers Escape as character 27 and Enter as character 13, the same numbers as
        ' Keys.Escape and Keys.Enter, so the character codes can be compared with them.
        Try

            'Vérifie si la touche raccourcie est la touche Echap
            If Microsoft.VisualBasic.Asc(touche.KeyChar) = Keys.Escape Then

                'Empêche le bip de Windows de se déclencher
                touche.Handled = True

                'Ferme la fenêtre
                annuler()

                'Vérifie si la touche raccourcie est la touche Entrée
            ElseIf Microsoft.VisualBasic.Asc(touche.KeyChar) = Keys.Enter Then

                'Empêche le bip de Windows de se déclencher
                touche.Handled = True

                'Crée la classe
                renommer_classe()
            End If

        Catch ex As Exception
            Call Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurAccesToucheRaccourci"), ex.Message, "touches_raccourci", Me.Name, True)
        End Try

    End Sub

    '==================================================================================================================================================================
    'Routine   : charger_classe
    'But       : Charge le nom de la classe par défaut
    'Entrée(s) : 
    'Sortie(s) : 
    '==================================================================================================================================================================
    Private Sub charger_classe()

        Try

            ' Shown read-only as a reminder of which class is being renamed.
            Me.txt_nom_classe_actuel.Text = Me.classe_modifiee
            ' The new-name box starts with the current name. Confirming it unchanged therefore
            ' triggers the "choose a different name" message.
            Me.txt_nom_classe.Text = Me.classe_modifiee

        Catch ex As Exception
            Call Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("lectureEleveImpossible"), ex.Message, "charger_classe", Me.Name, True)
        End Try

    End Sub

    '==================================================================================================================================================================
    'Nom   : charger_libelles
    'But   : Charge tous les libellés de la fenêtre
    'Entrée(s) :
    'Sortie(s) :
    '==================================================================================================================================================================
    Private Sub charger_libelles()

        Try

            Me.lbl_titre.Text = Cl_Commun.langue.get_texte("titreRenommerClasse")

            Me.lbl_nom_classe_actuel.Text = Cl_Commun.langue.get_texte("classeLibelle")
            Me.lbl_nom_classe.Text = Cl_Commun.langue.get_texte("nouveauNom")

            Me.btn_annuler.Texte = Cl_Commun.langue.get_texte("annuler")
            Me.btn_modifier.Texte = Cl_Commun.langue.get_texte("btnModifier")

        Catch ex As Exception
            Call Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurChargementLibelles"), ex.Message, "charger_libelles", Me.Name, True)
        End Try

    End Sub

End Class
