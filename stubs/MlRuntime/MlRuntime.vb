' Stand-in for the multi-language runtime library (outside code that no registry serves):
' only the shared LanguageChanged event that the forms hook, and the call that raises it.
Namespace MlRuntime

    Public Class MlRuntime

        ''' <summary>Raised after the interface culture (the thread's CurrentUICulture) has changed.</summary>
        Public Shared Event LanguageChanged()

        ''' <summary>Tells every open form to re-read its texts.</summary>
        Public Shared Sub RaiseLanguageChanged()
            RaiseEvent LanguageChanged()
        End Sub

    End Class

End Namespace

Namespace MlRuntime.InteropServices
End Namespace
