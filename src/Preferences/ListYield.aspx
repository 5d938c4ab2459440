<%@ Page AutoEventWireup="false" Inherits="ManageMaterialYield.ListYield" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Material yield</title></head>
<body>
    <form id="form1" runat="server">
        <h1><asp:Label ID="lh" runat="server" Text="Material yield settings" /></h1>
        <p><a href="AddYield.aspx">Add a setting</a></p>
        <table border="1">
            <tr><th>No.</th><th>Code</th><th>Name</th><th>Yield</th><th>Receive</th><th>Unit</th><th>Edit</th><th>Delete</th></tr>
            <asp:Label ID="lbResultText" runat="server" />
        </table>
    </form>
</body>
</html>
