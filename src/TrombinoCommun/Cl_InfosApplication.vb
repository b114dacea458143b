Namespace Global.TrombinoCommun

    ''' <summary>
    ''' Description de l'application (titre, version, démo) que chaque produit de la gamme complète.
    ''' Hérite de Cl_Commun pour que Cl_Commun.X, vu depuis l'application, atteigne l'état partagé.
    ''' </summary>
    Public MustInherit Class Cl_InfosApplication
        Inherits Cl_Commun

#Region "Base ouverte"
        ''' <summary>
        ''' Répertoire de la base d'élèves ouverte (Nothing si aucune)
        ''' </summary>
        Public Shared repertoire_en_cours As String
        Public Shared ReadOnly repertoire_photos_export_permanent As String = "\export_permanent\"
#End Region

#Region "Description"
        Public MustOverride ReadOnly Property titre_application As String
        Public MustOverride ReadOnly Property est_trombino_scolaire As Boolean
        Public MustOverride ReadOnly Property version As String
        Public MustOverride ReadOnly Property compile_version_demo As Boolean

        ''' <summary>
        ''' Une version compilée en démo l'est toujours ; sinon elle l'est tant qu'aucune licence n'est valide.
        ''' </summary>
        Public ReadOnly Property est_demo As Boolean
            Get
                Return compile_version_demo OrElse Not Cl_Specifique.licence_valide()
            End Get
        End Property
#End Region

    End Class

End Namespace
