Imports TrombinoCommun

''' <summary>
''' Informations de licence affichées au démarrage. Cette version est une version de démonstration :
''' la fenêtre en rappelle les limites ; aucune clé n'y est saisie ni acceptée.
''' </summary>
Public Class Form_licence
    Inherits Form

    Public Sub New(ByVal infos_application As Cl_InfosApplication)
        If infos_application.est_demo Then
            Me.Text = infos_application.titre_application & " - " & Cl_Commun.langue.get_texte("versionDemonstration")
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.ClientSize = New Size(440, 170)
            Controls.Add(New Label With {.Text = Cl_Commun.langue.get_texte("texteVersionDemonstration").Replace("[nb_photos]", DraneDor.Cl_Commun.nb_photos_prises_max.ToString()), .Location = New Point(12, 12), .Size = New Size(416, 110)})
            Dim btn_ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(340, 130), .Size = New Size(88, 28)}
            Controls.Add(btn_ok)
            Me.AcceptButton = btn_ok
            Me.ShowDialog()
        End If
    End Sub

End Class
