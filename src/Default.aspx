<%@ Page AutoEventWireup="false" Inherits="ManageMaterialYield._Default" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Material yield</title></head>
<body>
    <form id="form1" runat="server">
        <a href="Preferences/ListYield.aspx">Material yield settings</a>
    </form>
</body>
</html>
