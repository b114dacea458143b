Imports TrombinoCommun

Partial Public Class Form_principale
    Inherits TrombinoCommun.Form_principale

    '------------------------
    'DECLARATION DES CONTROLES (Menu Déroulant, Etiquettes, Grille, Boutons...) 
    'Menu déroulant

    'Groupes d'enregistrement

    'Etiquettes

    'Boutons

    'Boîte de dialogue

    'Panel

    'Images


    'FIN DECLARATION DES CONTROLES 
    '-----------------------------

    'déclaration d'une liste de périphérique

    Dim largeur_saisie_precedement As String = String.Empty
    Dim hauteur_saisie_precedement As String = String.Empty

    ''' <summary>
    ''' The base form is built first. InitializeComponent then creates and places every control
    ''' declared above, so code that uses these fields must run after it.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Called with disposing True from Dispose() and False from the finalizer. Only in the first
    ''' case may the designer components be released.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' components stays Nothing when the designer created nothing that needs a container,
            ' so this check avoids a NullReferenceException.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Runs on both paths so the base form can release its own resources even when disposing is
        ' False.
        MyBase.Dispose(disposing)
    End Sub

End Class
