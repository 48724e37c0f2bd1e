Imports Cylaza.Mediware.CAS.Domain
Imports Npgsql

Namespace Cylaza.Mediware.CAS.Core
    Public Class BloodBankBLL
        ''' <summary>The header and clinical details of a saved request of the given hospital.</summary>
        Public Function GetBloodrequestforEdit(ByVal RequestNo As String, ByVal HoCode As String) As DataTable
            ' The USING joins merge br_code and ho_code into single columns. The LEFT JOINs keep a
            ' request that has no clinical row, reason, doctor or department, with NULLs in those
            ' columns. The hospital code is part of the filter, so a request number of another
            ' hospital gives an empty table.
            Return DataAccess.GetTable("SELECT *, d.do_name AS docname, dp.dpc_desc AS docspeciality " &
                "FROM bloodrequest r LEFT JOIN bloodrequestclinical c USING (br_code, ho_code) " &
                "LEFT JOIN reason rs ON rs.rs_code = r.br_indication LEFT JOIN doctor d ON d.do_code = r.br_requesteddoctor " &
                "LEFT JOIN department dp USING (dpc_code) WHERE r.br_code = @code AND r.ho_code = @ho",
                "code", RequestNo, "ho", HoCode)
        End Function

        ''' <summary>The component rows of a saved request, in their sort order, as the form lists them.</summary>
        Public Function GetBloodRequestsDetl(ByVal RequestNo As String, ByVal HoCode As String) As DataTable
            ' The inner join to component drops a detail row whose component code has no match
            ' there. The LEFT JOIN to componenttype keeps rows without a type, with a NULL
            ' typename. slno is the stored sort order, not a count.
            Return DataAccess.GetTable("SELECT d.brd_sortorder AS slno, c.bcm_desc AS componentname, d.bcm_code AS componentcode, " &
                "t.bct_desc AS typename, d.bct_code AS typecode, d.brd_pints AS pints FROM bloodrequestdetl d " &
                "JOIN component c ON c.bcm_code = d.bcm_code LEFT JOIN componenttype t ON t.bct_code = d.bct_code " &
                "WHERE d.br_code = @code AND d.ho_code = @ho ORDER BY d.brd_sortorder", "code", RequestNo, "ho", HoCode)
        End Function

        ''' <summary>
        ''' Stores a requisition, its clinical details and component rows in one transaction. With
        ''' EditCode set, that request of the hospital is updated and its rows replaced; else a new
        ''' request number is made. EditVal is the form's edit flag and is not needed here. Returns
        ''' the request number, or "" when it could not be saved (the error is logged).
        ''' </summary>
        Public Function InsertBloodRequisition(ByVal Request As BloodBankBloodRequestDto, ByVal EditVal As String, ByVal HoCode As String, ByVal EditCode As String) As String
            ' Every failure ends in the Catch, which logs it and returns "". This includes the
            ' not-found exception thrown below. The Using blocks dispose the uncommitted
            ' transaction, so Npgsql rolls back any partial writes.
            Try
                ' The connection and transaction share one lifetime. Every Execute below is passed
                ' both, so the header, clinical and detail writes commit or roll back together.
                Using conn As NpgsqlConnection = DataAccess.Connect(), tx As NpgsqlTransaction = conn.BeginTransaction()
                    ' A blank or whitespace-only EditCode trims to "" and takes the new-request
                    ' path.
                    Dim code As String = Trim(EditCode)
                    ' One name/value array serves both the UPDATE and the INSERT. The Char fields
                    ' pass through DataAccess.AddParameters, which sends Char(0) as NULL and any
                    ' other character as one-letter text.
                    Dim header() As Object = {"ho", HoCode, "pt", Request.Patient, "bg", Request.BloodGroup, "ip", Request.IPNO,
                        "bed", Request.BedNo, "ind", Request.Indication, "doc", Request.RequestedDoctor, "rem", Request.commonremark,
                        "pre", Request.PreTransfuse, "prerem", Request.RemarkPreTransfuse, "rea", Request.ReasonPreTransfuse,
                        "rearem", Request.RemarkReason, "preg", Request.PregHO, "pregrem", Request.RemarksPregHO,
                        "reqdt", Request.RequestedDT, "requireddt", Request.RequiredDT, "emer", Request.Emergency,
                        "rtype", Request.RequestType, "lab", Request.GroupTestLab, "sample", Request.SampleCollected,
                        "usr", Request.User, "code", code}
                    ' Columns and Values are matched by position, 20 entries each. Adding or
                    ' reordering a field must change both strings, or values land in the wrong
                    ' columns.
                    Const Columns As String = "br_ptno, br_bloodgroup, br_ipno, br_bedno, br_indication, br_requesteddoctor, " &
                        "br_commonremarks, br_pretransfuse, br_remarkpretransfuse, br_reasonpretransfuse, br_remarkreason, br_pregho, " &
                        "br_remarkspregho, br_requesteddt, br_requireddt, br_emergency, br_requesttype, br_grouptestlab, br_samplecollected, br_user"
                    Const Values As String = "@pt, @bg, @ip, @bed, @ind, @doc, @rem, @pre, @prerem, @rea, @rearem, @preg, @pregrem, " &
                        "@reqdt, @requireddt, @emer, @rtype, @lab, @sample, @usr"
                    If code <> "" Then
                        ' RETURNING br_code makes ExecuteScalar give the code only when a row
                        ' matched. Nothing means no request with that code exists for this
                        ' hospital, and the throw sends the save to the Catch.
                        If DataAccess.Execute(conn, tx, "UPDATE bloodrequest SET (" & Columns & ") = (" & Values & ") " &
                                "WHERE br_code = @code AND ho_code = @ho RETURNING br_code", header) Is Nothing Then
                            Throw New ApplicationException("Blood request " & code & " of hospital " & HoCode & " not found")
                        End If
                        ' The old clinical and detail rows are deleted so the inserts below
                        ' replace them wholesale. Both paths can then share the same insert code.
                        DataAccess.Execute(conn, tx, "DELETE FROM bloodrequestclinical WHERE br_code = @code AND ho_code = @ho; " &
                            "DELETE FROM bloodrequestdetl WHERE br_code = @code AND ho_code = @ho", "code", code, "ho", HoCode)
                    Else
                        ' The number is built in the database: a sequence value of 42 becomes 'BR'
                        ' || '000042' = BR000042. RETURNING hands it back through ExecuteScalar
                        ' for the child rows and for the caller.
                        code = CStr(DataAccess.Execute(conn, tx, "INSERT INTO bloodrequest (br_code, ho_code, " & Columns & ") " &
                            "VALUES ('BR' || lpad(nextval('bloodrequest_seq')::text, 6, '0'), @ho, " & Values & ") RETURNING br_code", header))
                    End If
                    ' Exactly one clinical row per request. On the edit path the earlier DELETE
                    ' has cleared the old one, so this insert does not add a second.
                    DataAccess.Execute(conn, tx, "INSERT INTO bloodrequestclinical (br_code, ho_code, brc_diagnosis, brc_bloodborn, " &
                        "brc_bloodbornrem, brc_hb, brc_freshfrozen, brc_platelet, brc_packedred, brc_required, brc_wholeblood, " &
                        "brc_cryoprecipitate, brc_reqothers, brc_hdnb, brc_stillbirth) VALUES (@code, @ho, @diag, @born, @bornrem, " &
                        "@hb, @ffp, @plt, @prbc, @req, @whole, @cryo, @other, @hdnb, @still)",
                        "code", code, "ho", HoCode, "diag", Request.Diagnosis, "born", Request.Bloodborn,
                        "bornrem", Request.BloodbornRemarks, "hb", Request.HB, "ffp", Request.Freshfrozen, "plt", Request.Platelet,
                        "prbc", Request.Packedred, "req", Request.Required, "whole", Request.Wholeblood,
                        "cryo", Request.Cryoprecipitate, "other", Request.RequiredOther, "hdnb", Request.HDNB, "still", Request.StillBirth)
                    ' Each component becomes one detail row with the sort order it carries. An
                    ' empty list saves a request with no rows. A Nothing list throws here and the
                    ' save returns "".
                    For Each row As BloodBankBloodRequestDETAILSDto In Request.RequestedComponents
                        DataAccess.Execute(conn, tx, "INSERT INTO bloodrequestdetl (br_code, ho_code, brd_sortorder, bcm_code, bct_code, brd_pints) " &
                            "VALUES (@code, @ho, @sort, @comp, @type, @pints)", "code", code, "ho", HoCode, "sort", row.SortOrder,
                            "comp", row.Component, "type", row.Type, "pints", row.Pints)
                    Next
                    ' Commit runs only after every write has succeeded; an exception before it
                    ' leaves the transaction uncommitted.
                    tx.Commit()
                    Return code
                End Using
            Catch ex As Exception
                Dim objFun As New GenFunction
                ' Only the message and the exception are logged; the empty return value is the
                ' caller's only sign of failure.
                objFun.AddToLogFile("Method : " & System.Reflection.MethodInfo.GetCurrentMethod().Name & " , Exception: " & ex.Message, ex, "", "")
                Return ""
            End Try
        End Function

        ''' <summary>The blood components, for the form's look-up.</summary>
        Public Function GetBloodComponents() As DataTable
            ' Aliasing to code and name lets BloodLookup read row("name") and row("code") the same
            ' way for either list.
            Return DataAccess.GetTable("SELECT bcm_code AS code, bcm_desc AS name FROM component ORDER BY bcm_desc")
        End Function

        ''' <summary>The types of red blood cells, for the form's look-up.</summary>
        Public Function GetRBCTypes() As DataTable
            Return DataAccess.GetTable("SELECT bct_code AS code, bct_desc AS name FROM componenttype ORDER BY bct_desc")
        End Function

        ''' <summary>
        ''' The bags issued to the patient by the hospital, with the request and issue times; an empty
        ''' BagNo lists them all.
        ''' </summary>
        Public Function GetBagNumberListForReactionNotes(ByVal BagNo As String, ByVal PatientNo As String, ByVal HoCode As String) As DataTable
            ' "(@bag = '' OR …)" switches off the bag filter when BagNo is empty. A Nothing BagNo
            ' is sent as NULL, which makes both tests NULL and matches no row, so callers pass ""
            ' to list every bag. The patient is matched through the joined request, and results
            ' are ordered by issue time.
            Return DataAccess.GetTable("SELECT r.br_requesteddt, b.bbcm_timeofaction, b.bcsd_finalbagno FROM bagissue b " &
                "JOIN bloodrequest r ON r.br_code = b.br_code AND r.ho_code = b.ho_code " &
                "WHERE r.br_ptno = @pt AND b.ho_code = @ho AND (@bag = '' OR b.bcsd_finalbagno = @bag) ORDER BY b.bbcm_timeofaction",
                "bag", BagNo, "pt", PatientNo, "ho", HoCode)
        End Function
    End Class
End Namespace
