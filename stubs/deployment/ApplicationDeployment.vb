' Stand-in for System.Deployment's ApplicationDeployment: the program is never a network-deployed
' (ClickOnce) copy here, so it takes its non-deployed branches.
Namespace Global.System.Deployment.Application

    Public NotInheritable Class ApplicationDeployment

        Public Shared ReadOnly Property IsNetworkDeployed As Boolean
            Get
                Return False
            End Get
        End Property

    End Class

End Namespace
