Imports System
Imports Microsoft.VisualBasic

''' <summary>
''' Has no controls; only size, centred start position and title are set.
''' </summary>
Public Class frmVersionOptions

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

End Class
