<%@ Page AutoEventWireup="false" CodeBehind="IP-Dashboard.aspx.vb" Inherits="IP_IPDashboard" %>
<!DOCTYPE html>
<html>
<head>
    <title>In-patient dashboard</title>
</head>
<body>
    <form id="form1" runat="server">
        <asp:DropDownList ID="DdlHospital" runat="server" />
        <asp:DropDownList ID="DdlCounter" runat="server" />
        <input type="hidden" id="hdhocod" runat="server" />
        <input type="hidden" id="hdcounter" runat="server" />
        <input type="hidden" id="hdblcode" runat="server" />
        <input type="hidden" id="hdopdcode" runat="server" />
        <input type="hidden" id="hdoutletname" runat="server" />
        <h3>In-patients</h3>
        <select id="cmbIP" runat="server">
            <option value="Y">Year</option>
            <option value="M">Month</option>
            <option value="W">Week</option>
        </select>
        <h3>Bed occupancy</h3>
        <select id="cmbBOR" runat="server">
            <option value="Y">Year</option>
            <option value="M">Month</option>
            <option value="W">Week</option>
        </select>
    </form>
</body>
</html>
