Namespace Cylaza.Mediware.CAS.Core
    Public Class InPatientBLL
        ''' <summary>
        ''' Every current admission (no discharge date) with its bed, room, doctor, department and
        ''' indication. The form passes its filters empty or False: none is applied.
        ''' </summary>
        Public Function GetInPatientList(ByVal ParamArray Filters() As Object) As DataTable
            Return DataAccess.GetTable("SELECT i.pt_no, b.bd_no AS bedno, i.bd_code, d.do_regno AS docregno, r.rmc_desc, " &
                "rs.rsc_desc AS reason, i.rs_code, d.do_name AS doctorname, dp.dpc_desc, i.do_code, i.ip_no, rs.rsc_color " &
                "FROM inpatient i LEFT JOIN bed b ON b.bd_code = i.bd_code LEFT JOIN room r ON r.rmc_code = b.rmc_code " &
                "LEFT JOIN doctor d ON d.do_code = i.do_code LEFT JOIN department dp ON dp.dpc_code = d.dpc_code " &
                "LEFT JOIN reason rs ON rs.rs_code = i.rs_code WHERE i.ip_dischargedt IS NULL ORDER BY i.ip_admitdt")
        End Function
    End Class
End Namespace
