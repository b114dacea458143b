' Declares the fields of the main window, a partial class that extends the shared TrombinoCommun
' main form with this application's own controls and helper windows. Controls are declared
' WithEvents so that methods in the class can handle their events through Handles clauses. Two
' string lists group classes by how far their photos have progressed, and three fields hold
' references to auxiliary windows.
Imports System.Management 'pour connaitre le statut du service de la surveillance des photos

Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports TrombinoCommun

Partial Public Class Form_principale
    Inherits TrombinoCommun.Form_principale


    ''' <summary>
    ''' WithEvents ties any Handles clause to these field names, so renaming a field breaks its
    ''' selection handlers.
    ''' </summary>
    Friend WithEvents lst_eleves As ComboBox
    Friend WithEvents lst_classes As ComboBox

    ''' <summary>
    ''' Both lists are declared without New, so they stay Nothing until code assigns them, and any
    ''' use before that throws a NullReferenceException; Dim at class level makes them Private.
    ''' </summary>
    Dim classes_photos_commencees As List(Of String)
    Dim classes_photos_finies As List(Of String)


    'variables propres à la gestion de la prise automatique de photos
    Private listePeripheriques As Peripheriques
    ''' <summary>
    ''' Held at form level, these window references outlive a single event, so one export,
    ''' next-students or histogram window can be reached from several handlers.
    ''' </summary>
    Private frm_export_permanent As TrombinoCommun.Form_exporter_photos
    Private frm_eleves_suivants As Form_eleves_suivants
    Private frm_histogramme As Form_histogramme

    Friend WithEvents mnu_eleve_exporter As MenuItem
    Friend WithEvents btn_export_image92_ecole As Button
    Friend WithEvents btn_export_image92_labo As Button
    Friend WithEvents mnu_photos_import_asynchrone As MenuItem
    Friend WithEvents grp_photo_classe As GroupBox
    Friend WithEvents btn_eleve_suivant As TrombinoCommun.Cl_Bouton
    Friend WithEvents btn_eleve_precedent As TrombinoCommun.Cl_Bouton
    Friend WithEvents btn_eleve_premier As TrombinoCommun.Cl_Bouton
    Friend WithEvents btn_eleve_dernier As TrombinoCommun.Cl_Bouton
    Friend WithEvents btn_parcourir_photo_classe As TrombinoCommun.Cl_Bouton
    Friend WithEvents dlg_selectionner_photo_classe As OpenFileDialog
    Friend WithEvents btn_frere_soeur As Button
    Friend WithEvents pnl_photos_eleve As Panel
    Friend WithEvents pnl_photo_classe As Panel
    Friend WithEvents img_photo_classe As PictureBox
    Friend WithEvents mnu_fichier_nouveau As MenuItem
    Friend WithEvents btn_ajouter_classe As TrombinoCommun.Cl_Bouton
    Friend WithEvents btn_ajouter_eleve As TrombinoCommun.Cl_Bouton
    Friend WithEvents btn_eleves_suivants_nouvelle_fenetre As PictureBox
    Friend WithEvents mnu_eleve_homonymes As MenuItem
    Friend WithEvents mnu_aide_raccourcis As MenuItem
    Friend WithEvents mnu_eleve_imprimer_trombino_classes As MenuItem
    Friend WithEvents img_loupe_photo_classe As PictureBox
    ''' <summary>
    ''' Container conventionally used by designer-style code to hold non-visual components so they
    ''' can be disposed together with the form.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' MainMenu and MenuItem are the older Windows Forms menu classes; a MainMenu is shown by
    ''' assigning it to the form's Menu property rather than adding it as a control.
    ''' </summary>
    Friend WithEvents mnu_principal As MainMenu
    Friend WithEvents mnu_fichier As MenuItem
    Friend WithEvents mnu_eleve As MenuItem
    Friend WithEvents mnu_photos As MenuItem
    Friend WithEvents mnu_options As MenuItem
    Friend WithEvents mnu_aide As MenuItem
    Friend WithEvents mnu_fichier_ouvrir As MenuItem
    Friend WithEvents mnu_fichier_importer As MenuItem
    Friend WithEvents mnu_fichier_quitter As MenuItem
    Friend WithEvents mnu_eleve_ajouter As MenuItem
    Friend WithEvents mnu_eleve_modifier As MenuItem
    Friend WithEvents mnu_eleve_modifier_classe As MenuItem
    Friend WithEvents mnu_eleve_supprimer As MenuItem
    Friend WithEvents mnu_eleve_rechercher As MenuItem
    Friend WithEvents mnu_eleve_imprimer As MenuItem
    Friend WithEvents mnu_eleve_imprimer_classe As MenuItem
    Friend WithEvents mnu_eleve_imprimer_classes As MenuItem
    Friend WithEvents mnu_photos_exporter As MenuItem
    Friend WithEvents mnu_options_configuration As MenuItem
    Friend WithEvents mnu_options_statistiques As MenuItem
    Friend WithEvents mnu_aide_aide As MenuItem
    Friend WithEvents mnu_aide_a_propos_de As MenuItem
    Friend WithEvents grp_eleve As GroupBox
    Friend WithEvents lbl_nom As Label
    Friend WithEvents lbl_prenom As Label
    Friend WithEvents lbl_numero_eleve As Label
    Friend WithEvents lbl_eleves_suivants As Label
    Friend WithEvents btn_appareil As Button

End Class
