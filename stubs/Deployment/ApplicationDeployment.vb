' Stand-in for ClickOnce's ApplicationDeployment (System.Deployment.Application), which Mono lacks:
' a program run here is never deployed over the network by ClickOnce.
Namespace System.Deployment.Application

    Public NotInheritable Class ApplicationDeployment

        Private Sub New()
        End Sub

        ''' <summary>False: this program was not started from a ClickOnce deployment.</summary>
        Public Shared ReadOnly Property IsNetworkDeployed As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>As in ClickOnce, there is no current deployment outside one.</summary>
        Public Shared ReadOnly Property CurrentDeployment As ApplicationDeployment
            Get
                Throw New InvalidOperationException("Application identity is not set.")
            End Get
        End Property

        ''' <summary>The deployment's data folder (never reached: there is no deployment).</summary>
        Public ReadOnly Property DataDirectory As String
            Get
                Return Nothing
            End Get
        End Property

    End Class

End Namespace
