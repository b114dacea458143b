Partial Class Form_stats
    Inherits System.Windows.Forms.Form

    'La méthode substituée Dispose du formulaire pour nettoyer la liste des composants.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lbl_titre = New System.Windows.Forms.Label()
        Me.lbl_structure = New System.Windows.Forms.Label()
        Me.lbl_eleves = New System.Windows.Forms.Label()
        Me.lbl_classes = New System.Windows.Forms.Label()
        Me.lbl_nb_eleves = New System.Windows.Forms.Label()
        Me.lbl_nb_classes = New System.Windows.Forms.Label()
        Me.btn_fermer = New TrombinoCommun.Cl_Bouton()
        Me.SuspendLayout()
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
        'lbl_structure
        '
        Me.lbl_structure.BackColor = System.Drawing.Color.Transparent
        Me.lbl_structure.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_structure.Location = New System.Drawing.Point(16, 72)
        Me.lbl_structure.Name = "lbl_structure"
        Me.lbl_structure.Size = New System.Drawing.Size(320, 40)
        Me.lbl_structure.TabIndex = 13
        Me.lbl_structure.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lbl_eleves
        '
        Me.lbl_eleves.BackColor = System.Drawing.Color.Transparent
        Me.lbl_eleves.Location = New System.Drawing.Point(62, 144)
        Me.lbl_eleves.Name = "lbl_eleves"
        Me.lbl_eleves.Size = New System.Drawing.Size(155, 16)
        Me.lbl_eleves.TabIndex = 14
        '
        'lbl_classes
        '
        Me.lbl_classes.BackColor = System.Drawing.Color.Transparent
        Me.lbl_classes.Location = New System.Drawing.Point(62, 184)
        Me.lbl_classes.Name = "lbl_classes"
        Me.lbl_classes.Size = New System.Drawing.Size(155, 16)
        Me.lbl_classes.TabIndex = 15
        '
        'lbl_nb_eleves
        '
        Me.lbl_nb_eleves.BackColor = System.Drawing.Color.Transparent
        Me.lbl_nb_eleves.Location = New System.Drawing.Point(223, 144)
        Me.lbl_nb_eleves.Name = "lbl_nb_eleves"
        Me.lbl_nb_eleves.Size = New System.Drawing.Size(48, 16)
        Me.lbl_nb_eleves.TabIndex = 16
        '
        'lbl_nb_classes
        '
        Me.lbl_nb_classes.BackColor = System.Drawing.Color.Transparent
        Me.lbl_nb_classes.Location = New System.Drawing.Point(223, 184)
        Me.lbl_nb_classes.Name = "lbl_nb_classes"
        Me.lbl_nb_classes.Size = New System.Drawing.Size(48, 16)
        Me.lbl_nb_classes.TabIndex = 17
        '
        'btn_fermer
        '
        Me.btn_fermer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_fermer.BackColor = System.Drawing.Color.Transparent
        Me.btn_fermer.ImageFond = Nothing
        Me.btn_fermer.Location = New System.Drawing.Point(120, 259)
        Me.btn_fermer.Name = "btn_fermer"
        Me.btn_fermer.Size = New System.Drawing.Size(104, 24)
        Me.btn_fermer.TabIndex = 18
        Me.btn_fermer.Texte = ""
        '
        'Form_stats
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(346, 296)
        Me.Controls.Add(Me.btn_fermer)
        Me.Controls.Add(Me.lbl_nb_classes)
        Me.Controls.Add(Me.lbl_nb_eleves)
        Me.Controls.Add(Me.lbl_classes)
        Me.Controls.Add(Me.lbl_eleves)
        Me.Controls.Add(Me.lbl_structure)
        Me.Controls.Add(Me.lbl_titre)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "Form_stats"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lbl_titre As System.Windows.Forms.Label
    Friend WithEvents lbl_structure As System.Windows.Forms.Label
    Friend WithEvents lbl_eleves As System.Windows.Forms.Label
    Friend WithEvents lbl_classes As System.Windows.Forms.Label
    Friend WithEvents lbl_nb_eleves As System.Windows.Forms.Label
    Friend WithEvents btn_fermer As TrombinoCommun.Cl_Bouton
    Friend WithEvents lbl_nb_classes As System.Windows.Forms.Label
End Class
