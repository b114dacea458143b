Imports TrombinoCommun
Imports System.IO
Imports System.Xml

''' <summary>
''' Création d'une base d'élèves : l'utilisateur saisit les informations de l'établissement, et la base
''' [répertoire de travail]\[établissement]\[établissement].mdb est créée, avec les élèves du fichier
''' importé s'il y en a un (csv, txt, xls, xlsx, ods, dbf ; la première ligne nomme les colonnes).
''' La fenêtre s'affiche d'elle-même dès sa création.
''' </summary>
Public Class Form_importer
    Inherits Form

#Region "Declaration des variables"
    ''' <summary>
    ''' Stays empty unless the base was created; read it together with est_importation_ok.
    ''' </summary>
    Public nom_nouvelle_base As String = ""
    Private importation_ok As Boolean = False
    ''' <summary>
    ''' Starts empty, so confirming without a file creates a base with no students.
    ''' </summary>
    Private eleves_importes As New List(Of Cl_Eleve)
    Private ReadOnly txt_libelle, txt_ville, txt_annee_scolaire, txt_code As New TextBox
    ''' <summary>
    ''' A Boolean column is True only when its trimmed, lowercased cell is one of these values. Any
    ''' other text, including an empty cell, gives False.
    ''' </summary>
    Private Shared ReadOnly valeurs_vrai As String() = {"1", "-1", "o", "oui", "vrai", "true", "x"}
#End Region

#Region "Fenêtre"
    ''' <summary>
    ''' Lit les élèves du fichier donné (aucun fichier : base vide), puis demande les informations de l'établissement
    ''' </summary>
    ''' <param name="chemin_fichier">Fichier d'élèves à importer, String.Empty pour une base vide</param>
    Public Sub New(ByVal chemin_fichier As String, ByVal p2 As Boolean, ByVal p3 As String)
        Me.Name = "Form_importer"
        Try
            ' With a file, a result with no data rows shows an error and returns before the dialog
            ' appears, so importation_ok stays False.
            If chemin_fichier <> String.Empty Then
                eleves_importes = lire_eleves(chemin_fichier)
                If eleves_importes.Count = 0 Then
                    Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("importAucunEleve"), chemin_fichier, "New", Me.Name, True)
                    Return
                End If
            End If
            initialiser_controles()
            ' ShowDialog blocks inside the constructor. When New returns, the window has already
            ' closed, and the caller can read est_importation_ok and nom_nouvelle_base.
            Me.ShowDialog()
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurOuvertureImportationBDDEleve"), ex.Message, "New", Me.Name, True)
        End Try
    End Sub

    Public Function est_importation_ok() As Boolean
        Return importation_ok
    End Function

    Private Sub initialiser_controles()
        Me.Text = Cl_Commun.langue.get_texte("informationsEtablissement")
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ClientSize = New Size(420, 175)
        ' The school year starts in August: in month 3 of year Y this gives "(Y-1)-Y", and from
        ' month 8 on it gives "Y-(Y+1)".
        txt_annee_scolaire.Text = If(Now.Month >= 8, Now.Year, Now.Year - 1) & "-" & If(Now.Month >= 8, Now.Year + 1, Now.Year)
        Dim libelles As String() = {"etablissementScolaire", "villeLibelle", "anneeScolaire", "codeEtablissementLibelle"}
        Dim zones As TextBox() = {txt_libelle, txt_ville, txt_annee_scolaire, txt_code}
        For i As Integer = 0 To zones.Length - 1
            Me.Controls.Add(New Label With {.Text = Cl_Commun.langue.get_texte(libelles(i)), .Location = New Point(12, 15 + 30 * i), .AutoSize = True})
            zones(i).SetBounds(160, 12 + 30 * i, 248, 20)
            Me.Controls.Add(zones(i))
        Next
        Dim btn_valider As New Button With {.Text = Cl_Commun.langue.get_texte("btnEnregistrer"), .Bounds = New Rectangle(222, 138, 90, 25)}
        ' Cancel closes through DialogResult and CancelButton (also on Escape), without a handler.
        ' The validate button has no DialogResult, so the form stays open on failure and its
        ' handler closes it on success. AcceptButton maps Enter to it.
        Dim btn_annuler As New Button With {.Text = Cl_Commun.langue.get_texte("annuler"), .Bounds = New Rectangle(318, 138, 90, 25), .DialogResult = DialogResult.Cancel}
        AddHandler btn_valider.Click, AddressOf btn_valider_Click
        Me.Controls.AddRange({btn_valider, btn_annuler})
        Me.AcceptButton = btn_valider
        Me.CancelButton = btn_annuler
    End Sub

    ''' <summary>
    ''' Crée le répertoire de l'établissement saisi, avec celui des photos, et sa base (refusé si elle existe
    ''' déjà), puis y importe les élèves lus
    ''' </summary>
    Private Sub btn_valider_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' The directory and file names come from the cleaned label. If nothing is left after
            ' cleaning, focus returns to that box and nothing is created.
            Dim nom_repertoire As String = Cl_Fonctions.enlever_caracteres_speciaux(txt_libelle.Text)
            If nom_repertoire = "" Then
                txt_libelle.Focus()
                Return
            End If
            ' repertoire_travail is concatenated directly and must end with a separator. For a
            ' cleaned name X the path is repertoire_travail & "X\X.mdb".
            Dim chemin_base As String = Cl_Commun.repertoire_travail & nom_repertoire & "\" & nom_repertoire & ".mdb"
            If File.Exists(chemin_base) Then
                Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("baseEleveExisteDeja"), chemin_base, "btn_valider_Click", Me.Name, True)
                Return
            End If
            ' The establishment directory and its photo subdirectory are made before the base file
            ' is created inside it.
            Cl_Fonctions.creer_repertoire(Cl_Commun.repertoire_travail & nom_repertoire & Cl_Commun.repertoire_photos)
            ' Creation comes before the import. If the import throws, the .mdb already exists, and
            ' another attempt with the same name stops at the File.Exists check.
            creer_base_eleve(chemin_base, txt_libelle.Text.Trim(), txt_ville.Text.Trim(), txt_annee_scolaire.Text.Trim(), txt_code.Text.Trim())
            importer_eleves(chemin_base, eleves_importes)
            nom_nouvelle_base = chemin_base
            ' Both flags are set only after creation and import have succeeded.
            importation_ok = True
            Me.Close()
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurCreerBDDEleves"), ex.Message, "btn_valider_Click", Me.Name, True)
        End Try
    End Sub
#End Region

#Region "Création de la base"
    ''' <summary>
    ''' Crée une base d'élèves vide (tables eleves et infos_etablissement, avec la ligne de l'établissement)
    ''' </summary>
    Public Shared Sub creer_base_eleve(ByVal nom_fichier As String, ByVal libelle As String, ByVal ville As String, ByVal annee_scolaire As String, ByVal code As String)
        ' The late-bound ADOX.Catalog creates the empty Jet 4.0 file. The tables are then added
        ' through a separate OleDb connection, which Finally closes even when a statement fails.
        Dim chaine_connexion As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & nom_fichier
        Dim catalogue As Object = CreateObject("ADOX.Catalog")
        catalogue.Create(chaine_connexion)
        Dim connexion As OleDb.OleDbConnection = Cl_Fonctions.ouvrir_connexion_access(nom_fichier)
        Try
            Cl_Fonctions.ExecuterSQL(connexion, "CREATE TABLE eleves (num_auto COUNTER PRIMARY KEY, numero TEXT(50), numero_ine TEXT(50), numero_photo MEMO, nom TEXT(255), particule MEMO, prenom TEXT(255), classe TEXT(255), est_frere_soeur YESNO, sexe_garcon YESNO, date_naissance TEXT(10), lieu_naissance TEXT(255), langue1 TEXT(255), langue2 TEXT(255), option1 TEXT(255), option2 TEXT(255), etablissement_origine TEXT(255), ville_origine TEXT(255), formation_origine TEXT(255), nom_responsable_legal TEXT(255), prenom_responsable_legal TEXT(255), csp_responsable_legal TEXT(255), adresse1_responsable_legal TEXT(255), adresse2_responsable_legal TEXT(255), code_postal_responsable_legal TEXT(10), ville_responsable_legal TEXT(255), tel_domicile_responsable_legal TEXT(50), tel_travail_responsable_legal TEXT(50), tel_portable_responsable_legal TEXT(50), regime TEXT(255), redouble YESNO);")
            Cl_Fonctions.ExecuterSQL(connexion, "CREATE TABLE infos_etablissement (id COUNTER PRIMARY KEY, libelle TEXT(255), ville TEXT(255), annee_scolaire TEXT(50), code MEMO);")
            ' OleDb binds ? markers by position, so the order of the AddWithValue calls must match
            ' the column list; the names given are not used for matching.
            Using commande As New OleDb.OleDbCommand("INSERT INTO infos_etablissement (libelle, ville, annee_scolaire, code) VALUES (?, ?, ?, ?);", connexion)
                commande.Parameters.AddWithValue("libelle", libelle)
                commande.Parameters.AddWithValue("ville", ville)
                commande.Parameters.AddWithValue("annee_scolaire", annee_scolaire)
                commande.Parameters.AddWithValue("code", code)
                commande.ExecuteNonQuery()
            End Using
        Finally
            connexion.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Ajoute les élèves dans la base
    ''' </summary>
    Public Shared Sub importer_eleves(ByVal nom_fichier As String, ByVal eleves As List(Of Cl_Eleve))
        ' One connection serves every insert. An empty list just opens and closes it.
        Dim connexion As OleDb.OleDbConnection = Cl_Fonctions.ouvrir_connexion_access(nom_fichier)
        Try
            For Each eleve As Cl_Eleve In eleves
                eleve.Inserer(connexion)
            Next
        Finally
            connexion.Close()
        End Try
    End Sub
#End Region

#Region "Lecture du fichier importé"
    ''' <summary>
    ''' Élèves d'un fichier dont la première ligne nomme les colonnes (noms des champs de Cl_Eleve, sans
    ''' tenir compte de la casse ni des accents) ; un élève sans numéro en reçoit un.
    ''' Une première ligne sans colonne "nom" lève une exception.
    ''' </summary>
    Public Shared Function lire_eleves(ByVal chemin_fichier As String) As List(Of Cl_Eleve)
        Dim lignes As List(Of String()) = lire_lignes(chemin_fichier)
        Dim eleves As New List(Of Cl_Eleve)
        ' Rows whose cells are all blank after Trim are removed first, so blank lines never become
        ' the header or students.
        lignes.RemoveAll(Function(ligne) ligne.All(Function(cellule) cellule.Trim() = ""))
        If lignes.Count = 0 Then
            Return eleves
        End If
        ' champs runs parallel to the header cells: champs(i) is the Cl_Eleve field for column i,
        ' or Nothing when the header is not recognised.
        Dim champs As List(Of Reflection.FieldInfo) = lignes(0).Select(Function(entete) get_champ(entete)).ToList()
        ' At least one column must map to the field "nom". The exception reaches the constructor,
        ' which reports it.
        If Not champs.Exists(Function(champ) champ IsNot Nothing AndAlso champ.Name = "nom") Then
            Throw New Exception(Cl_Commun.langue.get_texte("importColonnesInconnues"))
        End If
        For Each ligne As String() In lignes.Skip(1)
            Dim eleve As New Cl_Eleve
            ' Taking the minimum means a short row leaves the remaining fields at their defaults,
            ' and cells beyond the header are ignored.
            For i As Integer = 0 To Math.Min(ligne.Length, champs.Count) - 1
                ' The empty branch skips columns with no matching field.
                If champs(i) Is Nothing Then
                ElseIf champs(i).FieldType Is GetType(Boolean) Then
                    champs(i).SetValue(eleve, valeurs_vrai.Contains(ligne(i).Trim().ToLower()))
                Else
                    champs(i).SetValue(eleve, ligne(i).Trim())
                End If
            Next
            ' In VB a Nothing string also equals "", so this also covers a file with no numero
            ' column.
            If eleve.numero = "" Then
                eleve.numero = Cl_Fonctions.generer_numero_eleve()
            End If
            eleves.Add(eleve)
        Next
        Return eleves
    End Function

    ''' <summary>
    ''' Champ de Cl_Eleve nommé par un entête de colonne (un nom de champ dBase est coupé à 10 caractères)
    ''' </summary>
    Private Shared Function get_champ(ByVal entete As String) As Reflection.FieldInfo
        ' Trims, lowercases and turns spaces and hyphens into underscores, then decomposes with
        ' FormD and drops combining marks. For example, "Prénom" becomes "prenom" and "Date de
        ' naissance" becomes "date_de_naissance".
        Dim nom As String = String.Concat(entete.Trim().ToLower().Replace(" ", "_").Replace("-", "_").Normalize(System.Text.NormalizationForm.FormD).Where(Function(c) Globalization.CharUnicodeInfo.GetUnicodeCategory(c) <> Globalization.UnicodeCategory.NonSpacingMark))
        ' Skip(1) keeps the first entry of colonnes out of reach of any header. A 10-character
        ' name also matches the first column that starts with it, so a dBase header "DATE_NAISS"
        ' becomes "date_naiss" and takes the first such column.
        Dim colonne As String = Cl_Eleve.colonnes.Skip(1).FirstOrDefault(Function(c) c = nom OrElse (nom.Length = 10 AndAlso c.StartsWith(nom)))
        ' GetField(name) finds public fields only. A column with no such field yields Nothing and
        ' is treated as unknown.
        Return If(colonne Is Nothing, Nothing, GetType(Cl_Eleve).GetField(colonne))
    End Function

    ''' <summary>
    ''' Lignes du fichier selon son extension, chaque ligne étant le tableau du texte de ses cellules
    ''' </summary>
    Private Shared Function lire_lignes(ByVal chemin_fichier As String) As List(Of String())
        ' The extension is compared lowercased. Any other extension, including none, is read as
        ' delimited text.
        Select Case Path.GetExtension(chemin_fichier).ToLower()
            Case ".xls", ".xlsx"
                Return lire_excel(chemin_fichier)
            Case ".ods"
                Return lire_ods(chemin_fichier)
            Case ".dbf"
                Return lire_dbf(chemin_fichier)
            Case Else
                Return lire_texte(chemin_fichier)
        End Select
    End Function

    ''' <summary>
    ''' csv et txt : cellules séparées par le séparateur configuré, éventuellement entre guillemets ; UTF-8, sinon Windows-1252
    ''' </summary>
    Private Shared Function lire_texte(ByVal chemin_fichier As String) As List(Of String())
        Dim octets As Byte() = File.ReadAllBytes(chemin_fichier)
        Dim texte As String
        Try
            ' The strict decoder throws on invalid bytes, which triggers the Windows-1252
            ' fallback. A leading U+FEFF mark is removed. Pure ASCII decodes the same either way.
            texte = New System.Text.UTF8Encoding(False, True).GetString(octets).TrimStart(ChrW(&HFEFF))
        Catch ex As System.Text.DecoderFallbackException
            texte = System.Text.Encoding.GetEncoding(1252).GetString(octets)
        End Try
        Dim lignes As New List(Of String())
        ' CRLF is listed before LF and CR so it counts as one break. Lines are split before quotes
        ' are parsed, so a quoted cell cannot span lines.
        For Each ligne As String In texte.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim cellules As New List(Of String)
            Dim cellule As New System.Text.StringBuilder
            Dim entre_guillemets As Boolean = False
            Dim i As Integer = 0
            While i < ligne.Length
                ' Inside quotes, a doubled quote adds one literal quote and skips the second.
                ' Other quotes only toggle the state and are not kept. With separator ";", the
                ' line x;"1;2";"a""b" gives x, 1;2 and a"b.
                If ligne(i) = """"c AndAlso entre_guillemets AndAlso i + 1 < ligne.Length AndAlso ligne(i + 1) = """"c Then
                    cellule.Append(""""c)
                    i += 1
                ElseIf ligne(i) = """"c Then
                    entre_guillemets = Not entre_guillemets
                ElseIf Not entre_guillemets AndAlso String.CompareOrdinal(ligne, i, Cl_Commun.separateur_csv, 0, Cl_Commun.separateur_csv.Length) = 0 Then
                    cellules.Add(cellule.ToString())
                    cellule.Clear()
                    i += Cl_Commun.separateur_csv.Length - 1
                Else
                    cellule.Append(ligne(i))
                End If
                i += 1
            End While
            ' The last cell is always added: an empty line gives one empty cell, and a trailing
            ' separator adds an empty final cell.
            cellules.Add(cellule.ToString())
            lignes.Add(cellules.ToArray())
        Next
        Return lignes
    End Function

    ''' <summary>
    ''' xls et xlsx (ExcelDataReader) : la première feuille ; une date devient jj/mm/aaaa
    ''' </summary>
    Private Shared Function lire_excel(ByVal chemin_fichier As String) As List(Of String())
        Dim lignes As New List(Of String())
        Using flux As FileStream = File.Open(chemin_fichier, FileMode.Open, FileAccess.Read)
            ' CreateReader handles both xls and xlsx. NextResult is never called, so only the
            ' first sheet is read. An empty cell becomes "" through Convert.ToString.
            Using lecteur As ExcelDataReader.IExcelDataReader = ExcelDataReader.ExcelReaderFactory.CreateReader(flux)
                While lecteur.Read()
                    Dim ligne(lecteur.FieldCount - 1) As String
                    For i As Integer = 0 To lecteur.FieldCount - 1
                        Dim valeur As Object = lecteur.GetValue(i)
                        ligne(i) = If(TypeOf valeur Is DateTime, CDate(valeur).ToString("dd/MM/yyyy"), Convert.ToString(valeur))
                    Next
                    lignes.Add(ligne)
                End While
            End Using
        End Using
        Return lignes
    End Function

    ''' <summary>
    ''' ods : le texte des cellules de la première feuille de content.xml ; une date devient jj/mm/aaaa
    ''' </summary>
    Private Shared Function lire_ods(ByVal chemin_fichier As String) As List(Of String())
        Const espace_table As String = "urn:oasis:names:tc:opendocument:xmlns:table:1.0"
        Const espace_office As String = "urn:oasis:names:tc:opendocument:xmlns:office:1.0"
        Dim lignes As New List(Of String())
        Dim contenu As New XmlDocument
        Using archive As New IO.Compression.ZipArchive(File.OpenRead(chemin_fichier))
            Using flux As Stream = archive.GetEntry("content.xml").Open()
                contenu.Load(flux)
            End Using
        End Using
        ' The first table element in content.xml is the first sheet.
        Dim feuille As XmlElement = contenu.GetElementsByTagName("table", espace_table)(0)
        For Each rang As XmlElement In feuille.GetElementsByTagName("table-row", espace_table)
            Dim ligne As New List(Of String)
            For Each cellule As XmlElement In rang.ChildNodes
                ' ODS compresses repeated cells. A missing attribute gives Val = 0, so at least 1
                ' is used. A cell "x" repeated 3 times adds "x" three times, while an empty cell
                ' repeated 1020 times adds a single "".
                Dim repetitions As Integer = Math.Max(1, CInt(Val(cellule.GetAttribute("number-columns-repeated", espace_table))))
                Dim texte As String = cellule.InnerText
                ' office:date-value holds the date in ISO form, which CDate parses before
                ' reformatting.
                If cellule.GetAttribute("date-value", espace_office) <> "" Then
                    texte = CDate(cellule.GetAttribute("date-value", espace_office)).ToString("dd/MM/yyyy")
                End If
                ligne.AddRange(Enumerable.Repeat(texte, If(texte = "", 1, repetitions)))
            Next
            lignes.Add(ligne.ToArray())
        Next
        Return lignes
    End Function

    ''' <summary>
    ''' dbf (dBase III) : l'entête donne le nombre d'enregistrements et les champs ; les enregistrements
    ''' supprimés (*) sont ignorés ; une date aaaammjj devient jj/mm/aaaa. Sans pilote de langue (octet 29),
    ''' des octets 80-9F désignent la page DOS 850 (é = 82), sinon Windows-1252
    ''' </summary>
    Private Shared Function lire_dbf(ByVal chemin_fichier As String) As List(Of String())
        Dim octets As Byte() = File.ReadAllBytes(chemin_fichier)
        ' The dBase header stores little-endian values: an Int32 record count at offset 4, then
        ' Int16 header and record lengths at offsets 8 and 10.
        Dim nb_enregistrements As Integer = BitConverter.ToInt32(octets, 4)
        Dim taille_entete As Integer = BitConverter.ToInt16(octets, 8)
        Dim taille_enregistrement As Integer = BitConverter.ToInt16(octets, 10)
        ' Byte 29: 1 selects page 437 and 2 selects page 850. With 0, any data byte from 0x80 to
        ' 0x9F after the header selects 850. Every other case uses 1252.
        Dim encodage As System.Text.Encoding = System.Text.Encoding.GetEncoding(If(octets(29) = 1, 437, If(octets(29) = 2 OrElse (octets(29) = 0 AndAlso octets.Skip(taille_entete).Any(Function(o) o >= &H80 AndAlso o < &HA0)), 850, 1252)))
        Dim noms As New List(Of String)
        Dim types As New List(Of Char)
        Dim longueurs As New List(Of Integer)
        Dim position As Integer = 32
        ' Field descriptors are 32 bytes each, starting at offset 32 and ending at a 0x0D byte.
        ' Each holds an 11-byte zero-padded name, its type at +11 and its length at +16.
        While octets(position) <> &HD
            noms.Add(System.Text.Encoding.ASCII.GetString(octets, position, 11).Split(ChrW(0))(0))
            types.Add(ChrW(octets(position + 11)))
            longueurs.Add(octets(position + 16))
            position += 32
        End While
        ' Field names form the header row, so lire_eleves maps them as for other formats. These
        ' are the names that are cut to 10 characters.
        Dim lignes As New List(Of String()) From {noms.ToArray()}
        For n As Integer = 0 To nb_enregistrements - 1
            ' A record starts at header size + n × record size: with a 97-byte header and 50-byte
            ' records, record 2 starts at 197. Its first byte is the deletion flag, either skipped
            ' over or "*" to drop the record.
            position = taille_entete + n * taille_enregistrement
            If octets(position) = AscW("*"c) Then
                Continue For
            End If
            position += 1
            Dim ligne(noms.Count - 1) As String
            For i As Integer = 0 To noms.Count - 1
                ' Fields are fixed-width and trimmed. A type D field of exactly 8 characters is
                ' rearranged from characters 7-8, 5-6 and 1-4 into dd/mm/yyyy order.
                ligne(i) = encodage.GetString(octets, position, longueurs(i)).Trim()
                If types(i) = "D"c AndAlso ligne(i).Length = 8 Then
                    ligne(i) = ligne(i).Substring(6, 2) & "/" & ligne(i).Substring(4, 2) & "/" & ligne(i).Substring(0, 4)
                End If
                position += longueurs(i)
            Next
            lignes.Add(ligne)
        Next
        Return lignes
    End Function
#End Region

End Class
