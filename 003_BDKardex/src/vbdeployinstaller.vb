' Installs the Kardex database as a step of a .NET setup: the installer runtime calls Install,
' which runs a fixed list of SQL scripts against the server named by the masterConnectionString
' setting. Each script is an embedded resource that GetSql reads as text and ExecuteSql runs as
' one command. One SqlConnection field is shared by every ExecuteSql call; it is opened and closed
' once per script. Scripts run strictly in the listed order, and the first failure stops the
' sequence and fails the install.
Imports System.ComponentModel
Imports System.Configuration.Install
Imports System.Data.SqlClient
Imports System.Reflection
Imports System.IO

''' <summary>
''' RunInstaller(True) lets installutil and setup custom actions discover this class and call its
''' Install override.
''' </summary>
<RunInstaller(True)> Public Class VbDeployInstaller
    Inherits Installer

#Region " Component Designer generated code "

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
    End Sub

    ''' <summary>
    ''' Base Dispose sits in Finally so it still runs if disposing components throws.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#End Region
    ''' <summary>
    ''' Shared by all ExecuteSql calls; it is closed between calls, which is what allows its
    ''' ConnectionString to be reassigned each time.
    ''' </summary>
    Private masterConnection As New SqlConnection

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add initialization code after the call to InitializeComponent

    End Sub

    ''' <summary>
    ''' Resolves a manifest resource named from the assembly's simple name, a dot, then Name, e.g.
    ''' an assembly named Setup with Name "sql.txt" looks up "Setup.sql.txt"; the case of Name must
    ''' match the embedded resource name.
    ''' </summary>
    Private Function GetSql(ByVal Name As String) As String
        Try
            Dim thisExe As Assembly = System.Reflection.Assembly.GetExecutingAssembly
            ' GetManifestResourceStream returns Nothing for an unknown name, and the StreamReader
            ' constructor then throws, so a missing resource surfaces in the Catch below.
            Dim file As System.IO.Stream = thisExe.GetManifestResourceStream(thisExe.GetName().Name + "." + Name)

            Dim sr As New StreamReader(file)
            Return sr.ReadToEnd
        Catch ex As Exception
            ' Shows the error to the person running setup before rethrowing, so the install fails
            ' rather than continuing without that script.
            MsgBox("In GetSQL: " + ex.Message)
            ' Let it bubble up.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Sends Sql as a single command batch to DatabaseName, opening the shared connection and
    ''' closing it again before returning.
    ''' </summary>
    Private Sub ExecuteSql(ByVal DatabaseName As String, ByVal Sql As String)
        Dim cmd As SqlCommand

        cmd = New SqlCommand(Sql, masterConnection)
        ' Must be set before Open; SqlConnection rejects a ConnectionString change while open, so
        ' this relies on the previous call having closed it.
        masterConnection.ConnectionString = My.Settings.masterConnectionString
        cmd.Connection.Open()
        ' Switches from the connection string's initial database to the target; for "Kardex" this
        ' only succeeds after CREATE DATABASE has run.
        cmd.Connection.ChangeDatabase(DatabaseName)
        Try
            ' The whole resource text runs as one batch through ExecuteNonQuery, so each script
            ' must be valid as a single batch.
            cmd.ExecuteNonQuery()
        Finally
            ' Closing in Finally releases the connection whether the script succeeds or throws,
            ' leaving it ready for the next call.
            cmd.Connection.Close()
        End Try
    End Sub

#Region "AddDBTable"
    ''' <summary>
    ''' Creates the database, then applies every embedded script to it one after another; a script
    ''' that references objects made by an earlier one depends on this order.
    ''' </summary>
    Protected Sub AddDBTable(ByVal strDBName As String)
        ' Any exception from creation, resource loading or execution ends the sequence here, so
        ' later scripts are not run.
        Try
            'Iniciando Creacion
            ' Create the DB
            ExecuteSql("master", "CREATE DATABASE Kardex")
            ' sql.txt runs first, right after the database exists, ahead of every procedure and
            ' view script.
            ExecuteSql("Kardex", GetSql("sql.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_AnyDataInTables.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_Applications_CreateApplication.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_CheckSchemaVersion.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_Membership_ChangePasswordQuestionAndAnswer.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_Membership_CreateUser.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_Membership_FindUsersByEmail.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_Membership_FindUsersByName.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_Membership_GetAllUsers.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_Membership_GetNumberOfUsersOnline.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_Membership_GetPassword.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_Membership_GetPasswordWithFormat.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_Membership_GetUserByEmail.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_Membership_GetUserByName.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_Membership_GetUserByUserId.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_Membership_ResetPassword.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_Membership_SetPassword.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_Membership_UnlockUser.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_Membership_UpdateUser.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_Membership_UpdateUserInfo.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_Paths_CreatePath.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_Personalization_GetApplicationId.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_PersonalizationAdministration_DeleteAllState.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_PersonalizationAdministration_FindState.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_PersonalizationAdministration_GetCountOfState.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_PersonalizationAdministration_ResetSharedState.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_PersonalizationAdministration_ResetUserState.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_PersonalizationAllUsers_GetPageSettings.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_PersonalizationAllUsers_ResetPageSettingS.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_PersonalizationAllUsers_SetPageSettings.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_PersonalizationPerUser_GetPageSettings.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_PersonalizationPerUser_ResetPageSettings.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_PersonalizationPerUser_SetPageSettings.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_Profile_DeleteInactiveProfiles.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_Profile_DeleteProfiles.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_Profile_GetNumberOfInactiveProfiles.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_Profile_GetProfiles.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_Profile_GetProperties.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_Profile_SetProperties.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_RegisterSchemaVersion.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_Roles_CreateRole.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_Roles_DeleteRole.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_Roles_GetAllRoles.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_Roles_RoleExists.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_Setup_RemoveAllRoleMembers.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_Setup_RestorePermissions.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_UnRegisterSchemaVersion.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_Users_CreateUser.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_Users_DeleteUser.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_UsersInRoles_AddUsersToRoles.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_UsersInRoles_FindUsersInRole.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_UsersInRoles_GetRolesForUser.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_UsersInRoles_GetUsersInRoles.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_UsersInRoles_IsUserInRole.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_UsersInRoles_RemoveUsersFromRoles.txt"))
            ExecuteSql("Kardex", GetSql("aspnet_WebEvent_LogEvent.txt"))
            ' From here the scripts are the application's own procedures, loaded the same way as
            ' the membership ones above.
            ExecuteSql("Kardex", GetSql("BuscarEmpleadoDNI.txt"))
            ExecuteSql("Kardex", GetSql("PA_BuscarCliente.txt"))
            ExecuteSql("Kardex", GetSql("PA_BuscarDetallePorIdPedido.txt"))
            ExecuteSql("Kardex", GetSql("PA_BuscarDetallePorIdVenta.txt"))
            ExecuteSql("Kardex", GetSql("PA_BuscarEmpleado.txt"))
            ExecuteSql("Kardex", GetSql("PA_BuscarEmpleadoporDni.txt"))
            ExecuteSql("Kardex", GetSql("PA_BuscarPedidoPorID.txt"))
            ExecuteSql("Kardex", GetSql("PA_BuscarPedidoPorProveedor.txt"))
            ExecuteSql("Kardex", GetSql("PA_BuscarPedidos.txt"))
            ExecuteSql("Kardex", GetSql("PA_BuscarProducto.txt"))
            ExecuteSql("Kardex", GetSql("PA_BuscarProveedor.txt"))
            ExecuteSql("Kardex", GetSql("PA_BuscarVentaPorCliente.txt"))
            ExecuteSql("Kardex", GetSql("PA_BuscarVentaPorID.txt"))
            ExecuteSql("Kardex", GetSql("PA_BuscarVentas.txt"))
            ExecuteSql("Kardex", GetSql("PA_DeleteCliente.txt"))
            ExecuteSql("Kardex", GetSql("PA_DeleteDetallePedido.txt"))
            ExecuteSql("Kardex", GetSql("PA_DeleteDetalleVenta.txt"))
            ExecuteSql("Kardex", GetSql("PA_DeleteProducto.txt"))
            ExecuteSql("Kardex", GetSql("PA_DeleteProveedor.txt"))
            ExecuteSql("Kardex", GetSql("PA_registrarCliente.txt"))
            ExecuteSql("Kardex", GetSql("PA_registrarDetallePedido.txt"))
            ExecuteSql("Kardex", GetSql("PA_registrarDetalleVenta.txt"))
            ExecuteSql("Kardex", GetSql("PA_registrarEmpleado.txt"))
            ExecuteSql("Kardex", GetSql("PA_registrarPedido.txt"))
            ExecuteSql("Kardex", GetSql("PA_registrarProducto.txt"))
            ExecuteSql("Kardex", GetSql("PA_registrarProveedor.txt"))
            ExecuteSql("Kardex", GetSql("PA_registrarVenta.txt"))
            ' View scripts run last, after all table and procedure scripts have been applied.
            ExecuteSql("Kardex", GetSql("vw_aspnet_Applications.txt"))
            ExecuteSql("Kardex", GetSql("vw_aspnet_MembershipUsers.txt"))
            ExecuteSql("Kardex", GetSql("vw_aspnet_Profiles.txt"))
            ExecuteSql("Kardex", GetSql("vw_aspnet_Roles.txt"))
            ExecuteSql("Kardex", GetSql("vw_aspnet_Users.txt"))
            ExecuteSql("Kardex", GetSql("vw_aspnet_UsersInRoles.txt"))
            ExecuteSql("Kardex", GetSql("vw_aspnet_WebPartState_Paths.txt"))
            ExecuteSql("Kardex", GetSql("vw_aspnet_WebPartState_Shared.txt"))
            ExecuteSql("Kardex", GetSql("vw_aspnet_WebPartState_User.txt"))
        Catch ex As Exception
            ' Reports the failing step's message, then rethrows so the installer framework sees
            ' Install as failed.
            MsgBox("In exception handler: " + ex.Message)
            ' Let it bubble up.
            Throw ex
        Finally
        End Try
    End Sub

#End Region
    ''' <summary>
    ''' Called by the installer runtime during setup; stateSaver is handed to the base class, and
    ''' any exception propagating out marks the install as failed.
    ''' </summary>
    Public Overrides Sub Install(ByVal stateSaver As IDictionary)
        ' Base installation runs before the database work, so the database is only created once
        ' that step has succeeded.
        MyBase.Install(stateSaver)
        ' Context.Parameters reads "/dbname=..." from the installer arguments. A missing key
        ' yields Nothing, and so does a missing Context: Mono's installutil sets none.
        AddDBTable(Me.Context?.Parameters("dbname"))
    End Sub
End Class
