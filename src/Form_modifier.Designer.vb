Partial Class Form_modifier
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lst_classes = New System.Windows.Forms.ComboBox()
        Me.txt_numero = New System.Windows.Forms.TextBox()
        Me.txt_prenom = New System.Windows.Forms.TextBox()
        Me.txt_nom = New System.Windows.Forms.TextBox()
        Me.lbl_classe = New System.Windows.Forms.Label()
        Me.lbl_titre = New System.Windows.Forms.Label()
        Me.lbl_numero = New System.Windows.Forms.Label()
        Me.lbl_prenom = New System.Windows.Forms.Label()
        Me.lbl_nom = New System.Windows.Forms.Label()
        Me.btn_generer_numero = New TrombinoCommun.Cl_Bouton()
        Me.btn_modifier = New TrombinoCommun.Cl_Bouton()
        Me.btn_annuler = New TrombinoCommun.Cl_Bouton()
        Me.lbl_numero_ine = New System.Windows.Forms.Label()
        Me.lbl_date_de_naissance = New System.Windows.Forms.Label()
        Me.txt_numero_ine = New System.Windows.Forms.TextBox()
        Me.txt_date_naissance = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'lst_classes
        '
        Me.lst_classes.Location = New System.Drawing.Point(96, 208)
        Me.lst_classes.Name = "lst_classes"
        Me.lst_classes.Size = New System.Drawing.Size(232, 21)
        Me.lst_classes.TabIndex = 19
        '
        'txt_numero
        '
        Me.txt_numero.Location = New System.Drawing.Point(96, 168)
        Me.txt_numero.Name = "txt_numero"
        Me.txt_numero.Size = New System.Drawing.Size(88, 20)
        Me.txt_numero.TabIndex = 18
        '
        'txt_prenom
        '
        Me.txt_prenom.Location = New System.Drawing.Point(96, 128)
        Me.txt_prenom.Name = "txt_prenom"
        Me.txt_prenom.Size = New System.Drawing.Size(216, 20)
        Me.txt_prenom.TabIndex = 17
        '
        'txt_nom
        '
        Me.txt_nom.Location = New System.Drawing.Point(96, 88)
        Me.txt_nom.Name = "txt_nom"
        Me.txt_nom.Size = New System.Drawing.Size(216, 20)
        Me.txt_nom.TabIndex = 16
        '
        'lbl_classe
        '
        Me.lbl_classe.BackColor = System.Drawing.Color.Transparent
        Me.lbl_classe.Location = New System.Drawing.Point(8, 211)
        Me.lbl_classe.Name = "lbl_classe"
        Me.lbl_classe.Size = New System.Drawing.Size(48, 16)
        Me.lbl_classe.TabIndex = 15
        Me.lbl_classe.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_titre
        '
        Me.lbl_titre.BackColor = System.Drawing.Color.Transparent
        Me.lbl_titre.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_titre.Location = New System.Drawing.Point(64, 16)
        Me.lbl_titre.Name = "lbl_titre"
        Me.lbl_titre.Size = New System.Drawing.Size(224, 48)
        Me.lbl_titre.TabIndex = 11
        Me.lbl_titre.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lbl_numero
        '
        Me.lbl_numero.BackColor = System.Drawing.Color.Transparent
        Me.lbl_numero.Location = New System.Drawing.Point(8, 168)
        Me.lbl_numero.Name = "lbl_numero"
        Me.lbl_numero.Size = New System.Drawing.Size(80, 20)
        Me.lbl_numero.TabIndex = 25
        Me.lbl_numero.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_prenom
        '
        Me.lbl_prenom.BackColor = System.Drawing.Color.Transparent
        Me.lbl_prenom.Location = New System.Drawing.Point(8, 131)
        Me.lbl_prenom.Name = "lbl_prenom"
        Me.lbl_prenom.Size = New System.Drawing.Size(60, 16)
        Me.lbl_prenom.TabIndex = 24
        Me.lbl_prenom.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_nom
        '
        Me.lbl_nom.BackColor = System.Drawing.Color.Transparent
        Me.lbl_nom.Location = New System.Drawing.Point(8, 90)
        Me.lbl_nom.Name = "lbl_nom"
        Me.lbl_nom.Size = New System.Drawing.Size(60, 16)
        Me.lbl_nom.TabIndex = 23
        Me.lbl_nom.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btn_generer_numero
        '
        Me.btn_generer_numero.BackColor = System.Drawing.Color.Transparent
        Me.btn_generer_numero.ImageFond = CType(Nothing, System.Drawing.Bitmap)
        Me.btn_generer_numero.Location = New System.Drawing.Point(192, 168)
        Me.btn_generer_numero.Name = "btn_generer_numero"
        Me.btn_generer_numero.Police = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_generer_numero.Size = New System.Drawing.Size(136, 24)
        Me.btn_generer_numero.TabIndex = 32
        Me.btn_generer_numero.Texte = ""
        '
        'btn_modifier
        '
        Me.btn_modifier.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_modifier.BackColor = System.Drawing.Color.Transparent
        Me.btn_modifier.ImageFond = CType(Nothing, System.Drawing.Bitmap)
        Me.btn_modifier.Location = New System.Drawing.Point(211, 337)
        Me.btn_modifier.Name = "btn_modifier"
        Me.btn_modifier.Police = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_modifier.Size = New System.Drawing.Size(104, 24)
        Me.btn_modifier.TabIndex = 33
        Me.btn_modifier.Texte = ""
        '
        'btn_annuler
        '
        Me.btn_annuler.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_annuler.BackColor = System.Drawing.Color.Transparent
        Me.btn_annuler.ImageFond = CType(Nothing, System.Drawing.Bitmap)
        Me.btn_annuler.Location = New System.Drawing.Point(49, 337)
        Me.btn_annuler.Name = "btn_annuler"
        Me.btn_annuler.Police = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_annuler.Size = New System.Drawing.Size(103, 24)
        Me.btn_annuler.TabIndex = 34
        Me.btn_annuler.Texte = ""
        '
        'lbl_numero_ine
        '
        Me.lbl_numero_ine.BackColor = System.Drawing.Color.Transparent
        Me.lbl_numero_ine.Location = New System.Drawing.Point(8, 249)
        Me.lbl_numero_ine.Name = "lbl_numero_ine"
        Me.lbl_numero_ine.Size = New System.Drawing.Size(80, 20)
        Me.lbl_numero_ine.TabIndex = 35
        Me.lbl_numero_ine.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_date_de_naissance
        '
        Me.lbl_date_de_naissance.BackColor = System.Drawing.Color.Transparent
        Me.lbl_date_de_naissance.Location = New System.Drawing.Point(8, 287)
        Me.lbl_date_de_naissance.Name = "lbl_date_de_naissance"
        Me.lbl_date_de_naissance.Size = New System.Drawing.Size(80, 29)
        Me.lbl_date_de_naissance.TabIndex = 36
        Me.lbl_date_de_naissance.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_numero_ine
        '
        Me.txt_numero_ine.Location = New System.Drawing.Point(96, 249)
        Me.txt_numero_ine.Name = "txt_numero_ine"
        Me.txt_numero_ine.Size = New System.Drawing.Size(88, 20)
        Me.txt_numero_ine.TabIndex = 37
        '
        'txt_date_naissance
        '
        Me.txt_date_naissance.Location = New System.Drawing.Point(96, 287)
        Me.txt_date_naissance.Name = "txt_date_naissance"
        Me.txt_date_naissance.Size = New System.Drawing.Size(88, 20)
        Me.txt_date_naissance.TabIndex = 38
        '
        'Form_modifier
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(226, 239, 255)
        Me.ClientSize = New System.Drawing.Size(360, 380)
        Me.Controls.Add(Me.txt_date_naissance)
        Me.Controls.Add(Me.txt_numero_ine)
        Me.Controls.Add(Me.lbl_date_de_naissance)
        Me.Controls.Add(Me.lbl_numero_ine)
        Me.Controls.Add(Me.btn_annuler)
        Me.Controls.Add(Me.btn_modifier)
        Me.Controls.Add(Me.btn_generer_numero)
        Me.Controls.Add(Me.lbl_numero)
        Me.Controls.Add(Me.lbl_prenom)
        Me.Controls.Add(Me.lbl_nom)
        Me.Controls.Add(Me.lst_classes)
        Me.Controls.Add(Me.txt_numero)
        Me.Controls.Add(Me.txt_prenom)
        Me.Controls.Add(Me.txt_nom)
        Me.Controls.Add(Me.lbl_classe)
        Me.Controls.Add(Me.lbl_titre)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "Form_modifier"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lst_classes As System.Windows.Forms.ComboBox
    Friend WithEvents txt_numero As System.Windows.Forms.TextBox
    Friend WithEvents txt_prenom As System.Windows.Forms.TextBox
    Friend WithEvents txt_nom As System.Windows.Forms.TextBox
    Friend WithEvents lbl_classe As System.Windows.Forms.Label
    Friend WithEvents lbl_numero As System.Windows.Forms.Label
    Friend WithEvents lbl_prenom As System.Windows.Forms.Label
    Friend WithEvents lbl_nom As System.Windows.Forms.Label
    Friend WithEvents lbl_titre As System.Windows.Forms.Label
    Friend WithEvents btn_generer_numero As TrombinoCommun.Cl_Bouton
    Friend WithEvents btn_modifier As TrombinoCommun.Cl_Bouton
    Friend WithEvents btn_annuler As TrombinoCommun.Cl_Bouton
    Friend WithEvents lbl_numero_ine As System.Windows.Forms.Label
    Friend WithEvents lbl_date_de_naissance As System.Windows.Forms.Label
    Friend WithEvents txt_numero_ine As System.Windows.Forms.TextBox
    Friend WithEvents txt_date_naissance As System.Windows.Forms.TextBox
End Class
