Partial Class Form_configuration
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents coch_supprimer_complement As System.Windows.Forms.CheckBox
    Friend WithEvents bar_luminosite As System.Windows.Forms.TrackBar
    Friend WithEvents lbl_luminosite As System.Windows.Forms.Label
    Friend WithEvents lbl_luminosite_clair As System.Windows.Forms.Label
    Friend WithEvents lbl_luminosite_normal As System.Windows.Forms.Label
    Friend WithEvents lbl_luminosite_fonce As System.Windows.Forms.Label
    Friend WithEvents coch_imprime_portrait As System.Windows.Forms.CheckBox
    Friend WithEvents lbl_nb_photos_par_eleve As System.Windows.Forms.Label
    Friend WithEvents lst_nb_photos_par_eleve As System.Windows.Forms.NumericUpDown
    Friend WithEvents btn_parcourir As TrombinoCommun.Cl_Bouton
    Friend WithEvents btn_enregistrer As TrombinoCommun.Cl_Bouton
    Friend WithEvents btn_annuler As TrombinoCommun.Cl_Bouton
    Friend WithEvents opt_choix_supprimer_autres_photos As System.Windows.Forms.RadioButton
    Friend WithEvents opt_choix_meilleure_premier As System.Windows.Forms.RadioButton
    Friend WithEvents lbl_choix_supprimer_autres_photos As System.Windows.Forms.Label
    Friend WithEvents lbl_choix_meilleure_premier As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents coch_jouer_son_quand_change_eleve_auto As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents coch_afficher_histogramme As System.Windows.Forms.CheckBox

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lbl_titre As System.Windows.Forms.Label
    Friend WithEvents lbl_repertoire_travail As System.Windows.Forms.Label
    Friend WithEvents lbl_secondes As System.Windows.Forms.Label
    Friend WithEvents coch_defilement_auto As System.Windows.Forms.CheckBox
    Friend WithEvents lbl_qualite As System.Windows.Forms.Label
    Friend WithEvents txt_repertoire_travail As System.Windows.Forms.TextBox
    Friend WithEvents bar_qualite As System.Windows.Forms.TrackBar
    Friend WithEvents coch_mise_a_jour_auto As System.Windows.Forms.CheckBox
    Friend WithEvents lst_temps_defilement_auto As System.Windows.Forms.NumericUpDown
    Friend WithEvents dlg_repertoire As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents coch_rotation_photo As System.Windows.Forms.CheckBox
    Friend WithEvents opt_rotation_plus90 As System.Windows.Forms.RadioButton
    Friend WithEvents opt_rotation_moins90 As System.Windows.Forms.RadioButton
    Friend WithEvents img_rotation_plus90 As System.Windows.Forms.PictureBox
    Friend WithEvents img_rotation_moins90 As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lbl_nb_suivants As System.Windows.Forms.Label
    Friend WithEvents lst_nb_eleves_suivants As System.Windows.Forms.NumericUpDown
    Friend WithEvents lst_nb_eleves_precedents As System.Windows.Forms.NumericUpDown
    Friend WithEvents lbl_nb_precedents As System.Windows.Forms.Label
    Friend WithEvents lbl_bonne_reduit As System.Windows.Forms.Label
    Friend WithEvents lbl_mauvaise_reduit As System.Windows.Forms.Label
    Friend WithEvents bar_qualite_reduite As System.Windows.Forms.TrackBar
    Friend WithEvents lbl_qualite_reduit As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lbl_titre = New System.Windows.Forms.Label()
        Me.lbl_repertoire_travail = New System.Windows.Forms.Label()
        Me.lbl_secondes = New System.Windows.Forms.Label()
        Me.coch_defilement_auto = New System.Windows.Forms.CheckBox()
        Me.lbl_qualite = New System.Windows.Forms.Label()
        Me.txt_repertoire_travail = New System.Windows.Forms.TextBox()
        Me.bar_qualite = New System.Windows.Forms.TrackBar()
        Me.coch_mise_a_jour_auto = New System.Windows.Forms.CheckBox()
        Me.lst_temps_defilement_auto = New System.Windows.Forms.NumericUpDown()
        Me.dlg_repertoire = New System.Windows.Forms.FolderBrowserDialog()
        Me.coch_rotation_photo = New System.Windows.Forms.CheckBox()
        Me.opt_rotation_plus90 = New System.Windows.Forms.RadioButton()
        Me.opt_rotation_moins90 = New System.Windows.Forms.RadioButton()
        Me.img_rotation_plus90 = New System.Windows.Forms.PictureBox()
        Me.img_rotation_moins90 = New System.Windows.Forms.PictureBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lbl_nb_suivants = New System.Windows.Forms.Label()
        Me.lst_nb_eleves_suivants = New System.Windows.Forms.NumericUpDown()
        Me.lst_nb_eleves_precedents = New System.Windows.Forms.NumericUpDown()
        Me.lbl_nb_precedents = New System.Windows.Forms.Label()
        Me.lbl_bonne_reduit = New System.Windows.Forms.Label()
        Me.lbl_mauvaise_reduit = New System.Windows.Forms.Label()
        Me.bar_qualite_reduite = New System.Windows.Forms.TrackBar()
        Me.lbl_qualite_reduit = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.coch_supprimer_complement = New System.Windows.Forms.CheckBox()
        Me.bar_luminosite = New System.Windows.Forms.TrackBar()
        Me.lbl_luminosite = New System.Windows.Forms.Label()
        Me.lbl_luminosite_clair = New System.Windows.Forms.Label()
        Me.lbl_luminosite_normal = New System.Windows.Forms.Label()
        Me.lbl_luminosite_fonce = New System.Windows.Forms.Label()
        Me.coch_imprime_portrait = New System.Windows.Forms.CheckBox()
        Me.lbl_nb_photos_par_eleve = New System.Windows.Forms.Label()
        Me.lst_nb_photos_par_eleve = New System.Windows.Forms.NumericUpDown()
        Me.opt_choix_supprimer_autres_photos = New System.Windows.Forms.RadioButton()
        Me.opt_choix_meilleure_premier = New System.Windows.Forms.RadioButton()
        Me.lbl_choix_supprimer_autres_photos = New System.Windows.Forms.Label()
        Me.lbl_choix_meilleure_premier = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.coch_jouer_son_quand_change_eleve_auto = New System.Windows.Forms.CheckBox()
        Me.btn_annuler = New TrombinoCommun.Cl_Bouton()
        Me.btn_enregistrer = New TrombinoCommun.Cl_Bouton()
        Me.btn_parcourir = New TrombinoCommun.Cl_Bouton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.coch_afficher_histogramme = New System.Windows.Forms.CheckBox()
        CType(Me.bar_qualite, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lst_temps_defilement_auto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.img_rotation_plus90, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.img_rotation_moins90, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lst_nb_eleves_suivants, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lst_nb_eleves_precedents, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bar_qualite_reduite, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bar_luminosite, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lst_nb_photos_par_eleve, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbl_titre
        '
        Me.lbl_titre.BackColor = System.Drawing.Color.Transparent
        Me.lbl_titre.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_titre.Location = New System.Drawing.Point(144, 9)
        Me.lbl_titre.Name = "lbl_titre"
        Me.lbl_titre.Size = New System.Drawing.Size(224, 32)
        Me.lbl_titre.TabIndex = 26
        Me.lbl_titre.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lbl_repertoire_travail
        '
        Me.lbl_repertoire_travail.BackColor = System.Drawing.Color.Transparent
        Me.lbl_repertoire_travail.Location = New System.Drawing.Point(418, 62)
        Me.lbl_repertoire_travail.Name = "lbl_repertoire_travail"
        Me.lbl_repertoire_travail.Size = New System.Drawing.Size(112, 16)
        Me.lbl_repertoire_travail.TabIndex = 27
        Me.lbl_repertoire_travail.Visible = False
        '
        'lbl_secondes
        '
        Me.lbl_secondes.BackColor = System.Drawing.Color.Transparent
        Me.lbl_secondes.Location = New System.Drawing.Point(224, 59)
        Me.lbl_secondes.Name = "lbl_secondes"
        Me.lbl_secondes.Size = New System.Drawing.Size(64, 15)
        Me.lbl_secondes.TabIndex = 29
        '
        'coch_defilement_auto
        '
        Me.coch_defilement_auto.BackColor = System.Drawing.Color.Transparent
        Me.coch_defilement_auto.Location = New System.Drawing.Point(16, 58)
        Me.coch_defilement_auto.Name = "coch_defilement_auto"
        Me.coch_defilement_auto.Size = New System.Drawing.Size(176, 16)
        Me.coch_defilement_auto.TabIndex = 30
        Me.coch_defilement_auto.UseVisualStyleBackColor = False
        '
        'lbl_qualite
        '
        Me.lbl_qualite.BackColor = System.Drawing.Color.Transparent
        Me.lbl_qualite.Location = New System.Drawing.Point(16, 130)
        Me.lbl_qualite.Name = "lbl_qualite"
        Me.lbl_qualite.Size = New System.Drawing.Size(112, 16)
        Me.lbl_qualite.TabIndex = 32
        '
        'txt_repertoire_travail
        '
        Me.txt_repertoire_travail.Location = New System.Drawing.Point(426, 39)
        Me.txt_repertoire_travail.Name = "txt_repertoire_travail"
        Me.txt_repertoire_travail.Size = New System.Drawing.Size(104, 20)
        Me.txt_repertoire_travail.TabIndex = 29
        Me.txt_repertoire_travail.Visible = False
        '
        'bar_qualite
        '
        Me.bar_qualite.BackColor = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.bar_qualite.LargeChange = 1
        Me.bar_qualite.Location = New System.Drawing.Point(143, 122)
        Me.bar_qualite.Maximum = 100
        Me.bar_qualite.Minimum = 1
        Me.bar_qualite.Name = "bar_qualite"
        Me.bar_qualite.Size = New System.Drawing.Size(368, 45)
        Me.bar_qualite.TabIndex = 32
        Me.bar_qualite.TickFrequency = 10
        Me.bar_qualite.Value = 5
        '
        'coch_mise_a_jour_auto
        '
        Me.coch_mise_a_jour_auto.BackColor = System.Drawing.Color.Transparent
        Me.coch_mise_a_jour_auto.Location = New System.Drawing.Point(16, 529)
        Me.coch_mise_a_jour_auto.Name = "coch_mise_a_jour_auto"
        Me.coch_mise_a_jour_auto.Size = New System.Drawing.Size(416, 16)
        Me.coch_mise_a_jour_auto.TabIndex = 33
        Me.coch_mise_a_jour_auto.UseVisualStyleBackColor = False
        '
        'lst_temps_defilement_auto
        '
        Me.lst_temps_defilement_auto.Location = New System.Drawing.Point(184, 55)
        Me.lst_temps_defilement_auto.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.lst_temps_defilement_auto.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.lst_temps_defilement_auto.Name = "lst_temps_defilement_auto"
        Me.lst_temps_defilement_auto.Size = New System.Drawing.Size(40, 20)
        Me.lst_temps_defilement_auto.TabIndex = 31
        Me.lst_temps_defilement_auto.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'coch_rotation_photo
        '
        Me.coch_rotation_photo.BackColor = System.Drawing.Color.Transparent
        Me.coch_rotation_photo.Location = New System.Drawing.Point(16, 270)
        Me.coch_rotation_photo.Name = "coch_rotation_photo"
        Me.coch_rotation_photo.Size = New System.Drawing.Size(144, 16)
        Me.coch_rotation_photo.TabIndex = 40
        Me.coch_rotation_photo.UseVisualStyleBackColor = False
        '
        'opt_rotation_plus90
        '
        Me.opt_rotation_plus90.BackColor = System.Drawing.Color.Transparent
        Me.opt_rotation_plus90.Location = New System.Drawing.Point(200, 270)
        Me.opt_rotation_plus90.Name = "opt_rotation_plus90"
        Me.opt_rotation_plus90.Size = New System.Drawing.Size(16, 16)
        Me.opt_rotation_plus90.TabIndex = 41
        Me.opt_rotation_plus90.UseVisualStyleBackColor = False
        '
        'opt_rotation_moins90
        '
        Me.opt_rotation_moins90.BackColor = System.Drawing.Color.Transparent
        Me.opt_rotation_moins90.Location = New System.Drawing.Point(328, 270)
        Me.opt_rotation_moins90.Name = "opt_rotation_moins90"
        Me.opt_rotation_moins90.Size = New System.Drawing.Size(16, 16)
        Me.opt_rotation_moins90.TabIndex = 42
        Me.opt_rotation_moins90.UseVisualStyleBackColor = False
        '
        'img_rotation_plus90
        '
        Me.img_rotation_plus90.BackColor = System.Drawing.Color.Transparent
        Me.img_rotation_plus90.Location = New System.Drawing.Point(224, 254)
        Me.img_rotation_plus90.Name = "img_rotation_plus90"
        Me.img_rotation_plus90.Size = New System.Drawing.Size(56, 48)
        Me.img_rotation_plus90.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.img_rotation_plus90.TabIndex = 43
        Me.img_rotation_plus90.TabStop = False
        '
        'img_rotation_moins90
        '
        Me.img_rotation_moins90.BackColor = System.Drawing.Color.Transparent
        Me.img_rotation_moins90.Location = New System.Drawing.Point(352, 254)
        Me.img_rotation_moins90.Name = "img_rotation_moins90"
        Me.img_rotation_moins90.Size = New System.Drawing.Size(56, 48)
        Me.img_rotation_moins90.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.img_rotation_moins90.TabIndex = 44
        Me.img_rotation_moins90.TabStop = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(482, 156)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 16)
        Me.Label2.TabIndex = 46
        Me.Label2.Text = "100%"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(151, 156)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(24, 16)
        Me.Label3.TabIndex = 47
        Me.Label3.Text = "1%"
        '
        'lbl_nb_suivants
        '
        Me.lbl_nb_suivants.BackColor = System.Drawing.Color.Transparent
        Me.lbl_nb_suivants.Location = New System.Drawing.Point(15, 325)
        Me.lbl_nb_suivants.Name = "lbl_nb_suivants"
        Me.lbl_nb_suivants.Size = New System.Drawing.Size(184, 15)
        Me.lbl_nb_suivants.TabIndex = 48
        Me.lbl_nb_suivants.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lst_nb_eleves_suivants
        '
        Me.lst_nb_eleves_suivants.Location = New System.Drawing.Point(216, 323)
        Me.lst_nb_eleves_suivants.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.lst_nb_eleves_suivants.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.lst_nb_eleves_suivants.Name = "lst_nb_eleves_suivants"
        Me.lst_nb_eleves_suivants.Size = New System.Drawing.Size(40, 20)
        Me.lst_nb_eleves_suivants.TabIndex = 49
        Me.lst_nb_eleves_suivants.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lst_nb_eleves_precedents
        '
        Me.lst_nb_eleves_precedents.Location = New System.Drawing.Point(440, 324)
        Me.lst_nb_eleves_precedents.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.lst_nb_eleves_precedents.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.lst_nb_eleves_precedents.Name = "lst_nb_eleves_precedents"
        Me.lst_nb_eleves_precedents.Size = New System.Drawing.Size(40, 20)
        Me.lst_nb_eleves_precedents.TabIndex = 51
        Me.lst_nb_eleves_precedents.Value = New Decimal(New Integer() {1, 0, 0, 0})
        Me.lst_nb_eleves_precedents.Visible = False
        '
        'lbl_nb_precedents
        '
        Me.lbl_nb_precedents.BackColor = System.Drawing.Color.Transparent
        Me.lbl_nb_precedents.Location = New System.Drawing.Point(264, 325)
        Me.lbl_nb_precedents.Name = "lbl_nb_precedents"
        Me.lbl_nb_precedents.Size = New System.Drawing.Size(192, 15)
        Me.lbl_nb_precedents.TabIndex = 50
        Me.lbl_nb_precedents.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbl_nb_precedents.Visible = False
        '
        'lbl_bonne_reduit
        '
        Me.lbl_bonne_reduit.BackColor = System.Drawing.Color.Transparent
        Me.lbl_bonne_reduit.Location = New System.Drawing.Point(460, 226)
        Me.lbl_bonne_reduit.Name = "lbl_bonne_reduit"
        Me.lbl_bonne_reduit.Size = New System.Drawing.Size(64, 16)
        Me.lbl_bonne_reduit.TabIndex = 55
        '
        'lbl_mauvaise_reduit
        '
        Me.lbl_mauvaise_reduit.BackColor = System.Drawing.Color.Transparent
        Me.lbl_mauvaise_reduit.Location = New System.Drawing.Point(134, 226)
        Me.lbl_mauvaise_reduit.Name = "lbl_mauvaise_reduit"
        Me.lbl_mauvaise_reduit.Size = New System.Drawing.Size(56, 16)
        Me.lbl_mauvaise_reduit.TabIndex = 54
        '
        'bar_qualite_reduite
        '
        Me.bar_qualite_reduite.BackColor = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.bar_qualite_reduite.LargeChange = 1
        Me.bar_qualite_reduite.Location = New System.Drawing.Point(143, 180)
        Me.bar_qualite_reduite.Maximum = 100
        Me.bar_qualite_reduite.Minimum = 1
        Me.bar_qualite_reduite.Name = "bar_qualite_reduite"
        Me.bar_qualite_reduite.Size = New System.Drawing.Size(368, 45)
        Me.bar_qualite_reduite.TabIndex = 52
        Me.bar_qualite_reduite.TickFrequency = 10
        Me.bar_qualite_reduite.Value = 5
        '
        'lbl_qualite_reduit
        '
        Me.lbl_qualite_reduit.BackColor = System.Drawing.Color.Transparent
        Me.lbl_qualite_reduit.Location = New System.Drawing.Point(16, 185)
        Me.lbl_qualite_reduit.Name = "lbl_qualite_reduit"
        Me.lbl_qualite_reduit.Size = New System.Drawing.Size(112, 32)
        Me.lbl_qualite_reduit.TabIndex = 53
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(151, 212)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(24, 16)
        Me.Label7.TabIndex = 58
        Me.Label7.Text = "1%"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Location = New System.Drawing.Point(482, 212)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(40, 16)
        Me.Label8.TabIndex = 57
        Me.Label8.Text = "100%"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Location = New System.Drawing.Point(318, 212)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(32, 16)
        Me.Label9.TabIndex = 56
        Me.Label9.Text = "50%"
        '
        'coch_supprimer_complement
        '
        Me.coch_supprimer_complement.BackColor = System.Drawing.Color.Transparent
        Me.coch_supprimer_complement.Location = New System.Drawing.Point(16, 384)
        Me.coch_supprimer_complement.Name = "coch_supprimer_complement"
        Me.coch_supprimer_complement.Size = New System.Drawing.Size(416, 16)
        Me.coch_supprimer_complement.TabIndex = 59
        Me.coch_supprimer_complement.UseVisualStyleBackColor = False
        '
        'bar_luminosite
        '
        Me.bar_luminosite.BackColor = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.bar_luminosite.LargeChange = 2
        Me.bar_luminosite.Location = New System.Drawing.Point(136, 439)
        Me.bar_luminosite.Minimum = -10
        Me.bar_luminosite.Name = "bar_luminosite"
        Me.bar_luminosite.Size = New System.Drawing.Size(375, 45)
        Me.bar_luminosite.TabIndex = 60
        Me.bar_luminosite.Value = 5
        '
        'lbl_luminosite
        '
        Me.lbl_luminosite.BackColor = System.Drawing.Color.Transparent
        Me.lbl_luminosite.Location = New System.Drawing.Point(11, 446)
        Me.lbl_luminosite.Name = "lbl_luminosite"
        Me.lbl_luminosite.Size = New System.Drawing.Size(112, 32)
        Me.lbl_luminosite.TabIndex = 61
        '
        'lbl_luminosite_clair
        '
        Me.lbl_luminosite_clair.AutoSize = True
        Me.lbl_luminosite_clair.Location = New System.Drawing.Point(472, 484)
        Me.lbl_luminosite_clair.Name = "lbl_luminosite_clair"
        Me.lbl_luminosite_clair.Size = New System.Drawing.Size(0, 13)
        Me.lbl_luminosite_clair.TabIndex = 64
        '
        'lbl_luminosite_normal
        '
        Me.lbl_luminosite_normal.AutoSize = True
        Me.lbl_luminosite_normal.Location = New System.Drawing.Point(306, 483)
        Me.lbl_luminosite_normal.Name = "lbl_luminosite_normal"
        Me.lbl_luminosite_normal.Size = New System.Drawing.Size(0, 13)
        Me.lbl_luminosite_normal.TabIndex = 63
        '
        'lbl_luminosite_fonce
        '
        Me.lbl_luminosite_fonce.AutoSize = True
        Me.lbl_luminosite_fonce.Location = New System.Drawing.Point(135, 484)
        Me.lbl_luminosite_fonce.Name = "lbl_luminosite_fonce"
        Me.lbl_luminosite_fonce.Size = New System.Drawing.Size(0, 13)
        Me.lbl_luminosite_fonce.TabIndex = 62
        '
        'coch_imprime_portrait
        '
        Me.coch_imprime_portrait.BackColor = System.Drawing.Color.Transparent
        Me.coch_imprime_portrait.Location = New System.Drawing.Point(16, 408)
        Me.coch_imprime_portrait.Name = "coch_imprime_portrait"
        Me.coch_imprime_portrait.Size = New System.Drawing.Size(416, 16)
        Me.coch_imprime_portrait.TabIndex = 65
        Me.coch_imprime_portrait.UseVisualStyleBackColor = False
        '
        'lbl_nb_photos_par_eleve
        '
        Me.lbl_nb_photos_par_eleve.BackColor = System.Drawing.Color.Transparent
        Me.lbl_nb_photos_par_eleve.Location = New System.Drawing.Point(15, 356)
        Me.lbl_nb_photos_par_eleve.Name = "lbl_nb_photos_par_eleve"
        Me.lbl_nb_photos_par_eleve.Size = New System.Drawing.Size(345, 15)
        Me.lbl_nb_photos_par_eleve.TabIndex = 66
        Me.lbl_nb_photos_par_eleve.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lst_nb_photos_par_eleve
        '
        Me.lst_nb_photos_par_eleve.Location = New System.Drawing.Point(362, 353)
        Me.lst_nb_photos_par_eleve.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.lst_nb_photos_par_eleve.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.lst_nb_photos_par_eleve.Name = "lst_nb_photos_par_eleve"
        Me.lst_nb_photos_par_eleve.Size = New System.Drawing.Size(40, 20)
        Me.lst_nb_photos_par_eleve.TabIndex = 67
        Me.lst_nb_photos_par_eleve.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'opt_choix_supprimer_autres_photos
        '
        Me.opt_choix_supprimer_autres_photos.BackColor = System.Drawing.Color.Transparent
        Me.opt_choix_supprimer_autres_photos.Location = New System.Drawing.Point(15, 4)
        Me.opt_choix_supprimer_autres_photos.Name = "opt_choix_supprimer_autres_photos"
        Me.opt_choix_supprimer_autres_photos.Size = New System.Drawing.Size(16, 16)
        Me.opt_choix_supprimer_autres_photos.TabIndex = 72
        Me.opt_choix_supprimer_autres_photos.UseVisualStyleBackColor = False
        '
        'opt_choix_meilleure_premier
        '
        Me.opt_choix_meilleure_premier.BackColor = System.Drawing.Color.Transparent
        Me.opt_choix_meilleure_premier.Location = New System.Drawing.Point(15, 26)
        Me.opt_choix_meilleure_premier.Name = "opt_choix_meilleure_premier"
        Me.opt_choix_meilleure_premier.Size = New System.Drawing.Size(16, 16)
        Me.opt_choix_meilleure_premier.TabIndex = 73
        Me.opt_choix_meilleure_premier.UseVisualStyleBackColor = False
        '
        'lbl_choix_supprimer_autres_photos
        '
        Me.lbl_choix_supprimer_autres_photos.BackColor = System.Drawing.Color.Transparent
        Me.lbl_choix_supprimer_autres_photos.Location = New System.Drawing.Point(32, 4)
        Me.lbl_choix_supprimer_autres_photos.Name = "lbl_choix_supprimer_autres_photos"
        Me.lbl_choix_supprimer_autres_photos.Size = New System.Drawing.Size(497, 15)
        Me.lbl_choix_supprimer_autres_photos.TabIndex = 74
        Me.lbl_choix_supprimer_autres_photos.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_choix_meilleure_premier
        '
        Me.lbl_choix_meilleure_premier.BackColor = System.Drawing.Color.Transparent
        Me.lbl_choix_meilleure_premier.Location = New System.Drawing.Point(32, 25)
        Me.lbl_choix_meilleure_premier.Name = "lbl_choix_meilleure_premier"
        Me.lbl_choix_meilleure_premier.Size = New System.Drawing.Size(497, 15)
        Me.lbl_choix_meilleure_premier.TabIndex = 75
        Me.lbl_choix_meilleure_premier.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.opt_choix_supprimer_autres_photos)
        Me.Panel1.Controls.Add(Me.lbl_choix_meilleure_premier)
        Me.Panel1.Controls.Add(Me.opt_choix_meilleure_premier)
        Me.Panel1.Controls.Add(Me.lbl_choix_supprimer_autres_photos)
        Me.Panel1.Location = New System.Drawing.Point(1, 555)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(532, 49)
        Me.Panel1.TabIndex = 76
        '
        'coch_jouer_son_quand_change_eleve_auto
        '
        Me.coch_jouer_son_quand_change_eleve_auto.BackColor = System.Drawing.Color.Transparent
        Me.coch_jouer_son_quand_change_eleve_auto.Location = New System.Drawing.Point(16, 85)
        Me.coch_jouer_son_quand_change_eleve_auto.Name = "coch_jouer_son_quand_change_eleve_auto"
        Me.coch_jouer_son_quand_change_eleve_auto.Size = New System.Drawing.Size(514, 16)
        Me.coch_jouer_son_quand_change_eleve_auto.TabIndex = 77
        Me.coch_jouer_son_quand_change_eleve_auto.UseVisualStyleBackColor = False
        '
        'btn_annuler
        '
        Me.btn_annuler.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_annuler.BackColor = System.Drawing.Color.Transparent
        Me.btn_annuler.ImageFond = Nothing
        Me.btn_annuler.Location = New System.Drawing.Point(112, 614)
        Me.btn_annuler.Name = "btn_annuler"
        Me.btn_annuler.Police = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_annuler.Size = New System.Drawing.Size(104, 24)
        Me.btn_annuler.TabIndex = 70
        Me.btn_annuler.Texte = ""
        '
        'btn_enregistrer
        '
        Me.btn_enregistrer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_enregistrer.BackColor = System.Drawing.Color.Transparent
        Me.btn_enregistrer.ImageFond = Nothing
        Me.btn_enregistrer.Location = New System.Drawing.Point(288, 614)
        Me.btn_enregistrer.Name = "btn_enregistrer"
        Me.btn_enregistrer.Police = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_enregistrer.Size = New System.Drawing.Size(104, 24)
        Me.btn_enregistrer.TabIndex = 69
        Me.btn_enregistrer.Texte = ""
        '
        'btn_parcourir
        '
        Me.btn_parcourir.BackColor = System.Drawing.Color.Transparent
        Me.btn_parcourir.ImageFond = Nothing
        Me.btn_parcourir.Location = New System.Drawing.Point(426, 9)
        Me.btn_parcourir.Name = "btn_parcourir"
        Me.btn_parcourir.Police = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_parcourir.Size = New System.Drawing.Size(104, 24)
        Me.btn_parcourir.TabIndex = 68
        Me.btn_parcourir.Texte = ""
        Me.btn_parcourir.Visible = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(318, 156)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(32, 16)
        Me.Label1.TabIndex = 78
        Me.Label1.Text = "50%"
        '
        'coch_afficher_histogramme
        '
        Me.coch_afficher_histogramme.BackColor = System.Drawing.Color.Transparent
        Me.coch_afficher_histogramme.Location = New System.Drawing.Point(16, 506)
        Me.coch_afficher_histogramme.Name = "coch_afficher_histogramme"
        Me.coch_afficher_histogramme.Size = New System.Drawing.Size(416, 16)
        Me.coch_afficher_histogramme.TabIndex = 79
        Me.coch_afficher_histogramme.UseVisualStyleBackColor = False
        '
        'Form_configuration
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(536, 645)
        Me.Controls.Add(Me.coch_afficher_histogramme)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.coch_jouer_son_quand_change_eleve_auto)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btn_annuler)
        Me.Controls.Add(Me.btn_enregistrer)
        Me.Controls.Add(Me.btn_parcourir)
        Me.Controls.Add(Me.lst_nb_photos_par_eleve)
        Me.Controls.Add(Me.lbl_nb_photos_par_eleve)
        Me.Controls.Add(Me.coch_imprime_portrait)
        Me.Controls.Add(Me.lbl_luminosite_clair)
        Me.Controls.Add(Me.lbl_luminosite_normal)
        Me.Controls.Add(Me.lbl_luminosite_fonce)
        Me.Controls.Add(Me.bar_luminosite)
        Me.Controls.Add(Me.lbl_luminosite)
        Me.Controls.Add(Me.coch_supprimer_complement)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.lbl_bonne_reduit)
        Me.Controls.Add(Me.lbl_mauvaise_reduit)
        Me.Controls.Add(Me.bar_qualite_reduite)
        Me.Controls.Add(Me.lbl_qualite_reduit)
        Me.Controls.Add(Me.lst_nb_eleves_precedents)
        Me.Controls.Add(Me.lbl_nb_precedents)
        Me.Controls.Add(Me.lst_nb_eleves_suivants)
        Me.Controls.Add(Me.lbl_nb_suivants)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.img_rotation_moins90)
        Me.Controls.Add(Me.img_rotation_plus90)
        Me.Controls.Add(Me.opt_rotation_moins90)
        Me.Controls.Add(Me.opt_rotation_plus90)
        Me.Controls.Add(Me.coch_rotation_photo)
        Me.Controls.Add(Me.lst_temps_defilement_auto)
        Me.Controls.Add(Me.coch_mise_a_jour_auto)
        Me.Controls.Add(Me.bar_qualite)
        Me.Controls.Add(Me.txt_repertoire_travail)
        Me.Controls.Add(Me.lbl_qualite)
        Me.Controls.Add(Me.coch_defilement_auto)
        Me.Controls.Add(Me.lbl_secondes)
        Me.Controls.Add(Me.lbl_repertoire_travail)
        Me.Controls.Add(Me.lbl_titre)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MaximumSize = New System.Drawing.Size(552, 733)
        Me.MinimumSize = New System.Drawing.Size(552, 0)
        Me.Name = "Form_configuration"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.bar_qualite, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lst_temps_defilement_auto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.img_rotation_plus90, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.img_rotation_moins90, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lst_nb_eleves_suivants, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lst_nb_eleves_precedents, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bar_qualite_reduite, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bar_luminosite, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lst_nb_photos_par_eleve, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
