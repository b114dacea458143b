Namespace Global.TrombinoCommun

    ''' <summary>
    ''' Export de la liste des élèves dans un fichier CSV (séparateur de la configuration) : une ligne
    ''' d'en-tête puis chaque élève (nom, prénom, classe, numéro, numéro photo) par classe, nom et prénom.
    ''' </summary>
    Public Class Form_exporter_eleves
        Inherits Form

#Region "DECLARATIONS"
        Private txt_fichier As New TextBox
        Private WithEvents btn_parcourir As New Cl_Bouton
        Private WithEvents btn_exporter As New Cl_Bouton
        Private WithEvents btn_annuler As New Cl_Bouton
#End Region

#Region "NEW"
        Public Sub New(ByVal frm_principale_param As Form_principale, ByVal infos_application As Cl_InfosApplication)
            Me.Name = "Form_exporter_eleves"
            ' The menu text is reused as the title after removing the "&" access-key marker and
            ' the trailing "...". For example, "&Export..." becomes "Export".
            Me.Text = Cl_Commun.langue.get_texte("menuEleveExporter").Replace("&", "").Replace("...", "") & " - " & infos_application.titre_application
            Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
            Me.StartPosition = FormStartPosition.CenterParent
            Me.BackColor = Color.FromArgb(226, 239, 255)
            Me.ClientSize = New Size(440, 84)

            txt_fichier.SetBounds(8, 12, 320, 20)
            ' If no base is open, repertoire_en_cours is Nothing and If(...) turns it into "". The
            ' default is then just "eleves.csv", relative to the current directory.
            txt_fichier.Text = IO.Path.Combine(If(Cl_InfosApplication.repertoire_en_cours, ""), "eleves.csv")
            btn_parcourir.SetBounds(336, 10, 96, 26)
            btn_annuler.SetBounds(8, 50, 120, 26)
            btn_exporter.SetBounds(312, 50, 120, 26)
            btn_parcourir.Texte = Cl_Commun.langue.get_texte("parcourir")
            btn_annuler.Texte = Cl_Commun.langue.get_texte("annuler")
            btn_exporter.Texte = Cl_Commun.langue.get_texte("btnEnregistrer")
            For Each bouton As Cl_Bouton In {btn_parcourir, btn_annuler, btn_exporter}
                bouton.initialiser()
            Next
            Me.Controls.AddRange({txt_fichier, btn_parcourir, btn_annuler, btn_exporter})
        End Sub
#End Region

#Region "EVENEMENTS"
        Private Sub btn_parcourir_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_parcourir.evenement_click
            ' The dialog opens on the current path. The text box changes only when the user
            ' confirms with OK.
            Using dlg_fichier As New SaveFileDialog With {.Filter = "CSV (*.csv)|*.csv", .FileName = txt_fichier.Text}
                If dlg_fichier.ShowDialog() = DialogResult.OK Then txt_fichier.Text = dlg_fichier.FileName
            End Using
        End Sub

        ''' <summary>
        ''' exporter throws on failure. The success message and Close run only when the write
        ''' succeeded. After an error the form stays open, so the user can pick another file.
        ''' </summary>
        Private Sub btn_exporter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_exporter.evenement_click
            Try
                exporter(txt_fichier.Text)
                Cl_Fonctions.affiche_information(Cl_Commun.langue.get_texte("exportListeElevesTermine") & " " & txt_fichier.Text, "btn_exporter_Click", Me.Name)
                Me.Close()
            Catch ex As Exception
                Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurExporterListeEleve"), ex.Message, "btn_exporter_Click", Me.Name, True)
            End Try
        End Sub

        Private Sub btn_annuler_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_annuler.evenement_click
            Me.Close()
        End Sub
#End Region

#Region "METHODES"
        ''' <summary>
        ''' Ecrit tous les élèves de la base ouverte dans le fichier (UTF-8)
        ''' </summary>
        Public Sub exporter(ByVal chemin_fichier As String)
            Dim eleves As New Cl_Eleves
            ' An empty class list is passed, and the three fields give the sort order: class, then
            ' name, then first name.
            eleves.ChargerElevesClasses(New List(Of String), Cl_Commun.base_eleve, Cl_Eleve.champ.classe, Cl_Eleve.champ.nom, Cl_Eleve.champ.prenom)
            ' The header uses the same separator as the data rows, so both split the same way.
            Dim lignes As New List(Of String) From {String.Join(Cl_Commun.separateur_csv, {"nom", "prenom", "classe", "numero", "numero_photo"})}
            For Each eleve As Cl_Eleve In eleves
                ' Every field goes through champ_csv. A value containing the separator stays one
                ' column when the file is read back.
                lignes.Add(String.Join(Cl_Commun.separateur_csv, {eleve.nom, eleve.prenom, eleve.classe, eleve.numero, eleve.numero_photo}.Select(AddressOf champ_csv)))
            Next
            ' An existing file is overwritten. With Encoding.UTF8, WriteAllLines writes a
            ' byte-order mark at the start of the file.
            IO.File.WriteAllLines(chemin_fichier, lignes, System.Text.Encoding.UTF8)
        End Sub

        ''' <summary>
        ''' Met entre guillemets une valeur qui contient le séparateur ou un guillemet
        ''' </summary>
        Private Function champ_csv(ByVal valeur As String) As String
            ' With separator ";", the value a;b becomes "a;b". The value x"y becomes "x""y",
            ' because inner quotes are doubled inside the added quotes.
            If valeur.Contains(Cl_Commun.separateur_csv) Or valeur.Contains("""") Then
                Return """" & valeur.Replace("""", """""") & """"
            End If
            Return valeur
        End Function
#End Region

    End Class

End Namespace
