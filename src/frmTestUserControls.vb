Public Class frmTestUserControls
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region


#Region " addin specific Code "

#Region " Application Object "
    ''' <summary>
    ''' Passes the DTE straight through to UcCodeLibrary3, so this form keeps no copy; reading
    ''' returns whatever the control holds.
    ''' </summary>
    Public Property applicationObject() As EnvDTE.DTE

        Get
            Return Me.UcCodeLibrary3.ApplicationObject

        End Get
        Set(ByVal Value As EnvDTE.DTE)
            Me.UcCodeLibrary3.ApplicationObject = Value
        End Set
    End Property
#End Region


#End Region

End Class
