<%@ Page AutoEventWireup="false" CodeBehind="Login.aspx.vb" Inherits="Obsalia_Login" %>
<%-- Stand-in for the program's own sign-in page: signs in the name typed, with no password. --%>
<!DOCTYPE html>
<html>
<head><title>Sign in</title></head>
<body>
    <form method="post">
        <input name="UserName" /> <button type="submit">Sign in</button>
    </form>
</body>
</html>
