' Stand-in for the ClickOnce part of the framework's System.Deployment: mono's System.Deployment.dll
' holds no ApplicationDeployment. This program is never installed through ClickOnce here, so it
' answers that the running copy is not network deployed.
Namespace System.Deployment.Application

    Public NotInheritable Class ApplicationDeployment

        Private Shared ReadOnly mCurrent As New ApplicationDeployment()

        Private Sub New()
        End Sub

        ''' <summary>
        ''' False: this install was not deployed over the network.
        ''' </summary>
        Public Shared ReadOnly Property IsNetworkDeployed As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' As the framework's, valid only for a network-deployed install; any other install throws.
        ''' </summary>
        Public Shared ReadOnly Property CurrentDeployment As ApplicationDeployment
            Get
                If Not IsNetworkDeployed Then
                    Throw New InvalidDeploymentException("Application identity is not set.")
                End If
                Return mCurrent
            End Get
        End Property

        Public ReadOnly Property CurrentVersion As Version
            Get
                Return GetType(ApplicationDeployment).Assembly.GetName().Version
            End Get
        End Property
    End Class

    Public Class InvalidDeploymentException
        Inherits SystemException

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class
End Namespace
