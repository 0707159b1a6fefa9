Imports System.Globalization
Imports System.Threading

''' <summary>Switches the add-in's interface language.</summary>
Public Module LanguageManager

    ''' <summary>
    ''' Makes culture the interface culture (CurrentUICulture, which the libraries' texts are read for) of this
    ''' thread and of threads started later; Nothing (a dropdown item with no language) keeps the current one.
    ''' Then open forms are told to re-read their texts.
    ''' </summary>
    Public Sub ChangeInterfaceLanguage(ByVal culture As CultureInfo)
        If culture IsNot Nothing Then
            Thread.CurrentThread.CurrentUICulture = culture
            CultureInfo.DefaultThreadCurrentUICulture = culture
        End If
        MlRuntime.MlRuntime.RaiseLanguageChanged()
    End Sub

End Module
