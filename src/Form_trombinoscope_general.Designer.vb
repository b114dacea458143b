<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_trombinoscope_general
  Inherits System.Windows.Forms.Form

  'Form remplace la méthode Dispose pour nettoyer la liste des composants.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If
    MyBase.Dispose(disposing)
  End Sub

  'Requise par le Concepteur Windows Form
  Private components As System.ComponentModel.IContainer

  Friend WithEvents lbl_classes As System.Windows.Forms.Label
  Friend WithEvents lbl_titre As System.Windows.Forms.Label
  Friend WithEvents btn_generer As TrombinoCommun.Cl_Bouton
  Friend WithEvents btn_annuler As TrombinoCommun.Cl_Bouton
  Friend WithEvents lst_coch_classes As System.Windows.Forms.CheckedListBox
  Friend WithEvents chk_tout_coche As System.Windows.Forms.CheckBox
  Friend WithEvents rbt_dimensions_globales As System.Windows.Forms.RadioButton
  Friend WithEvents rbt_dimensions_par_photo As System.Windows.Forms.RadioButton
  Friend WithEvents pnl_dimensions_globales As System.Windows.Forms.Panel
  Friend WithEvents pnl_dimensions_par_photo As System.Windows.Forms.Panel
  Friend WithEvents txt_hauteur_globale As System.Windows.Forms.TextBox
  Friend WithEvents txt_largeur_globale As System.Windows.Forms.TextBox
  Friend WithEvents txt_nb_photos_par_ligne As System.Windows.Forms.TextBox
  Friend WithEvents txt_hauteur_photo As System.Windows.Forms.TextBox
  Friend WithEvents txt_largeur_photo As System.Windows.Forms.TextBox
  Friend WithEvents lbl_hauteur_globale As System.Windows.Forms.Label
  Friend WithEvents lbl_largeur_globale As System.Windows.Forms.Label
  Friend WithEvents lbl_nb_photos_par_ligne As System.Windows.Forms.Label
  Friend WithEvents lbl_hauteur_photo As System.Windows.Forms.Label
  Friend WithEvents lbl_largeur_photo As System.Windows.Forms.Label
  Friend WithEvents lbl_mm2 As System.Windows.Forms.Label
  Friend WithEvents lbl_mm1 As System.Windows.Forms.Label
  Friend WithEvents lbl_mm4 As System.Windows.Forms.Label
  Friend WithEvents lbl_mm3 As System.Windows.Forms.Label
  Friend WithEvents pnl_qualite_photos As System.Windows.Forms.Panel
  Friend WithEvents lbl_qualite_photos As System.Windows.Forms.Label
  Friend WithEvents rbt_qualite_reduite As System.Windows.Forms.RadioButton
  Friend WithEvents rbt_qualite_normale As System.Windows.Forms.RadioButton

  'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
  'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
  'Ne la modifiez pas à l'aide de l'éditeur de code.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.lbl_titre = New System.Windows.Forms.Label()
    Me.lbl_classes = New System.Windows.Forms.Label()
    Me.btn_generer = New TrombinoCommun.Cl_Bouton()
    Me.btn_annuler = New TrombinoCommun.Cl_Bouton()
    Me.lst_coch_classes = New System.Windows.Forms.CheckedListBox()
    Me.chk_tout_coche = New System.Windows.Forms.CheckBox()
    Me.rbt_dimensions_globales = New System.Windows.Forms.RadioButton()
    Me.rbt_dimensions_par_photo = New System.Windows.Forms.RadioButton()
    Me.pnl_dimensions_globales = New System.Windows.Forms.Panel()
    Me.lbl_mm2 = New System.Windows.Forms.Label()
    Me.lbl_mm1 = New System.Windows.Forms.Label()
    Me.lbl_hauteur_globale = New System.Windows.Forms.Label()
    Me.lbl_largeur_globale = New System.Windows.Forms.Label()
    Me.txt_hauteur_globale = New System.Windows.Forms.TextBox()
    Me.txt_largeur_globale = New System.Windows.Forms.TextBox()
    Me.pnl_dimensions_par_photo = New System.Windows.Forms.Panel()
    Me.lbl_mm4 = New System.Windows.Forms.Label()
    Me.lbl_mm3 = New System.Windows.Forms.Label()
    Me.lbl_nb_photos_par_ligne = New System.Windows.Forms.Label()
    Me.lbl_hauteur_photo = New System.Windows.Forms.Label()
    Me.lbl_largeur_photo = New System.Windows.Forms.Label()
    Me.txt_nb_photos_par_ligne = New System.Windows.Forms.TextBox()
    Me.txt_hauteur_photo = New System.Windows.Forms.TextBox()
    Me.txt_largeur_photo = New System.Windows.Forms.TextBox()
    Me.pnl_qualite_photos = New System.Windows.Forms.Panel()
    Me.rbt_qualite_normale = New System.Windows.Forms.RadioButton()
    Me.rbt_qualite_reduite = New System.Windows.Forms.RadioButton()
    Me.lbl_qualite_photos = New System.Windows.Forms.Label()
    Me.pnl_dimensions_globales.SuspendLayout()
    Me.pnl_dimensions_par_photo.SuspendLayout()
    Me.pnl_qualite_photos.SuspendLayout()
    Me.SuspendLayout()
    '
    'lbl_titre
    '
    Me.lbl_titre.BackColor = System.Drawing.Color.Transparent
    Me.lbl_titre.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lbl_titre.Location = New System.Drawing.Point(68, 16)
    Me.lbl_titre.Name = "lbl_titre"
    Me.lbl_titre.Size = New System.Drawing.Size(224, 48)
    Me.lbl_titre.TabIndex = 11
    Me.lbl_titre.TextAlign = System.Drawing.ContentAlignment.TopCenter
    '
    'lbl_classes
    '
    Me.lbl_classes.BackColor = System.Drawing.Color.Transparent
    Me.lbl_classes.Location = New System.Drawing.Point(8, 135)
    Me.lbl_classes.Name = "lbl_classes"
    Me.lbl_classes.Size = New System.Drawing.Size(301, 16)
    Me.lbl_classes.TabIndex = 23
    Me.lbl_classes.Text = "."
    Me.lbl_classes.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'btn_generer
    '
    Me.btn_generer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.btn_generer.BackColor = System.Drawing.Color.Transparent
    Me.btn_generer.ImageFond = Nothing
    Me.btn_generer.Location = New System.Drawing.Point(211, 521)
    Me.btn_generer.Name = "btn_generer"
    Me.btn_generer.Police = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btn_generer.Size = New System.Drawing.Size(104, 24)
    Me.btn_generer.TabIndex = 33
    Me.btn_generer.Texte = ""
    '
    'btn_annuler
    '
    Me.btn_annuler.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.btn_annuler.BackColor = System.Drawing.Color.Transparent
    Me.btn_annuler.ImageFond = Nothing
    Me.btn_annuler.Location = New System.Drawing.Point(49, 521)
    Me.btn_annuler.Name = "btn_annuler"
    Me.btn_annuler.Police = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btn_annuler.Size = New System.Drawing.Size(103, 24)
    Me.btn_annuler.TabIndex = 34
    Me.btn_annuler.Texte = ""
    '
    'lst_coch_classes
    '
    Me.lst_coch_classes.FormattingEnabled = True
    Me.lst_coch_classes.Location = New System.Drawing.Point(25, 179)
    Me.lst_coch_classes.MultiColumn = True
    Me.lst_coch_classes.Name = "lst_coch_classes"
    Me.lst_coch_classes.Size = New System.Drawing.Size(321, 169)
    Me.lst_coch_classes.TabIndex = 35
    '
    'chk_tout_coche
    '
    Me.chk_tout_coche.AutoSize = True
    Me.chk_tout_coche.Location = New System.Drawing.Point(27, 157)
    Me.chk_tout_coche.Name = "chk_tout_coche"
    Me.chk_tout_coche.Size = New System.Drawing.Size(15, 14)
    Me.chk_tout_coche.TabIndex = 36
    Me.chk_tout_coche.UseVisualStyleBackColor = True
    '
    'rbt_dimensions_globales
    '
    Me.rbt_dimensions_globales.AutoSize = True
    Me.rbt_dimensions_globales.Location = New System.Drawing.Point(44, 369)
    Me.rbt_dimensions_globales.Name = "rbt_dimensions_globales"
    Me.rbt_dimensions_globales.Size = New System.Drawing.Size(14, 13)
    Me.rbt_dimensions_globales.TabIndex = 37
    Me.rbt_dimensions_globales.TabStop = True
    Me.rbt_dimensions_globales.UseVisualStyleBackColor = True
    '
    'rbt_dimensions_par_photo
    '
    Me.rbt_dimensions_par_photo.AutoSize = True
    Me.rbt_dimensions_par_photo.Location = New System.Drawing.Point(202, 369)
    Me.rbt_dimensions_par_photo.Name = "rbt_dimensions_par_photo"
    Me.rbt_dimensions_par_photo.Size = New System.Drawing.Size(14, 13)
    Me.rbt_dimensions_par_photo.TabIndex = 38
    Me.rbt_dimensions_par_photo.TabStop = True
    Me.rbt_dimensions_par_photo.UseVisualStyleBackColor = True
    '
    'pnl_dimensions_globales
    '
    Me.pnl_dimensions_globales.Controls.Add(Me.lbl_mm2)
    Me.pnl_dimensions_globales.Controls.Add(Me.lbl_mm1)
    Me.pnl_dimensions_globales.Controls.Add(Me.lbl_hauteur_globale)
    Me.pnl_dimensions_globales.Controls.Add(Me.lbl_largeur_globale)
    Me.pnl_dimensions_globales.Controls.Add(Me.txt_hauteur_globale)
    Me.pnl_dimensions_globales.Controls.Add(Me.txt_largeur_globale)
    Me.pnl_dimensions_globales.Location = New System.Drawing.Point(27, 390)
    Me.pnl_dimensions_globales.Name = "pnl_dimensions_globales"
    Me.pnl_dimensions_globales.Size = New System.Drawing.Size(318, 112)
    Me.pnl_dimensions_globales.TabIndex = 39
    '
    'lbl_mm2
    '
    Me.lbl_mm2.AutoSize = True
    Me.lbl_mm2.Location = New System.Drawing.Point(255, 48)
    Me.lbl_mm2.Name = "lbl_mm2"
    Me.lbl_mm2.Size = New System.Drawing.Size(29, 13)
    Me.lbl_mm2.TabIndex = 5
    Me.lbl_mm2.Text = "(mm)"
    '
    'lbl_mm1
    '
    Me.lbl_mm1.AutoSize = True
    Me.lbl_mm1.Location = New System.Drawing.Point(255, 17)
    Me.lbl_mm1.Name = "lbl_mm1"
    Me.lbl_mm1.Size = New System.Drawing.Size(29, 13)
    Me.lbl_mm1.TabIndex = 4
    Me.lbl_mm1.Text = "(mm)"
    '
    'lbl_hauteur_globale
    '
    Me.lbl_hauteur_globale.AutoSize = True
    Me.lbl_hauteur_globale.Location = New System.Drawing.Point(21, 48)
    Me.lbl_hauteur_globale.Name = "lbl_hauteur_globale"
    Me.lbl_hauteur_globale.Size = New System.Drawing.Size(10, 13)
    Me.lbl_hauteur_globale.TabIndex = 3
    Me.lbl_hauteur_globale.Text = "."
    '
    'lbl_largeur_globale
    '
    Me.lbl_largeur_globale.AutoSize = True
    Me.lbl_largeur_globale.Location = New System.Drawing.Point(21, 17)
    Me.lbl_largeur_globale.Name = "lbl_largeur_globale"
    Me.lbl_largeur_globale.Size = New System.Drawing.Size(10, 13)
    Me.lbl_largeur_globale.TabIndex = 2
    Me.lbl_largeur_globale.Text = "."
    '
    'txt_hauteur_globale
    '
    Me.txt_hauteur_globale.Location = New System.Drawing.Point(199, 45)
    Me.txt_hauteur_globale.Name = "txt_hauteur_globale"
    Me.txt_hauteur_globale.Size = New System.Drawing.Size(54, 20)
    Me.txt_hauteur_globale.TabIndex = 1
    '
    'txt_largeur_globale
    '
    Me.txt_largeur_globale.Location = New System.Drawing.Point(199, 14)
    Me.txt_largeur_globale.Name = "txt_largeur_globale"
    Me.txt_largeur_globale.Size = New System.Drawing.Size(54, 20)
    Me.txt_largeur_globale.TabIndex = 0
    '
    'pnl_dimensions_par_photo
    '
    Me.pnl_dimensions_par_photo.Controls.Add(Me.lbl_mm4)
    Me.pnl_dimensions_par_photo.Controls.Add(Me.lbl_mm3)
    Me.pnl_dimensions_par_photo.Controls.Add(Me.lbl_nb_photos_par_ligne)
    Me.pnl_dimensions_par_photo.Controls.Add(Me.lbl_hauteur_photo)
    Me.pnl_dimensions_par_photo.Controls.Add(Me.lbl_largeur_photo)
    Me.pnl_dimensions_par_photo.Controls.Add(Me.txt_nb_photos_par_ligne)
    Me.pnl_dimensions_par_photo.Controls.Add(Me.txt_hauteur_photo)
    Me.pnl_dimensions_par_photo.Controls.Add(Me.txt_largeur_photo)
    Me.pnl_dimensions_par_photo.Location = New System.Drawing.Point(27, 390)
    Me.pnl_dimensions_par_photo.Name = "pnl_dimensions_par_photo"
    Me.pnl_dimensions_par_photo.Size = New System.Drawing.Size(318, 112)
    Me.pnl_dimensions_par_photo.TabIndex = 40
    '
    'lbl_mm4
    '
    Me.lbl_mm4.AutoSize = True
    Me.lbl_mm4.Location = New System.Drawing.Point(255, 48)
    Me.lbl_mm4.Name = "lbl_mm4"
    Me.lbl_mm4.Size = New System.Drawing.Size(29, 13)
    Me.lbl_mm4.TabIndex = 7
    Me.lbl_mm4.Text = "(mm)"
    '
    'lbl_mm3
    '
    Me.lbl_mm3.AutoSize = True
    Me.lbl_mm3.Location = New System.Drawing.Point(255, 17)
    Me.lbl_mm3.Name = "lbl_mm3"
    Me.lbl_mm3.Size = New System.Drawing.Size(29, 13)
    Me.lbl_mm3.TabIndex = 6
    Me.lbl_mm3.Text = "(mm)"
    '
    'lbl_nb_photos_par_ligne
    '
    Me.lbl_nb_photos_par_ligne.AutoSize = True
    Me.lbl_nb_photos_par_ligne.Location = New System.Drawing.Point(21, 78)
    Me.lbl_nb_photos_par_ligne.Name = "lbl_nb_photos_par_ligne"
    Me.lbl_nb_photos_par_ligne.Size = New System.Drawing.Size(10, 13)
    Me.lbl_nb_photos_par_ligne.TabIndex = 5
    Me.lbl_nb_photos_par_ligne.Text = "."
    '
    'lbl_hauteur_photo
    '
    Me.lbl_hauteur_photo.AutoSize = True
    Me.lbl_hauteur_photo.Location = New System.Drawing.Point(21, 48)
    Me.lbl_hauteur_photo.Name = "lbl_hauteur_photo"
    Me.lbl_hauteur_photo.Size = New System.Drawing.Size(10, 13)
    Me.lbl_hauteur_photo.TabIndex = 4
    Me.lbl_hauteur_photo.Text = "."
    '
    'lbl_largeur_photo
    '
    Me.lbl_largeur_photo.AutoSize = True
    Me.lbl_largeur_photo.Location = New System.Drawing.Point(21, 17)
    Me.lbl_largeur_photo.Name = "lbl_largeur_photo"
    Me.lbl_largeur_photo.Size = New System.Drawing.Size(10, 13)
    Me.lbl_largeur_photo.TabIndex = 3
    Me.lbl_largeur_photo.Text = "."
    '
    'txt_nb_photos_par_ligne
    '
    Me.txt_nb_photos_par_ligne.Location = New System.Drawing.Point(199, 76)
    Me.txt_nb_photos_par_ligne.Name = "txt_nb_photos_par_ligne"
    Me.txt_nb_photos_par_ligne.Size = New System.Drawing.Size(54, 20)
    Me.txt_nb_photos_par_ligne.TabIndex = 2
    '
    'txt_hauteur_photo
    '
    Me.txt_hauteur_photo.Location = New System.Drawing.Point(199, 45)
    Me.txt_hauteur_photo.Name = "txt_hauteur_photo"
    Me.txt_hauteur_photo.Size = New System.Drawing.Size(54, 20)
    Me.txt_hauteur_photo.TabIndex = 1
    '
    'txt_largeur_photo
    '
    Me.txt_largeur_photo.Location = New System.Drawing.Point(199, 14)
    Me.txt_largeur_photo.Name = "txt_largeur_photo"
    Me.txt_largeur_photo.Size = New System.Drawing.Size(54, 20)
    Me.txt_largeur_photo.TabIndex = 0
    '
    'pnl_qualite_photos
    '
    Me.pnl_qualite_photos.Controls.Add(Me.lbl_qualite_photos)
    Me.pnl_qualite_photos.Controls.Add(Me.rbt_qualite_reduite)
    Me.pnl_qualite_photos.Controls.Add(Me.rbt_qualite_normale)
    Me.pnl_qualite_photos.Location = New System.Drawing.Point(25, 75)
    Me.pnl_qualite_photos.Name = "pnl_qualite_photos"
    Me.pnl_qualite_photos.Size = New System.Drawing.Size(319, 53)
    Me.pnl_qualite_photos.TabIndex = 41
    '
    'rbt_qualite_normale
    '
    Me.rbt_qualite_normale.AutoSize = True
    Me.rbt_qualite_normale.Location = New System.Drawing.Point(25, 31)
    Me.rbt_qualite_normale.Name = "rbt_qualite_normale"
    Me.rbt_qualite_normale.Size = New System.Drawing.Size(14, 13)
    Me.rbt_qualite_normale.TabIndex = 0
    Me.rbt_qualite_normale.TabStop = True
    Me.rbt_qualite_normale.UseVisualStyleBackColor = True
    '
    'rbt_qualite_reduite
    '
    Me.rbt_qualite_reduite.AutoSize = True
    Me.rbt_qualite_reduite.Location = New System.Drawing.Point(186, 32)
    Me.rbt_qualite_reduite.Name = "rbt_qualite_reduite"
    Me.rbt_qualite_reduite.Size = New System.Drawing.Size(14, 13)
    Me.rbt_qualite_reduite.TabIndex = 1
    Me.rbt_qualite_reduite.TabStop = True
    Me.rbt_qualite_reduite.UseVisualStyleBackColor = True
    '
    'lbl_qualite_photos
    '
    Me.lbl_qualite_photos.AutoSize = True
    Me.lbl_qualite_photos.Location = New System.Drawing.Point(19, 10)
    Me.lbl_qualite_photos.Name = "lbl_qualite_photos"
    Me.lbl_qualite_photos.Size = New System.Drawing.Size(10, 13)
    Me.lbl_qualite_photos.TabIndex = 2
    Me.lbl_qualite_photos.Text = "."
    '
    'Form_trombinoscope_general
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.ClientSize = New System.Drawing.Size(379, 564)
    Me.Controls.Add(Me.pnl_qualite_photos)
    Me.Controls.Add(Me.rbt_dimensions_par_photo)
    Me.Controls.Add(Me.rbt_dimensions_globales)
    Me.Controls.Add(Me.chk_tout_coche)
    Me.Controls.Add(Me.lst_coch_classes)
    Me.Controls.Add(Me.btn_annuler)
    Me.Controls.Add(Me.btn_generer)
    Me.Controls.Add(Me.lbl_classes)
    Me.Controls.Add(Me.lbl_titre)
    Me.Controls.Add(Me.pnl_dimensions_par_photo)
    Me.Controls.Add(Me.pnl_dimensions_globales)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
    Me.Name = "Form_trombinoscope_general"
    Me.pnl_dimensions_globales.ResumeLayout(False)
    Me.pnl_dimensions_globales.PerformLayout()
    Me.pnl_dimensions_par_photo.ResumeLayout(False)
    Me.pnl_dimensions_par_photo.PerformLayout()
    Me.pnl_qualite_photos.ResumeLayout(False)
    Me.pnl_qualite_photos.PerformLayout()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub

End Class
