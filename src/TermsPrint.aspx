<%@ Page AutoEventWireup="false" CodeBehind="TermsPrint.aspx.vb" Inherits="Obsalia_User_TermsPrint" %>
<!DOCTYPE html>
<html>
<head runat="server"><title></title></head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <asp:Label ID="lblInternetText" runat="server" />
    </form>
</body>
</html>
