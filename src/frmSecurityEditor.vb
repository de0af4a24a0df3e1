Public Class frmSecurityEditor

    ''' <summary>
    ''' The security manager's roles, bound once to lstRoles when the form loads.
    ''' </summary>
    Private _Roles As Security.Roles = SecurityManager.CodeModules.Roles
    Private _Users As New Security.Users

    Private Sub frmSecurityEditor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        lstRoles.DisplayMember = "Name"
        lstUsers.DisplayMember = "Name"
        lstComponents.DisplayMember = "Name"
        lstMethods.DisplayMember = "Name"
        lstRoles.DataSource = _Roles

    End Sub

    Private Sub lstRoles_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstRoles.SelectedIndexChanged

        ' When nothing is selected, for example because the role list is empty, lstUsers keeps its
        ' previous data source.
        If IsNothing(lstRoles.SelectedItem) = False Then
            Dim Role As Security.Role = lstRoles.SelectedItem
            ' Each selection change rebinds lstUsers, so it shows only the selected role's users.
            lstUsers.DataSource = Role.Users
        End If

    End Sub

    Private Sub btnOpenAssembly_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpenAssembly.Click

        Dim ofd As New OpenFileDialog

        With ofd
            ' Shows only .dll and .exe files, under a single "Assemblies" entry.
            .Filter = "Assemblies|*.dll;*.exe"
        End With

        If ofd.ShowDialog = Windows.Forms.DialogResult.OK Then
            lstComponents.DataSource = System.Reflection.Assembly.LoadFrom(ofd.FileName).GetTypes()
        End If

    End Sub

    ''' <summary>
    ''' Lists, by name, the methods that the selected type declares: public and non-public,
    ''' instance and shared.
    ''' </summary>
    Private Sub lstComponents_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstComponents.SelectedIndexChanged
        If IsNothing(lstComponents.SelectedItem) = False Then
            Dim ComponentType As Type = lstComponents.SelectedItem
            lstMethods.DataSource = ComponentType.GetMethods(Reflection.BindingFlags.DeclaredOnly Or Reflection.BindingFlags.Public Or _
                Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static)
        End If
    End Sub

End Class
