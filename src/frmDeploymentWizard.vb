''' <summary>
''' Deployment wizard dialog; Connect.OpenDeploymentForm only shows it.
''' </summary>
Public Class frmDeploymentWizard
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        Me.ClientSize = New System.Drawing.Size(292, 266)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Deployment Wizard"
    End Sub
End Class
