' Copies the student database files and the photo files from the application folder into a new
' folder, named after the school, under a folder the user picks. On load it labels the controls
' and writes counts and sizes, read from the database and the photo folder, into the three
' checkboxes. Export shows a wait panel and starts a worker thread that reads the form's controls,
' does the copy, and then invokes back to the UI thread to close the form or hide the panel.
' Cancel only closes the window.
Imports TrombinoCommun

Public Class Form_transferer

    Private click_gauche As Boolean

#Region "Evènements"
    Private Sub Form_transferer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        charger_formulaire()
    End Sub

    Private Sub btn_parcourir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_parcourir.evenement_click
        parcourir_repertoire()
    End Sub

    ''' <summary>
    ''' The export button runs transferer, which hands the work to a separate thread.
    ''' </summary>
    Private Sub btn_exporter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_exporter.evenement_click
        transferer()
    End Sub

    Private Sub btn_annuler_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_annuler.evenement_click
        annuler()
    End Sub
#End Region

#Region "Méthodes publiques"
    ''' <summary>
    ''' The three custom buttons are initialised first, then charger_libelles sets their Texte. Any
    ''' exception in these steps is reported through affiche_erreur with the method and form names.
    ''' </summary>
    Private Sub charger_formulaire()
        Try
            btn_parcourir.initialiser()
            btn_annuler.initialiser()
            btn_exporter.initialiser()

            charger_libelles()
            remplir_informations()
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurChargementFenetre"), ex.Message, "charger_formulaire", Me.Name, True)
        End Try
    End Sub

    Private Sub annuler()
        Try
            Close()
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurFermetureFenetre"), ex.Message, "annuler", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' The panel is shown on the UI thread before the worker starts, and only the worker hides it
    ''' again. This Catch covers only creating and starting the thread. Errors inside the copy are
    ''' caught in transferer_thread.
    ''' </summary>
    Private Sub transferer()
        Try
            pnl_transfert_en_cours.Visible = True

            ' A new Thread is a foreground thread by default, so the process stays alive until the
            ' copy finishes.
            Dim thread As New System.Threading.Thread(AddressOf transferer_thread)

            thread.Start()

        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurTransfertDonnees"), ex.Message, "transferer", Me.Name, True)
            pnl_transfert_en_cours.Visible = False
        End Try
    End Sub

    Private Sub parcourir_repertoire()
        Try
            ' Seeding the dialog with the current text makes it open there. Cancelling leaves the
            ' text unchanged.
            dlg_repertoire.SelectedPath = txt_repertoire.Text
            If dlg_repertoire.ShowDialog = Windows.Forms.DialogResult.OK Then
                txt_repertoire.Text = dlg_repertoire.SelectedPath
            End If
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurSelectionRepertoire"), ex.Message, "parcourir_repertoire", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the checkbox captions with live figures: distinct classes and students from the
    ''' database, and the count and total size of each photo type in the photo folder.
    ''' </summary>
    Private Sub remplir_informations()
        Try
            Dim sql As String
            Dim dr As OleDb.OleDbDataReader
            Dim nombre_classes As Integer = 0
            Dim nombre_eleves As Integer = 0
            Dim nombre_photos_normales As Integer = 0
            Dim taille_photos_normales As Long = 0
            Dim nombre_photos_reduites As Integer = 0
            Dim taille_photos_reduites As Long = 0
            Dim di As System.IO.DirectoryInfo
            Dim tab_fichiers As System.IO.FileInfo()
            Dim fi As System.IO.FileInfo
            Dim str_bdd As String = Cl_Commun.langue.get_texte("bddElevesFormatTrombino")
            Dim str_classes As String = Cl_Commun.langue.get_texte("classes")
            Dim str_eleves As String = Cl_Commun.langue.get_texte("eleves")
            Dim str_photos_normales As String = Cl_Commun.langue.get_texte("photosNormalesDesEleves")
            Dim str_photos As String = Cl_Commun.langue.get_texte("photos")
            Dim str_mb As String = Cl_Commun.langue.get_texte("mo")
            Dim str_photos_reduites As String = Cl_Commun.langue.get_texte("photosReduitesDesEleves")

            ' CStr makes DISTINCT compare class values as text, so the outer COUNT gives the
            ' number of different classes.
            sql = "SELECT COUNT(*) as nombre_classes FROM (SELECT DISTINCT CStr(classe) FROM eleves);"
            dr = Cl_Fonctions.ExecuterSQLRetour(Cl_Commun.base_eleve, sql, False)
            If dr.Read Then
                ' The string is turned into an Integer by implicit conversion. If no row is read,
                ' the count stays 0.
                nombre_classes = dr.Item("nombre_classes").ToString
            End If
            ' Each reader is closed before the variable is reused for the next query.
            dr.Close()

            sql = "SELECT COUNT(*) as nombre_eleves FROM eleves;"
            dr = Cl_Fonctions.ExecuterSQLRetour(Cl_Commun.base_eleve, sql, False)
            If dr.Read Then
                nombre_eleves = dr.Item("nombre_eleves").ToString
            End If
            dr.Close()

            ' The paths are joined with no separator added here. GetFiles lists only the top
            ' level, so photos in the class subfolder are not counted.
            di = New System.IO.DirectoryInfo(Cl_InfosApplication.repertoire_en_cours & Cl_Commun.repertoire_photos)
            tab_fichiers = di.GetFiles("*" & Cl_Commun.extension_photos)

            ' A file counts as reduced only if its name ends with the reduced-type suffix plus the
            ' extension. Every other file with the photo extension counts as normal.
            For Each fi In tab_fichiers
                If fi.Name.EndsWith(Cl_Fonctions.get_nom_type_photo(Cl_Commun.TypePhoto.Reduite) & Cl_Commun.extension_photos) Then
                    nombre_photos_reduites = nombre_photos_reduites + 1
                    taille_photos_reduites = taille_photos_reduites + fi.Length
                Else
                    nombre_photos_normales = nombre_photos_normales + 1
                    taille_photos_normales = taille_photos_normales + fi.Length
                End If
            Next

            coch_bdd.Text = str_bdd & " (" & nombre_classes & " " & str_classes & ", " & nombre_eleves & " " & str_eleves & ")"
            ' Bytes are divided by 1048576 (1024 × 1024) and rounded to one decimal, so 3,670,016
            ' bytes shows as 3.5.
            coch_photos_normales.Text = str_photos_normales & " (" & nombre_photos_normales & " " & str_photos & ", " & Math.Round((CDbl(taille_photos_normales) / 1048576), 1) & " " & str_mb & ")"
            coch_photos_reduites.Text = str_photos_reduites & " (" & nombre_photos_reduites & " " & str_photos & ", " & Math.Round((CDbl(taille_photos_reduites) / 1048576), 1) & " " & str_mb & ")"
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurRemplissageInformations"), ex.Message, "remplir_informations", Me.Name, True)
        End Try
    End Sub

#End Region

#Region "Méthodes privées"
    ''' <summary>
    ''' Runs on the worker thread started by transferer. Every exit ends by calling back through
    ''' Invoke, unless the window was closed meanwhile: it closes the form on success, or hides the
    ''' wait panel on an empty path, an existing folder or an error.
    ''' </summary>
    Private Sub transferer_thread()
        Try
            Dim sql As String
            Dim dr As OleDb.OleDbDataReader
            Dim nomEtablissement As String = Cl_Commun.langue.get_texte("etablissementScolaire")
            Dim repertoire_sortie As String
            Dim di As System.IO.DirectoryInfo
            Dim tab_fichiers As System.IO.FileInfo()
            Dim fi As System.IO.FileInfo
            Dim str_transfert_termine As String = Cl_Commun.langue.get_texte("transfertTermine")
            Dim str_vous_pouvez_importer As String = Cl_Commun.langue.get_texte("vousPouvezImporter")
            Dim str_dans_trombino_scolaire As String = Cl_Commun.langue.get_texte("dansTrombinoScolaire")

            ' With an empty path, the error is shown and control falls through to hiding the wait
            ' panel below.
            If txt_repertoire.Text = "" Then
                Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("selectionnerRepertoireTransfert"), "", "transferer", Me.Name, True)
            Else
                ' Only the first row's label is used. With no row, the localised default name
                ' stays.
                sql = "SELECT libelle FROM infos_etablissement;"
                dr = Cl_Fonctions.ExecuterSQLRetour(Cl_Commun.base_eleve, sql, False)

                If dr.Read Then
                    ' A NULL label keeps the default name rather than an exception.
                    nomEtablissement = IIf(dr.Item("libelle").Equals(DBNull.Value), nomEtablissement, dr.Item("libelle").ToString)
                End If

                dr.Close()

                repertoire_sortie = txt_repertoire.Text

                ' Adding the trailing backslash makes the school name a child of the chosen
                ' folder, so "D:\Export" becomes "D:\Export\" followed by the cleaned name.
                If repertoire_sortie.EndsWith("\") = False Then
                    repertoire_sortie = repertoire_sortie & "\"
                End If

                repertoire_sortie = repertoire_sortie & Cl_Fonctions.enlever_caracteres_speciaux(nomEtablissement)

                ' An existing target folder is never written into. The user is told, and the panel
                ' is then hidden.
                If System.IO.Directory.Exists(repertoire_sortie) = True Then
                    Cl_Fonctions.affiche_information(Cl_Commun.langue.get_texte("attentionRepertoire") & " '" & repertoire_sortie & "' " & Cl_Commun.langue.get_texte("existeDejaRepertoireNonExistant"), "transferer", Me.Name)
                Else
                    ' The target folder, its photo folder and the class subfolder are all created
                    ' before any copy, whichever boxes are ticked.
                    Cl_Fonctions.creer_repertoire(repertoire_sortie)
                    Cl_Fonctions.creer_repertoire(repertoire_sortie & Cl_Commun.repertoire_photos)
                    Cl_Fonctions.creer_repertoire(repertoire_sortie & Cl_Commun.repertoire_photos & Cl_Commun.sous_repertoire_photos_classes)

                    If coch_bdd.Checked = True Then
                        di = New System.IO.DirectoryInfo(Cl_InfosApplication.repertoire_en_cours)
                        ' Every .mdb file in the application folder is copied, not only the
                        ' student base.
                        tab_fichiers = di.GetFiles("*.mdb")

                        For Each fi In tab_fichiers
                            ' The output path has no trailing separator after the school name, so
                            ' one is added here.
                            System.IO.File.Copy(fi.FullName, repertoire_sortie & "\" & fi.Name)
                        Next
                    End If

                    If coch_photos_normales.Checked = True Then
                        di = New System.IO.DirectoryInfo(Cl_InfosApplication.repertoire_en_cours & Cl_Commun.repertoire_photos)
                        ' Here normal photos are chosen by their type suffix. The counts shown on
                        ' load treat any non-reduced photo as normal, so the copied set can be
                        ' smaller than the count shown.
                        tab_fichiers = di.GetFiles("*" & Cl_Fonctions.get_nom_type_photo(Cl_Commun.TypePhoto.Normale) & Cl_Commun.extension_photos)

                        For Each fi In tab_fichiers
                            ' File.Copy without overwrite throws if the name already exists. The
                            ' freshly created folder prevents that unless two patterns match the
                            ' same file.
                            System.IO.File.Copy(fi.FullName, repertoire_sortie & Cl_Commun.repertoire_photos & fi.Name)
                        Next
                    End If

                    If coch_photos_reduites.Checked = True Then
                        di = New System.IO.DirectoryInfo(Cl_InfosApplication.repertoire_en_cours & Cl_Commun.repertoire_photos)
                        tab_fichiers = di.GetFiles("*" & Cl_Fonctions.get_nom_type_photo(Cl_Commun.TypePhoto.Reduite) & Cl_Commun.extension_photos)

                        For Each fi In tab_fichiers
                            System.IO.File.Copy(fi.FullName, repertoire_sortie & Cl_Commun.repertoire_photos & fi.Name)
                        Next
                    End If

                    ' The class subfolder is copied only if it exists in the source. Its empty
                    ' destination was already created above.
                    If coch_photos_normales.Checked = True Then
                        di = New System.IO.DirectoryInfo(Cl_InfosApplication.repertoire_en_cours & Cl_Commun.repertoire_photos & Cl_Commun.sous_repertoire_photos_classes)

                        If di.Exists = True Then
                            tab_fichiers = di.GetFiles("*" & Cl_Fonctions.get_nom_type_photo(Cl_Commun.TypePhoto.Normale) & Cl_Commun.extension_photos)

                            For Each fi In tab_fichiers
                                System.IO.File.Copy(fi.FullName, repertoire_sortie & Cl_Commun.repertoire_photos & Cl_Commun.sous_repertoire_photos_classes & fi.Name)
                            Next
                        End If
                    End If

                    ' The same as the block above, for reduced photos. An exception anywhere in
                    ' these copies leaves a partly filled folder, and a retry then stops at the
                    ' existing-folder check.
                    If coch_photos_reduites.Checked = True Then
                        di = New System.IO.DirectoryInfo(Cl_InfosApplication.repertoire_en_cours & Cl_Commun.repertoire_photos & Cl_Commun.sous_repertoire_photos_classes)

                        If di.Exists = True Then
                            tab_fichiers = di.GetFiles("*" & Cl_Fonctions.get_nom_type_photo(Cl_Commun.TypePhoto.Reduite) & Cl_Commun.extension_photos)

                            For Each fi In tab_fichiers
                                System.IO.File.Copy(fi.FullName, repertoire_sortie & Cl_Commun.repertoire_photos & Cl_Commun.sous_repertoire_photos_classes & fi.Name)
                            Next
                        End If
                    End If

                    Cl_Fonctions.affiche_information(str_transfert_termine & vbNewLine & str_vous_pouvez_importer & " '" & repertoire_sortie & "' " & str_dans_trombino_scolaire, "transferer", Me.Name)
                    ' Invoke runs the close on the thread that owns the form. Exit Sub skips
                    ' hiding the panel, since the form is going away. A window already closed
                    ' has no handle left to invoke on.
                    If IsHandleCreated Then Me.Invoke(New delegate_type(AddressOf fermer_formulaire))
                    Exit Sub
                End If
            End If

            If IsHandleCreated Then Me.Invoke(New delegate_type(AddressOf cacher_message_attente))
        Catch ex As Exception
            ' The error is reported from the worker thread, and the panel is then hidden through
            ' Invoke.
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurTransfertDonnees"), ex.Message, "transferer", Me.Name, True)
            If IsHandleCreated Then Me.Invoke(New delegate_type(AddressOf cacher_message_attente))
        End Try
    End Sub

    ''' <summary>
    ''' Called only through Invoke from the worker thread, so the panel changes on the UI thread.
    ''' </summary>
    Private Sub cacher_message_attente()
        pnl_transfert_en_cours.Visible = False
    End Sub

    ''' <summary>
    ''' Called through Invoke after a successful copy.
    ''' </summary>
    Private Sub fermer_formulaire()
        Close()
    End Sub

    ''' <summary>
    ''' Every visible text comes from the language table by key, so captions follow the current
    ''' language.
    ''' </summary>
    Private Sub charger_libelles()
        lbl_titre.Text = Cl_Commun.langue.get_texte("transfertFichierEleve")
        lbl_choix_donnees.Text = Cl_Commun.langue.get_texte("elementsARecopier")
        lbl_repertoire.Text = Cl_Commun.langue.get_texte("repertoireFichiersTransfert")
        lbl_attente.Text = Cl_Commun.langue.get_texte("operationPeutPrendrePlusieursMinutes")
        lbl_transfert_en_cours.Text = Cl_Commun.langue.get_texte("transfertEnCours")
        Me.Text = Cl_Commun.langue.get_texte("titreTransfert")
        lbl_explication.Text = Cl_Commun.langue.get_texte("BienvenuAssistantTransfert")
        btn_parcourir.Texte = Cl_Commun.langue.get_texte("parcourir")
        btn_annuler.Texte = Cl_Commun.langue.get_texte("annuler")
        btn_exporter.Texte = Cl_Commun.langue.get_texte("btnExporter")
    End Sub

    ''' <summary>
    ''' A parameterless delegate matching cacher_message_attente and fermer_formulaire, so Invoke
    ''' can call them.
    ''' </summary>
    Private Delegate Sub delegate_type()
#End Region
End Class
