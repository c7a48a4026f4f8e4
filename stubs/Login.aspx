<%@ Page AutoEventWireup="false" Inherits="Login" %>
<%-- Stand-in for the hospital system's sign-in page: see Login.aspx.vb beside it. --%>
<!DOCTYPE html>
<html>
<body>
    <form method="post">Code: <input name="HoCode" /> <button>Sign in</button></form>
</body>
</html>
