' Stand-in for ClickOnce (System.Deployment), which Mono does not have. This program is never
' deployed by ClickOnce here, so CurrentDeployment always throws InvalidDeploymentException, as
' ClickOnce does for a program that it did not deploy, and the load shows its fixed version.
Namespace Global.System.Deployment.Application

    Friend Class InvalidDeploymentException
        Inherits Exception
    End Class

    Friend Class ApplicationDeployment
        Public ReadOnly Property CurrentVersion As Version

        Public Shared ReadOnly Property CurrentDeployment As ApplicationDeployment
            Get
                Throw New InvalidDeploymentException()
            End Get
        End Property
    End Class

End Namespace

Namespace My

    Partial Friend Class MyApplication
        Public Shadows ReadOnly Property Deployment As Global.System.Deployment.Application.ApplicationDeployment
            Get
                Return Global.System.Deployment.Application.ApplicationDeployment.CurrentDeployment
            End Get
        End Property
    End Class

End Namespace
