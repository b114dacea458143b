Imports TrombinoCommun

''' <summary>
''' Photo agrandie : la photo occupe le rectangle donné (l'écran ou la fenêtre principale) ;
''' un clic ou la touche Echap ferme la fenêtre.
''' </summary>
Public Class Form_zoom
    Inherits Form

#Region "Declaration des variables"
    Private WithEvents img_zoom As New PictureBox
#End Region

#Region "Constructeurs"
    ''' <summary>
    ''' Zoom sur le fichier photo donné
    ''' </summary>
    Public Sub New(ByVal chemin_photo As String, ByVal x As Integer, ByVal y As Integer, ByVal largeur As Integer, ByVal hauteur As Integer)
        Me.New(Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes(chemin_photo))), x, y, largeur, hauteur)
    End Sub

    ''' <summary>
    ''' Zoom sur l'image donnée
    ''' </summary>
    Public Sub New(ByVal image As Image, ByVal x As Integer, ByVal y As Integer, ByVal largeur As Integer, ByVal hauteur As Integer)
        FormBorderStyle = FormBorderStyle.None
        StartPosition = FormStartPosition.Manual
        Bounds = New Rectangle(x, y, largeur, hauteur)
        BackColor = Color.Black
        KeyPreview = True
        ShowInTaskbar = False
        img_zoom.Dock = DockStyle.Fill
        img_zoom.SizeMode = PictureBoxSizeMode.Zoom
        img_zoom.Cursor = Cursors.Hand
        img_zoom.Image = image
        Controls.Add(img_zoom)
    End Sub
#End Region

#Region "Procedures evenementielles"
    Private Sub img_zoom_Click(ByVal sender As Object, ByVal e As EventArgs) Handles img_zoom.Click
        Close()
    End Sub

    Private Sub Form_zoom_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Close()
        End If
    End Sub
#End Region

End Class
