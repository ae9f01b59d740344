' Stand-in for Visual Studio's user-control host (VSUserControlHostLib, ProgId
' VSUserControlHost.VSUserControlHostCtl): a panel that loads a .NET UserControl into a tool window.
Imports System.Runtime.InteropServices

Namespace VSUserControlHostLib

    Public Interface IVSUserControlHostCtl
        Function HostUserControl(ByVal Assembly As String, ByVal [Class] As String) As Object
    End Interface

    <ProgId("VSUserControlHost.VSUserControlHostCtl")>
    Public Class VSUserControlHostCtl
        Inherits Panel
        Implements IVSUserControlHostCtl

        Public Function HostUserControl(ByVal Assembly As String, ByVal [Class] As String) As Object Implements IVSUserControlHostCtl.HostUserControl
            Dim control As Control = CType(Reflection.Assembly.LoadFrom(Assembly).CreateInstance([Class]), Control)
            control.Dock = DockStyle.Fill
            Controls.Add(control)
            Return control
        End Function
    End Class

End Namespace
