Namespace Global.TrombinoCommun

    ''' <summary>
    ''' Textes de l'interface, lus dans le fichier de langue StartupPath\[langue][extension_langues]
    ''' (une ligne cle=texte par texte). Une clé absente donne "".
    ''' </summary>
    Public Class Cl_Langue

#Region "Declaration des variables"
        Private Shared ReadOnly name As String = "Cl_Langue"
        ''' <summary>
        ''' Nom de la langue chargée (enregistré dans le fichier de configuration)
        ''' </summary>
        Public Shared code As String = "francais"
        Private ReadOnly textes As New Dictionary(Of String, String)
#End Region

#Region "Procedures et fonctions"
        ''' <summary>
        ''' Charge le fichier de la langue demandée
        ''' </summary>
        Public Sub New(ByVal nom_langue As String, ByVal titre_application As String)
            code = nom_langue
            Dim chemin As String = System.Windows.Forms.Application.StartupPath & "\" & nom_langue & Cl_Commun.extension_langues
            If Not IO.File.Exists(chemin) Then
                Return
            End If
            For Each ligne As String In IO.File.ReadAllLines(chemin, System.Text.Encoding.UTF8)
                Dim position As Integer = ligne.IndexOf("="c)
                If position > 0 AndAlso Not ligne.StartsWith("#") Then
                    textes(ligne.Substring(0, position).Trim()) = ligne.Substring(position + 1).Replace("\n", vbCrLf).Replace("[application]", titre_application)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Renvoie le texte de la clé, ou "" si la clé est absente
        ''' </summary>
        Public Function get_texte(ByVal cle As String) As String
            Dim texte As String = ""
            If textes.TryGetValue(cle, texte) Then
                Return texte
            End If
            Return ""
        End Function
#End Region

    End Class

End Namespace
