''' <summary>
''' Tool window for the brightness histogram of a photo. A close by the user only hides it, so one
''' instance lives for the whole session.
''' </summary>
Public Class Form_histogramme

#Region "Declarations des variables"
    ' Recuperation du formulaire principal
    Private frm_principale As Form_principale

#End Region

#Region "Constructeur de la classe"
    ''' <summary>
    ''' Constructeur de la classe
    ''' </summary>
    Public Sub New(ByVal form_principale As Form_principale)
        InitializeComponent()
        frm_principale = form_principale
    End Sub

#End Region

#Region "Procedures evenementielles"
    ''' <summary>
    ''' Procedure chargement du formulaire
    ''' </summary>
    Private Sub Form_histogramme_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Positionnement de la fenetre en bas à droite
        Dim rect As Rectangle = Screen.PrimaryScreen.Bounds
        ' StartPosition is Manual, so this Location applies: bottom-right of the primary screen
        ' with a 1-pixel margin.
        Me.Location = New Point(rect.Width - Me.Width - 1, rect.Height - Me.Height - 1)

        ' Chargement du formulaire
        charger_formulaire()
    End Sub

    ''' <summary>
    ''' Procedure touche pressée
    ''' </summary>
    Private Sub Form_histogramme_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' On vérifie les touches tapées
        touches_raccourci(e)
    End Sub

    ''' <summary>
    ''' Event FormClosing
    ''' </summary>
    Private Sub Form_histogramme_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' Empeche que l'utilisateur ferme la fenetre (peut faire ALT+F4)
        If e.CloseReason = CloseReason.UserClosing Then
            ' Cancelling and hiding keeps the instance and its control for later
            ' afficher_histogramme calls. Closes for other reasons, such as application exit, go
            ' through.
            e.Cancel = True
            Me.Hide()
        End If

    End Sub

#End Region

#Region "Fonctions et procedures "
    ''' <summary>
    ''' Procedure de chargement du formulaire
    ''' </summary>
    Private Sub charger_formulaire()

        Try
            ' Libelles
            charger_libelles()

        Catch ex As Exception
            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurChargementFenetre"), ex.Message, "charger_formulaire", Me.Name, True)
        End Try

    End Sub

    ''' <summary>
    ''' Procedure de fermeture du formulaire
    ''' </summary>
    Private Sub fermer()

        Try
            ' Close from code raises FormClosing with UserClosing, so Escape hides the window just
            ' as Alt+F4 does.
            Me.Close()

        Catch ex As Exception
            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurFermetureFenetre"), ex.Message, "fermer", Me.Name, True)
        End Try

    End Sub

    ''' <summary>
    ''' Procedure de gestion des touches du clavier
    ''' </summary>
    Private Sub touches_raccourci(ByVal touche As System.Windows.Forms.KeyPressEventArgs)

        Try
            If Asc(touche.KeyChar) = Keys.Escape Then
                touche.Handled = True
                fermer()
            End If

        Catch ex As Exception
            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurAccesToucheRaccourci"), ex.Message, "touches_raccourci", Me.Name, True)
        End Try

    End Sub

    ''' <summary>
    ''' Procedure d'affectation des libelles
    ''' </summary>
    Private Sub charger_libelles()

        Me.Text = TrombinoCommun.Cl_Commun.langue.get_texte("titreHistogramme")

    End Sub

    ''' <summary>
    ''' Procedure d'initialisation de l'histogramme
    ''' </summary>
    Private Sub initialiser_histogramme()

        Try
            ' Built in code and called from InitializeComponent. Errors are swallowed so the form
            ' still opens.
            Me.hst_histogramme = New HistogramaDesenat()

            Me.hst_histogramme.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.hst_histogramme.DisplayColor = System.Drawing.Color.Black
            Me.hst_histogramme.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.hst_histogramme.Location = New System.Drawing.Point(12, 12)
            Me.hst_histogramme.Name = "hst_histogramme"
            Me.hst_histogramme.Offset = 20
            ' 418 x 347 leaves a 12-pixel margin on each side of the 442 x 371 client area.
            Me.hst_histogramme.Size = New System.Drawing.Size(418, 347)
            Me.hst_histogramme.TabIndex = 3

            Me.Controls.Add(Me.hst_histogramme)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Procedure d'affichage de l'histogramme
    ''' </summary>
    Public Sub afficher_histogramme(ByVal chemin_photo As String)

        Try
            Dim hst_vals() As Long ' 0 (Noir) à 255 (Blanc)
            ' An empty path draws an all-zero histogram, clearing the previous one.
            If chemin_photo = String.Empty Then
                hst_vals = New Long(256) {}
                For i As Integer = 0 To hst_vals.Length - 1
                    hst_vals(i) = 0
                Next
            Else
                ' Disposing releases the file, which a Bitmap loaded from a path keeps open.
                Using pic As New Bitmap(New IO.MemoryStream(IO.File.ReadAllBytes(chemin_photo)))
                    hst_vals = get_donnees_histogramme(pic)
                End Using
            End If
            Me.hst_histogramme.DrawHistogram(hst_vals)

        Catch ex As Exception
            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurGenerationHistogramme"), ex.Message, "afficher_histogramme", Me.Name, True)
        End Try

    End Sub

    ''' <summary>
    ''' Fonction de calcul des donnees de l'histogramme
    ''' </summary>
    Private Function get_donnees_histogramme(ByVal picture As Bitmap) As Long()
        ' 257 entries, 0 to 256. Averages only reach 255, so the last entry stays 0.
        Dim hist(0 To 256) As Long ' (0 = Noir / 255 = Blanc)

        For i As Integer = 0 To hist.Length - 1
            hist(i) = 0
        Next

        ' Rather than calling SetPixel and GetPixel take advantage of direct
        ' memory manipulation through the Bitmap and BitmapData classes.

        ' Get handle to the actual GDI Bitmap so we can directly access its pixels.
        Dim bitData As Imaging.BitmapData = picture.LockBits(New Rectangle(0, 0, picture.Width, picture.Height), Imaging.ImageLockMode.ReadWrite, Imaging.PixelFormat.Format24bppRgb)
        Dim pScan As IntPtr = bitData.Scan0
        ' Stride covers a row plus padding to a multiple of 4 bytes: a 101-pixel row takes 303
        ' bytes and has a stride of 304.
        Dim len As Integer = bitData.Stride * picture.Height
        Dim byRGB(len) As Byte
        Runtime.InteropServices.Marshal.Copy(pScan, byRGB, 0, len)
        picture.UnlockBits(bitData)

        Dim stride As Integer = bitData.Stride
        Dim value As Integer
        Dim red, green, blue As Integer
        ' Only Width pixels per row are read, so the padding bytes never reach the histogram.
        For y As Integer = 0 To bitData.Height - 1
            For x As Integer = 0 To bitData.Width - 1
                red = byRGB(x * 3 + stride * y + 2)
                green = byRGB(x * 3 + stride * y + 1)
                blue = byRGB(x * 3 + stride * y)

                ' Mean of the three channels is at most 765 / 3 = 255, so the index stays in
                ' range. For example, (255+255+254)/3 = 254.67 rounds to 255.
                value = CInt((red + green + blue) / 3)

                hist(value) += 1
            Next
        Next

        Return hist
    End Function
#End Region


End Class
