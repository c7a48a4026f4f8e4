Namespace Cylaza.Mediware.CAS.Domain
    Public Class OPAdvanceBLL
        ''' <summary>
        ''' The hospitals that belong to HoCode.
        ''' </summary>
        Public Function GetHospital(ByVal HoCode As String) As DataTable
            Return FillTable("SELECT mh_code, mhc_desc FROM hospital WHERE ho_code = @p0 ORDER BY mhc_desc", HoCode)
        End Function
    End Class
End Namespace
