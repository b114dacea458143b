Namespace Global.TrombinoCommun

    ''' <summary>
    ''' Fenêtre Aide > A propos de : nom et version du logiciel, et la mention de la version de
    ''' démonstration quand c'en est une.
    ''' </summary>
    Public Class Form_a_propos_de
        Inherits Form

        Public Sub New()
            ' The title bar joins the application title with the translated "about" caption, for
            ' example "Title - About".
            Me.Text = Cl_Commun.infos_application.titre_application & " - " & Cl_Commun.langue.get_texte("titreAProposDe")
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterParent
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.ShowInTaskbar = False
            Me.ClientSize = New Size(320, 130)
            ' The first line shows the title and version in 14-point bold type.
            Controls.Add(New Label With {.Text = Cl_Commun.infos_application.titre_application & " " & Cl_Commun.infos_application.version, .Font = New Font(Me.Font.FontFamily, 14, FontStyle.Bold), .Location = New Point(12, 12), .Size = New Size(296, 28)})
            ' This line is added only for a demo build. The OK button stays at y 90 either way.
            If Cl_Commun.infos_application.est_demo Then
                Controls.Add(New Label With {.Text = Cl_Commun.langue.get_texte("versionDemonstration"), .Location = New Point(12, 50), .Size = New Size(296, 20)})
            End If
            ' Because of DialogResult.OK, clicking the button closes the form when it is shown
            ' with ShowDialog.
            Dim btn_ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(220, 90), .Size = New Size(88, 28)}
            Controls.Add(btn_ok)
            ' With the button as both AcceptButton and CancelButton, Enter and Escape both close
            ' the form.
            Me.AcceptButton = btn_ok
            Me.CancelButton = btn_ok
        End Sub

    End Class

End Namespace
