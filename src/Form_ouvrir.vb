Imports TrombinoCommun
Imports System.IO

''' <summary>
''' Choix de la base d'élèves à ouvrir : une base du répertoire de travail, ou une autre par Parcourir.
''' La base en cours est fermée avant l'ouverture de la base choisie.
''' </summary>
Public Class Form_ouvrir
    Inherits Form

#Region "Declaration des variables"
    ''' <summary>
    ''' Main window whose database methods ouvrir_base calls: it closes the current student
    ''' database, then opens the chosen one.
    ''' </summary>
    Private ReadOnly frm_principale As Form_principale
    Private ReadOnly lst_bases As New ListBox
#End Region

#Region "Fenêtre"
    Public Sub New(ByVal frm_principale As Form_principale)
        Me.frm_principale = frm_principale
        Me.Name = "Form_ouvrir"
        ' The title reuses the menu entry text without its "&" shortcut marker and trailing "...",
        ' and the open button reuses this title.
        Me.Text = Cl_Commun.langue.get_texte("menuFichierOuvrir").Replace("&", "").Replace("...", "")
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ClientSize = New Size(420, 260)
        lst_bases.SetBounds(12, 12, 396, 200)
        ' Items stay FileInfo objects with only their Name shown, so btn_ouvrir_Click can cast the
        ' selection back and read its full path.
        lst_bases.DisplayMember = "Name"
        If Directory.Exists(Cl_Commun.repertoire_travail) Then
            ' Lists every .mdb file in the working directory and all its subdirectories. If that
            ' directory does not exist, the list stays empty and only Browse can pick a database.
            lst_bases.Items.AddRange(New DirectoryInfo(Cl_Commun.repertoire_travail).GetFiles("*.mdb", SearchOption.AllDirectories))
        End If
        Dim btn_ouvrir As New Button With {.Text = Me.Text, .Bounds = New Rectangle(12, 223, 200, 25)}
        Dim btn_parcourir As New Button With {.Text = Cl_Commun.langue.get_texte("parcourir"), .Bounds = New Rectangle(222, 223, 90, 25)}
        Dim btn_annuler As New Button With {.Text = Cl_Commun.langue.get_texte("annuler"), .Bounds = New Rectangle(318, 223, 90, 25), .DialogResult = DialogResult.Cancel}
        AddHandler btn_ouvrir.Click, AddressOf btn_ouvrir_Click
        ' A double-click in the list does the same as the open button.
        AddHandler lst_bases.DoubleClick, AddressOf btn_ouvrir_Click
        AddHandler btn_parcourir.Click, AddressOf btn_parcourir_Click
        Me.Controls.AddRange({lst_bases, btn_ouvrir, btn_parcourir, btn_annuler})
        Me.AcceptButton = btn_ouvrir
        Me.CancelButton = btn_annuler
    End Sub

    Private Sub btn_ouvrir_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' With nothing selected, the click does nothing and the dialog stays open.
        If lst_bases.SelectedItem IsNot Nothing Then
            ouvrir_base(CType(lst_bases.SelectedItem, FileInfo).FullName)
        End If
    End Sub

    Private Sub btn_parcourir_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Only .mdb files are offered, starting in the working directory.
        Using dlg_ouvrir As New OpenFileDialog With {.Filter = Cl_Commun.langue.get_texte("bddElevesFormatTrombino") & " (*.mdb)|*.mdb", .InitialDirectory = Cl_Commun.repertoire_travail}
            If dlg_ouvrir.ShowDialog() = DialogResult.OK Then
                ouvrir_base(dlg_ouvrir.FileName)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Ferme la base en cours et ouvre la base choisie
    ''' </summary>
    Private Sub ouvrir_base(ByVal nom_fichier As String)
        Try
            ' The current database is closed before the new one is opened, so its connection and
            ' controls are reset first.
            frm_principale.fermer_connexion_base_eleves()
            frm_principale.ouvrir_base_eleve(nom_fichier, True)
            Me.Close()
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurOuvertureBDDEleves"), ex.Message, "ouvrir_base", Me.Name, True)
        End Try
    End Sub
#End Region

End Class
