Namespace Global.TrombinoCommun

    Public Class Form_rechercher
        Inherits Form

        Public Sub New(ByVal frm_principale As Form_principale)
            Throw New NotImplementedException("Pupil records: find, add, quick-add, add a class, edit, rename a class, delete, export the list, school information, photo numbers")
        End Sub
    End Class

End Namespace
