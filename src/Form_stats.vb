''' <summary>
''' Shows summary figures about the data: the establishment name, the number of distinct classes and
''' the number of students, each read with its own query on Cl_Commun.base_eleve through
''' ExecuterSQLRetour. On Load, charger_formulaire initialises the close button and sets the
''' translated captions, then runs the three queries in turn. Each query method has its own Try, so
''' a failing query is reported and the next ones still run. Each query opens a data reader, copies
''' one value from the first row into a label and closes the reader. The window closes through the
''' button, Escape or Enter.
''' </summary>
Public Class Form_stats

    'Variables propres
    Dim click_gauche As Boolean

    Sub New()
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()

    End Sub

    Private Sub Form_stats_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        charger_formulaire()
    End Sub

    ''' <summary>
    ''' This handles the custom evenement_click event of btn_fermer rather than a standard Click.
    ''' </summary>
    Private Sub btn_fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_fermer.evenement_click
        fermer()
    End Sub

    Private Sub Form_stats_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        touches_raccourci(e)
    End Sub

    Private Sub charger_formulaire()
        Try
            btn_fermer.initialiser()
            charger_libelles()
            remplir_titre()
            remplir_nombre_classes()
            remplir_nombre_eleves()
        Catch ex As Exception
            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurChargementFenetre"), ex.Message, "charger_formulaire", Me.Name, True)
        End Try
    End Sub

    Private Sub fermer()
        Try
            Me.Close()
        Catch ex As Exception
            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurFermetureFenetre"), ex.Message, "fermer", Me.Name, True)
        End Try
    End Sub

    Private Sub touches_raccourci(ByVal touche As KeyPressEventArgs)
        Try
            ' Both Escape and Enter close the window.
            If Asc(touche.KeyChar) = Keys.Escape Then
                touche.Handled = True
                fermer()
            ElseIf Asc(touche.KeyChar) = Keys.Enter Then
                touche.Handled = True
                fermer()
            End If
        Catch ex As Exception
            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurAccesToucheRaccourci"), ex.Message, "touches_raccourci", Me.Name, True)
        End Try
    End Sub

    Private Sub remplir_titre()
        Try
            Dim requete_sql_affichage_infos As String
            Dim drd_infos As OleDb.OleDbDataReader

            requete_sql_affichage_infos = "SELECT * FROM infos_etablissement;"
            drd_infos = TrombinoCommun.Cl_Fonctions.ExecuterSQLRetour(TrombinoCommun.Cl_Commun.base_eleve, requete_sql_affichage_infos, False)
            ' Only the first row is used; if no row comes back, the label keeps its designer text.
            If drd_infos.Read Then
                lbl_structure.Text = drd_infos.Item("libelle").ToString
            End If
            drd_infos.Close()
            drd_infos = Nothing
        Catch ex As Exception
            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurLectureNomEtablissement"), ex.Message, "remplir_titre", Me.Name, True)
        End Try
    End Sub

    Private Sub remplir_nombre_classes()
        Try
            Dim requete_sql_nb_classes As String
            Dim drd_nb_classes As OleDb.OleDbDataReader

            ' The outer COUNT counts the rows of a DISTINCT subquery, which gives the number of
            ' different classe values compared as text after CStr. For example, classes 3A, 3A and
            ' 4B give 2.
            requete_sql_nb_classes = "SELECT COUNT(*) as nombre_classes FROM (SELECT DISTINCT CStr(classe) FROM eleves);"
            drd_nb_classes = TrombinoCommun.Cl_Fonctions.ExecuterSQLRetour(TrombinoCommun.Cl_Commun.base_eleve, requete_sql_nb_classes, False)
            ' A COUNT without GROUP BY returns exactly one row, whose column is named by the alias
            ' nombre_classes.
            If drd_nb_classes.Read Then
                lbl_nb_classes.Text = drd_nb_classes.Item("nombre_classes").ToString
            End If
            drd_nb_classes.Close()
            drd_nb_classes = Nothing
        Catch ex As Exception
            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurComptageNbClasses"), ex.Message, "remplir_nombre_classes", Me.Name, True)
        End Try
    End Sub

    Private Sub remplir_nombre_eleves()
        Try
            Dim requete_sql_nb_eleves As String
            Dim drd_nb_eleves As OleDb.OleDbDataReader

            ' This counts every row of eleves, one per student record.
            requete_sql_nb_eleves = "SELECT COUNT(*) as nombre_eleves FROM eleves;"
            drd_nb_eleves = TrombinoCommun.Cl_Fonctions.ExecuterSQLRetour(TrombinoCommun.Cl_Commun.base_eleve, requete_sql_nb_eleves, False)
            If drd_nb_eleves.Read Then
                lbl_nb_eleves.Text = drd_nb_eleves.Item("nombre_eleves").ToString
            End If
            drd_nb_eleves.Close()
            drd_nb_eleves = Nothing
        Catch ex As Exception
            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurComptageNbEleves"), ex.Message, "remplir_nombre_eleves", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' There is no Try here, so an error goes to charger_formulaire's Catch and the three query
    ''' methods after it are then skipped.
    ''' </summary>
    Private Sub charger_libelles()
        lbl_titre.Text = TrombinoCommun.Cl_Commun.langue.get_texte("statsSurDonnees")
        lbl_classes.Text = TrombinoCommun.Cl_Commun.langue.get_texte("nbTotalClasses")
        lbl_eleves.Text = TrombinoCommun.Cl_Commun.langue.get_texte("nbTotalEleves")
        ' Texte de la fenetre
        Me.Text = TrombinoCommun.Cl_Commun.langue.get_texte("stats")
        ' Texte des libelles/liens/titres...
        btn_fermer.Texte = TrombinoCommun.Cl_Commun.langue.get_texte("fermer")
    End Sub

End Class
