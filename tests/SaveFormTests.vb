Imports System.IO

''' <summary>Saving and clearing the requisition, and opening a saved one for edit.</summary>
Public Class SaveFormTests
    Private Const Form As String = "/src/BloodRequest.aspx?Pt_No=P0001&EditVal=&Cmodule=NS"

    ''' <summary>The form's header values as a nurse fills them, the dates as the picker writes them.</summary>
    Private Shared Function Filled() As Dictionary(Of String, String)
        ' Dates use day-first order with a 12-hour clock, so 01:15:00 PM must be stored as 13:15,
        ' and the two apostrophes check how quoted text is stored.
        Return New Dictionary(Of String, String) From {
            {"txtRequestedDT", "15/12/2026 09:30:00 AM"}, {"txtRequiredDT", "16/12/2026 01:15:00 PM"},
            {"DRPrequirementType", "E"}, {"DRPtypeRequest", "R"}, {"DRPBloodGroupTest", "I"}, {"chkConfirmBloodSample", "on"},
            {"chkTransfusionInfo", "on"}, {"txtTransfusionRemarks", "Two units, O'Neg"}, {"chkPregnancyHO", "on"},
            {"txtPregnancyHO", "G2P1"}, {"txtRemarks", "Urgent"}, {"txtDiagnosis", "PPH 'severe'"}, {"chkBornNo", "on"},
            {"txtHb", "6.1"}, {"chkPacked", "on"}, {"chkOthers", "on"}, {"txtRequiredOther", "Warmer"}, {"chkStillNo", "on"}}
    End Function

    ''' <summary>Opens the form, lists an RBC row, leaves an FFP entry typed in the footer and saves.</summary>
    Private Shared Function Save(ByVal client As FormClient) As String
        client.Get(Form)
        client.AddRow("RBC", "C01", "Washed", "T03", "2")
        Dim values = Filled()
        ' The fields of an unsubmitted footer entry are merged into the header values so one post
        ' carries both, with the two empty strings leaving the FFP middle columns blank.
        For Each pair In client.Footer("FFP", "C02", "", "", "3")
            values(pair.Key) = pair.Value
        Next
        client.PostBack("btnRegistration", values)
        ' Reads the requisition number passed to processPrinting in the response; if that call is
        ' absent the match fails, an empty string comes back, and the BR-number check rejects it.
        Return Regex.Match(client.Html, "processPrinting\('([^']*)'\)").Groups(1).Value
    End Function

    <Fact>
    Public Sub SaveStoresTheRequisitionForTheSignedInUserAndHospital()
        Dim client As New FormClient
        Dim number = Save(client)
        Assert.Contains("ShowSuccess();", client.Html)
        Assert.Matches("^BR\d{6}$", number)
        ' concat_ws skips NULLs, so the empty field after the first N means br_remarkreason holds
        ' an empty string, the apostrophe in the transfusion remarks is expected to be gone, and
        ' NURSE1 is expected as the signed-in user.
        Assert.Equal("P0001|BG1|IP26-0101|B301|RS1|DR01|Urgent|Y|Two units, ONeg|N||Y|G2P1|2026-12-15 09:30|2026-12-16 13:15|E|R|I|Y|NURSE1",
            FormClient.Scalar("SELECT concat_ws('|', br_ptno, br_bloodgroup, br_ipno, br_bedno, br_indication, br_requesteddoctor, " &
                "br_commonremarks, br_pretransfuse, br_remarkpretransfuse, br_reasonpretransfuse, br_remarkreason, br_pregho, " &
                "br_remarkspregho, to_char(br_requesteddt, 'YYYY-MM-DD HH24:MI'), to_char(br_requireddt, 'YYYY-MM-DD HH24:MI'), " &
                "br_emergency, br_requesttype, br_grouptestlab, br_samplecollected, br_user) FROM bloodrequest WHERE br_code = @c AND ho_code = 'H1'", "c", number))
        ' Here the diagnosis keeps its quotes doubled, and brc_freshfrozen stays N although an FFP
        ' row was saved, so these flags follow the posted checkboxes rather than the component
        ' rows.
        Assert.Equal("PPH ''severe''|N||6.1|N|N|Y|Y|N|N|Warmer||N",
            FormClient.Scalar("SELECT concat_ws('|', brc_diagnosis, brc_bloodborn, brc_bloodbornrem, brc_hb, brc_freshfrozen, brc_platelet, " &
                "brc_packedred, brc_required, brc_wholeblood, brc_cryoprecipitate, brc_reqothers, brc_hdnb, brc_stillbirth) " &
                "FROM bloodrequestclinical WHERE br_code = @c AND ho_code = 'H1'", "c", number))
        ' The footer FFP entry is saved as row 2 after the listed RBC row, and its missing type
        ' shows as '-' through coalesce.
        Assert.Equal("1 C01 T03 2;2 C02 - 3", FormClient.Scalar("SELECT string_agg(concat_ws(' ', brd_sortorder, bcm_code, " &
            "coalesce(bct_code, '-'), brd_pints), ';' ORDER BY brd_sortorder) FROM bloodrequestdetl WHERE br_code = @c", "c", number))
    End Sub

    <Fact>
    Public Sub SavingAgainAndSavingAnOpenedRequisitionUpdateIt()
        Dim client As New FormClient
        Dim number = Save(client)
        ' A third component is added before posting again, so the requisition ends with three
        ' detail rows.
        client.AddRow("Platelets", "C03", "", "", "1")
        client.PostBack("btnRegistration")
        Assert.Contains("processPrinting('" & number & "')", client.Html)
        ' Reopening by reqno and saving must update the same requisition rather than create
        ' another one.
        client.Get(Form & "&reqno=" & number)
        client.PostBack("btnRegistration", New Dictionary(Of String, String) From {{"txtRemarks", "Changed"}})
        Assert.Contains("processPrinting('" & number & "')", client.Html)
        ' With one header row the join count equals the detail row count, so 3 rather than 2 + 3 +
        ' 3 = 8 shows that saving again does not append the rows a second time.
        Assert.Equal("1|Changed|3", FormClient.Scalar("SELECT concat_ws('|', count(DISTINCT r.br_code), min(r.br_commonremarks), count(*)) " &
            "FROM bloodrequest r JOIN bloodrequestdetl d USING (br_code, ho_code) WHERE r.br_code = @c", "c", number))
    End Sub

    <Fact>
    Public Sub OpeningASavedRequisitionBringsItBackAsStored()
        ' Saves with one client and reopens with a fresh one, so nothing can come from the saving
        ' client's page state.
        Dim number = Save(New FormClient)
        Dim client As New FormClient
        client.Get(Form & "&reqno=" & number)
        For Each name In {"chkTransfusionInfo", "chkPregnancyHO", "chkConfirmBloodSample", "chkBornNo", "chkPacked", "chkOthers", "chkStillNo"}
            Assert.True(client.Checked(name), name)
        Next
        For Each name In {"chkTransfusionReaction", "chkBornYes", "chkWhole", "chkFresh", "chkPlatelet", "chkCryoprecipitate", "chkStillYes"}
            Assert.False(client.Checked(name), name)
        Next
        Dim expected As New Dictionary(Of String, String) From {
            {"txtTransfusionRemarks", "Two units, ONeg"}, {"txtPregnancyHO", "G2P1"}, {"txtRemarks", "Urgent"},
            {"txtRequestedDT", "15/12/2026 09:30:00"}, {"txtRequiredDT", "16/12/2026 01:15:00"},
            {"DRPrequirementType", "E"}, {"DRPtypeRequest", "R"}, {"DRPBloodGroupTest", "I"}, {"txtDiagnosis", "PPH ''severe''"},
            {"txtHb", "6.1"}, {"txtRequiredOther", "Warmer"}, {"txtIndication", "Post partum haemorrhage"}, {"hidIndication", "RS1"},
            {"txtDoctor", "Dr. Meera Nair(Obstetrics)"}, {"hidDoctor", "DR01"}, {"hdneditcode", number}}
        For Each pair In expected
            Assert.StartsWith(pair.Value, client.Value(pair.Key))
        Next
        Assert.Contains("background-color:Yellow", client.Html)
        ' Each row reads as sort order, component, middle column and pints, and the FFP entry has
        ' nothing in the middle column.
        Assert.Equal({"1:RBC|Washed|2", "2:FFP||3"}, client.Rows())

        ' Same patient and requisition number, but a client for hospital H2, for which neither the
        ' rows nor the header dates load.
        Dim otherHospital As New FormClient("H2")
        otherHospital.Get(Form & "&reqno=" & number)
        Assert.Empty(otherHospital.Rows())
        Assert.Equal("", otherHospital.Value("txtRequestedDT"))
        ' Saving it there is refused by the data layer, which logs why.
        otherHospital.AddRow("FFP", "C02", "", "", "1")
        otherHospital.PostBack("btnRegistration", Filled())
        Assert.Contains("ShowError('Warning','Sorry, Unable to save...Something went wrong ');", otherHospital.Html)
        ' Walks four levels up from the test output folder to the logs folder, whose file name
        ' carries today's date as yyyyMMdd.
        Dim log = Path.Combine(AppContext.BaseDirectory, "..", "..", "..", "..", "logs", "App_" & Date.Now.ToString("yyyyMMdd") & ".log")
        Assert.Contains("Blood request " & number & " of hospital H2 not found", File.ReadAllText(log))
    End Sub

    <Fact>
    Public Sub EachMandatoryCheckRefusesWithItsOwnWarning()
        Dim client As New FormClient
        ' Counts all requisitions before the loop, and the final assertion proves that no refused
        ' save wrote a header row.
        Dim before = FormClient.Scalar("SELECT count(*) FROM bloodrequest")
        Dim checks = {("txtIndication", "", "Please enter Indication for bleeding"), ("txtDoctor", "", "Please enter requested Doctor"),
            ("txtRequestedDT", "", "Requested Date & Time cannot be blank"), ("txtRequiredDT", "", "Required Date & Time cannot be blank"),
            ("DRPrequirementType", "0", "Please enter requirement Type"), ("DRPtypeRequest", "0", "Please enter requisition Type"),
            ("DRPBloodGroupTest", "0", "ABO/Rh Test Is Not Specified"), ("", "", "Cannot be proceed since Components not included")}
        For Each check In checks
            client.Get(Form)
            ' Every case but the last lists a component so that only the blanked field fails,
            ' while the last, with no field name, posts a full header and no component.
            If check.Item1 <> "" Then client.AddRow("FFP", "C02", "", "", "1")
            Dim values = Filled()
            If check.Item1 <> "" Then values(check.Item1) = check.Item2
            client.PostBack("btnRegistration", values)
            ' Exactly one warning is expected per post, so each check must be able to fail on its
            ' own.
            Assert.Equal({check.Item3}, client.Warnings())
        Next
        Assert.Equal(before, FormClient.Scalar("SELECT count(*) FROM bloodrequest"))
    End Sub

    <Fact>
    Public Sub ClearResetsTheEntriesAndReloadsThePatient()
        Dim client As New FormClient
        client.Get(Form)
        Dim values = Filled()
        ' Indication is blanked before clearing to show that it is refilled from the patient, not
        ' kept from the post.
        values("txtIndication") = ""
        client.PostBack("btnRegClear", values)
        For Each name In {"chkTransfusionInfo", "chkPregnancyHO", "chkConfirmBloodSample"}
            Assert.False(client.Checked(name), name)
        Next
        For Each name In {"txtTransfusionRemarks", "txtPregnancyHO", "txtRemarks"}
            Assert.Equal("", client.Value(name))
        Next
        For Each name In {"DRPrequirementType", "DRPtypeRequest", "DRPBloodGroupTest"}
            ' Clearing puts each drop-down back on 0, the value the mandatory checks treat as not
            ' chosen.
            Assert.Equal("0", client.Value(name))
        Next
        Assert.Equal("Post partum haemorrhage", client.Value("txtIndication"))
        Assert.Equal("Anita Thomas", client.Value("txtPatientName"))
    End Sub
End Class
