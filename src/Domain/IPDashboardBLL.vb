Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>
    ''' The in-patient figures of the hospitals that belong to HoCode (@p0); a period runs from
    ''' fromdate (@p1) to todate (@p2), both included.
    ''' </summary>
    Public Class IPDashboardBLL
        Private Const strAdmissions As String = " FROM admission a JOIN hospital h ON h.mh_code = a.mh_code WHERE h.ho_code = @p0"

        ''' <summary>Admissions in the period by in-patient category.</summary>
        Public Function GetPatientList(ByVal HoCode As String, ByVal fromdate As Date, ByVal todate As Date) As DataTable
            Return FillTable("SELECT a.category AS ipdefin, count(*) AS ipcount" & strAdmissions &
                " AND a.admit_date BETWEEN @p1 AND @p2 GROUP BY a.category ORDER BY a.category", HoCode, fromdate, todate)
        End Function

        ''' <summary>
        ''' One row: days stayed by the patients discharged in the period, their count, the admissions
        ''' in the period and the beds.
        ''' </summary>
        Public Function GetBOR(ByVal HoCode As String, ByVal fromdate As Date, ByVal todate As Date) As DataTable
            Return FillTable("SELECT sum(a.discharge_date - a.admit_date) FILTER (WHERE a.discharge_date BETWEEN @p1 AND @p2) AS los," &
                " count(*) FILTER (WHERE a.discharge_date BETWEEN @p1 AND @p2) AS dischargecount," &
                " count(*) FILTER (WHERE a.admit_date BETWEEN @p1 AND @p2) AS admittedcount," &
                " (SELECT sum(beds) FROM hospital WHERE ho_code = @p0) AS totbed" & strAdmissions, HoCode, fromdate, todate)
        End Function

        ''' <summary>A row a year of admission: days stayed by the discharged, discharges and admissions.</summary>
        Public Function GetALOS(ByVal HoCode As String) As DataTable
            Return FillTable("SELECT to_char(a.admit_date, 'YYYY') AS adate, sum(a.discharge_date - a.admit_date) AS los," &
                " count(a.discharge_date) AS dischargecount, count(*) AS admittedcount" & strAdmissions & " GROUP BY 1 ORDER BY 1", HoCode)
        End Function

        Public Function totbed(ByVal HoCode As String) As DataTable
            Return FillTable("SELECT sum(beds) AS totbed FROM hospital WHERE ho_code = @p0", HoCode)
        End Function
    End Class
End Namespace
