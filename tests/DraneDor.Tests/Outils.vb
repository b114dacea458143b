<Assembly: CollectionBehavior(DisableTestParallelization:=True, MaxParallelThreads:=1)>

''' <summary>
''' Préparation commune des tests : l'état partagé du programme tel que Form_principale le met en place
''' </summary>
Public Module Outils

    ''' <summary>
    ''' Dossier temporaire propre au test
    ''' </summary>
    Public Function nouveau_repertoire() As String
        Dim chemin As String = Path.Combine(Path.GetTempPath(), "dranedor-tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(chemin)
        Return chemin
    End Function

    ''' <summary>
    ''' Informations de l'application et chemin d'un fichier ini neuf (pas encore écrit)
    ''' </summary>
    Public Function nouvelle_configuration() As String
        TrombinoCommun.Cl_Commun.infos_application = New DraneDor.Cl_Commun
        TrombinoCommun.Cl_Commun.chemin_fichier_configuration = Path.Combine(nouveau_repertoire(), DraneDor.Cl_Commun.nom_fichier_configuration)
        TrombinoCommun.Cl_Commun.repertoire_travail = nouveau_repertoire() & "\"
        Return TrombinoCommun.Cl_Commun.chemin_fichier_configuration
    End Function

    ''' <summary>
    ''' Configuration neuve et base neuve de cet établissement, ouverte comme base du programme ; renvoie son chemin
    ''' </summary>
    Public Function nouvelle_base(ByVal libelle As String, ByVal ville As String, ByVal annee_scolaire As String, ByVal code As String) As String
        nouvelle_configuration()
        Dim config As New DraneDor.Cl_Configuration()
        Dim chemin As String = Path.Combine(nouveau_repertoire(), "eleves.mdb")
        DraneDor.Form_importer.creer_base_eleve(chemin, libelle, ville, annee_scolaire, code)
        Cl_Commun.base_eleve = Cl_Fonctions.ouvrir_connexion_access(chemin)
        Cl_InfosApplication.repertoire_en_cours = Path.GetDirectoryName(chemin)
        Return chemin
    End Function

    ''' <summary>
    ''' Base neuve (code 0671234) avec ces élèves, fenêtre principale affichée et ouverte sur elle comme le fait le programme
    ''' </summary>
    Public Function ouvrir_principale(ByVal eleves As IEnumerable(Of Cl_Eleve)) As DraneDor.Form_principale
        Dim base As String = nouvelle_base("Collège", "Ville", "2026-2027", "0671234")
        For Each eleve As Cl_Eleve In eleves
            eleve.Inserer()
        Next
        Cl_Commun.base_eleve.Close()
        Dim fenetre As New DraneDor.Form_principale()
        executer_avec_dialogues(Sub() fenetre.Show())
        fenetre.ouvrir_base_eleve(base, True)
        Return fenetre
    End Function

    ''' <summary>
    ''' Sélectionne la classe puis l'élève (dans l'ordre nom, prénom) dans la fenêtre principale
    ''' </summary>
    Public Function selectionner(ByVal fenetre As DraneDor.Form_principale, ByVal classe As String, ByVal index_eleve As Integer) As Cl_Eleve
        fenetre.get_objet_lst_classes().Text = classe
        fenetre.get_objet_lst_eleves().SelectedIndex = index_eleve
        Application.DoEvents()
        Return DirectCast(fenetre.get_objet_lst_eleves().SelectedItem.row(3), Cl_Eleve)
    End Function

    ''' <summary>
    ''' Exécute une action du programme en répondant aux fenêtres modales qu'elle ouvre : chaque fenêtre
    ''' est passée à repondre (qui clique le bouton voulu) ou, sans réponse, fermée. Renvoie les textes
    ''' affichés dans ces fenêtres.
    ''' </summary>
    Public Function executer_avec_dialogues(ByVal action As Action, Optional ByVal repondre As Action(Of Form) = Nothing) As List(Of String)
        Dim textes As New List(Of String)
        Dim vues As New HashSet(Of Form)
        Dim minuterie As New Timer With {.Interval = 200}
        AddHandler minuterie.Tick, Sub()
                                       For Each fenetre As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                           If fenetre.Modal AndAlso fenetre.Visible AndAlso vues.Add(fenetre) Then
                                               textes.Add(fenetre.Text & " | " & String.Join(" | ", textes_controles(fenetre)))
                                               If repondre Is Nothing Then
                                                   fenetre.Close()
                                               Else
                                                   repondre(fenetre)
                                               End If
                                           End If
                                       Next
                                   End Sub
        minuterie.Start()
        Try
            action()
        Finally
            minuterie.Stop()
        End Try
        Return textes
    End Function

    Private Function textes_controles(ByVal parent As Control) As List(Of String)
        Dim textes As New List(Of String)
        ' La boîte de message de Mono dessine son texte elle-même : il est lu dans son champ
        Dim champ_texte As Reflection.FieldInfo = parent.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If champ_texte IsNot Nothing Then
            textes.Add(CStr(champ_texte.GetValue(parent)))
        End If
        For Each controle As Control In parent.Controls
            If controle.Text <> "" Then
                textes.Add(controle.Text)
            End If
            textes.AddRange(textes_controles(controle))
        Next
        Return textes
    End Function

    ''' <summary>
    ''' Réponse à une fenêtre modale : clique le bouton qui porte ce texte, ou ferme la fenêtre
    ''' </summary>
    Public Function cliquer(ByVal texte As String) As Action(Of Form)
        Return Sub(fenetre As Form)
                   Dim choisi As Button = tous_controles(fenetre).OfType(Of Button)().FirstOrDefault(Function(b) b.Text.Replace("&", "") = texte)
                   If choisi Is Nothing Then fenetre.Close() Else choisi.PerformClick()
               End Sub
    End Function

    Public Function tous_controles(ByVal parent As Control) As List(Of Control)
        Dim liste As New List(Of Control)
        For Each controle As Control In parent.Controls
            liste.Add(controle)
            liste.AddRange(tous_controles(controle))
        Next
        Return liste
    End Function

End Module
