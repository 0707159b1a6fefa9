Option Explicit On
Option Strict On

Imports MlRuntime

Friend Module AppResources
    Sub New()
        ' The base name must equal the embedded resource's full name, so the namespace prefix is
        ' added only when one is set.
        If mlNamespace.Length > 0 Then
            mlResMan = New Global.System.Resources.ResourceManager(mlNamespace & ".MlStringContainer", Global.System.Reflection.Assembly.GetExecutingAssembly())
        Else
            mlResMan = New Global.System.Resources.ResourceManager("MlStringContainer", Global.System.Reflection.Assembly.GetExecutingAssembly())
        End If

    End Sub
    Private mlNamespace As String = "RegistrationForm"
    Private mlResMan As Global.System.Resources.ResourceManager
    Public ResourceNames As String() = New String() { _
        "" _
      , "" }
End Module
