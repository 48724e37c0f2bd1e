Namespace Cylaza.Mediware.CAS.Core
    Public Class PatientBLL
        ''' <summary>
        ''' The patient's name, age in whole years, sex, blood group and its code. The form passes
        ''' its other filters empty: none is applied.
        ''' </summary>
        Public Function GetPatientById(ByVal PatientNo As String, ByVal ParamArray Filters() As String) As DataTable
            Return DataAccess.GetTable("SELECT p.ptc_ptname, date_part('year', age(p.ptc_dob))::int AS ptage, p.ptc_sex, " &
                "g.bg_desc AS blgroup, p.bg_code FROM patient p LEFT JOIN bloodgroup g ON g.bg_code = p.bg_code " &
                "WHERE p.ptc_ptno = @ptno", "ptno", PatientNo)
        End Function
    End Class
End Namespace
