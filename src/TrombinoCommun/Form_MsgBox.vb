Namespace Global.TrombinoCommun

    ''' <summary>
    ''' Boîte de message à deux ou trois boutons. Le constructeur l'affiche ; boutonClick donne
    ''' ensuite le bouton choisi (0 si la fenêtre a été fermée).
    ''' </summary>
    Public Class Form_MsgBox
        Inherits Form

        Public Const bouton1 As Integer = 1
        Public Const bouton2 As Integer = 2
        Public Const bouton3 As Integer = 3

        Public Property boutonClick As Integer = 0

        Public Sub New(ByVal texte As String, ByVal titre As String, ByVal texte_bouton1 As String, ByVal texte_bouton2 As String, Optional ByVal texte_bouton3 As String = "")
            Me.Text = titre
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterParent
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.ClientSize = New Size(420, 150)
            Dim lbl_texte As New Label With {.Text = texte, .Location = New Point(12, 12), .Size = New Size(396, 90)}
            Controls.Add(lbl_texte)
            Dim textes As String() = {texte_bouton1, texte_bouton2, texte_bouton3}
            Dim x As Integer = 408
            For i As Integer = textes.Length - 1 To 0 Step -1
                If textes(i) <> "" Then
                    Dim numero As Integer = i + 1
                    Dim btn As New Button With {.Text = textes(i), .Size = New Size(120, 28)}
                    x -= btn.Width
                    btn.Location = New Point(x, 112)
                    x -= 8
                    AddHandler btn.Click, Sub()
                                              boutonClick = numero
                                              Me.Close()
                                          End Sub
                    Controls.Add(btn)
                End If
            Next
            'sous Mono, une boîte modale ouverte par un thread secondaire lit le handle de la fenêtre principale
            Control.CheckForIllegalCrossThreadCalls = False
            Me.ShowDialog()
        End Sub

    End Class

End Namespace
