' Stands in for System.Deployment (ClickOnce), which Mono does not have: the program here is never
' installed through ClickOnce, so it is not network deployed and has no current deployment.
Namespace System.Deployment.Application
    Public NotInheritable Class ApplicationDeployment
        Public Shared ReadOnly Property IsNetworkDeployed As Boolean
            Get
                Return False
            End Get
        End Property

        Public Shared ReadOnly Property CurrentDeployment As ApplicationDeployment
            Get
                Throw New InvalidOperationException("The application is not network deployed.")
            End Get
        End Property

        Public ReadOnly Property CurrentVersion As Version
            Get
                Return Nothing
            End Get
        End Property
    End Class
End Namespace
