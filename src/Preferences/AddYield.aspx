<%@ Page AutoEventWireup="false" Inherits="ManageMaterialYield.AddYield" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Material yield</title></head>
<body>
    <form id="form1" runat="server">
        <h1><asp:Label ID="lh" runat="server" Text="Material yield setting" /></h1>
        <p>Group: <asp:DropDownList ID="ddlmaterialgroup" runat="server" AutoPostBack="true" /></p>
        <p>Department: <asp:DropDownList ID="ddlmaterialdept" runat="server" AutoPostBack="true" /></p>
        <p>Material: <asp:DropDownList ID="ddlMaterial" runat="server" AutoPostBack="true" /></p>
        <p>Yield: <asp:TextBox ID="txtYieldQty" runat="server" /> <asp:Label ID="lbYieldValidate" runat="server" ForeColor="Red" /></p>
        <p>Receive: <asp:TextBox ID="txtReceiveQty" runat="server" /> <asp:Label ID="lbReceiveValidate" runat="server" ForeColor="Red" /></p>
        <p>Unit: <asp:DropDownList ID="ddlUnitName" runat="server" /></p>
        <p>
            <asp:Button ID="btnSave" runat="server" Text="Save" />
            <asp:Button ID="btnUpdate" runat="server" Text="Update" Visible="false" />
            <asp:Button ID="btnCancel" runat="server" Text="Cancel" />
            <asp:Label ID="lbSaveResult" runat="server" ForeColor="Red" EnableViewState="false" />
        </p>
    </form>
</body>
</html>
