<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_transferer
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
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

    Friend WithEvents lbl_explication As System.Windows.Forms.Label
    Friend WithEvents lbl_titre As System.Windows.Forms.Label
    Friend WithEvents dlg_repertoire As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents lbl_choix_donnees As System.Windows.Forms.Label
    Friend WithEvents coch_photos_normales As System.Windows.Forms.CheckBox
    Friend WithEvents coch_photos_reduites As System.Windows.Forms.CheckBox
    Friend WithEvents coch_bdd As System.Windows.Forms.CheckBox
    Friend WithEvents lbl_repertoire As System.Windows.Forms.Label
    Friend WithEvents txt_repertoire As System.Windows.Forms.TextBox
    Friend WithEvents lbl_transfert_en_cours As System.Windows.Forms.Label
    Friend WithEvents pnl_transfert_en_cours As System.Windows.Forms.Panel
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lbl_explication = New System.Windows.Forms.Label
        Me.lbl_choix_donnees = New System.Windows.Forms.Label
        Me.coch_photos_normales = New System.Windows.Forms.CheckBox
        Me.coch_photos_reduites = New System.Windows.Forms.CheckBox
        Me.coch_bdd = New System.Windows.Forms.CheckBox
        Me.lbl_repertoire = New System.Windows.Forms.Label
        Me.lbl_titre = New System.Windows.Forms.Label
        Me.txt_repertoire = New System.Windows.Forms.TextBox
        Me.dlg_repertoire = New System.Windows.Forms.FolderBrowserDialog
        Me.lbl_transfert_en_cours = New System.Windows.Forms.Label
        Me.pnl_transfert_en_cours = New System.Windows.Forms.Panel
        Me.lbl_attente = New System.Windows.Forms.Label
        Me.btn_parcourir = New TrombinoCommun.Cl_Bouton
        Me.btn_annuler = New TrombinoCommun.Cl_Bouton
        Me.btn_exporter = New TrombinoCommun.Cl_Bouton
        Me.pnl_transfert_en_cours.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbl_explication
        '
        Me.lbl_explication.Location = New System.Drawing.Point(24, 64)
        Me.lbl_explication.Name = "lbl_explication"
        Me.lbl_explication.Size = New System.Drawing.Size(432, 40)
        Me.lbl_explication.TabIndex = 0
        '
        'lbl_choix_donnees
        '
        Me.lbl_choix_donnees.Location = New System.Drawing.Point(32, 120)
        Me.lbl_choix_donnees.Name = "lbl_choix_donnees"
        Me.lbl_choix_donnees.Size = New System.Drawing.Size(120, 16)
        Me.lbl_choix_donnees.TabIndex = 1
        '
        'coch_photos_normales
        '
        Me.coch_photos_normales.Location = New System.Drawing.Point(72, 176)
        Me.coch_photos_normales.Name = "coch_photos_normales"
        Me.coch_photos_normales.Size = New System.Drawing.Size(392, 16)
        Me.coch_photos_normales.TabIndex = 3
        '
        'coch_photos_reduites
        '
        Me.coch_photos_reduites.Checked = True
        Me.coch_photos_reduites.CheckState = System.Windows.Forms.CheckState.Checked
        Me.coch_photos_reduites.Location = New System.Drawing.Point(72, 208)
        Me.coch_photos_reduites.Name = "coch_photos_reduites"
        Me.coch_photos_reduites.Size = New System.Drawing.Size(392, 16)
        Me.coch_photos_reduites.TabIndex = 4
        '
        'coch_bdd
        '
        Me.coch_bdd.Checked = True
        Me.coch_bdd.CheckState = System.Windows.Forms.CheckState.Checked
        Me.coch_bdd.Enabled = False
        Me.coch_bdd.Location = New System.Drawing.Point(72, 144)
        Me.coch_bdd.Name = "coch_bdd"
        Me.coch_bdd.Size = New System.Drawing.Size(392, 16)
        Me.coch_bdd.TabIndex = 5
        '
        'lbl_repertoire
        '
        Me.lbl_repertoire.Location = New System.Drawing.Point(32, 256)
        Me.lbl_repertoire.Name = "lbl_repertoire"
        Me.lbl_repertoire.Size = New System.Drawing.Size(408, 16)
        Me.lbl_repertoire.TabIndex = 6
        '
        'lbl_titre
        '
        Me.lbl_titre.BackColor = System.Drawing.Color.Transparent
        Me.lbl_titre.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_titre.Location = New System.Drawing.Point(170, 16)
        Me.lbl_titre.Name = "lbl_titre"
        Me.lbl_titre.Size = New System.Drawing.Size(150, 32)
        Me.lbl_titre.TabIndex = 7
        Me.lbl_titre.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_repertoire
        '
        Me.txt_repertoire.Location = New System.Drawing.Point(72, 280)
        Me.txt_repertoire.Name = "txt_repertoire"
        Me.txt_repertoire.Size = New System.Drawing.Size(224, 20)
        Me.txt_repertoire.TabIndex = 8
        '
        'lbl_transfert_en_cours
        '
        Me.lbl_transfert_en_cours.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_transfert_en_cours.Location = New System.Drawing.Point(48, 16)
        Me.lbl_transfert_en_cours.Name = "lbl_transfert_en_cours"
        Me.lbl_transfert_en_cours.Size = New System.Drawing.Size(176, 24)
        Me.lbl_transfert_en_cours.TabIndex = 43
        Me.lbl_transfert_en_cours.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lbl_transfert_en_cours.Visible = False
        '
        'pnl_transfert_en_cours
        '
        Me.pnl_transfert_en_cours.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnl_transfert_en_cours.Controls.Add(Me.lbl_attente)
        Me.pnl_transfert_en_cours.Controls.Add(Me.lbl_transfert_en_cours)
        Me.pnl_transfert_en_cours.Location = New System.Drawing.Point(104, 136)
        Me.pnl_transfert_en_cours.Name = "pnl_transfert_en_cours"
        Me.pnl_transfert_en_cours.Size = New System.Drawing.Size(264, 88)
        Me.pnl_transfert_en_cours.TabIndex = 44
        Me.pnl_transfert_en_cours.Visible = False
        '
        'lbl_attente
        '
        Me.lbl_attente.Location = New System.Drawing.Point(16, 56)
        Me.lbl_attente.Name = "lbl_attente"
        Me.lbl_attente.Size = New System.Drawing.Size(240, 16)
        Me.lbl_attente.TabIndex = 44
        '
        'btn_parcourir
        '
        Me.btn_parcourir.BackColor = System.Drawing.Color.Transparent
        Me.btn_parcourir.Location = New System.Drawing.Point(307, 279)
        Me.btn_parcourir.Name = "btn_parcourir"
        Me.btn_parcourir.Size = New System.Drawing.Size(104, 24)
        Me.btn_parcourir.TabIndex = 45
        Me.btn_parcourir.Texte = ""
        '
        'btn_annuler
        '
        Me.btn_annuler.BackColor = System.Drawing.Color.Transparent
        Me.btn_annuler.Location = New System.Drawing.Point(99, 327)
        Me.btn_annuler.Name = "btn_annuler"
        Me.btn_annuler.Size = New System.Drawing.Size(104, 24)
        Me.btn_annuler.TabIndex = 46
        Me.btn_annuler.Texte = ""
        '
        'btn_exporter
        '
        Me.btn_exporter.BackColor = System.Drawing.Color.Transparent
        Me.btn_exporter.Location = New System.Drawing.Point(277, 327)
        Me.btn_exporter.Name = "btn_exporter"
        Me.btn_exporter.Size = New System.Drawing.Size(104, 24)
        Me.btn_exporter.TabIndex = 47
        Me.btn_exporter.Texte = ""
        '
        'Form_transferer
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(482, 368)
        Me.Controls.Add(Me.btn_exporter)
        Me.Controls.Add(Me.btn_annuler)
        Me.Controls.Add(Me.btn_parcourir)
        Me.Controls.Add(Me.pnl_transfert_en_cours)
        Me.Controls.Add(Me.txt_repertoire)
        Me.Controls.Add(Me.lbl_titre)
        Me.Controls.Add(Me.lbl_repertoire)
        Me.Controls.Add(Me.coch_bdd)
        Me.Controls.Add(Me.coch_photos_reduites)
        Me.Controls.Add(Me.coch_photos_normales)
        Me.Controls.Add(Me.lbl_choix_donnees)
        Me.Controls.Add(Me.lbl_explication)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "Form_transferer"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.pnl_transfert_en_cours.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btn_parcourir As TrombinoCommun.Cl_Bouton
    Friend WithEvents btn_annuler As TrombinoCommun.Cl_Bouton
    Friend WithEvents btn_exporter As TrombinoCommun.Cl_Bouton
    Friend WithEvents lbl_attente As System.Windows.Forms.Label
End Class
