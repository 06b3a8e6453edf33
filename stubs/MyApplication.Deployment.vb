' Stand-in for My.Application.Deployment (ClickOnce) of Visual Basic's run-time library.
' Mono's System.Deployment has no ApplicationDeployment, so the runtime's member cannot load here.
' This one answers as the runtime does for a program that ClickOnce did not deploy: it throws.
Namespace My
    Partial Friend Class MyApplication
        Public Shadows ReadOnly Property Deployment As Object
            Get
                Throw New InvalidOperationException("Application identity is not set.")
            End Get
        End Property
    End Class
End Namespace
