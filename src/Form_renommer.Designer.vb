<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_renommer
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
    Friend WithEvents txt_nom_classe As System.Windows.Forms.TextBox
    Friend WithEvents lbl_nom_classe As System.Windows.Forms.Label
    Friend WithEvents lbl_titre As System.Windows.Forms.Label
    Friend WithEvents lbl_nom_classe_actuel As System.Windows.Forms.Label
    Friend WithEvents txt_nom_classe_actuel As System.Windows.Forms.TextBox

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txt_nom_classe = New System.Windows.Forms.TextBox()
        Me.lbl_titre = New System.Windows.Forms.Label()
        Me.lbl_nom_classe = New System.Windows.Forms.Label()
        Me.lbl_nom_classe_actuel = New System.Windows.Forms.Label()
        Me.txt_nom_classe_actuel = New System.Windows.Forms.TextBox()
        Me.btn_modifier = New TrombinoCommun.Cl_Bouton()
        Me.btn_annuler = New TrombinoCommun.Cl_Bouton()
        Me.SuspendLayout()
        '
        'txt_nom_classe
        '
        Me.txt_nom_classe.Location = New System.Drawing.Point(125, 132)
        Me.txt_nom_classe.Name = "txt_nom_classe"
        Me.txt_nom_classe.Size = New System.Drawing.Size(187, 20)
        Me.txt_nom_classe.TabIndex = 16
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
        'lbl_nom_classe
        '
        Me.lbl_nom_classe.BackColor = System.Drawing.Color.Transparent
        Me.lbl_nom_classe.Location = New System.Drawing.Point(8, 132)
        Me.lbl_nom_classe.Name = "lbl_nom_classe"
        Me.lbl_nom_classe.Size = New System.Drawing.Size(102, 16)
        Me.lbl_nom_classe.TabIndex = 23
        Me.lbl_nom_classe.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_nom_classe_actuel
        '
        Me.lbl_nom_classe_actuel.BackColor = System.Drawing.Color.Transparent
        Me.lbl_nom_classe_actuel.Location = New System.Drawing.Point(8, 95)
        Me.lbl_nom_classe_actuel.Name = "lbl_nom_classe_actuel"
        Me.lbl_nom_classe_actuel.Size = New System.Drawing.Size(102, 16)
        Me.lbl_nom_classe_actuel.TabIndex = 24
        Me.lbl_nom_classe_actuel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_nom_classe_actuel
        '
        Me.txt_nom_classe_actuel.Location = New System.Drawing.Point(125, 94)
        Me.txt_nom_classe_actuel.Name = "txt_nom_classe_actuel"
        Me.txt_nom_classe_actuel.ReadOnly = True
        Me.txt_nom_classe_actuel.Size = New System.Drawing.Size(187, 20)
        Me.txt_nom_classe_actuel.TabIndex = 25
        '
        'btn_modifier
        '
        Me.btn_modifier.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_modifier.BackColor = System.Drawing.Color.Transparent
        Me.btn_modifier.Location = New System.Drawing.Point(208, 184)
        Me.btn_modifier.Name = "btn_modifier"
        Me.btn_modifier.Size = New System.Drawing.Size(104, 24)
        Me.btn_modifier.TabIndex = 26
        Me.btn_modifier.Texte = ""
        '
        'btn_annuler
        '
        Me.btn_annuler.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_annuler.BackColor = System.Drawing.Color.Transparent
        Me.btn_annuler.Location = New System.Drawing.Point(48, 184)
        Me.btn_annuler.Name = "btn_annuler"
        Me.btn_annuler.Size = New System.Drawing.Size(104, 24)
        Me.btn_annuler.TabIndex = 27
        Me.btn_annuler.Texte = ""
        '
        'Form_renommer
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(346, 222)
        Me.Controls.Add(Me.btn_annuler)
        Me.Controls.Add(Me.btn_modifier)
        Me.Controls.Add(Me.txt_nom_classe_actuel)
        Me.Controls.Add(Me.lbl_nom_classe_actuel)
        Me.Controls.Add(Me.lbl_nom_classe)
        Me.Controls.Add(Me.txt_nom_classe)
        Me.Controls.Add(Me.lbl_titre)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "Form_renommer"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btn_modifier As TrombinoCommun.Cl_Bouton
    Friend WithEvents btn_annuler As TrombinoCommun.Cl_Bouton
End Class
