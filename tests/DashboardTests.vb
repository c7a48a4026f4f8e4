''' <summary>
''' Tests the dashboard through the site that start.sh serves: each test puts its own rows under its
''' own code, signs in under it with the stand-in and calls the page or its page methods.
''' </summary>
Public Class DashboardTests
    ''' <summary>
    ''' Read once per run, so every test's dates are set from the same day.
    ''' </summary>
    Private Shared ReadOnly Today As Date = Date.Today

    ''' <summary>Clears the code's rows of an earlier run, then puts in its hospitals code0, code1, ... with the beds given.</summary>
    Private Shared Sub NewCode(code As String, ParamArray beds() As Integer)
        ' Admissions are found through the hospital rows, so they are deleted while those rows
        ' still exist.
        FillTable("DELETE FROM admission WHERE mh_code IN (SELECT mh_code FROM hospital WHERE ho_code = @p0);" &
            "DELETE FROM hospital WHERE ho_code = @p0", code)
        For i = 0 To beds.Length - 1
            ' The hospital codes are the code plus its index, so NewCode("TBTR", 25, 15) gives
            ' TBTR0 with 25 beds and TBTR1 with 15.
            FillTable("INSERT INTO hospital VALUES (@p0, @p1, @p2, @p3)", code & i, "Hospital " & code & i, code, beds(i))
        Next
    End Sub

    ''' <summary>Puts in n admissions to the code's first hospital.</summary>
    Private Shared Sub Admit(code As String, category As String, admitted As Date, discharged As Date?, Optional n As Integer = 1)
        ' generate_series repeats the row n times. A Nothing discharge reaches FillTable as
        ' Nothing and is sent as DBNull, and the casts make both parameters dates.
        FillTable("INSERT INTO admission SELECT @p0, @p1, @p2::date, @p3::date FROM generate_series(1, @p4)", code & 0, category, admitted, discharged, n)
    End Sub

    ''' <summary>
    ''' The returned client keeps the session cookie of the sign-in, so later calls on it run under
    ''' that code.
    ''' </summary>
    Private Shared Function SignIn(code As String) As HttpClient
        Dim client As New HttpClient With {.BaseAddress = New Uri("http://127.0.0.1:8080/")}
        client.GetAsync("Login.aspx?HoCode=" & code).Result.EnsureSuccessStatusCode()
        Return client
    End Function

    Private Shared Function PageMethod(client As HttpClient, name As String, json As String) As String
        ' The JSON answer has one key, "d", which holds the page method's result as a string.
        Dim answer = client.PostAsync("IP-Dashboard.aspx/" & name, New StringContent(json, Text.Encoding.UTF8, "application/json")).Result
        Return New JavaScriptSerializer().Deserialize(Of Dictionary(Of String, String))(answer.Content.ReadAsStringAsync().Result)("d")
    End Function

    Private Shared Function ForPeriod(client As HttpClient, name As String, opdate As String) As String
        ' The period code is passed in as opdate, and the tests use "W", "M", "Y" and "".
        Return PageMethod(client, name, "{""paramData"":{""opdate"":""" & opdate & """}}")
    End Function

    <Fact>
    Public Sub Dashboard_ListsTheCodesHospitalsAfterSelect()
        ' TOPENX shares the prefix of TOPEN, so the match proves only TOPEN's own two hospitals
        ' are listed, in name order, right before </select>.
        NewCode("TOPENX", 1)
        NewCode("TOPEN", 1, 1)
        Dim page = SignIn("TOPEN").GetStringAsync("IP-Dashboard.aspx").Result
        Assert.Matches("<option value=""0"">--Select--</option>\s*<option value=""TOPEN0"">Hospital TOPEN0</option>\s*" &
                       "<option value=""TOPEN1"">Hospital TOPEN1</option>\s*</select>", page)
    End Sub

    <Fact>
    Public Sub Dashboard_WithoutSession_SendsToSignIn()
        ' A fresh client has no session, and it follows the redirect, so the final address is the
        ' sign-in page.
        Dim answer = New HttpClient().GetAsync("http://127.0.0.1:8080/IP-Dashboard.aspx").Result
        Assert.Equal("/Login.aspx", answer.RequestMessage.RequestUri.AbsolutePath)
    End Sub

    <Fact>
    Public Sub Patientcount_CountsAdmissionsInThePeriodByCategory()
        NewCode("TIP", 1)
        ' Both General admissions three days ago count in the week. The ICU one twenty days ago
        ' counts only in the year, and the one 400 days ago counts only with the empty period.
        Admit("TIP", "General", Today.AddDays(-3), Today.AddDays(-1))
        Admit("TIP", "General", Today.AddDays(-3), Nothing)
        Admit("TIP", "ICU", Today.AddDays(-20), Nothing)
        Admit("TIP", "ICU", Today.AddDays(-400), Today.AddDays(-390))
        Dim client = SignIn("TIP")
        Assert.Equal("<graph  pieSliceDepth='30'><set name='General'  value='2' toolText='General' showName='0' /></graph>",
                     ForPeriod(client, "Patientcount", "W"))
        Assert.Contains("<set name='ICU'  value='1' ", ForPeriod(client, "Patientcount", "Y"))
        Assert.Contains("<set name='ICU'  value='2' ", ForPeriod(client, "Patientcount", ""))
    End Sub

    <Fact>
    Public Sub Patientcount_PeriodWithoutAdmissions_IsEmpty()
        NewCode("TIPNONE", 1)
        Admit("TIPNONE", "General", Today.AddDays(-20), Nothing)
        ' The only admission lies outside the week, so the answer is an empty string rather than
        ' an empty graph.
        Assert.Equal("", ForPeriod(SignIn("TIPNONE"), "Patientcount", "W"))
    End Sub

    <Fact>
    Public Sub Bedoccupancychart_GivesAverageStayAndOccupancyOfThePeriod()
        NewCode("TBOR", 20)
        ' 30 stays of 2 days and 10 of 3 days give the LOS of 90.
        Admit("TBOR", "General", Today.AddDays(-10), Today.AddDays(-8), 30)
        Admit("TBOR", "General", Today.AddDays(-11), Today.AddDays(-8), 10)
        ' These five are admitted but not discharged, which gives 45 admissions against 40
        ' discharges.
        Admit("TBOR", "General", Today.AddDays(-1), Nothing, 5)
        ' This admission adds its 10 days and one discharge only to the year.
        Admit("TBOR", "General", Today.AddDays(-200), Today.AddDays(-190))
        ' LOS 90 over 40 discharges gives 2.25; 45 admitted * 2.25 days over 20 beds * 30 days gives 16.88%.
        Dim client = SignIn("TBOR")
        Dim chart = ForPeriod(client, "Bedoccupancychart", "M")
        Assert.Contains("caption='Average Length of Stay : 2.25,    Bed Occupancy Rate-16.88%'", chart)
        Assert.Contains("<dial value='16.88' ", chart)
        ' A year: LOS 100 over 41 gives 2.44; 46 * 2.44 over 20 beds * 365 days gives 1.54%.
        Assert.Contains("Average Length of Stay : 2.44,    Bed Occupancy Rate-1.54%", ForPeriod(client, "Bedoccupancychart", "Y"))
        ' A week without discharges.
        Assert.Contains("Average Length of Stay : 0,    Bed Occupancy Rate-0%", ForPeriod(client, "Bedoccupancychart", "W"))
    End Sub

    <Fact>
    Public Sub LoadALOS_GivesAverageStayOfTheDischargedByYear()
        NewCode("TALOS", 1)
        ' 2020 has stays of 3 and 4 days over 2 discharges, giving 3.5. The December admission has
        ' no discharge and does not change the average.
        Admit("TALOS", "General", #3/1/2020#, #3/4/2020#)
        Admit("TALOS", "General", #5/1/2020#, #5/5/2020#)
        Admit("TALOS", "General", #12/30/2020#, Nothing)
        Admit("TALOS", "General", #1/1/2021#, #1/2/2021#)
        ' A year with admissions but no discharges shows 0.
        Admit("TALOS", "General", #1/1/2022#, Nothing)
        Assert.EndsWith("><set name='2020'  value='3.5' toolText='2020' showName='0' />" &
                        "<set name='2021'  value='1' toolText='2021' showName='0' />" &
                        "<set name='2022'  value='0' toolText='2022' showName='0' /></graph>",
                        PageMethod(SignIn("TALOS"), "LoadALOS", "{""Type"":"""",""CostCnt"":""""}"))
    End Sub

    <Fact>
    Public Sub LoadBTR_DividesAdmissionsOfAYearByAllTheCodesBeds()
        NewCode("TBTR", 25, 15)
        ' All 1200 admissions go to TBTR0, yet the beds of both hospitals count: 1200 over 40 beds
        ' gives 30.
        Admit("TBTR", "General", #6/1/2019#, #6/3/2019#, 1200)
        Assert.EndsWith("><set name='2019'  value='30' toolText='2019' showName='0' /></graph>",
                        PageMethod(SignIn("TBTR"), "LoadBTR", "{""Type"":"""",""CostCnt"":""""}"))
    End Sub
End Class
