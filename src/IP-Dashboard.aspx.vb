' Serves an inpatient dashboard page whose charts are filled from page web methods that return XML
' chart markup as strings. Page_Load binds the hospital dropdown on the first request. Each Shared
' web method reads the hospital code from the session, asks IPDashboardBLL for a DataTable and
' turns the rows into graph or chart elements. Patientcount and Bedoccupancychart share the same
' period selection from the opdate key. LoadALOS and LoadBTR share the per-year table from
' GetALOS. The session value HoCode is the only state that the page and the web methods share.
Imports Cylaza.Mediware.CAS.Domain
Imports System.Web.Services
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class IP_IPDashboard
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
    ''' <summary>
    ''' This is created for each page instance, so only the instance handlers can use it; the Shared
    ''' web methods cannot reach it.
    ''' </summary>
    Dim objGenFun As New GenFunction
    ''' <summary>
    ''' On the first request the session is checked before the hospital list is bound from the
    ''' session hospital code; postbacks skip the binding.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            objGenFun.CheckSession()
            LoadHospital(Session("HoCode"))
        End If
        ' This check runs on every request, so a first request checks the session twice.
        objGenFun.CheckSession()
    End Sub
    ''' <summary>
    ''' This returns one set element per row, named by IPDEFIN and sized by IPCOUNT, or an empty
    ''' string when the table is missing or has no rows. As a Shared page method it has no page
    ''' instance, so it reads HoCode through HttpContext.Current.
    ''' </summary>
    <WebMethod()>
    Public Shared Function Patientcount(ByVal paramData As Dictionary(Of String, String)) As String
        Dim objIPBLL As New IPDashboardBLL()
        Dim dt As New DataTable
        Dim sbChartData As New System.Text.StringBuilder()
        Dim fromdate As Date
        Dim todate As Date
        ' Y, M and W reach back 365, 30 and 7 days from today. An empty or other value leaves
        ' fromdate at the default Date, 1 January of year 1, and that date is passed on.
        If paramData("opdate") <> "" Then
            If paramData("opdate") = "Y" Then
                fromdate = Date.Today.AddDays(-365)
            ElseIf paramData("opdate") = "M" Then
                fromdate = Date.Today.AddDays(-30)
            ElseIf paramData("opdate") = "W" Then
                fromdate = Date.Today.AddDays(-7)
            End If
        End If

        todate = Date.Today

        dt = objIPBLL.GetPatientList(System.Web.HttpContext.Current.Session("HoCode"), fromdate, todate)
        If Not IsNothing(dt) Then
            If dt.Rows.Count > 0 Then
                sbChartData.Append("<graph  pieSliceDepth='30'>")
                For Each dr As DataRow In dt.Rows
                    ' Both attributes take trimmed text, so a row with IPDEFIN "General " and
                    ' IPCOUNT 12 gives name='General' value='12'.
                    sbChartData.Append("<set name='" + dr("IPDEFIN").ToString().Trim() + "'  value='" + dr("IPCOUNT").ToString().Trim() + "' toolText='" + dr("IPDEFIN").ToString().Trim() + "' showName='0' />")
                Next
                sbChartData.Append("</graph>")
            End If
        End If
        Return sbChartData.ToString()

    End Function
    ''' <summary>
    ''' This builds a gauge whose caption shows the average stay and occupancy rate for the period,
    ''' and whose single dial points at that rate. It reads the first row of the returned table
    ''' directly.
    ''' </summary>
    <WebMethod()>
    Public Shared Function Bedoccupancychart(ByVal paramData As Dictionary(Of String, String)) As String
        Dim objIPBLL As New IPDashboardBLL()
        Dim dt As New DataTable
        Dim sbChartData As New System.Text.StringBuilder()

        Dim fromdate As Date
        Dim todate As Date
        ' These are the same period rules as in Patientcount. Since todate is always today, the
        ' day count below is 365, 30 or 7 for Y, M or W.
        If paramData("opdate") <> "" Then
            If paramData("opdate") = "Y" Then
                fromdate = Date.Today.AddDays(-365)
            ElseIf paramData("opdate") = "M" Then
                fromdate = Date.Today.AddDays(-30)
            ElseIf paramData("opdate") = "W" Then
                fromdate = Date.Today.AddDays(-7)
            End If
        End If

        todate = Date.Today

        dt = objIPBLL.GetBOR(System.Web.HttpContext.Current.Session("HoCode"), fromdate, todate)
        Dim alospatient As Decimal
        Dim totalbed As Decimal
        Dim bor As Decimal
        Dim occupiedbed As Decimal
        ' Only the first row is read; with no discharges in the period the average stays 0. For
        ' example, LOS 90 and DISCHARGECOUNT 40 give 2.25.
        If Convert.ToInt32(dt.Rows(0)("DISCHARGECOUNT").ToString()) > 0 Then
            alospatient = Math.Round(dt.Rows(0)("LOS").ToString() / Convert.ToInt32(dt.Rows(0)("DISCHARGECOUNT").ToString()), 2)
        End If
        ' The average keeps its fraction. With ADMITTEDCOUNT 45, this gives 101.25 occupied bed-days.
        occupiedbed = Math.Round(Convert.ToInt32(dt.Rows(0)("ADMITTEDCOUNT").ToString()) * alospatient, 2)
        ' Capacity is the beds times the days of the period that opdate selects. For example, 20
        ' beds over the 30 days of M give 600.
        totalbed = Convert.ToInt32(dt.Rows(0)("TOTBED").ToString()) * (todate - fromdate).Days

        ' This is the occupancy percentage. For example, 101.25 / 600 * 100 = 16.875, shown as 16.88.
        bor = Math.Round(occupiedbed / totalbed * 100, 2)

        ' The caption numbers come from Decimal.ToString, which uses the current culture, so the
        ' decimal separator follows the server culture.
        sbChartData.Append("<chart caption='Average Length of Stay : " + alospatient.ToString() + ",    Bed Occupancy Rate-" + bor.ToString() + "%'  lowerlimit='0' showValue='1' upperlimit='100' valuebelowpivot='1' lowerlimitdisplay='Low' upperlimitdisplay='High' numbersuffix='%' theme='fint'>")
        sbChartData.Append("<colorrange>")
        ' Three bands split the 0 to 100 scale at 30 and 70, so a rate of 16.88 falls in the first
        ' band.
        sbChartData.Append("<color minvalue='0' maxvalue='30' code='6baa01' />")
        sbChartData.Append("<color minvalue='30' maxvalue='70' code='f8bd19'/>")
        sbChartData.Append("<color minvalue='70' maxvalue='100' code='e44a00' />")
        sbChartData.Append("</colorrange>")
        sbChartData.Append("<dials>")
        ' The dial uses the same rounded bor as the caption, so both show the same figure.
        sbChartData.Append("<dial value='" + bor.ToString + "'   rearExtension='15' basewidth='8'/>")
        sbChartData.Append("</dials>")
        sbChartData.Append("</chart>")
        Return sbChartData.ToString()

    End Function
    ''' <summary>
    ''' This returns one point per GetALOS row, labelled by adate, whose value is the total stay
    ''' divided by the discharges.
    ''' </summary>
    <WebMethod()>
    Public Shared Function LoadALOS(Type As String, CostCnt As String) As String
        Dim dt As DataTable = New DataTable()
        Dim sbChartData As New System.Text.StringBuilder()
        Dim objIPBLL As New IPDashboardBLL
        ' Only the session hospital code is passed, so no period filter applies to this chart.
        dt = objIPBLL.GetALOS(System.Web.HttpContext.Current.Session("HoCode"))
        If Not IsNothing(dt) Then
            If dt.Rows.Count > 0 Then
                Dim alos As Decimal
                sbChartData.Append("<graph xAxisName='Year' yAxisName='Average Length of Stay (Days)' thousandSeparatorPosition='4' pieSliceDepth='30' formatNumber='0' formatNumberScale='0'  sFormatNumber='0'  sFormatNumberScale='0' >")
                For Each dr As DataRow In dt.Rows
                    ' Dividing two integers with "/" gives a Double, so fractions are kept before
                    ' rounding. For example, 7 / 2 = 3.5.
                    ' A year with no discharges yet gives 0.
                    alos = 0
                    If Convert.ToInt32(dr("DISCHARGECOUNT").ToString.Trim()) > 0 Then
                        alos = Math.Round(Convert.ToInt32(dr("LOS").ToString().Trim()) / Convert.ToInt32(dr("DISCHARGECOUNT").ToString.Trim()), 2)
                    End If
                    ' alos is joined with &, which turns the Decimal into text using the current
                    ' culture.
                    sbChartData.Append("<set name='" + dr("adate").ToString().Trim() + "'  value='" & alos & "' toolText='" + dr("adate").ToString().Trim() + "' showName='0' />")
                Next
                sbChartData.Append("</graph>")
            End If
        End If
        Return sbChartData.ToString()

    End Function
    ''' <summary>
    ''' This reuses the GetALOS rows for admissions per year and divides each row by a single bed
    ''' total from a second query.
    ''' </summary>
    <WebMethod()>
    Public Shared Function LoadBTR(Type As String, CostCnt As String) As String
        Dim dt As DataTable = New DataTable()
        Dim dttotbed As DataTable = New DataTable()
        Dim sbChartData As New System.Text.StringBuilder()
        Dim objIPBLL As New IPDashboardBLL
        dt = objIPBLL.GetALOS(System.Web.HttpContext.Current.Session("HoCode"))
        ' Only the first row's totbed is read, and that one value is used for every year.
        dttotbed = objIPBLL.totbed(System.Web.HttpContext.Current.Session("HoCode"))
        If Not IsNothing(dt) Then
            If dt.Rows.Count > 0 Then
                Dim btr As Decimal
                sbChartData.Append("<graph xAxisName='Year' yAxisName='Bed TurnOver Ratio' thousandSeparatorPosition='4' pieSliceDepth='30' formatNumber='0' formatNumberScale='0'  sFormatNumber='0'  sFormatNumberScale='0' >")
                For Each dr As DataRow In dt.Rows
                    ' This gives admissions per bed, rounded to 2 places; for example, 130
                    ' admissions over 40 beds gives 3.25.
                    btr = Math.Round(Convert.ToInt32(dr("admittedcount").ToString().Trim()) / Convert.ToInt32(dttotbed.Rows(0).Item("totbed")), 2)
                    sbChartData.Append("<set name='" + dr("adate").ToString().Trim() + "'  value='" & btr & "' toolText='" + dr("adate").ToString().Trim() + "' showName='0' />")
                Next
                sbChartData.Append("</graph>")
            End If
        End If
        Return sbChartData.ToString()

    End Function
    ''' <summary>
    ''' The dropdown is bound with MHC_DESC as the shown text and MH_CODE as the value, for the
    ''' given hospital code.
    ''' </summary>
    Private Sub LoadHospital(Hocode As String)
        Dim ObjOpBLL As New OPAdvanceBLL()
        Dim dthos As New DataTable()

        dthos = ObjOpBLL.GetHospital(Hocode)
        DdlHospital.DataSource = dthos
        DdlHospital.DataTextField = "MHC_DESC"
        DdlHospital.DataValueField = "MH_CODE"
        DdlHospital.DataBind()

        ' The placeholder is inserted after DataBind because binding replaces the item list; its
        ' value 0 marks that nothing is selected.
        DdlHospital.Items.Insert(0, New System.Web.UI.WebControls.ListItem("--Select--", "0"))
    End Sub

End Class
