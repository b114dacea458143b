Namespace Global.TrombinoCommun

    ''' <summary>
    ''' Export des photos des élèves cochés (ou de toutes les classes) vers un répertoire, chaque
    ''' photo étant nommée selon un format : [Nom], [Prenom], [particule], [classe], [numero_ine],
    ''' [est_frere_soeur]. Utilisée aussi sans être affichée pour les exports automatiques.
    ''' </summary>
    Public Class Form_exporter_photos
        Inherits Form

#Region "Declaration des variables"
        ''' <summary>
        ''' The predefined formats are listed first in the combo box, and the first one is the
        ''' default selection.
        ''' </summary>
        Private Shared ReadOnly formats_predefinis As String() = {"[Nom] [Prenom]", "[Prenom] [Nom]", "[classe]-[Nom] [Prenom]", "[numero_ine]"}
        ''' <summary>
        ''' The main form is used to save the configuration after a new format is added and to read
        ''' the pupil selected there.
        ''' </summary>
        Private ReadOnly frm_principale As Form_principale
        ''' <summary>
        ''' Filled by charger_formulaire in the same order as the lst_eleves items, so index i means
        ''' the same pupil in both. cocher_eleves_classe, cocher_eleve_en_cours and est_coche rely
        ''' on this.
        ''' </summary>
        Private ReadOnly eleves As New Cl_Eleves
        Private ReadOnly lst_classes As New CheckedListBox With {.Location = New Point(12, 12), .Size = New Size(180, 300), .CheckOnClick = True}
        Private ReadOnly lst_eleves As New CheckedListBox With {.Location = New Point(200, 12), .Size = New Size(420, 300), .CheckOnClick = True}
        Private WithEvents coch_toutes_les_classes As New CheckBox With {.Location = New Point(12, 318), .Size = New Size(300, 22)}
        Private ReadOnly lbl_format As New Label With {.Location = New Point(12, 350), .Size = New Size(180, 22)}
        Private ReadOnly cbo_format As New ComboBox With {.Location = New Point(200, 347), .Size = New Size(420, 22)}
        Private ReadOnly coch_sous_repertoire As New CheckBox With {.Location = New Point(200, 376), .Size = New Size(420, 22)}
        Private ReadOnly txt_repertoire As New TextBox With {.Location = New Point(12, 408), .Size = New Size(500, 22)}
        Private WithEvents btn_parcourir As New Button With {.Location = New Point(520, 406), .Size = New Size(100, 26)}
        Private WithEvents btn_exporter As New Button With {.Location = New Point(356, 446), .Size = New Size(150, 28)}
        Private WithEvents btn_annuler As New Button With {.Location = New Point(514, 446), .Size = New Size(106, 28)}
        ''' <summary>
        ''' Dernier export : les suppressions de photos y sont répercutées (supprimer_photos_draratro)
        ''' </summary>
        Private format_dernier_export As String = ""
        ''' <summary>
        ''' The directory, sub-folder choice and format of the last export are kept so
        ''' supprimer_photos_draratro can rebuild the same file names.
        ''' </summary>
        Private repertoire_dernier_export As String = ""
        Private sous_repertoire_dernier_export As Boolean = False
        ''' <summary>
        ''' This counts the files copied by the latest export. It is reset at the start of each one.
        ''' </summary>
        Private nb_photos_exportees As Integer = 0
#End Region

#Region "Constructeur"
        ''' <summary>
        ''' The constructor only places the controls. Texts, classes, pupils and formats are filled
        ''' by charger_formulaire.
        ''' </summary>
        Public Sub New(ByVal frm_principale As Form_principale, ByVal infos_application As Cl_InfosApplication)
            Me.frm_principale = frm_principale
            Name = "Form_exporter_photos"
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterParent
            MaximizeBox = False
            MinimizeBox = False
            ClientSize = New Size(632, 486)
            Controls.AddRange(New Control() {lst_classes, lst_eleves, coch_toutes_les_classes, lbl_format, cbo_format, coch_sous_repertoire, txt_repertoire, btn_parcourir, btn_exporter, btn_annuler})
            ' ItemCheck is attached here so that checking a class also checks its pupils.
            AddHandler lst_classes.ItemCheck, AddressOf cocher_eleves_classe
        End Sub
#End Region

#Region "Procedures evenementielles"
        ''' <summary>
        ''' Load fires only when the form is shown. A form used without display has empty lists
        ''' unless charger_formulaire is called.
        ''' </summary>
        Private Sub Form_exporter_photos_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            charger_formulaire()
        End Sub

        ''' <summary>
        ''' With the option on, the export ignores what is checked (see exporter_photos_format), so
        ''' both lists are disabled.
        ''' </summary>
        Private Sub coch_toutes_les_classes_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles coch_toutes_les_classes.CheckedChanged
            lst_classes.Enabled = Not coch_toutes_les_classes.Checked
            lst_eleves.Enabled = Not coch_toutes_les_classes.Checked
        End Sub

        Private Sub btn_parcourir_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_parcourir.Click
            Using dlg_repertoire As New FolderBrowserDialog With {.SelectedPath = txt_repertoire.Text}
                If dlg_repertoire.ShowDialog() = DialogResult.OK Then
                    txt_repertoire.Text = dlg_repertoire.SelectedPath
                End If
            End Using
        End Sub

        Private Sub btn_exporter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_exporter.Click
            ' Without a destination directory, the export is refused before anything is written.
            If txt_repertoire.Text.Trim() = "" Then
                Cl_Fonctions.affiche_information(Cl_Commun.langue.get_texte("aucunRepertoireSelectionne"), "btn_exporter_Click", Name)
                Return
            End If
            ' Un format saisi par l'utilisateur est gardé dans le fichier de configuration
            If cbo_format.Text.Trim() <> "" AndAlso Not cbo_format.Items.Contains(cbo_format.Text) Then
                Cl_Commun.export_formats_personnalises.Add(cbo_format.Text)
                frm_principale.generer_fichier_configuration()
            End If
            ' This uses full-size photos, no single pupil or class, and only photo 1 of each
            ' pupil. The checked pupils are used, or all pupils when the option is on.
            exporter_photos_format(cbo_format.Text, txt_repertoire.Text, True, "", "", coch_sous_repertoire.Checked, False)
            ' The message reports how many files were copied, not how many pupils were checked.
            Cl_Fonctions.affiche_information(Cl_Commun.langue.get_texte("exportPhotosTermine") & " " & nb_photos_exportees, "btn_exporter_Click", Name)
            Close()
        End Sub

        Private Sub btn_annuler_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_annuler.Click
            Close()
        End Sub

        ''' <summary>
        ''' Cocher ou décocher une classe coche ou décoche ses élèves
        ''' </summary>
        Private Sub cocher_eleves_classe(ByVal sender As Object, ByVal e As ItemCheckEventArgs)
            ' ItemCheck is raised before the state changes, so e.NewValue gives the state the
            ' class is about to take. It is applied to every pupil whose class matches the item
            ' text.
            For i As Integer = 0 To eleves.Count - 1
                If eleves(i).classe = lst_classes.Items(e.Index).ToString() Then
                    lst_eleves.SetItemChecked(i, e.NewValue = CheckState.Checked)
                End If
            Next
        End Sub
#End Region

#Region "Fonctions et procedures"
        ''' <summary>
        ''' Libellés, classes, élèves (dans l'ordre classe, nom, prénom) et formats de noms
        ''' </summary>
        Public Sub charger_formulaire()
            Try
                Text = Cl_Commun.langue.get_texte("titreExporter")
                coch_toutes_les_classes.Text = Cl_Commun.langue.get_texte("toutesLesClasses")
                lbl_format.Text = Cl_Commun.langue.get_texte("formatNomPhotos")
                coch_sous_repertoire.Text = Cl_Commun.langue.get_texte("sousRepertoireParClasse")
                btn_parcourir.Text = Cl_Commun.langue.get_texte("parcourir")
                btn_exporter.Text = Cl_Commun.langue.get_texte("titreExporter")
                btn_annuler.Text = Cl_Commun.langue.get_texte("annuler")
                lst_classes.Items.Clear()
                ' A separate Cl_Eleves is created just to read the list of classes.
                lst_classes.Items.AddRange(New Cl_Eleves().GetClasses(Cl_Commun.base_eleve, Nothing).ToArray())
                eleves.ChargerElevesClasses(New List(Of String), Cl_Commun.base_eleve, Cl_Eleve.champ.classe, Cl_Eleve.champ.nom, Cl_Eleve.champ.prenom)
                lst_eleves.Items.Clear()
                For Each eleve As Cl_Eleve In eleves
                    ' Each item shows "class - name first name". Pupils with an empty class show
                    ' Cl_Eleve.pas_de_classe instead.
                    lst_eleves.Items.Add(If(eleve.classe = "", Cl_Eleve.pas_de_classe, eleve.classe) & " - " & eleve.nom & " " & eleve.prenom)
                Next
                cbo_format.Items.Clear()
                cbo_format.Items.AddRange(formats_predefinis)
                ' Empty saved formats are skipped, so they never appear as blank entries.
                cbo_format.Items.AddRange(Cl_Commun.export_formats_personnalises.Where(Function(f) f <> "").ToArray())
                cbo_format.Text = formats_predefinis(0)
            Catch ex As Exception
                Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurChargementFenetre"), ex.Message, "charger_formulaire", Name, True)
            End Try
        End Sub

        ''' <summary>
        ''' This only works after charger_formulaire has filled lst_eleves. Before that, the loop
        ''' does nothing.
        ''' </summary>
        Public Sub cocher_tous_les_eleves()
            For i As Integer = 0 To lst_eleves.Items.Count - 1
                lst_eleves.SetItemChecked(i, True)
            Next
        End Sub

        ''' <summary>
        ''' Coche le seul élève sélectionné dans la fenêtre principale
        ''' </summary>
        Public Sub cocher_eleve_en_cours()
            ' The main list's SelectedValue is compared as text with num_auto. If nothing is
            ' selected, every pupil is unchecked.
            Dim valeur_eleve As Object = frm_principale.get_objet_lst_eleves().SelectedValue
            For i As Integer = 0 To eleves.Count - 1
                lst_eleves.SetItemChecked(i, valeur_eleve IsNot Nothing AndAlso eleves(i).num_auto.ToString() = valeur_eleve.ToString())
            Next
        End Sub

        ''' <summary>
        ''' Option "toutes les classes" : l'export prend alors tous les élèves, cochés ou non
        ''' </summary>
        Public Sub active_coche_toutes_les_classes(ByVal etat As Boolean)
            ' Setting Checked raises CheckedChanged, which also disables or re-enables the two
            ' lists.
            coch_toutes_les_classes.Checked = etat
        End Sub

        ''' <summary>
        ''' Copie les photos vers repertoire_destination, nommées selon format_nom.
        ''' photos_normales : photo en taille normale (sinon la photo réduite).
        ''' valeur_eleve (num_auto) / nom_classe : l'élève ou la classe à exporter ; vides, les élèves
        ''' cochés (tous si l'option toutes les classes est active).
        ''' creer_sous_repertoire : un sous-répertoire par classe.
        ''' toutes_les_photos : toutes les photos de l'élève (la 2e est nommée [nom]-2...), sinon la photo 1.
        ''' </summary>
        Public Sub exporter_photos_format(ByVal format_nom As String, ByVal repertoire_destination As String, ByVal photos_normales As Boolean, ByVal valeur_eleve As String, ByVal nom_classe As String, ByVal creer_sous_repertoire As Boolean, ByVal toutes_les_photos As Boolean)
            Try
                ' These three fields are saved before the loop, so they describe this export even
                ' if it stops on an error.
                format_dernier_export = format_nom
                repertoire_dernier_export = repertoire_destination
                sous_repertoire_dernier_export = creer_sous_repertoire
                nb_photos_exportees = 0
                ' Paths are kept in lower case, so names that differ only by case are also treated
                ' as duplicates.
                Dim noms_utilises As New List(Of String)
                Dim eleves_classe As New Cl_Eleves
                ' An empty nom_classe gives an empty class list. Otherwise the list holds just
                ' that class.
                eleves_classe.ChargerElevesClasses(If(nom_classe = "", New List(Of String), New List(Of String) From {nom_classe}), Cl_Commun.base_eleve, Cl_Eleve.champ.classe, Cl_Eleve.champ.nom, Cl_Eleve.champ.prenom)
                For Each eleve As Cl_Eleve In eleves_classe
                    ' When a num_auto is given, every other pupil is skipped.
                    If valeur_eleve <> "" AndAlso eleve.num_auto.ToString() <> valeur_eleve Then Continue For
                    ' The checkboxes matter only when neither a pupil nor a class is given and the
                    ' all-classes option is off.
                    If valeur_eleve = "" AndAlso nom_classe = "" AndAlso Not coch_toutes_les_classes.Checked AndAlso Not est_coche(eleve) Then Continue For
                    Dim nom_fichier As String = get_nom_fichier(format_nom, eleve)
                    ' When the format gives an empty name, nothing is written for that pupil.
                    If nom_fichier = "" Then Continue For
                    ' Deux élèves du même nom ne s'écrasent pas : le second devient "[nom] (2)"
                    Dim repertoire As String = get_repertoire_eleve(repertoire_destination, creer_sous_repertoire, eleve)
                    ' For example, a first "name" gives repertoire & "name". A second pupil giving
                    ' the same name gets "name (2)", and a third gets "name (3)".
                    Dim chemin As String = repertoire & nom_fichier
                    Dim n As Integer = 1
                    While noms_utilises.Contains(chemin.ToLower())
                        n += 1
                        chemin = repertoire & nom_fichier & " (" & n & ")"
                    End While
                    noms_utilises.Add(chemin.ToLower())
                    ' Only the first photo is copied unless toutes_les_photos is set. In that case
                    ' the loop runs up to the count of normal photos, and a count of 0 copies
                    ' nothing.
                    For index_photo As Integer = 1 To If(toutes_les_photos, eleve.get_nb_photos(Cl_Commun.TypePhoto.NORMALE), 1)
                        Dim source As String = eleve.get_chemin_photo(If(photos_normales, Cl_Commun.TypePhoto.NORMALE, Cl_Commun.TypePhoto.REDUITE), index_photo)
                        ' A missing photo is skipped and not counted.
                        If IO.File.Exists(source) Then
                            ' The directory is created only when a photo is actually copied into
                            ' it, so a class with no photos leaves no empty sub-folder.
                            Cl_Fonctions.creer_repertoire(repertoire)
                            ' Photo 2 of "name (2)" becomes "name (2)-2" followed by the photo
                            ' extension. An existing file is overwritten.
                            IO.File.Copy(source, chemin & If(index_photo > 1, "-" & index_photo, "") & Cl_Commun.extension_photos, True)
                            nb_photos_exportees += 1
                        End If
                    Next
                Next
            Catch ex As Exception
                ' An error stops the remaining pupils. Files already copied stay in place, and
                ' nb_photos_exportees counts them.
                Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurExportPhotos"), ex.Message, "exporter_photos_format", Name, True)
            End Try
        End Sub

        ''' <summary>
        ''' Supprime du dernier export la photo index_photo de l'élève
        ''' </summary>
        Public Sub supprimer_photos_draratro(ByVal eleve As Cl_Eleve, ByVal index_photo As Integer)
            ' If nothing has been exported yet by this form, there is nothing to delete.
            If repertoire_dernier_export = "" Then
                Return
            End If
            ' The path is rebuilt the same way as the copy: directory, optional class sub-folder,
            ' formatted name, "-n" for photos after the first, then the extension.
            Dim chemin As String = get_repertoire_eleve(repertoire_dernier_export, sous_repertoire_dernier_export, eleve) & get_nom_fichier(format_dernier_export, eleve) & If(index_photo > 1, "-" & index_photo, "") & Cl_Commun.extension_photos
            If IO.File.Exists(chemin) Then
                IO.File.Delete(chemin)
            End If
        End Sub

        ''' <summary>
        ''' Nom de fichier (sans extension) d'un élève selon le format
        ''' </summary>
        Private Shared Function get_nom_fichier(ByVal format_nom As String, ByVal eleve As Cl_Eleve) As String
            Dim nom As String = format_nom
            ' The placeholders are replaced in this order and are case-sensitive, so "[nom]" stays
            ' as typed. For example, "[classe]-[Nom] [Prenom]" for class 3A gives "3A-" followed
            ' by the name and first name. [est_frere_soeur] becomes "FS-" or nothing.
            For Each champ As String() In {({"[Nom]", eleve.nom}), ({"[Prenom]", eleve.prenom}), ({"[particule]", eleve.particule}), ({"[classe]", eleve.classe}), ({"[numero_ine]", eleve.numero_ine}), ({"[est_frere_soeur]", If(eleve.est_frere_soeur, "FS-", "")})}
                nom = nom.Replace(champ(0), champ(1))
            Next
            Return Cl_Fonctions.enlever_caracteres_speciaux(nom)
        End Function

        Private Shared Function get_repertoire_eleve(ByVal repertoire_destination As String, ByVal creer_sous_repertoire As Boolean, ByVal eleve As Cl_Eleve) As String
            ' For example, destination D:\exp with sub-folders and class 3A gives D:\exp\3A\.
            ' Without sub-folders it gives D:\exp\. An empty class uses Cl_Eleve.pas_de_classe as
            ' the folder name.
            Return repertoire_destination & "\" & If(creer_sous_repertoire, Cl_Fonctions.enlever_caracteres_speciaux(If(eleve.classe = "", Cl_Eleve.pas_de_classe, eleve.classe)) & "\", "")
        End Function

        ''' <summary>
        ''' This finds the pupil by num_auto in eleves, then reads the checkbox at the same index.
        ''' It returns False if the pupil is not found, which includes the case where the lists were
        ''' never loaded.
        ''' </summary>
        Private Function est_coche(ByVal eleve As Cl_Eleve) As Boolean
            For i As Integer = 0 To eleves.Count - 1
                If eleves(i).num_auto = eleve.num_auto Then
                    Return lst_eleves.GetItemChecked(i)
                End If
            Next
            Return False
        End Function
#End Region

    End Class

End Namespace
