Namespace Global.TrombinoCommun

    Public Class XMLReport

        Public Sub New(ByVal xml As String, ByVal est_portrait As Boolean, ByVal largeur_page As Integer, ByVal hauteur_page As Integer)
            Throw New NotImplementedException("Printing: trombinoscopes, class lists, all pupils, homonyms")
        End Sub

    End Class

End Namespace
