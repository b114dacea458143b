<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_raccourcis_clavier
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

    Friend WithEvents lbl_titre As System.Windows.Forms.Label
    Friend WithEvents lbl_raccourcis As System.Windows.Forms.Label
    Friend WithEvents lbl_explications As System.Windows.Forms.Label
    Friend WithEvents btn_fermer As TrombinoCommun.Cl_Bouton

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lbl_titre = New System.Windows.Forms.Label()
        Me.lbl_raccourcis = New System.Windows.Forms.Label()
        Me.btn_fermer = New TrombinoCommun.Cl_Bouton()
        Me.lbl_explications = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lbl_titre
        '
        Me.lbl_titre.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_titre.BackColor = System.Drawing.Color.Transparent
        Me.lbl_titre.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_titre.Location = New System.Drawing.Point(55, 16)
        Me.lbl_titre.Name = "lbl_titre"
        Me.lbl_titre.Size = New System.Drawing.Size(336, 48)
        Me.lbl_titre.TabIndex = 11
        Me.lbl_titre.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lbl_raccourcis
        '
        Me.lbl_raccourcis.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_raccourcis.BackColor = System.Drawing.Color.Transparent
        Me.lbl_raccourcis.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_raccourcis.Location = New System.Drawing.Point(16, 124)
        Me.lbl_raccourcis.Name = "lbl_raccourcis"
        Me.lbl_raccourcis.Size = New System.Drawing.Size(412, 162)
        Me.lbl_raccourcis.TabIndex = 13
        '
        'btn_fermer
        '
        Me.btn_fermer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_fermer.BackColor = System.Drawing.Color.Transparent
        Me.btn_fermer.ImageFond = Nothing
        Me.btn_fermer.Location = New System.Drawing.Point(141, 306)
        Me.btn_fermer.Name = "btn_fermer"
        Me.btn_fermer.Police = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_fermer.Size = New System.Drawing.Size(160, 24)
        Me.btn_fermer.TabIndex = 18
        Me.btn_fermer.Texte = ""
        '
        'lbl_explications
        '
        Me.lbl_explications.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_explications.BackColor = System.Drawing.Color.Transparent
        Me.lbl_explications.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_explications.Location = New System.Drawing.Point(16, 69)
        Me.lbl_explications.Name = "lbl_explications"
        Me.lbl_explications.Size = New System.Drawing.Size(412, 36)
        Me.lbl_explications.TabIndex = 19
        '
        'Form_raccourcis_clavier
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(440, 343)
        Me.Controls.Add(Me.lbl_explications)
        Me.Controls.Add(Me.btn_fermer)
        Me.Controls.Add(Me.lbl_raccourcis)
        Me.Controls.Add(Me.lbl_titre)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "Form_raccourcis_clavier"
        Me.ResumeLayout(False)

    End Sub

End Class
