<%@ Page Title="Crear usuario" Language="C#" MasterPageFile="~/Site.Master" AutoEventWireup="true" CodeBehind="CrearUsuario.aspx.cs" Inherits="Presentacion.CrearUsuario" %>
<asp:Content ID="BodyContent" runat="server" ContentPlaceHolderID="MainContent">
    <h2>Crear usuario</h2>
    <asp:CreateUserWizard ID="CreateUserWizard1" runat="server" LoginCreatedUser="false" RequireEmail="false" OnCreatedUser="CreateUserWizard1_CreatedUser" ContinueDestinationPageUrl="~/ListarUsuarios.aspx">
        <WizardSteps>
            <asp:CreateUserWizardStep ID="CreateUserWizardStep1" runat="server">
                <ContentTemplate>
                    <p>DNI: <asp:TextBox ID="txtDni" runat="server" />
                        <asp:Button ID="btnBuscarByDNI" runat="server" Text="Buscar" OnClick="btnBuscarByDNI_Click" /></p>
                    <p>Empleado: <asp:TextBox ID="txtPersonal" runat="server" ReadOnly="true" />
                        <asp:HiddenField ID="hiCodEmpleado" runat="server" /></p>
                    <p>Usuario: <asp:TextBox ID="UserName" runat="server" /></p>
                    <p>Contraseña: <asp:TextBox ID="Password" runat="server" TextMode="Password" /></p>
                </ContentTemplate>
            </asp:CreateUserWizardStep>
            <asp:CompleteWizardStep ID="CompleteWizardStep1" runat="server" />
        </WizardSteps>
    </asp:CreateUserWizard>
    <p><asp:Button ID="btnBuscar" runat="server" Text="Ver usuario" OnClick="btnBuscar_Click" />
        <asp:Label ID="lblUserName" runat="server" /></p>
</asp:Content>
