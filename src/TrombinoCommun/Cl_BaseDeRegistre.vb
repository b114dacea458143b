Imports Microsoft.Win32

Namespace Global.TrombinoCommun

    ''' <summary>
    ''' Lecture et écriture de valeurs de la base de registre
    ''' </summary>
    Public Class Cl_BaseDeRegistre

        ''' <summary>
        ''' Shared root keys passed as racine to the methods below; those methods dispose only the
        ''' subkeys they open, never these roots.
        ''' </summary>
        Public Shared ReadOnly HKeyCurrentUser As RegistryKey = Registry.CurrentUser
        Public Shared ReadOnly HKeyLocalMachine As RegistryKey = Registry.LocalMachine

        ''' <summary>
        ''' Lit une valeur texte. Renvoie False si la clé ou la valeur n'existe pas.
        ''' </summary>
        Public Shared Function ReadValueStr(ByVal racine As RegistryKey, ByVal chemin_cle As String, ByVal nom_valeur As String, ByRef valeur As String) As Boolean
            ' Opens read-only; a missing key or value returns False and leaves valeur as it was.
            Using cle As RegistryKey = racine.OpenSubKey(chemin_cle)
                If cle Is Nothing OrElse cle.GetValue(nom_valeur) Is Nothing Then
                    Return False
                End If
                ' CStr turns non-text registry values, such as a DWORD, into a string.
                valeur = CStr(cle.GetValue(nom_valeur))
                Return True
            End Using
        End Function

        Public Shared Sub WriteValue(ByVal racine As RegistryKey, ByVal chemin_cle As String, ByVal nom_valeur As String, ByVal valeur As String)
            ' CreateSubKey creates any missing levels of the path and opens the key for writing.
            Using cle As RegistryKey = racine.CreateSubKey(chemin_cle)
                cle.SetValue(nom_valeur, valeur)
            End Using
        End Sub

        Public Shared Sub DeleteValue(ByVal racine As RegistryKey, ByVal chemin_cle As String, ByVal nom_valeur As String)
            ' True requests write access, which DeleteValue requires; False then makes a missing
            ' value raise no error.
            Using cle As RegistryKey = racine.OpenSubKey(chemin_cle, True)
                If cle IsNot Nothing Then
                    cle.DeleteValue(nom_valeur, False)
                End If
            End Using
        End Sub

        Public Shared Sub DeleteSubKey(ByVal racine As RegistryKey, ByVal chemin_cle As String)
            ' A missing subkey raises no error, but one that has child subkeys makes DeleteSubKey
            ' throw.
            racine.DeleteSubKey(chemin_cle, False)
        End Sub

    End Class

End Namespace
