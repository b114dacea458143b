Imports TrombinoCommun

Public Class Form_ouvrir
    Inherits Form

    Public Sub New(ByVal frm_principale As Form_principale)
        Throw New NotImplementedException("Pupil database: create, import, open, browse, transfer, statistics")
    End Sub
End Class
