Namespace Global.TrombinoCommun

    Public Class Form_a_propos_de
        Inherits Form

        Public Sub New()
            Throw New NotImplementedException("Build, start and CI: the whole program compiles and its main window opens")
        End Sub
    End Class

End Namespace
