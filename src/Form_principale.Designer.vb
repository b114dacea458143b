Partial Class Form_principale
    Inherits TrombinoCommun.Form_principale

    Friend WithEvents btn_mode_auto As System.Windows.Forms.Button
    Friend WithEvents btn_supprimer As System.Windows.Forms.Button
    Friend WithEvents lbl_classe As System.Windows.Forms.Label
    Friend WithEvents mnu_fichier_barre As System.Windows.Forms.MenuItem
    Friend WithEvents dlg_ouvrir As System.Windows.Forms.OpenFileDialog
    Friend WithEvents dlg_importer As System.Windows.Forms.OpenFileDialog
    Friend WithEvents lbl_mise_a_jour_disponible1 As System.Windows.Forms.Label
    Friend WithEvents mnu_eleve_etablissement As System.Windows.Forms.MenuItem
    Friend WithEvents hlp_aide As System.Windows.Forms.HelpProvider
    Friend WithEvents mnu_eleve_barre1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_eleve_barre2 As System.Windows.Forms.MenuItem
    Friend WithEvents wiaManager As WIA.DeviceManager
    Friend WithEvents grp_suivant As System.Windows.Forms.GroupBox
    Friend WithEvents btn_absent As System.Windows.Forms.Button
    Friend WithEvents dlg_repertoire_photos As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents mnu_eleve_imprimer_trombino_classe As System.Windows.Forms.MenuItem
    Friend WithEvents mnu_eleve_imprimer_trombino_tous As System.Windows.Forms.MenuItem
    Friend WithEvents pnl_ouverture_liste As System.Windows.Forms.Panel
    Friend WithEvents lbl_ouverture_liste As System.Windows.Forms.Label
    Friend WithEvents lbl_ouverture_liste2 As System.Windows.Forms.Label
    Friend WithEvents lbl_numero_photo As System.Windows.Forms.Label
    Friend WithEvents lbl_titre_numero_photo As System.Windows.Forms.Label
    Friend WithEvents mnu_photos_generer As System.Windows.Forms.MenuItem
    Friend WithEvents lbl_titre_numero_eleve As System.Windows.Forms.Label
    Friend WithEvents mnu_fichier_transferer As System.Windows.Forms.MenuItem
    Friend WithEvents pnl_boutons As System.Windows.Forms.Panel
    Friend WithEvents lbl_chargement As System.Windows.Forms.Label
End Class
