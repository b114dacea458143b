Namespace Global.TrombinoCommun

    ''' <summary>
    ''' Fonctions réservées à certains groupes de licence. Un groupe n'est accordé que par une licence
    ''' valide ; sans licence (version de démonstration) aucun groupe ne l'est.
    ''' </summary>
    Public Class Cl_Specifique

        ''' <summary>
        ''' Groupes de licence connus
        ''' </summary>
        Public Enum groupes
            standard
            DRAREVEX
            exp_edt_us
            LYCEE_DRARATRO
            GROUPE_LIMITE
            Discr_full
            custo_ac_lantetec
            QUANEREN
        End Enum

        ''' <summary>
        ''' Groupes de la licence enregistrée (aucun sans licence)
        ''' </summary>
        Private Shared ReadOnly groupes_licence As New List(Of groupes)

        ''' <summary>
        ''' Indique si une licence valide est enregistrée. Cette version ne vérifie ni n'accepte aucune clé.
        ''' </summary>
        Public Shared Function licence_valide() As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Indique si la licence en cours appartient au groupe demandé
        ''' </summary>
        Public Shared Function licence_appartient_groupe(ByVal groupe As groupes) As Boolean
            Return licence_valide() AndAlso groupes_licence.Contains(groupe)
        End Function

    End Class

End Namespace
