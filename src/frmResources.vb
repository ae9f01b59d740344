''' <summary>
''' Holds ImageList1, 16x16 icons read from this form's resource stream.
''' </summary>
Public Class frmResources
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region


End Class
