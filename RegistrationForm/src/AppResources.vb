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

    ''' <summary>
    ''' The dialogs' text with this id ("_" and the id in MlStringContainer) for the current UI
    ''' culture, or defaultText where the resource holds none.
    ''' </summary>
    Public Function Text(ByVal id As Integer, ByVal defaultText As String) As String
        Dim found As String = mlResMan.GetString("_" & id, Global.System.Threading.Thread.CurrentThread.CurrentUICulture)
        If found Is Nothing Then Return defaultText
        Return found
    End Function

    ''' <summary>RegistrationForm's name for the same lookup as Text.</summary>
    Public Function Item(ByVal id As Integer, ByVal defaultText As String) As String
        Return Text(id, defaultText)
    End Function
End Module
