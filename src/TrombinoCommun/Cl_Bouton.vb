Namespace Global.TrombinoCommun

    ''' <summary>
    ''' Bouton de la gamme : un texte (Texte), sa police (Police) et une image de fond facultative
    ''' (ImageFond). Un clic lève evenement_click.
    ''' </summary>
    Public Class Cl_Bouton
        Inherits UserControl

        Public Event evenement_click(ByVal sender As Object, ByVal e As System.EventArgs)

        Private WithEvents btn_bouton As New Button

        Public Sub New()
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            btn_bouton.Dock = DockStyle.Fill
            'ni le bouton ni son conteneur ne prennent le focus : les touches restent à la fenêtre qui les porte
            btn_bouton.TabStop = False
            SetStyle(ControlStyles.Selectable, False)
            Controls.Add(btn_bouton)
        End Sub

#Region "Propriétés"
        Public Property Texte As String
            Get
                Return btn_bouton.Text
            End Get
            Set(ByVal value As String)
                btn_bouton.Text = value
            End Set
        End Property

        Public Property Police As Font
            Get
                Return btn_bouton.Font
            End Get
            Set(ByVal value As Font)
                btn_bouton.Font = value
            End Set
        End Property

        Public Property ImageFond As Image
            Get
                Return btn_bouton.BackgroundImage
            End Get
            Set(ByVal value As Image)
                btn_bouton.BackgroundImage = value
            End Set
        End Property
#End Region

#Region "Procedures et fonctions"
        ''' <summary>
        ''' Prépare le bouton avant son premier affichage
        ''' </summary>
        Public Sub initialiser()
            btn_bouton.BackgroundImageLayout = ImageLayout.Stretch
            btn_bouton.UseVisualStyleBackColor = True
            btn_bouton.Cursor = Cursors.Hand
        End Sub

        Private Sub btn_bouton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_bouton.Click
            RaiseEvent evenement_click(Me, e)
        End Sub
#End Region

    End Class

End Namespace
