<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_importer_asynchrone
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
    Friend WithEvents lbl_titre As System.Windows.Forms.Label

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lbl_titre = New System.Windows.Forms.Label()
        Me.dlg_repertoire = New System.Windows.Forms.FolderBrowserDialog()
        Me.pnl_etape1 = New System.Windows.Forms.Panel()
        Me.lbl_selection_repertoire = New System.Windows.Forms.Label()
        Me.lst_classes = New System.Windows.Forms.ComboBox()
        Me.lbl_selection_classe = New System.Windows.Forms.Label()
        Me.btn_parcourir = New TrombinoCommun.Cl_Bouton()
        Me.lbl_infos_etape1 = New System.Windows.Forms.Label()
        Me.txt_repertoire = New System.Windows.Forms.TextBox()
        Me.pnl_etape2 = New System.Windows.Forms.Panel()
        Me.lbl_infos_etape2 = New System.Windows.Forms.Label()
        Me.pnl_photos = New System.Windows.Forms.Panel()
        Me.btn_valider_simulation = New TrombinoCommun.Cl_Bouton()
        Me.btn_simuler = New TrombinoCommun.Cl_Bouton()
        Me.btn_annuler = New TrombinoCommun.Cl_Bouton()
        Me.pnl_etape1.SuspendLayout()
        Me.pnl_etape2.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbl_titre
        '
        Me.lbl_titre.BackColor = System.Drawing.Color.Transparent
        Me.lbl_titre.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_titre.Location = New System.Drawing.Point(61, 16)
        Me.lbl_titre.Name = "lbl_titre"
        Me.lbl_titre.Size = New System.Drawing.Size(698, 32)
        Me.lbl_titre.TabIndex = 11
        Me.lbl_titre.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'pnl_etape1
        '
        Me.pnl_etape1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnl_etape1.Controls.Add(Me.lbl_selection_repertoire)
        Me.pnl_etape1.Controls.Add(Me.lst_classes)
        Me.pnl_etape1.Controls.Add(Me.lbl_selection_classe)
        Me.pnl_etape1.Controls.Add(Me.btn_parcourir)
        Me.pnl_etape1.Controls.Add(Me.lbl_infos_etape1)
        Me.pnl_etape1.Controls.Add(Me.txt_repertoire)
        Me.pnl_etape1.Location = New System.Drawing.Point(44, 90)
        Me.pnl_etape1.Name = "pnl_etape1"
        Me.pnl_etape1.Size = New System.Drawing.Size(732, 418)
        Me.pnl_etape1.TabIndex = 30
        '
        'lbl_selection_repertoire
        '
        Me.lbl_selection_repertoire.AutoSize = True
        Me.lbl_selection_repertoire.Location = New System.Drawing.Point(18, 17)
        Me.lbl_selection_repertoire.Name = "lbl_selection_repertoire"
        Me.lbl_selection_repertoire.Size = New System.Drawing.Size(10, 13)
        Me.lbl_selection_repertoire.TabIndex = 24
        Me.lbl_selection_repertoire.Text = "."
        '
        'lst_classes
        '
        Me.lst_classes.FormattingEnabled = True
        Me.lst_classes.Location = New System.Drawing.Point(21, 150)
        Me.lst_classes.MaxDropDownItems = 16
        Me.lst_classes.Name = "lst_classes"
        Me.lst_classes.Size = New System.Drawing.Size(370, 21)
        Me.lst_classes.TabIndex = 29
        '
        'lbl_selection_classe
        '
        Me.lbl_selection_classe.AutoSize = True
        Me.lbl_selection_classe.Location = New System.Drawing.Point(18, 119)
        Me.lbl_selection_classe.Name = "lbl_selection_classe"
        Me.lbl_selection_classe.Size = New System.Drawing.Size(10, 13)
        Me.lbl_selection_classe.TabIndex = 25
        Me.lbl_selection_classe.Text = "."
        '
        'btn_parcourir
        '
        Me.btn_parcourir.BackColor = System.Drawing.Color.Transparent
        Me.btn_parcourir.ImageFond = Nothing
        Me.btn_parcourir.Location = New System.Drawing.Point(586, 44)
        Me.btn_parcourir.Name = "btn_parcourir"
        Me.btn_parcourir.Police = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_parcourir.Size = New System.Drawing.Size(101, 22)
        Me.btn_parcourir.TabIndex = 28
        Me.btn_parcourir.Texte = ""
        '
        'lbl_infos_etape1
        '
        Me.lbl_infos_etape1.Location = New System.Drawing.Point(18, 272)
        Me.lbl_infos_etape1.Name = "lbl_infos_etape1"
        Me.lbl_infos_etape1.Size = New System.Drawing.Size(697, 108)
        Me.lbl_infos_etape1.TabIndex = 26
        Me.lbl_infos_etape1.Text = "."
        '
        'txt_repertoire
        '
        Me.txt_repertoire.Location = New System.Drawing.Point(21, 44)
        Me.txt_repertoire.Name = "txt_repertoire"
        Me.txt_repertoire.Size = New System.Drawing.Size(528, 20)
        Me.txt_repertoire.TabIndex = 27
        '
        'pnl_etape2
        '
        Me.pnl_etape2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnl_etape2.Controls.Add(Me.lbl_infos_etape2)
        Me.pnl_etape2.Controls.Add(Me.pnl_photos)
        Me.pnl_etape2.Location = New System.Drawing.Point(12, 51)
        Me.pnl_etape2.Name = "pnl_etape2"
        Me.pnl_etape2.Size = New System.Drawing.Size(806, 547)
        Me.pnl_etape2.TabIndex = 31
        '
        'lbl_infos_etape2
        '
        Me.lbl_infos_etape2.Location = New System.Drawing.Point(3, 0)
        Me.lbl_infos_etape2.Name = "lbl_infos_etape2"
        Me.lbl_infos_etape2.Size = New System.Drawing.Size(800, 36)
        Me.lbl_infos_etape2.TabIndex = 1
        Me.lbl_infos_etape2.Text = "."
        '
        'pnl_photos
        '
        Me.pnl_photos.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnl_photos.AutoScroll = True
        Me.pnl_photos.Location = New System.Drawing.Point(3, 39)
        Me.pnl_photos.Name = "pnl_photos"
        Me.pnl_photos.Size = New System.Drawing.Size(800, 505)
        Me.pnl_photos.TabIndex = 0
        '
        'btn_valider_simulation
        '
        Me.btn_valider_simulation.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_valider_simulation.BackColor = System.Drawing.Color.Transparent
        Me.btn_valider_simulation.ImageFond = Nothing
        Me.btn_valider_simulation.Location = New System.Drawing.Point(431, 615)
        Me.btn_valider_simulation.Name = "btn_valider_simulation"
        Me.btn_valider_simulation.Police = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_valider_simulation.Size = New System.Drawing.Size(146, 22)
        Me.btn_valider_simulation.TabIndex = 32
        Me.btn_valider_simulation.Texte = ""
        '
        'btn_simuler
        '
        Me.btn_simuler.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_simuler.BackColor = System.Drawing.Color.Transparent
        Me.btn_simuler.ImageFond = Nothing
        Me.btn_simuler.Location = New System.Drawing.Point(412, 615)
        Me.btn_simuler.Name = "btn_simuler"
        Me.btn_simuler.Police = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_simuler.Size = New System.Drawing.Size(184, 22)
        Me.btn_simuler.TabIndex = 23
        Me.btn_simuler.Texte = ""
        '
        'btn_annuler
        '
        Me.btn_annuler.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_annuler.BackColor = System.Drawing.Color.Transparent
        Me.btn_annuler.ImageFond = Nothing
        Me.btn_annuler.Location = New System.Drawing.Point(268, 615)
        Me.btn_annuler.Name = "btn_annuler"
        Me.btn_annuler.Police = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_annuler.Size = New System.Drawing.Size(83, 22)
        Me.btn_annuler.TabIndex = 22
        Me.btn_annuler.Texte = ""
        '
        'Form_importer_asynchrone
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(830, 656)
        Me.Controls.Add(Me.btn_valider_simulation)
        Me.Controls.Add(Me.pnl_etape2)
        Me.Controls.Add(Me.pnl_etape1)
        Me.Controls.Add(Me.btn_simuler)
        Me.Controls.Add(Me.btn_annuler)
        Me.Controls.Add(Me.lbl_titre)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "Form_importer_asynchrone"
        Me.pnl_etape1.ResumeLayout(False)
        Me.pnl_etape1.PerformLayout()
        Me.pnl_etape2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btn_annuler As TrombinoCommun.Cl_Bouton
    Friend WithEvents btn_simuler As TrombinoCommun.Cl_Bouton
    Friend WithEvents dlg_repertoire As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents pnl_etape1 As System.Windows.Forms.Panel
    Friend WithEvents lbl_selection_repertoire As System.Windows.Forms.Label
    Friend WithEvents lst_classes As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_selection_classe As System.Windows.Forms.Label
    Friend WithEvents btn_parcourir As TrombinoCommun.Cl_Bouton
    Friend WithEvents lbl_infos_etape1 As System.Windows.Forms.Label
    Friend WithEvents txt_repertoire As System.Windows.Forms.TextBox
    Friend WithEvents pnl_etape2 As System.Windows.Forms.Panel
    Friend WithEvents btn_valider_simulation As TrombinoCommun.Cl_Bouton
    Friend WithEvents pnl_photos As System.Windows.Forms.Panel
    Friend WithEvents lbl_infos_etape2 As System.Windows.Forms.Label
End Class
