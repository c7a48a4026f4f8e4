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
        <div id="ipChart"></div>
        <h3>Bed occupancy</h3>
        <select id="cmbBOR" runat="server">
            <option value="Y">Year</option>
            <option value="M">Month</option>
            <option value="W">Week</option>
        </select>
        <div id="borChart"></div>
        <h3>Average length of stay by year</h3>
        <div id="alosChart"></div>
        <h3>Bed turnover ratio by year</h3>
        <div id="btrChart"></div>
    </form>
    <script src="node_modules/fusioncharts/fusioncharts.js"></script>
    <script src="node_modules/fusioncharts/fusioncharts.charts.js"></script>
    <script src="node_modules/fusioncharts/fusioncharts.widgets.js"></script>
    <script src="node_modules/fusioncharts/themes/fusioncharts.theme.fint.js"></script>
    <script>
        var charts = {};
        // Posts to a page method and draws the chart XML it answers in place of the chart drawn there before.
        function draw(method, data, type, place) {
            fetch('IP-Dashboard.aspx/' + method, { method: 'POST', headers: { 'Content-Type': 'application/json' }, body: JSON.stringify(data) })
                .then(function (r) { return r.json(); })
                .then(function (r) {
                    if (charts[place]) charts[place].dispose();
                    charts[place] = null;
                    if (r.d) (charts[place] = new FusionCharts({ type: type, renderAt: place, width: '500', height: '300', dataFormat: 'xml', dataSource: r.d })).render();
                });
        }
        function drawIP() { draw('Patientcount', { paramData: { opdate: cmbIP.value } }, 'pie3d', 'ipChart'); }
        function drawBOR() { draw('Bedoccupancychart', { paramData: { opdate: cmbBOR.value } }, 'angulargauge', 'borChart'); }
        cmbIP.onchange = drawIP;
        cmbBOR.onchange = drawBOR;
        drawIP();
        drawBOR();
        draw('LoadALOS', { Type: '', CostCnt: '' }, 'column2d', 'alosChart');
        draw('LoadBTR', { Type: '', CostCnt: '' }, 'column2d', 'btrChart');
    </script>
</body>
</html>
