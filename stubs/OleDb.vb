' Stand-in for System.Data.OleDb (the Access/Jet engine is not available under Mono: "OleDb is
' not implemented"). OleDbConnection, OleDbCommand and OleDbDataReader keep the members the
' program calls and run them on a SQLite file through Mono.Data.Sqlite; the Jet SQL the program
' sends is translated where SQLite's dialect differs (TraductionJet, below), and text compares
' as Jet's does (ComparaisonJet). Compiled into DraneDor.exe so that these types win over
' System.Data's.
Imports Mono.Data.Sqlite
Imports System.Text.RegularExpressions

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Friend ReadOnly sqlite As SqliteConnection

        ''' <summary>
        ''' Jet compare les textes sans tenir compte de la casse : les colonnes texte sont déclarées
        ''' COLLATE NOCASE, et NOCASE prend la comparaison de Jet (ComparaisonJet)
        ''' </summary>
        Shared Sub New()
            SqliteFunction.RegisterFunction(GetType(ComparaisonJet))
        End Sub

        ''' <summary>
        ''' Accepte une chaîne de connexion Jet (Provider=...;Data Source=fichier) ; le fichier doit exister
        ''' </summary>
        Public Sub New(ByVal chaine_connexion As String)
            sqlite = New SqliteConnection("Data Source=" & get_fichier(chaine_connexion) & ";Version=3;FailIfMissing=True;")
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

        Public Sub Dispose() Implements IDisposable.Dispose
            sqlite.Dispose()
        End Sub
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Private ReadOnly commande As SqliteCommand

        Public Sub New(ByVal requete As String, ByVal connexion As OleDbConnection)
            commande = New SqliteCommand(TraductionJet.traduire(requete), connexion.sqlite)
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

        ''' <summary>
        ''' Ajoute la valeur du "?" suivant (OleDb lie les paramètres par position, pas par nom)
        ''' </summary>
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

    ''' <summary>
    ''' Comparaison de textes de Jet : sans la casse, les lettres accentuées rangées avec leur lettre
    ''' </summary>
    <SqliteFunction(Name:="NOCASE", FuncType:=FunctionType.Collation)>
    Friend Class ComparaisonJet
        Inherits SqliteFunction

        Public Overrides Function Compare(ByVal texte1 As String, ByVal texte2 As String) As Integer
            Return Globalization.CultureInfo.InvariantCulture.CompareInfo.Compare(texte1, texte2, Globalization.CompareOptions.IgnoreCase)
        End Function
    End Class

    ''' <summary>
    ''' Traduit le SQL de Jet dans le dialecte de SQLite, là où les deux diffèrent
    ''' </summary>
    Friend Class TraductionJet

        Private Const options As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline
        Private Const motif_top As String = "\bSELECT\s+(?:DISTINCT\s+)?(TOP\s+(\d+)\s+)"

        Public Shared Function traduire(ByVal requete As String) As String
            requete = remplacer_guillemets(requete)
            'types Access de CREATE TABLE et ALTER TABLE : NuméroAuto, Mémo et Texte (sans casse), Oui/Non (jamais nul)
            If Regex.IsMatch(requete, "^\s*(CREATE|ALTER)\s+TABLE\b", options) Then
                requete = Regex.Replace(requete, "\b(COUNTER|AUTOINCREMENT)(\s+PRIMARY\s+KEY)?", "INTEGER PRIMARY KEY AUTOINCREMENT", options)
                requete = Regex.Replace(requete, "\b(MEMO|LONGTEXT|TEXT|VARCHAR|CHAR)\b(\s*\(\s*\d+\s*\))?", "TEXT COLLATE NOCASE", options)
                requete = Regex.Replace(requete, "\b(YESNO|BIT)\b", "BOOLEAN NOT NULL DEFAULT 0", options)
            End If
            'fonction CStr de VBA
            requete = Regex.Replace(requete, "\bCStr\s*\(([^()]*)\)", "CAST($1 AS TEXT)", options)
            'SELECT TOP n => LIMIT n à la fin de ce SELECT
            Dim top As Match = Regex.Match(requete, motif_top, options)
            While top.Success
                Dim fin As Integer = get_fin_select(requete, top.Index + top.Length)
                requete = requete.Substring(0, fin) & " LIMIT " & top.Groups(2).Value & requete.Substring(fin)
                requete = requete.Remove(top.Groups(1).Index, top.Groups(1).Length)
                top = Regex.Match(requete, motif_top, options)
            End While
            Return requete
        End Function

        ''' <summary>
        ''' Position de la fin du SELECT en cours : parenthèse fermante, ";" ou fin du texte
        ''' </summary>
        Private Shared Function get_fin_select(ByVal requete As String, ByVal debut As Integer) As Integer
            Dim profondeur As Integer = 0
            Dim dans_texte As Boolean = False
            For i As Integer = debut To requete.Length - 1
                Select Case requete(i)
                    Case "'"c
                        dans_texte = Not dans_texte
                    Case "("c
                        If Not dans_texte Then profondeur += 1
                    Case ")"c
                        If Not dans_texte Then
                            If profondeur = 0 Then Return i
                            profondeur -= 1
                        End If
                    Case ";"c
                        If Not dans_texte AndAlso profondeur = 0 Then Return i
                End Select
            Next
            Return requete.TrimEnd().Length
        End Function

        ''' <summary>
        ''' Jet lit "texte" comme une chaîne : elle devient 'texte' ("" dans la chaîne vaut un guillemet)
        ''' </summary>
        Private Shared Function remplacer_guillemets(ByVal requete As String) As String
            Dim resultat As New Text.StringBuilder
            Dim delimiteur As Char = Nothing
            Dim i As Integer = 0
            While i < requete.Length
                Dim caractere As Char = requete(i)
                If delimiteur = Nothing Then
                    If caractere = "'"c OrElse caractere = """"c Then
                        delimiteur = caractere
                        caractere = "'"c
                    End If
                    resultat.Append(caractere)
                ElseIf caractere = delimiteur AndAlso i + 1 < requete.Length AndAlso requete(i + 1) = delimiteur Then
                    resultat.Append(If(delimiteur = "'"c, "''", """"))
                    i += 1
                ElseIf caractere = delimiteur Then
                    delimiteur = Nothing
                    resultat.Append("'"c)
                Else
                    resultat.Append(If(caractere = "'"c, "''", caractere.ToString()))
                End If
                i += 1
            End While
            Return resultat.ToString()
        End Function

    End Class

End Namespace
