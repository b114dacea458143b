' Stand-in for ADOX (Microsoft ADO Extensions, COM), which does not exist here. The program reaches
' it as CreateObject("ADOX.Catalog"); Create makes the empty database file that the OleDb stand-in
' then opens.
Imports System.Runtime.InteropServices

Namespace Global.ADOX

    <ProgId("ADOX.Catalog")>
    Public Class Catalog

        ''' <summary>
        ''' Crée un fichier de base vide à l'emplacement de la chaîne de connexion
        ''' </summary>
        Public Function Create(ByVal chaine_connexion As String) As Object
            Dim fichier As String = System.Data.OleDb.OleDbConnection.get_fichier(chaine_connexion)
            If IO.File.Exists(fichier) Then
                Throw New IO.IOException("Database already exists: " & fichier)
            End If
            Mono.Data.Sqlite.SqliteConnection.CreateFile(fichier)
            Return Nothing
        End Function

    End Class

End Namespace
