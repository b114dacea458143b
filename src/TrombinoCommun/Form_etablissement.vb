Namespace Global.TrombinoCommun

    Public Class Form_etablissement
        Inherits Form

        Public Sub New()
            Throw New NotImplementedException("Pupil records: find, add, quick-add, add a class, edit, rename a class, delete, export the list, school information, photo numbers")
        End Sub
    End Class

End Namespace
