Imports System
Imports System.Drawing.Printing
Imports TrombinoCommun

Imports System.Data.OleDb

Partial Public Class Form_principale

    Inherits TrombinoCommun.Form_principale

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_principale))
        Me.mnu_principal = New System.Windows.Forms.MainMenu(Me.components)
        Me.mnu_fichier = New System.Windows.Forms.MenuItem
        Me.mnu_fichier_nouveau = New System.Windows.Forms.MenuItem
        Me.mnu_fichier_ouvrir = New System.Windows.Forms.MenuItem
        Me.mnu_fichier_importer = New System.Windows.Forms.MenuItem
        Me.mnu_fichier_transferer = New System.Windows.Forms.MenuItem
        Me.mnu_fichier_barre = New System.Windows.Forms.MenuItem
        Me.mnu_fichier_quitter = New System.Windows.Forms.MenuItem
        Me.mnu_eleve = New System.Windows.Forms.MenuItem
        Me.mnu_eleve_ajouter = New System.Windows.Forms.MenuItem
        Me.mnu_eleve_modifier = New System.Windows.Forms.MenuItem
        Me.mnu_eleve_modifier_classe = New System.Windows.Forms.MenuItem
        Me.mnu_eleve_rechercher = New System.Windows.Forms.MenuItem
        Me.mnu_eleve_exporter = New System.Windows.Forms.MenuItem
        Me.mnu_eleve_supprimer = New System.Windows.Forms.MenuItem
        Me.mnu_eleve_homonymes = New System.Windows.Forms.MenuItem
        Me.mnu_eleve_barre1 = New System.Windows.Forms.MenuItem
        Me.mnu_eleve_etablissement = New System.Windows.Forms.MenuItem
        Me.mnu_eleve_barre2 = New System.Windows.Forms.MenuItem
        Me.mnu_eleve_imprimer = New System.Windows.Forms.MenuItem
        Me.mnu_eleve_imprimer_trombino_tous = New System.Windows.Forms.MenuItem
        Me.mnu_eleve_imprimer_trombino_classes = New System.Windows.Forms.MenuItem
        Me.mnu_eleve_imprimer_trombino_classe = New System.Windows.Forms.MenuItem
        Me.mnu_eleve_imprimer_classe = New System.Windows.Forms.MenuItem
        Me.mnu_eleve_imprimer_classes = New System.Windows.Forms.MenuItem
        Me.mnu_photos = New System.Windows.Forms.MenuItem
        Me.mnu_photos_import_asynchrone = New System.Windows.Forms.MenuItem
        Me.mnu_photos_generer = New System.Windows.Forms.MenuItem
        Me.mnu_photos_exporter = New System.Windows.Forms.MenuItem
        Me.mnu_options = New System.Windows.Forms.MenuItem
        Me.mnu_options_configuration = New System.Windows.Forms.MenuItem
        Me.mnu_options_statistiques = New System.Windows.Forms.MenuItem
        Me.mnu_aide = New System.Windows.Forms.MenuItem
        Me.mnu_aide_aide = New System.Windows.Forms.MenuItem
        Me.mnu_aide_raccourcis = New System.Windows.Forms.MenuItem
        Me.mnu_aide_a_propos_de = New System.Windows.Forms.MenuItem
        Me.lbl_classe = New System.Windows.Forms.Label
        Me.lst_classes = New System.Windows.Forms.ComboBox
        Me.lst_eleves = New System.Windows.Forms.ComboBox
        Me.btn_eleve_suivant = New TrombinoCommun.Cl_Bouton
        Me.btn_eleve_precedent = New TrombinoCommun.Cl_Bouton
        Me.grp_eleve = New System.Windows.Forms.GroupBox
        Me.pnl_photos_eleve = New System.Windows.Forms.Panel
        Me.pnl_boutons = New System.Windows.Forms.Panel
        Me.lbl_chargement = New System.Windows.Forms.Label
        Me.lbl_titre_numero_eleve = New System.Windows.Forms.Label
        Me.lbl_titre_numero_photo = New System.Windows.Forms.Label
        Me.lbl_numero_photo = New System.Windows.Forms.Label
        Me.lbl_numero_eleve = New System.Windows.Forms.Label
        Me.lbl_prenom = New System.Windows.Forms.Label
        Me.lbl_nom = New System.Windows.Forms.Label
        Me.grp_suivant = New System.Windows.Forms.GroupBox
        Me.btn_eleves_suivants_nouvelle_fenetre = New System.Windows.Forms.PictureBox
        Me.lbl_eleves_suivants = New System.Windows.Forms.Label
        Me.btn_appareil = New System.Windows.Forms.Button
        Me.btn_mode_auto = New System.Windows.Forms.Button
        Me.btn_supprimer = New System.Windows.Forms.Button
        Me.dlg_ouvrir = New System.Windows.Forms.OpenFileDialog
        Me.dlg_importer = New System.Windows.Forms.OpenFileDialog
        Me.btn_eleve_premier = New TrombinoCommun.Cl_Bouton
        Me.btn_eleve_dernier = New TrombinoCommun.Cl_Bouton
        Me.lbl_mise_a_jour_disponible1 = New System.Windows.Forms.Label
        Me.hlp_aide = New System.Windows.Forms.HelpProvider
        Me.btn_absent = New System.Windows.Forms.Button
        Me.dlg_repertoire_photos = New System.Windows.Forms.FolderBrowserDialog
        Me.pnl_ouverture_liste = New System.Windows.Forms.Panel
        Me.lbl_ouverture_liste = New System.Windows.Forms.Label
        Me.lbl_ouverture_liste2 = New System.Windows.Forms.Label
        Me.grp_photo_classe = New System.Windows.Forms.GroupBox
        Me.img_loupe_photo_classe = New System.Windows.Forms.PictureBox
        Me.btn_parcourir_photo_classe = New TrombinoCommun.Cl_Bouton
        Me.img_photo_classe = New System.Windows.Forms.PictureBox
        Me.pnl_photo_classe = New System.Windows.Forms.Panel
        Me.dlg_selectionner_photo_classe = New System.Windows.Forms.OpenFileDialog
        Me.btn_export_image92_ecole = New System.Windows.Forms.Button
        Me.btn_export_image92_labo = New System.Windows.Forms.Button
        Me.btn_frere_soeur = New System.Windows.Forms.Button
        Me.btn_ajouter_classe = New TrombinoCommun.Cl_Bouton
        Me.btn_ajouter_eleve = New TrombinoCommun.Cl_Bouton
        Me.grp_eleve.SuspendLayout()
        Me.pnl_boutons.SuspendLayout()
        Me.grp_suivant.SuspendLayout()
        CType(Me.btn_eleves_suivants_nouvelle_fenetre, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnl_ouverture_liste.SuspendLayout()
        Me.grp_photo_classe.SuspendLayout()
        CType(Me.img_loupe_photo_classe, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.img_photo_classe, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'mnu_principal
        '
        Me.mnu_principal.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnu_fichier, Me.mnu_eleve, Me.mnu_photos, Me.mnu_options, Me.mnu_aide})
        '
        'mnu_fichier
        '
        Me.mnu_fichier.Index = 0
        Me.mnu_fichier.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnu_fichier_nouveau, Me.mnu_fichier_ouvrir, Me.mnu_fichier_importer, Me.mnu_fichier_transferer, Me.mnu_fichier_barre, Me.mnu_fichier_quitter})
        Me.mnu_fichier.Text = ""
        '
        'mnu_fichier_nouveau
        '
        Me.mnu_fichier_nouveau.Index = 0
        Me.mnu_fichier_nouveau.Shortcut = System.Windows.Forms.Shortcut.CtrlN
        Me.mnu_fichier_nouveau.Text = ""
        '
        'mnu_fichier_ouvrir
        '
        Me.mnu_fichier_ouvrir.Index = 1
        Me.mnu_fichier_ouvrir.Shortcut = System.Windows.Forms.Shortcut.CtrlO
        Me.mnu_fichier_ouvrir.Text = ""
        '
        'mnu_fichier_importer
        '
        Me.mnu_fichier_importer.Index = 2
        Me.mnu_fichier_importer.Shortcut = System.Windows.Forms.Shortcut.CtrlI
        Me.mnu_fichier_importer.Text = ""
        '
        'mnu_fichier_transferer
        '
        Me.mnu_fichier_transferer.Index = 3
        Me.mnu_fichier_transferer.Text = ""
        '
        'mnu_fichier_barre
        '
        Me.mnu_fichier_barre.Index = 4
        Me.mnu_fichier_barre.Text = "-"
        '
        'mnu_fichier_quitter
        '
        Me.mnu_fichier_quitter.Index = 5
        Me.mnu_fichier_quitter.Text = ""
        '
        'mnu_eleve
        '
        Me.mnu_eleve.Enabled = False
        Me.mnu_eleve.Index = 1
        Me.mnu_eleve.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnu_eleve_ajouter, Me.mnu_eleve_modifier, Me.mnu_eleve_modifier_classe, Me.mnu_eleve_rechercher, Me.mnu_eleve_exporter, Me.mnu_eleve_supprimer, Me.mnu_eleve_homonymes, Me.mnu_eleve_barre1, Me.mnu_eleve_etablissement, Me.mnu_eleve_barre2, Me.mnu_eleve_imprimer})
        Me.mnu_eleve.Text = ""
        '
        'mnu_eleve_ajouter
        '
        Me.mnu_eleve_ajouter.Index = 0
        Me.mnu_eleve_ajouter.Text = ""
        '
        'mnu_eleve_modifier
        '
        Me.mnu_eleve_modifier.Index = 1
        Me.mnu_eleve_modifier.Text = ""
        '
        'mnu_eleve_modifier_classe
        '
        Me.mnu_eleve_modifier_classe.Index = 2
        Me.mnu_eleve_modifier_classe.Text = ""
        '
        'mnu_eleve_rechercher
        '
        Me.mnu_eleve_rechercher.Index = 3
        Me.mnu_eleve_rechercher.Shortcut = System.Windows.Forms.Shortcut.CtrlF
        Me.mnu_eleve_rechercher.Text = ""
        '
        'mnu_eleve_exporter
        '
        Me.mnu_eleve_exporter.Index = 4
        Me.mnu_eleve_exporter.Text = ""
        '
        'mnu_eleve_supprimer
        '
        Me.mnu_eleve_supprimer.Index = 5
        Me.mnu_eleve_supprimer.Text = ""
        '
        'mnu_eleve_homonymes
        '
        Me.mnu_eleve_homonymes.Index = 6
        Me.mnu_eleve_homonymes.Text = ""
        '
        'mnu_eleve_barre1
        '
        Me.mnu_eleve_barre1.Index = 7
        Me.mnu_eleve_barre1.Text = "-"
        '
        'mnu_eleve_etablissement
        '
        Me.mnu_eleve_etablissement.Index = 8
        Me.mnu_eleve_etablissement.Text = ""
        '
        'mnu_eleve_barre2
        '
        Me.mnu_eleve_barre2.Index = 9
        Me.mnu_eleve_barre2.Text = "-"
        '
        'mnu_eleve_imprimer
        '
        Me.mnu_eleve_imprimer.Index = 10
        Me.mnu_eleve_imprimer.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnu_eleve_imprimer_trombino_tous, Me.mnu_eleve_imprimer_trombino_classes, Me.mnu_eleve_imprimer_trombino_classe, Me.mnu_eleve_imprimer_classe, Me.mnu_eleve_imprimer_classes})
        Me.mnu_eleve_imprimer.Text = ""
        '
        'mnu_eleve_imprimer_trombino_tous
        '
        Me.mnu_eleve_imprimer_trombino_tous.Index = 0
        Me.mnu_eleve_imprimer_trombino_tous.Text = ""
        '
        'mnu_eleve_imprimer_trombino_classes
        '
        Me.mnu_eleve_imprimer_trombino_classes.Index = 1
        Me.mnu_eleve_imprimer_trombino_classes.Text = ""
        '
        'mnu_eleve_imprimer_trombino_classe
        '
        Me.mnu_eleve_imprimer_trombino_classe.Index = 2
        Me.mnu_eleve_imprimer_trombino_classe.Shortcut = System.Windows.Forms.Shortcut.CtrlT
        Me.mnu_eleve_imprimer_trombino_classe.Text = ""
        '
        'mnu_eleve_imprimer_classe
        '
        Me.mnu_eleve_imprimer_classe.Index = 3
        Me.mnu_eleve_imprimer_classe.Text = ""
        '
        'mnu_eleve_imprimer_classes
        '
        Me.mnu_eleve_imprimer_classes.Index = 4
        Me.mnu_eleve_imprimer_classes.Text = ""
        '
        'mnu_photos
        '
        Me.mnu_photos.Enabled = False
        Me.mnu_photos.Index = 2
        Me.mnu_photos.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnu_photos_import_asynchrone, Me.mnu_photos_generer, Me.mnu_photos_exporter})
        Me.mnu_photos.Text = ""
        '
        'mnu_photos_import_asynchrone
        '
        Me.mnu_photos_import_asynchrone.Index = 0
        Me.mnu_photos_import_asynchrone.Text = ""
        '
        'mnu_photos_generer
        '
        Me.mnu_photos_generer.Index = 1
        Me.mnu_photos_generer.Text = ""
        '
        'mnu_photos_exporter
        '
        Me.mnu_photos_exporter.Index = 2
        Me.mnu_photos_exporter.Text = ""
        '
        'mnu_options
        '
        Me.mnu_options.Index = 3
        Me.mnu_options.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnu_options_configuration, Me.mnu_options_statistiques})
        Me.mnu_options.Text = ""
        '
        'mnu_options_configuration
        '
        Me.mnu_options_configuration.Index = 0
        Me.mnu_options_configuration.Text = ""
        '
        'mnu_options_statistiques
        '
        Me.mnu_options_statistiques.Enabled = False
        Me.mnu_options_statistiques.Index = 1
        Me.mnu_options_statistiques.Text = ""
        '
        'mnu_aide
        '
        Me.mnu_aide.Index = 4
        Me.mnu_aide.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnu_aide_aide, Me.mnu_aide_raccourcis, Me.mnu_aide_a_propos_de})
        Me.mnu_aide.Text = "&?"
        '
        'mnu_aide_aide
        '
        Me.mnu_aide_aide.Index = 0
        Me.mnu_aide_aide.Text = ""
        '
        'mnu_aide_raccourcis
        '
        Me.mnu_aide_raccourcis.Index = 1
        Me.mnu_aide_raccourcis.Text = ""
        '
        'mnu_aide_a_propos_de
        '
        Me.mnu_aide_a_propos_de.Index = 2
        Me.mnu_aide_a_propos_de.Text = ""
        '
        'lbl_classe
        '
        Me.lbl_classe.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lbl_classe.BackColor = System.Drawing.Color.Transparent
        Me.lbl_classe.Location = New System.Drawing.Point(293, 16)
        Me.lbl_classe.Name = "lbl_classe"
        Me.lbl_classe.Size = New System.Drawing.Size(40, 16)
        Me.lbl_classe.TabIndex = 0
        '
        'lst_classes
        '
        Me.lst_classes.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lst_classes.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lst_classes.Location = New System.Drawing.Point(349, 16)
        Me.lst_classes.MaxDropDownItems = 30
        Me.lst_classes.Name = "lst_classes"
        Me.lst_classes.Size = New System.Drawing.Size(344, 21)
        Me.lst_classes.TabIndex = 2
        '
        'lst_eleves
        '
        Me.lst_eleves.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lst_eleves.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lst_eleves.Location = New System.Drawing.Point(422, 45)
        Me.lst_eleves.MaxDropDownItems = 30
        Me.lst_eleves.Name = "lst_eleves"
        Me.lst_eleves.Size = New System.Drawing.Size(216, 21)
        Me.lst_eleves.TabIndex = 3
        '
        'btn_eleve_suivant
        '
        Me.btn_eleve_suivant.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btn_eleve_suivant.BackColor = System.Drawing.Color.Transparent
        Me.btn_eleve_suivant.ImageFond = Nothing
        Me.btn_eleve_suivant.Location = New System.Drawing.Point(644, 45)
        Me.btn_eleve_suivant.Name = "btn_eleve_suivant"
        Me.btn_eleve_suivant.Police = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_eleve_suivant.Size = New System.Drawing.Size(112, 24)
        Me.btn_eleve_suivant.TabIndex = 4
        Me.btn_eleve_suivant.Texte = ""
        '
        'btn_eleve_precedent
        '
        Me.btn_eleve_precedent.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btn_eleve_precedent.BackColor = System.Drawing.Color.Transparent
        Me.btn_eleve_precedent.ImageFond = Nothing
        Me.btn_eleve_precedent.Location = New System.Drawing.Point(302, 45)
        Me.btn_eleve_precedent.Name = "btn_eleve_precedent"
        Me.btn_eleve_precedent.Police = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_eleve_precedent.Size = New System.Drawing.Size(112, 24)
        Me.btn_eleve_precedent.TabIndex = 5
        Me.btn_eleve_precedent.Texte = ""
        '
        'grp_eleve
        '
        Me.grp_eleve.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grp_eleve.BackColor = System.Drawing.Color.Transparent
        Me.grp_eleve.Controls.Add(Me.pnl_photos_eleve)
        Me.grp_eleve.Controls.Add(Me.pnl_boutons)
        Me.grp_eleve.Controls.Add(Me.lbl_titre_numero_eleve)
        Me.grp_eleve.Controls.Add(Me.lbl_titre_numero_photo)
        Me.grp_eleve.Controls.Add(Me.lbl_numero_photo)
        Me.grp_eleve.Controls.Add(Me.lbl_numero_eleve)
        Me.grp_eleve.Controls.Add(Me.lbl_prenom)
        Me.grp_eleve.Controls.Add(Me.lbl_nom)
        Me.grp_eleve.Controls.Add(Me.grp_suivant)
        Me.grp_eleve.Location = New System.Drawing.Point(158, 78)
        Me.grp_eleve.Name = "grp_eleve"
        Me.grp_eleve.Size = New System.Drawing.Size(774, 590)
        Me.grp_eleve.TabIndex = 6
        Me.grp_eleve.TabStop = False
        '
        'pnl_photos_eleve
        '
        Me.pnl_photos_eleve.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnl_photos_eleve.Location = New System.Drawing.Point(6, 29)
        Me.pnl_photos_eleve.Name = "pnl_photos_eleve"
        Me.pnl_photos_eleve.Size = New System.Drawing.Size(460, 529)
        Me.pnl_photos_eleve.TabIndex = 13
        '
        'pnl_boutons
        '
        Me.pnl_boutons.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnl_boutons.Controls.Add(Me.lbl_chargement)
        Me.pnl_boutons.Location = New System.Drawing.Point(3, 561)
        Me.pnl_boutons.Name = "pnl_boutons"
        Me.pnl_boutons.Size = New System.Drawing.Size(478, 23)
        Me.pnl_boutons.TabIndex = 12
        '
        'lbl_chargement
        '
        Me.lbl_chargement.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.lbl_chargement.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lbl_chargement.Location = New System.Drawing.Point(186, 3)
        Me.lbl_chargement.Name = "lbl_chargement"
        Me.lbl_chargement.Size = New System.Drawing.Size(104, 16)
        Me.lbl_chargement.TabIndex = 5
        Me.lbl_chargement.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lbl_chargement.Visible = False
        '
        'lbl_titre_numero_eleve
        '
        Me.lbl_titre_numero_eleve.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_titre_numero_eleve.BackColor = System.Drawing.Color.Transparent
        Me.lbl_titre_numero_eleve.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_titre_numero_eleve.Location = New System.Drawing.Point(502, 432)
        Me.lbl_titre_numero_eleve.Name = "lbl_titre_numero_eleve"
        Me.lbl_titre_numero_eleve.Size = New System.Drawing.Size(101, 24)
        Me.lbl_titre_numero_eleve.TabIndex = 11
        Me.lbl_titre_numero_eleve.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_titre_numero_photo
        '
        Me.lbl_titre_numero_photo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_titre_numero_photo.BackColor = System.Drawing.Color.Transparent
        Me.lbl_titre_numero_photo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_titre_numero_photo.Location = New System.Drawing.Point(502, 477)
        Me.lbl_titre_numero_photo.Name = "lbl_titre_numero_photo"
        Me.lbl_titre_numero_photo.Size = New System.Drawing.Size(101, 24)
        Me.lbl_titre_numero_photo.TabIndex = 9
        Me.lbl_titre_numero_photo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_numero_photo
        '
        Me.lbl_numero_photo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_numero_photo.BackColor = System.Drawing.SystemColors.Info
        Me.lbl_numero_photo.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_numero_photo.Location = New System.Drawing.Point(610, 206)
        Me.lbl_numero_photo.Name = "lbl_numero_photo"
        Me.lbl_numero_photo.Size = New System.Drawing.Size(151, 22)
        Me.lbl_numero_photo.TabIndex = 8
        '
        'lbl_numero_eleve
        '
        Me.lbl_numero_eleve.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_numero_eleve.BackColor = System.Drawing.SystemColors.Info
        Me.lbl_numero_eleve.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_numero_eleve.Location = New System.Drawing.Point(610, 162)
        Me.lbl_numero_eleve.Name = "lbl_numero_eleve"
        Me.lbl_numero_eleve.Size = New System.Drawing.Size(151, 22)
        Me.lbl_numero_eleve.TabIndex = 2
        '
        'lbl_prenom
        '
        Me.lbl_prenom.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_prenom.BackColor = System.Drawing.SystemColors.Info
        Me.lbl_prenom.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_prenom.Location = New System.Drawing.Point(472, 84)
        Me.lbl_prenom.Name = "lbl_prenom"
        Me.lbl_prenom.Size = New System.Drawing.Size(289, 22)
        Me.lbl_prenom.TabIndex = 1
        '
        'lbl_nom
        '
        Me.lbl_nom.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_nom.BackColor = System.Drawing.SystemColors.Info
        Me.lbl_nom.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_nom.Location = New System.Drawing.Point(472, 39)
        Me.lbl_nom.Name = "lbl_nom"
        Me.lbl_nom.Size = New System.Drawing.Size(289, 22)
        Me.lbl_nom.TabIndex = 0
        '
        'grp_suivant
        '
        Me.grp_suivant.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grp_suivant.BackColor = System.Drawing.Color.Transparent
        Me.grp_suivant.Controls.Add(Me.btn_eleves_suivants_nouvelle_fenetre)
        Me.grp_suivant.Controls.Add(Me.lbl_eleves_suivants)
        Me.grp_suivant.Location = New System.Drawing.Point(481, 386)
        Me.grp_suivant.Name = "grp_suivant"
        Me.grp_suivant.Size = New System.Drawing.Size(280, 193)
        Me.grp_suivant.TabIndex = 7
        Me.grp_suivant.TabStop = False
        '
        'btn_eleves_suivants_nouvelle_fenetre
        '
        Me.btn_eleves_suivants_nouvelle_fenetre.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_eleves_suivants_nouvelle_fenetre.Location = New System.Drawing.Point(263, 10)
        Me.btn_eleves_suivants_nouvelle_fenetre.Name = "btn_eleves_suivants_nouvelle_fenetre"
        Me.btn_eleves_suivants_nouvelle_fenetre.Size = New System.Drawing.Size(10, 10)
        Me.btn_eleves_suivants_nouvelle_fenetre.TabIndex = 14
        Me.btn_eleves_suivants_nouvelle_fenetre.TabStop = False
        '
        'lbl_eleves_suivants
        '
        Me.lbl_eleves_suivants.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_eleves_suivants.Location = New System.Drawing.Point(11, 16)
        Me.lbl_eleves_suivants.Name = "lbl_eleves_suivants"
        Me.lbl_eleves_suivants.Size = New System.Drawing.Size(256, 169)
        Me.lbl_eleves_suivants.TabIndex = 0
        Me.lbl_eleves_suivants.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btn_appareil
        '
        Me.btn_appareil.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btn_appareil.Location = New System.Drawing.Point(34, 27)
        Me.btn_appareil.Name = "btn_appareil"
        Me.btn_appareil.Size = New System.Drawing.Size(88, 80)
        Me.btn_appareil.TabIndex = 8
        '
        'btn_mode_auto
        '
        Me.btn_mode_auto.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btn_mode_auto.Location = New System.Drawing.Point(34, 150)
        Me.btn_mode_auto.Name = "btn_mode_auto"
        Me.btn_mode_auto.Size = New System.Drawing.Size(88, 80)
        Me.btn_mode_auto.TabIndex = 9
        '
        'btn_supprimer
        '
        Me.btn_supprimer.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btn_supprimer.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btn_supprimer.Location = New System.Drawing.Point(34, 398)
        Me.btn_supprimer.Name = "btn_supprimer"
        Me.btn_supprimer.Size = New System.Drawing.Size(88, 80)
        Me.btn_supprimer.TabIndex = 10
        Me.btn_supprimer.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'btn_eleve_premier
        '
        Me.btn_eleve_premier.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btn_eleve_premier.BackColor = System.Drawing.Color.Transparent
        Me.btn_eleve_premier.ImageFond = Nothing
        Me.btn_eleve_premier.Location = New System.Drawing.Point(262, 45)
        Me.btn_eleve_premier.Name = "btn_eleve_premier"
        Me.btn_eleve_premier.Police = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_eleve_premier.Size = New System.Drawing.Size(32, 24)
        Me.btn_eleve_premier.TabIndex = 11
        Me.btn_eleve_premier.Texte = ""
        '
        'btn_eleve_dernier
        '
        Me.btn_eleve_dernier.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btn_eleve_dernier.BackColor = System.Drawing.Color.Transparent
        Me.btn_eleve_dernier.ImageFond = Nothing
        Me.btn_eleve_dernier.Location = New System.Drawing.Point(764, 45)
        Me.btn_eleve_dernier.Name = "btn_eleve_dernier"
        Me.btn_eleve_dernier.Police = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_eleve_dernier.Size = New System.Drawing.Size(32, 24)
        Me.btn_eleve_dernier.TabIndex = 12
        Me.btn_eleve_dernier.Texte = ""
        '
        'lbl_mise_a_jour_disponible1
        '
        Me.lbl_mise_a_jour_disponible1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_mise_a_jour_disponible1.BackColor = System.Drawing.SystemColors.Info
        Me.lbl_mise_a_jour_disponible1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_mise_a_jour_disponible1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lbl_mise_a_jour_disponible1.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_mise_a_jour_disponible1.Location = New System.Drawing.Point(808, 7)
        Me.lbl_mise_a_jour_disponible1.Name = "lbl_mise_a_jour_disponible1"
        Me.lbl_mise_a_jour_disponible1.Size = New System.Drawing.Size(135, 30)
        Me.lbl_mise_a_jour_disponible1.TabIndex = 16
        Me.lbl_mise_a_jour_disponible1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btn_absent
        '
        Me.btn_absent.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btn_absent.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btn_absent.Location = New System.Drawing.Point(34, 272)
        Me.btn_absent.Name = "btn_absent"
        Me.btn_absent.Size = New System.Drawing.Size(88, 80)
        Me.btn_absent.TabIndex = 19
        Me.btn_absent.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'pnl_ouverture_liste
        '
        Me.pnl_ouverture_liste.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.pnl_ouverture_liste.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl_ouverture_liste.Controls.Add(Me.lbl_ouverture_liste)
        Me.pnl_ouverture_liste.Controls.Add(Me.lbl_ouverture_liste2)
        Me.pnl_ouverture_liste.Location = New System.Drawing.Point(330, 253)
        Me.pnl_ouverture_liste.Name = "pnl_ouverture_liste"
        Me.pnl_ouverture_liste.Size = New System.Drawing.Size(288, 96)
        Me.pnl_ouverture_liste.TabIndex = 21
        Me.pnl_ouverture_liste.Visible = False
        '
        'lbl_ouverture_liste
        '
        Me.lbl_ouverture_liste.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_ouverture_liste.Location = New System.Drawing.Point(16, 24)
        Me.lbl_ouverture_liste.Name = "lbl_ouverture_liste"
        Me.lbl_ouverture_liste.Size = New System.Drawing.Size(256, 32)
        Me.lbl_ouverture_liste.TabIndex = 6
        Me.lbl_ouverture_liste.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_ouverture_liste2
        '
        Me.lbl_ouverture_liste2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_ouverture_liste2.Location = New System.Drawing.Point(0, 64)
        Me.lbl_ouverture_liste2.Name = "lbl_ouverture_liste2"
        Me.lbl_ouverture_liste2.Size = New System.Drawing.Size(288, 16)
        Me.lbl_ouverture_liste2.TabIndex = 7
        Me.lbl_ouverture_liste2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'grp_photo_classe
        '
        Me.grp_photo_classe.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.grp_photo_classe.Controls.Add(Me.img_loupe_photo_classe)
        Me.grp_photo_classe.Controls.Add(Me.btn_parcourir_photo_classe)
        Me.grp_photo_classe.Controls.Add(Me.img_photo_classe)
        Me.grp_photo_classe.Controls.Add(Me.pnl_photo_classe)
        Me.grp_photo_classe.Location = New System.Drawing.Point(9, 509)
        Me.grp_photo_classe.Name = "grp_photo_classe"
        Me.grp_photo_classe.Size = New System.Drawing.Size(140, 159)
        Me.grp_photo_classe.TabIndex = 22
        Me.grp_photo_classe.TabStop = False
        '
        'img_loupe_photo_classe
        '
        Me.img_loupe_photo_classe.Cursor = System.Windows.Forms.Cursors.Hand
        Me.img_loupe_photo_classe.Location = New System.Drawing.Point(110, 87)
        Me.img_loupe_photo_classe.Name = "img_loupe_photo_classe"
        Me.img_loupe_photo_classe.Size = New System.Drawing.Size(23, 20)
        Me.img_loupe_photo_classe.TabIndex = 5
        Me.img_loupe_photo_classe.TabStop = False
        Me.img_loupe_photo_classe.Visible = False
        '
        'btn_parcourir_photo_classe
        '
        Me.btn_parcourir_photo_classe.BackColor = System.Drawing.Color.Transparent
        Me.btn_parcourir_photo_classe.Enabled = False
        Me.btn_parcourir_photo_classe.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_parcourir_photo_classe.ImageFond = Nothing
        Me.btn_parcourir_photo_classe.Location = New System.Drawing.Point(32, 118)
        Me.btn_parcourir_photo_classe.Name = "btn_parcourir_photo_classe"
        Me.btn_parcourir_photo_classe.Police = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_parcourir_photo_classe.Size = New System.Drawing.Size(82, 30)
        Me.btn_parcourir_photo_classe.TabIndex = 1
        Me.btn_parcourir_photo_classe.Texte = ""
        '
        'img_photo_classe
        '
        Me.img_photo_classe.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.img_photo_classe.Location = New System.Drawing.Point(10, 13)
        Me.img_photo_classe.Name = "img_photo_classe"
        Me.img_photo_classe.Size = New System.Drawing.Size(122, 92)
        Me.img_photo_classe.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.img_photo_classe.TabIndex = 0
        Me.img_photo_classe.TabStop = False
        '
        'pnl_photo_classe
        '
        Me.pnl_photo_classe.Location = New System.Drawing.Point(10, 13)
        Me.pnl_photo_classe.Name = "pnl_photo_classe"
        Me.pnl_photo_classe.Size = New System.Drawing.Size(122, 94)
        Me.pnl_photo_classe.TabIndex = 6
        '
        'btn_export_image92_ecole
        '
        Me.btn_export_image92_ecole.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_export_image92_ecole.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btn_export_image92_ecole.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btn_export_image92_ecole.Location = New System.Drawing.Point(34, 608)
        Me.btn_export_image92_ecole.Name = "btn_export_image92_ecole"
        Me.btn_export_image92_ecole.Size = New System.Drawing.Size(88, 27)
        Me.btn_export_image92_ecole.TabIndex = 22
        Me.btn_export_image92_ecole.Text = "Export ""réduit"""
        Me.btn_export_image92_ecole.Visible = False
        '
        'btn_export_image92_labo
        '
        Me.btn_export_image92_labo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_export_image92_labo.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btn_export_image92_labo.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btn_export_image92_labo.Location = New System.Drawing.Point(34, 639)
        Me.btn_export_image92_labo.Name = "btn_export_image92_labo"
        Me.btn_export_image92_labo.Size = New System.Drawing.Size(88, 27)
        Me.btn_export_image92_labo.TabIndex = 23
        Me.btn_export_image92_labo.Text = "Export ""labo"""
        Me.btn_export_image92_labo.Visible = False
        '
        'btn_frere_soeur
        '
        Me.btn_frere_soeur.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btn_frere_soeur.Location = New System.Drawing.Point(34, 148)
        Me.btn_frere_soeur.Name = "btn_frere_soeur"
        Me.btn_frere_soeur.Size = New System.Drawing.Size(88, 80)
        Me.btn_frere_soeur.TabIndex = 24
        Me.btn_frere_soeur.Text = "Est un frère/soeur"
        Me.btn_frere_soeur.Visible = False
        '
        'btn_ajouter_classe
        '
        Me.btn_ajouter_classe.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btn_ajouter_classe.BackColor = System.Drawing.Color.Transparent
        Me.btn_ajouter_classe.Enabled = False
        Me.btn_ajouter_classe.ImageFond = Nothing
        Me.btn_ajouter_classe.Location = New System.Drawing.Point(699, 15)
        Me.btn_ajouter_classe.Name = "btn_ajouter_classe"
        Me.btn_ajouter_classe.Police = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_ajouter_classe.Size = New System.Drawing.Size(34, 24)
        Me.btn_ajouter_classe.TabIndex = 13
        Me.btn_ajouter_classe.Texte = ""
        '
        'btn_ajouter_eleve
        '
        Me.btn_ajouter_eleve.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btn_ajouter_eleve.BackColor = System.Drawing.Color.Transparent
        Me.btn_ajouter_eleve.Enabled = False
        Me.btn_ajouter_eleve.ImageFond = Nothing
        Me.btn_ajouter_eleve.Location = New System.Drawing.Point(804, 45)
        Me.btn_ajouter_eleve.Name = "btn_ajouter_eleve"
        Me.btn_ajouter_eleve.Police = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_ajouter_eleve.Size = New System.Drawing.Size(32, 24)
        Me.btn_ajouter_eleve.TabIndex = 14
        Me.btn_ajouter_eleve.Texte = ""
        '
        'Form_principale
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(949, 700)
        Me.Controls.Add(Me.btn_ajouter_eleve)
        Me.Controls.Add(Me.btn_ajouter_classe)
        Me.Controls.Add(Me.btn_frere_soeur)
        Me.Controls.Add(Me.btn_export_image92_labo)
        Me.Controls.Add(Me.btn_export_image92_ecole)
        Me.Controls.Add(Me.grp_photo_classe)
        Me.Controls.Add(Me.pnl_ouverture_liste)
        Me.Controls.Add(Me.btn_absent)
        Me.Controls.Add(Me.lbl_mise_a_jour_disponible1)
        Me.Controls.Add(Me.btn_eleve_dernier)
        Me.Controls.Add(Me.btn_eleve_premier)
        Me.Controls.Add(Me.btn_supprimer)
        Me.Controls.Add(Me.btn_mode_auto)
        Me.Controls.Add(Me.btn_appareil)
        Me.Controls.Add(Me.grp_eleve)
        Me.Controls.Add(Me.btn_eleve_precedent)
        Me.Controls.Add(Me.btn_eleve_suivant)
        Me.Controls.Add(Me.lst_eleves)
        Me.Controls.Add(Me.lst_classes)
        Me.Controls.Add(Me.lbl_classe)
        Me.hlp_aide.SetHelpKeyword(Me, ".")
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnu_principal
        Me.MinimumSize = New System.Drawing.Size(963, 738)
        Me.Name = "Form_principale"
        Me.hlp_aide.SetShowHelp(Me, True)
        Me.grp_eleve.ResumeLayout(False)
        Me.pnl_boutons.ResumeLayout(False)
        Me.grp_suivant.ResumeLayout(False)
        CType(Me.btn_eleves_suivants_nouvelle_fenetre, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnl_ouverture_liste.ResumeLayout(False)
        Me.grp_photo_classe.ResumeLayout(False)
        CType(Me.img_loupe_photo_classe, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.img_photo_classe, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region


End Class
