Namespace My

    ' Inside Excel there is no managed entry assembly, so My.Application.Info describes the add-in itself.
    ' A host program would be the entry assembly; Info is kept on the add-in's own assembly.
    Partial Friend Class MyApplication
        Public Shadows ReadOnly Property Info As New Global.Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(GetType(MyApplication).Assembly)
    End Class

End Namespace
