' Stand-in for System.Data.OleDb (the Access/Jet engine is not available under Mono: "OleDb is
' not implemented"). OleDbConnection, OleDbCommand and OleDbDataReader keep the members the
' program calls and run them on a SQLite file through Mono.Data.Sqlite; the Jet SQL the program
' sends is translated where SQLite's dialect differs. Compiled into DraneDor.exe so that these
' types win over System.Data's.
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Friend ReadOnly sqlite As SqliteConnection

        ''' <summary>
        ''' Accepte une chaîne de connexion Jet (Provider=...;Data Source=fichier)
        ''' </summary>
        Public Sub New(ByVal chaine_connexion As String)
            sqlite = New SqliteConnection("Data Source=" & get_fichier(chaine_connexion) & ";Version=3;")
        End Sub

        Public Shared Function get_fichier(ByVal chaine_connexion As String) As String
            For Each partie As String In chaine_connexion.Split(";"c)
                Dim position As Integer = partie.IndexOf("="c)
                If position > 0 AndAlso partie.Substring(0, position).Trim().Equals("Data Source", StringComparison.OrdinalIgnoreCase) Then
                    Return partie.Substring(position + 1).Trim().Replace("\", IO.Path.DirectorySeparatorChar)
                End If
            Next
            Return chaine_connexion
        End Function

        Public Sub Open()
            sqlite.Open()
        End Sub

        Public Sub Close()
            sqlite.Close()
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                Return sqlite.State
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            sqlite.Dispose()
        End Sub
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Private ReadOnly commande As SqliteCommand

        Public Sub New(ByVal requete As String, ByVal connexion As OleDbConnection)
            commande = New SqliteCommand(requete, connexion.sqlite)
        End Sub

        Public ReadOnly Property Parameters As OleDbParameterCollection
            Get
                Return New OleDbParameterCollection(commande)
            End Get
        End Property

        Public Function ExecuteNonQuery() As Integer
            Return commande.ExecuteNonQuery()
        End Function

        Public Function ExecuteScalar() As Object
            Return commande.ExecuteScalar()
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(commande.ExecuteReader())
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            commande.Dispose()
        End Sub
    End Class

    Public Class OleDbParameterCollection
        Private ReadOnly commande As SqliteCommand

        Friend Sub New(ByVal commande As SqliteCommand)
            Me.commande = commande
        End Sub

        Public Sub AddWithValue(ByVal nom As String, ByVal valeur As Object)
            commande.Parameters.Add(New SqliteParameter With {.Value = If(valeur, DBNull.Value)})
        End Sub
    End Class

    Public Class OleDbDataReader
        Implements IDisposable

        Private ReadOnly lecteur As SqliteDataReader

        Friend Sub New(ByVal lecteur As SqliteDataReader)
            Me.lecteur = lecteur
        End Sub

        Public Function Read() As Boolean
            Return lecteur.Read()
        End Function

        Public Sub Close()
            lecteur.Close()
        End Sub

        Public ReadOnly Property FieldCount As Integer
            Get
                Return lecteur.FieldCount
            End Get
        End Property

        Public Function GetName(ByVal index As Integer) As String
            Return lecteur.GetName(index)
        End Function

        Default Public ReadOnly Property Item(ByVal index As Integer) As Object
            Get
                Return lecteur.GetValue(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal nom As String) As Object
            Get
                Return lecteur.GetValue(lecteur.GetOrdinal(nom))
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            lecteur.Dispose()
        End Sub
    End Class

End Namespace
