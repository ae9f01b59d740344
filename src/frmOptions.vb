Public Class frmOptions
    Inherits frmBase

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

#End Region

    ''' <summary>
    ''' Stored per user under AllaZa. BuildOption keeps the combo index: 0 Release Only, 1 Release
    ''' and Debug, 2 Debug Only.
    ''' </summary>
    Public Overrides Sub SaveSettings()
        SaveSetting("AllaZa", "Versioning", "Enabled", Me.cbEnableVersioning.Checked)
        SaveSetting("AllaZa", "Versioning", "BuildOption", Me.cbBuildOption.SelectedIndex)
        SaveSetting("AllaZa", "General", "DBServer", Me.txtServer.Text)
        SaveSetting("AllaZa", "General", "Database", Me.txtDatabase.Text)
    End Sub

    ''' <summary>
    ''' Each value loads in its own Try so a missing key (""), or an index outside 0-2, only resets
    ''' that control to its default.
    ''' </summary>
    Private Sub frmOptions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.cbEnableVersioning.Checked = GetSetting("AllaZa", "Versioning", "Enabled", "")
        Catch
            Me.cbEnableVersioning.Checked = True
        End Try
        Try
            Me.cbBuildOption.SelectedIndex = GetSetting("AllaZa", "Versioning", "BuildOption", "")
        Catch
            Me.cbBuildOption.SelectedIndex = 0
        End Try
        Try
            Me.txtServer.Text = GetSetting("AllaZa", "General", "DBServer", "")
        Catch
            Me.txtServer.Text = ""
        End Try
        Try
            Me.txtDatabase.Text = GetSetting("AllaZa", "General", "Database", "")
        Catch
            Me.txtDatabase.Text = ""
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click
    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim conn As SqlClient.SqlConnection

        ' The account is the one the add-in connects with. The builder quotes the typed server and
        ' catalog, so a semicolon in either stays part of its value.
        Dim builder As New SqlClient.SqlConnectionStringBuilder(GetOptions.ConnectionString)
        builder.DataSource = txtServer.Text
        builder.PersistSecurityInfo = False
        builder.InitialCatalog = txtDatabase.Text
        Dim sqlConn As String = builder.ConnectionString
        Try
            conn = New SqlClient.SqlConnection(sqlConn)
            conn.Open()
            If conn.State = ConnectionState.Open Then
                MsgBox("Connection Worked!")
            Else
                MsgBox("Connection Failed")
            End If
        Catch ex As Exception
            MsgBox("Connection Failed : " & ex.Message)
        Finally
            ' Only an opened connection needs closing; after a failed Open the state is already
            ' Closed.
            If conn.State = ConnectionState.Open Then conn.Close()
        End Try
    End Sub
End Class
