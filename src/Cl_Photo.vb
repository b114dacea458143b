Imports TrombinoCommun

''' <summary>
''' Vignette d'un élève dans l'aperçu de l'import d'un répertoire de photos : la photo proposée
''' (tournée comme elle le sera à l'import), le nom de l'élève, et un menu clic droit
''' (élève absent, ignorer cette photo, pas de photo).
''' </summary>
Public Class Cl_Photo
    Inherits UserControl

#Region "Declaration des variables"
    Public Event evt_click_droit_absent(ByVal sender As Object, ByVal e As EventArgs)
    Public Event evt_click_droit_ignorer(ByVal sender As Object, ByVal e As EventArgs)
    Public Event evt_click_droit_pas_de_photo(ByVal sender As Object, ByVal e As EventArgs)

    Private Const marge As Integer = 15
    Private ReadOnly img_photo As New PictureBox
    Private ReadOnly lbl_nom_eleve As New Label
    Private ReadOnly bulle_aide As New ToolTip
    Private ReadOnly rotation As Integer
    Private _chemin_fichier As String
    Private _texte_tooltip As String
#End Region

#Region "Propriétés"
    ''' <summary>
    ''' Fichier photo proposé pour l'élève (vide : pas de photo) ; la vignette suit le changement
    ''' </summary>
    Public Property chemin_fichier As String
        Get
            Return _chemin_fichier
        End Get
        Set(ByVal valeur As String)
            _chemin_fichier = valeur
            img_photo.Image = Nothing
            If Not String.IsNullOrEmpty(valeur) AndAlso IO.File.Exists(valeur) Then
                Dim image As Image = Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes(valeur)))
                ' Même sens que modifier_photo : 90 tourne à gauche, tout autre angle non nul à droite
                If rotation = 90 Then
                    image.RotateFlip(RotateFlipType.Rotate270FlipNone)
                ElseIf rotation <> 0 Then
                    image.RotateFlip(RotateFlipType.Rotate90FlipNone)
                End If
                img_photo.Image = image
            End If
        End Set
    End Property

    Public Property texte_tooltip As String
        Get
            Return _texte_tooltip
        End Get
        Set(ByVal valeur As String)
            _texte_tooltip = valeur
            bulle_aide.SetToolTip(img_photo, valeur)
            bulle_aide.SetToolTip(lbl_nom_eleve, valeur)
        End Set
    End Property
#End Region

#Region "Constructeur"
    ''' <summary>
    ''' Vignette numero (à partir de 1), placée en ligne dans un conteneur de largeur donnée
    ''' </summary>
    Public Sub New(ByVal numero As Integer, ByVal chemin_fichier As String, ByVal nom_eleve As String, ByVal texte_tooltip As String, ByVal p5 As Boolean, ByVal largeur_conteneur As Integer, ByVal dimension As Integer, ByVal rotation As Integer)
        Me.rotation = rotation
        Dim nb_par_ligne As Integer = Math.Max(1, (largeur_conteneur + marge) \ (dimension + marge))
        Size = New Size(dimension, dimension + 20)
        Location = New Point(((numero - 1) Mod nb_par_ligne) * (dimension + marge), ((numero - 1) \ nb_par_ligne) * (Height + marge))

        img_photo.SetBounds(0, 0, dimension, dimension)
        img_photo.SizeMode = PictureBoxSizeMode.Zoom
        img_photo.BorderStyle = BorderStyle.FixedSingle
        lbl_nom_eleve.SetBounds(0, dimension, dimension, 20)
        lbl_nom_eleve.TextAlign = ContentAlignment.MiddleCenter
        lbl_nom_eleve.Text = nom_eleve
        Controls.Add(img_photo)
        Controls.Add(lbl_nom_eleve)

        ContextMenuStrip = New ContextMenuStrip
        ContextMenuStrip.Items.Add(Cl_Commun.langue.get_texte("menuClicPhotoEleveAbsent"), Nothing, Sub() RaiseEvent evt_click_droit_absent(Me, EventArgs.Empty))
        ContextMenuStrip.Items.Add(Cl_Commun.langue.get_texte("menuClicIgnorerImportPhotos"), Nothing, Sub() RaiseEvent evt_click_droit_ignorer(Me, EventArgs.Empty))
        ContextMenuStrip.Items.Add(Cl_Commun.langue.get_texte("menuClicPasPhotoImportPhotos"), Nothing, Sub() RaiseEvent evt_click_droit_pas_de_photo(Me, EventArgs.Empty))
        img_photo.ContextMenuStrip = ContextMenuStrip
        lbl_nom_eleve.ContextMenuStrip = ContextMenuStrip

        Me.chemin_fichier = chemin_fichier
        Me.texte_tooltip = texte_tooltip
    End Sub
#End Region

End Class
