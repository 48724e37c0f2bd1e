' Runs the blood-request form: it loads a patient's details, admission and any saved request into
' the page, lets the user build a list of blood components and save the whole request. On the
' first load, Page_Load calls IntializeData, which fills the patient and ward fields and calls
' initializealldata when the query string has "reqno". The component list lives only in the
' repeater's controls; each ItemCommand rebuilds a DataTable from the repeater's hidden fields,
' changes it and binds it again. Client-side state, such as disabled remark boxes, the indication
' colour and the "NS" doctor fields, is resent with RunScript on every postback.
' btnRegistration_ServerClick validates the form, copies it into request DTOs and passes them to
' BloodBankBLL.InsertBloodRequisition.
Imports System
Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.Security
Imports System.Web.SessionState
Imports Cylaza.Mediware.CAS.Domain
Imports Cylaza.Mediware.CAS.Core

Partial Class BloodBank_BloodRequest
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Runs GenFunction.CheckSession on every request, but fills the form only on the first GET, so
    ''' postbacks keep the user's edits through view state.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim AppData As New GenFunction
        AppData.CheckSession()
        If Not Page.IsPostBack Then


            ' IntializeData reads Request("Cmodule") directly with a case-sensitive "NS" test, so
            ' it does not depend on the hidden field set on the next line.
            IntializeData()
            ' Stores the module trimmed and upper-cased for client script; server-side checks
            ' elsewhere still compare the raw query value to "NS".
            hidCmodule.Value = UCase(Trim(Request("Cmodule")))
            ' Uses InvariantCulture so the day/month/year pattern is written with '/' separators
            ' whatever the server culture is.
            hidCdate.Value = DateTime.Now.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
        End If

    End Sub
    ''' <summary>
    ''' Builds the initial form from the query string: "Pt_No" gives the patient, "TitleHide" hides
    ''' the close button, "reqno" loads a saved request and "EditVal" is kept for the save. clear()
    ''' also calls it, so it resets the repeater and session flag each time it runs.
    ''' </summary>
    Sub IntializeData()
        ' Binds an empty six-column table first, so the repeater renders its footer entry row with
        ' no items; initializealldata may replace this binding with saved rows.
        FillRepeater()
        Dim objPatientMan As New PatientBLL
        Dim objInPatient As New InPatientBLL

        Dim dt As New DataTable
        Dim dt2 As New DataTable

        Dim dv As DataView

        'Load Patient Name 
        txtpatientID.Value = Request("Pt_No")
        ' Only the patient ID filter is passed; the other four filters are empty strings. Only the
        ' first returned row is used.
        dt = objPatientMan.GetPatientById(txtpatientID.Value.Trim(), "", "", "", "")
        Call NSSetting()
        ' The close button is hidden only when TitleHide evaluates to exactly 1 through Val; a
        ' missing or non-numeric value gives 0 and leaves it visible.
        If Val(Request("TitleHide")) = 1 Then
            btnRegClose.Visible = False
            RunScript("$('#DivRightCloseButton, #DivRightCloseButton').hide();", True)
        End If
        ' When no patient row comes back, the demographic fields keep whatever they already held.
        If dt.Rows.Count > 0 Then
            txtPatientName.Value = CStr(dt.Rows(0).Item("PTC_PTNAME"))
            txtAge.Value = CStr(IIf(IsDBNull(dt.Rows(0).Item("PtAge")), "", dt.Rows(0).Item("PtAge")))
            If Not IsDBNull(dt.Rows(0).Item("PTC_SEX")) Then
                txtGender.Value = CStr(dt.Rows(0).Item("PTC_SEX"))
            Else
                txtGender.Value = ""
            End If

            If Not IsDBNull(dt.Rows(0).Item("BLGROUP")) Then
                txtBloodGroup.Value = CStr(dt.Rows(0).Item("BLGROUP"))
            End If
            If Not IsDBNull(dt.Rows(0).Item("BG_CODE")) Then
                hidBloodGroup.Value = CStr(dt.Rows(0).Item("BG_CODE"))
            End If

        End If

        ' Fetches the in-patient list with no server-side filtering and narrows it in memory to
        ' this patient through a DataView.
        dt2 = objInPatient.GetInPatientList("", "", False, Date.MinValue, False, "", "", "", False, "")
        dv = dt2.DefaultView()
        ' Doubles any apostrophe so an ID that contains one stays a single string literal inside
        ' the RowFilter expression. When several admissions match, only the first view row is
        ' used.
        dv.RowFilter = "pt_no='" & txtpatientID.Value.Trim().Replace("'", "''") & "'"
        If dv.Count > 0 Then
            txtWardorRoomNo.Value = CStr(dv.Item(0)("BedNo"))
            hidWardorRoomNo.Value = CStr(dv.Item(0)("bd_code"))
            ' The comparison is case-sensitive and uses the raw query value, so only "NS" exactly
            ' fills the doctor registration and room fields.
            If Request("Cmodule") = "NS" Then
                If Not IsDBNull(dv.Item(0)("DocRegNo")) Then
                    txtdocregno.Value = CStr(dv.Item(0)("DocRegNo"))
                Else
                    txtdocregno.Value = ""
                End If
                If Not IsDBNull(dv.Item(0)("RMC_DESC")) Then
                    txtRoom.Value = CStr(dv.Item(0)("RMC_DESC"))
                Else
                    txtRoom.Value = ""
                End If
            End If
            txtIndication.Value = CStr(dv.Item(0)("Reason"))
            hidIndication.Value = CStr(dv.Item(0)("rs_code"))
            ' Concatenates into the form "Dr. <name>,<department>". initializealldata later
            ' overwrites this with a title-cased "Dr. name(speciality)" for a saved request.
            txtDoctor.Value = "Dr. " + dv.Item(0)("DoctorName") + "," + dv.Item(0)("DPC_DESC")
            hidDoctor.Value = CStr(dv.Item(0)("do_Code"))
            hidIPno.Value = CStr(dv.Item(0)("IP_NO"))

            Dim indicationcolor As String

            ' The indication colour is applied on the client through the CssIndication class. The
            ' value is JavaScript-string-encoded because it is placed inside a quoted script
            ' literal.
            If Not IsDBNull(dv.Item(0)("Rsc_Color")) Then
                indicationcolor = CStr(dv.Item(0)("Rsc_Color"))
                RunScript("$('.CssIndication').attr('style', 'color: Navy; width: 90%;background-color:" + HttpUtility.JavaScriptStringEncode(indicationcolor) + "');", True)
            Else
                RunScript("$('.CssIndication').attr('style', 'color: Navy; width: 90%;');", True)
            End If
        End If

        ' A "reqno" in the query string switches the page to showing a saved request. Its value is
        ' kept in hdneditcode, which the save passes back to InsertBloodRequisition.
        If Not IsNothing(Request("reqno")) Then
            hdneditcode.Value = Request("reqno").ToString().Trim()
            initializealldata()
        End If

        ' A present but blank EditVal is treated the same as a missing one: hidEditval becomes
        ' empty, and the save then passes "" as the edit value.
        If Not IsNothing(Request("EditVal")) AndAlso Request("EditVal").ToString.Trim.Length > 0 Then
            hidEditval.Value = Request("EditVal").ToString.Trim
        Else
            hidEditval.Value = ""
        End If
        ' Resets the flag that the item-command and save handlers read with .ToString(). Those
        ' handlers only react when it equals "disabled".
        Session("statusBaseControl") = ""

        ' Shows the patient's transfusion history (bag list) for the same trimmed patient ID.
        Call LoadTransfusionHistory(txtpatientID.Value.Trim)


    End Sub

    ''' <summary>
    ''' Loads the saved request named by the "reqno" query value for the session's HoCode. It
    ''' overwrites the admission-derived fields from IntializeData with the stored header and binds
    ''' the stored component rows. Only the first header row is read.
    ''' </summary>
    Private Sub initializealldata()

        Dim objdetail As New BloodBankBLL
        Dim brc As New DataTable
        Dim bdt As New DataTable
        Dim Genfunction As New GenFunction

        ' Header and detail rows are fetched separately with the same request number and HoCode.
        brc = objdetail.GetBloodrequestforEdit(Request("reqno").ToString().Trim(), Trim(Session("HoCode")))
        bdt = objdetail.GetBloodRequestsDetl(Request("reqno").ToString().Trim(), Trim(Session("HoCode")))
        ' When the request has no detail rows, the empty table bound by FillRepeater stays in
        ' place.
        If bdt.Rows.Count > 0 Then
            rptItemSelection.DataSource = bdt
            rptItemSelection.DataBind()
        End If
        ' Flag columns hold "Y" for checked; any other non-null value unchecks the box.
        If (brc.Rows.Count > 0) Then
            'TransFusion and reaction
            If (brc.Rows(0)("BR_PreTransfuse") = "Y") Then
                chkTransfusionInfo.Checked = True

            Else
                chkTransfusionInfo.Checked = False

            End If
            txtTransfusionRemarks.Value = IIf(IsDBNull(brc.Rows(0)("BR_RemarkPreTransfuse")), "", brc.Rows(0)("BR_RemarkPreTransfuse"))

            'reaction
            If (brc.Rows(0)("BR_ReasonPreTransfuse") = "Y") Then
                chkTransfusionReaction.Checked = True

            Else
                chkTransfusionReaction.Checked = False

            End If
            txtReactionRemarks.Value = IIf(IsDBNull(brc.Rows(0)("BR_RemarkReason")), "", brc.Rows(0)("BR_RemarkReason"))

            '   PregnancyHO
            If (brc.Rows(0)("BR_PregHO") = "Y") Then
                chkPregnancyHO.Checked = True
            Else
                chkPregnancyHO.Checked = False
            End If
            txtPregnancyHO.Value = IIf(IsDBNull(brc.Rows(0)("BR_RemarksPregHO")), "", brc.Rows(0)("BR_RemarksPregHO"))
            ' A null date is passed on as "" to GetDateString. The output pattern puts the day
            ' first, which matches the en-GB parsing in btnRegistration_ServerClick on save.
            txtRequestedDT.Value = Genfunction.GetDateString(IIf(IsDBNull(brc.Rows(0)("BR_RequestedDT")), "", brc.Rows(0)("BR_RequestedDT")), "dd/MM/yyyy hh:mm:ss tt")
            txtRequiredDT.Value = Genfunction.GetDateString(IIf(IsDBNull(brc.Rows(0)("BR_RequiredDT")), "", brc.Rows(0)("BR_RequiredDT")), "dd/MM/yyyy hh:mm:ss tt")


            ' The stored code must match one of the dropdown's item values, or setting
            ' SelectedValue throws.
            DRPrequirementType.SelectedValue = CStr(brc.Rows(0)("BR_Emergency"))

            txtRemarks.Value = IIf(IsDBNull(brc.Rows(0)("BR_COMMONREMARKS")), "", brc.Rows(0)("BR_COMMONREMARKS"))
            DRPtypeRequest.SelectedValue = CStr(brc.Rows(0)("BR_RequestType"))
            If (brc.Rows(0)("BR_SampleCollected") = "Y") Then
                chkConfirmBloodSample.Checked = True
            Else
                chkConfirmBloodSample.Checked = False
            End If

            DRPBloodGroupTest.SelectedValue = CStr(brc.Rows(0)("BR_GroupTestLab"))
            ' The stored indication description and code replace those taken from the admission
            ' row. An empty colour still sends a script, with an empty background-color.
            txtIndication.Value = IIf(IsDBNull(brc.Rows(0)("RSC_DESC")), "", brc.Rows(0)("RSC_DESC"))
            hidIndication.Value = IIf(IsDBNull(brc.Rows(0)("BR_Indication")), "", brc.Rows(0)("BR_Indication"))
            Dim indicationcolor As String = IIf(IsDBNull(brc.Rows(0)("Rsc_Color")), "", brc.Rows(0)("Rsc_Color"))
            RunScript("$('.CssIndication').attr('style', 'color: Navy; width: 90%;background-color:" + HttpUtility.JavaScriptStringEncode(indicationcolor) + "');", True)

            ' ToTitleCase capitalises the first letter of each word but leaves all-uppercase words
            ' unchanged. The separator here is "(" rather than the "," used in IntializeData.
            txtDoctor.Value = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ToTitleCase("Dr. " + IIf(IsDBNull(brc.Rows(0)("DocName")), "", brc.Rows(0)("DocName")) + "(" + IIf(IsDBNull(brc.Rows(0)("DocSpeciality")), "", brc.Rows(0)("DocSpeciality")) + ")")
            hidDoctor.Value = IIf(IsDBNull(brc.Rows(0)("BR_RequestedDoctor")), "", brc.Rows(0)("BR_RequestedDoctor"))
            txtDiagnosis.Value = IIf(IsDBNull(brc.Rows(0)("brc_diagnosis")), "", brc.Rows(0)("brc_diagnosis"))
            ' The Yes and No boxes are set separately; any value other than "Y" or "N" leaves both
            ' unchecked. Only "Y" enables the remarks box.
            If brc.Rows(0)("brc_bloodborn").ToString = "Y" Then
                chkBornYes.Checked = True
                txtBornYes.Disabled = False

            ElseIf brc.Rows(0)("brc_bloodborn").ToString = "N" Then
                chkBornNo.Checked = True

            End If

            txtBornYes.Value = IIf(IsDBNull(brc.Rows(0)("brc_bloodbornrem")), "", brc.Rows(0)("brc_bloodbornrem"))
            txtHb.Value = IIf(IsDBNull(brc.Rows(0)("brc_hb")), "", brc.Rows(0)("brc_hb"))
            ' Only "Y" checks Others and enables its text box. The text itself is loaded below
            ' whatever the flag is.
            If brc.Rows(0)("brc_required").ToString = "Y" Then
                chkOthers.Checked = True
                txtRequiredOther.Disabled = False

            End If
            If brc.Rows(0)("BRC_Wholeblood").ToString = "Y" Then
                chkWhole.Checked = True
            End If
            If brc.Rows(0)("BRC_Packedred").ToString = "Y" Then
                chkPacked.Checked = True
            End If
            If brc.Rows(0)("BRC_Freshfrozen").ToString = "Y" Then
                chkFresh.Checked = True
            End If
            If brc.Rows(0)("BRC_Platelet").ToString = "Y" Then
                chkPlatelet.Checked = True
            End If
            If brc.Rows(0)("BRC_Cryoprecipitate").ToString = "Y" Then
                chkCryoprecipitate.Checked = True
            End If

            ' ToString turns a null into "" here, so no IsDBNull test is needed.
            txtRequiredOther.Value = brc.Rows(0)("BRC_ReqOthers").ToString()


            txtChildren.Value = IIf(IsDBNull(brc.Rows(0)("brc_hdnb")), "", brc.Rows(0)("brc_hdnb"))
            If brc.Rows(0)("brc_stillbirth").ToString = "Y" Then
                chkStillYes.Checked = True

            ElseIf brc.Rows(0)("brc_stillbirth").ToString = "N" Then
                chkStillNo.Checked = True

            End If

        End If
        ' Sends the client scripts that enable or disable the three remark boxes to match the
        ' checkboxes just set.
        Call resetCHKdisables()
    End Sub
    ''' <summary>
    ''' Binds a fresh empty table with the six columns the repeater rows use, which leaves only
    ''' header and footer rendered. An exception is logged and returns False; IntializeData ignores
    ''' the result.
    ''' </summary>
    Private Function FillRepeater() As Boolean
        Try
            Dim DTItemSelection As New DataTable

            DTItemSelection.Columns.Add("SLno")
            DTItemSelection.Columns.Add("ComponentName")
            DTItemSelection.Columns.Add("ComponentCode")
            DTItemSelection.Columns.Add("TypeName")
            DTItemSelection.Columns.Add("TypeCode")
            DTItemSelection.Columns.Add("Pints")
            rptItemSelection.DataSource = DTItemSelection
            rptItemSelection.DataBind()
            Return True

        Catch ex As Exception
            Dim ObjFun As New GenFunction
            ObjFun.AddToLogFile("Method : " & System.Reflection.MethodInfo.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl(), ex, "", "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Handles AddRow, DeleteRow, EditRow and ClearRows from the component repeater. The posted
    ''' list is rebuilt from each item's hidden fields, renumbered from 1 and bound again.
    ''' btnRegistration_ServerClick also calls it directly with a built AddRow event.
    ''' </summary>
    Protected Sub rptItemSelection_ItemCommand(ByVal source As Object, ByVal e As RepeaterCommandEventArgs) Handles rptItemSelection.ItemCommand
        Try
            ' These six values are captured before the repeater is rebuilt and written back
            ' afterwards. resetCHKdisables then resends the matching disabled states, which are
            ' set only by client script.
            Dim transfusionInfoChecked As Boolean = chkTransfusionInfo.Checked
            Dim transfusionReactionChecked As Boolean = chkTransfusionReaction.Checked
            Dim pregnancyHOChecked As Boolean = chkPregnancyHO.Checked

            Dim transfusionRemarks As String = txtTransfusionRemarks.Value
            Dim reactionRemarks As String = txtReactionRemarks.Value
            Dim pregnancyHORemarks As String = txtPregnancyHO.Value
            Dim DTitemselection As New DataTable
            Dim dr As DataRow
            Dim iCount As Integer = 0
            Dim EditBool As Boolean = False
            DTitemselection.Columns.Add("SLno")
            DTitemselection.Columns.Add("ComponentName")
            DTitemselection.Columns.Add("ComponentCode")
            DTitemselection.Columns.Add("TypeName")
            DTitemselection.Columns.Add("TypeCode")
            DTitemselection.Columns.Add("Pints")
            ViewState("Added") = ""

            ' Session("statusBaseControl") must be set; IntializeData sets it to "" on the first
            ' load. "disabled" means the patient fields are locked again after each postback.
            If Session("statusBaseControl").ToString() = "disabled" Then
                EditBool = True
            End If

            ' Any other command name matches no case and only reaches the NS check after the
            ' Select.
            Select Case e.CommandName
                Case "AddRow"
                    ' The repeater's last child control is taken as the footer entry row.
                    ' FindControl on it locates the entry text boxes and hidden fields.
                    With rptItemSelection.Controls(rptItemSelection.Controls.Count - 1).Controls(0)
                        If CType(.FindControl("txtComponentName"), TextBox).Text.Trim() = "" Then
                            RunScript("ShowError('Warning','Component name cannot be blank');", False)
                            RunScript("setDateTimesANDconfirmations();", True)
                            CType(.FindControl("txtComponentName"), TextBox).Focus()
                            Exit Sub
                        ElseIf CType(.FindControl("txtComponentName"), TextBox).Text.Trim().ToUpper() = "RBC" And CType(.FindControl("txtTypeName"), TextBox).Text = "" Then
                            RunScript("ShowError('Warning','Type cannot be blank if Component is RBC');", False)
                            ' The client IDs used here are the footer controls' rendered IDs under
                            ' the repeater.
                            RunScript("$('#rptItemSelection_txtTypeName').val('');$('#rptItemSelection_txtTypeName').addClass('Mandatory');$('#rptItemSelection_txtTypeName').removeAttr('disabled');", True)
                            RunScript("$('#rptItemSelection_txtTypeName').attr('placeholder', 'Type');$('#rptItemSelection_txtTypeName').css('color', 'black');", True)
                            RunScript("$('#rptItemSelection_txtTypeName').focus(); $('#rptItemSelection_txtTypeName').click();", True)
                            RunScript("setDateTimesANDconfirmations();", True)
                            CType(.FindControl("txtTypeName"), TextBox).Focus()

                            Exit Sub
                        ElseIf CType(.FindControl("txtPints"), TextBox).Text.Trim() = "" Then
                            RunScript("ShowError('Warning','No. of Pints cannot be blank');", False)
                            If CType(.FindControl("txtComponentName"), TextBox).Text.Trim().ToUpper() = "RBC" Then
                                RunScript("$('#rptItemSelection_txtTypeName').addClass('Mandatory');$('#rptItemSelection_txtTypeName').removeAttr('disabled');", True)
                                RunScript("$('#rptItemSelection_txtTypeName').attr('placeholder', 'Type');$('#rptItemSelection_txtTypeName').css('color', 'black');", True)
                            End If
                            RunScript("setDateTimesANDconfirmations();", True)
                            CType(.FindControl("txtPints"), TextBox).Focus()
                            Exit Sub
                        End If
                    End With
                    With rptItemSelection
                        DTitemselection.Clear()
                        Dim k As Integer
                        ' Rebuilds the list from the posted items' hidden fields, numbering SLno
                        ' 1..n in display order. This renumbering is also why EditRow's stored
                        ' SLno still points at the same row.
                        For k = 0 To rptItemSelection.Items.Count - 1
                            dr = DTitemselection.NewRow()
                            iCount += 1
                            dr("SLno") = iCount
                            dr("ComponentCode") = CType((.Items(k)).FindControl("hidComponentCode"), HtmlInputHidden).Value
                            dr("ComponentName") = CType((.Items(k)).FindControl("hidComponentName"), HtmlInputHidden).Value
                            dr("TypeCode") = CType((.Items(k)).FindControl("hidTypeCode"), HtmlInputHidden).Value
                            dr("TypeName") = CType((.Items(k)).FindControl("hidTypeName"), HtmlInputHidden).Value
                            dr("Pints") = CType((.Items(k)).FindControl("hidPints"), HtmlInputHidden).Value
                            DTitemselection.Rows.Add(dr)
                        Next
                    End With
                    With rptItemSelection.Controls(rptItemSelection.Controls.Count - 1).Controls(0)
                        ' Edit branch: hdnMode "E" plus a footer SLno that matches a rebuilt row
                        ' means dr is that existing row and is updated in place. For example, with
                        ' rows 1 "FFP" and 2 "RBC", editing 2 then adding changes row 2 and the
                        ' count stays 2.
                        If Not (DTitemselection.Select("SLno='" & CType(.FindControl("hidFootItemSlno"), HtmlInputHidden).Value & "'").Count = 0) And hdnMode.Value() = "E" Then
                            hdnMode.Value() = ""
                            dr = DTitemselection.Select("SLno='" & CType(.FindControl("hidFootItemSlno"), HtmlInputHidden).Value & "'").FirstOrDefault()
                        Else
                            ' Duplicate test for a new entry only. DataTable.Select compares
                            ' strings case-insensitively by default, so "rbc" counts as a
                            ' duplicate of "RBC".
                            If DTitemselection.Select("ComponentName='" & CType(.FindControl("txtComponentName"), TextBox).Text.Replace("'", "''") & "'").Count = 0 Then
                                dr = DTitemselection.NewRow()
                                iCount += 1
                                dr("SlNo") = iCount
                            Else
                                RunScript("ShowError('Warning','Component already added');", False)
                                CType(.FindControl("txtComponentName"), TextBox).Focus()
                                If CType(.FindControl("txtComponentName"), TextBox).Text.Trim().ToUpper() = "RBC" Then
                                    RunScript("$('#rptItemSelection_txtTypeName').addClass('Mandatory');$('#rptItemSelection_txtTypeName').removeAttr('disabled');", True)
                                    RunScript("$('#rptItemSelection_txtTypeName').attr('placeholder', 'Type');$('#rptItemSelection_txtTypeName').css('color', 'black');", True)
                                End If
                                RunScript("setDateTimesANDconfirmations();", True)
                                Exit Sub
                            End If
                        End If
                        ' Codes come from the footer's hidden "hideList" fields and names from the
                        ' visible text boxes. The names and codes are not checked against each
                        ' other here.
                        dr("ComponentCode") = CType(.FindControl("txtComponentNamehideList"), HtmlInputHidden).Value
                        dr("ComponentName") = CType(.FindControl("txtComponentName"), TextBox).Text
                        dr("TypeCode") = CType(.FindControl("txtTypeNamehideList"), HtmlInputHidden).Value
                        dr("TypeName") = CType(.FindControl("txtTypeName"), TextBox).Text
                        dr("Pints") = CType(.FindControl("txtPints"), TextBox).Text
                        ' In the edit branch dr is already in the table and now carries this name,
                        ' so the count is non-zero and it is not added twice. In the new branch
                        ' the earlier check guarantees a count of 0, so it is added.
                        If (DTitemselection.Select("ComponentName='" & CType(.FindControl("txtComponentName"), TextBox).Text.Replace("'", "''") & "'").Count = 0) Then
                            DTitemselection.Rows.Add(dr)
                        End If
                        ' After binding the rebuilt table the footer row is created afresh, so its
                        ' entry boxes render empty for the next component.
                        DTitemselection.AcceptChanges()
                        rptItemSelection.DataSource = DTitemselection
                        rptItemSelection.DataBind()
                        ViewState("Added") = "Y"
                        ' Focus is looked up in the footer after the rebind, because the earlier
                        ' footer controls were replaced.
                        rptItemSelection.Controls(rptItemSelection.Controls.Count - 1).Controls(0).FindControl("txtComponentName").Focus()
                        RunScript("setDateTimesANDconfirmations();", True)
                        chkTransfusionInfo.Checked = transfusionInfoChecked
                        chkTransfusionReaction.Checked = transfusionReactionChecked
                        chkPregnancyHO.Checked = pregnancyHOChecked
                        txtTransfusionRemarks.Value = transfusionRemarks
                        txtReactionRemarks.Value = reactionRemarks
                        txtPregnancyHO.Value = pregnancyHORemarks
                        Call resetCHKdisables()
                        ' Registered without the document-ready wrapper, so it runs where the
                        ' block is emitted, before the wrapped scripts.
                        RunScript("$('#rptItemSelection_txtComponentName').click();", False)
                        If Session("statusBaseControl").ToString() = "disabled" Then
                            RunScript("$('#txtpatientID').attr('disabled', 'disabled');", True)
                            RunScript("$('#txtPatientName').attr('disabled', 'disabled');", True)
                            RunScript("$('#txtAge').attr('disabled', 'disabled');", True)
                            RunScript("$('#txtGender').attr('disabled', 'disabled');", True)

                            RunScript("$('#txtWardorRoomNo').attr('disabled', 'disabled');", True)
                            RunScript("setDateTimesANDconfirmations();", True)
                            RunScript("$('#divDictionary').hide();", True)
                        End If
                    End With
                ' Keeps every item whose hidSLno differs from the command argument and renumbers
                ' the rest. For example, deleting "2" from rows 1,2,3 leaves the old 1 and 3 as
                ' SLno 1 and 2.
                Case "DeleteRow"
                    With rptItemSelection
                        DTitemselection.Clear()
                        Dim k As Integer
                        For k = 0 To rptItemSelection.Items.Count - 1
                            If (e.CommandArgument <> CType((.Items(k)).FindControl("hidSLno"), HtmlInputHidden).Value) Then
                                dr = DTitemselection.NewRow()
                                iCount += 1
                                dr("SlNo") = iCount
                                dr("ComponentCode") = CType((.Items(k)).FindControl("hidComponentCode"), HtmlInputHidden).Value
                                dr("ComponentName") = CType((.Items(k)).FindControl("hidComponentName"), HtmlInputHidden).Value
                                dr("TypeCode") = CType((.Items(k)).FindControl("hidTypeCode"), HtmlInputHidden).Value
                                dr("TypeName") = CType((.Items(k)).FindControl("hidTypeName"), HtmlInputHidden).Value
                                dr("Pints") = CType((.Items(k)).FindControl("hidPints"), HtmlInputHidden).Value()
                                DTitemselection.Rows.Add(dr)
                            End If
                        Next
                    End With
                    ' No footer validation runs for a delete, so whatever is typed in the footer
                    ' is dropped by the rebind.
                    DTitemselection.AcceptChanges()
                    rptItemSelection.DataSource = DTitemselection
                    rptItemSelection.DataBind()
                    chkTransfusionInfo.Checked = transfusionInfoChecked
                    chkTransfusionReaction.Checked = transfusionReactionChecked
                    chkPregnancyHO.Checked = pregnancyHOChecked

                    txtTransfusionRemarks.Value = transfusionRemarks
                    txtReactionRemarks.Value = reactionRemarks
                    txtPregnancyHO.Value = pregnancyHORemarks

                    Call resetCHKdisables()
                    RunScript("setDateTimesANDconfirmations();", True)
                ' Loads the chosen item into the footer boxes and remembers its SLno in
                ' hidFootItemSlno. Marking hdnMode "E" makes the next AddRow update that row
                ' instead of appending one. The repeater is not rebound, so the item stays listed.
                Case "EditRow"
                    hdnMode.Value() = "E"
                    With rptItemSelection
                        DTitemselection.Clear()
                        Dim k As Integer

                        For k = 0 To rptItemSelection.Items.Count - 1

                            If (e.CommandArgument = CType((.Items(k)).FindControl("hidSLno"), HtmlInputHidden).Value) Then
                                With rptItemSelection.Controls(rptItemSelection.Controls.Count - 1).Controls(0)
                                    ' DTitemselection was cleared and is not refilled in this
                                    ' branch, so the Select always finds nothing and the footer is
                                    ' always loaded.
                                    If DTitemselection.Select("ComponentName='" & CType(.FindControl("txtComponentName"), TextBox).Text.Replace("'", "''") & "'").Count = 0 Then
                                        CType(.FindControl("txtComponentNameactiveList"), HtmlInputHidden).Value = CType((rptItemSelection.Items(k)).FindControl("hidComponentName"), HtmlInputHidden).Value
                                        CType(.FindControl("txtComponentName"), TextBox).Text = CType((rptItemSelection.Items(k)).FindControl("hidComponentName"), HtmlInputHidden).Value
                                        CType(.FindControl("txtComponentNamehideList"), HtmlInputHidden).Value = CType((rptItemSelection.Items(k)).FindControl("hidComponentCode"), HtmlInputHidden).Value
                                        CType(.FindControl("txtTypeNameactiveList"), HtmlInputHidden).Value = CType((rptItemSelection.Items(k)).FindControl("hidTypeName"), HtmlInputHidden).Value
                                        CType(.FindControl("txtTypeName"), TextBox).Text = CType((rptItemSelection.Items(k)).FindControl("hidTypeName"), HtmlInputHidden).Value
                                        CType(.FindControl("txtTypeNamehideList"), HtmlInputHidden).Value = CType((rptItemSelection.Items(k)).FindControl("hidTypeCode"), HtmlInputHidden).Value
                                        CType(.FindControl("txtPints"), TextBox).Text = CType((rptItemSelection.Items(k)).FindControl("hidPints"), HtmlInputHidden).Value
                                        ' The SLno kept here is matched by AddRow's edit branch
                                        ' against the renumbered rows.
                                        CType(.FindControl("hidFootItemSlno"), HtmlInputHidden).Value = CType((rptItemSelection.Items(k)).FindControl("hidSLno"), HtmlInputHidden).Value
                                    End If
                                End With
                            End If
                        Next
                    End With
                    ' Re-locks the patient fields on the client when the session flag was
                    ' "disabled" at the start of the handler.
                    If EditBool = True Then
                        RunScript("$('#txtpatientID').attr('disabled', 'disabled');", True)
                        RunScript("$('#txtPatientName').attr('disabled', 'disabled');", True)
                        RunScript("$('#txtAge').attr('disabled', 'disabled');", True)
                        RunScript("$('#txtGender').attr('disabled', 'disabled');", True)

                        RunScript("$('#txtWardorRoomNo').attr('disabled', 'disabled');", True)
                        RunScript("$('#divDictionary').hide();", True)

                    End If
                    ' An RBC component being edited needs its Type box enabled and marked
                    ' mandatory, as in AddRow.
                    If CType(rptItemSelection.Controls(rptItemSelection.Controls.Count - 1).Controls(0).FindControl("txtComponentName"), TextBox).Text.Trim().ToUpper() = "RBC" Then
                        RunScript("$('#rptItemSelection_txtTypeName').addClass('Mandatory');$('#rptItemSelection_txtTypeName').removeAttr('disabled');", True)
                        RunScript("$('#rptItemSelection_txtTypeName').attr('placeholder', 'Type');$('#rptItemSelection_txtTypeName').css('color', 'black');", True)
                    End If
                    RunScript("setDateTimesANDconfirmations();", True)

                    chkTransfusionInfo.Checked = transfusionInfoChecked
                    chkTransfusionReaction.Checked = transfusionReactionChecked
                    chkPregnancyHO.Checked = pregnancyHOChecked

                    txtTransfusionRemarks.Value = transfusionRemarks
                    txtReactionRemarks.Value = reactionRemarks
                    txtPregnancyHO.Value = pregnancyHORemarks
                    Call resetCHKdisables()
                    RunScript("$('#rptItemSelection_txtComponentName').focus();", True)

                ' Clears only the three footer text boxes. The hidden code fields, hdnMode and the
                ' bound items keep their values, since the repeater is not rebound.
                Case "ClearRows"

                    DTitemselection.Clear()

                    With rptItemSelection.Controls(rptItemSelection.Controls.Count - 1).Controls(0)
                        CType(.FindControl("txtComponentName"), TextBox).Text = ""
                        CType(.FindControl("txtTypeName"), TextBox).Text = ""
                        CType(.FindControl("txtPints"), TextBox).Text = ""
                    End With

            End Select
            ' The NS-only doctor registration section is shown again after every command, because
            ' its visibility is set only by client script.
            If Request("Cmodule") = "NS" Then
                RunScript("$('.docreg').show();", True)
            End If
        Catch ex As Exception
            ' The exception message is encoded before it goes into the quoted script string. The
            ' error is then written to the log file.
            RunScript("ShowError('Warning','" & HttpUtility.JavaScriptStringEncode(ex.Message) & "');", False)
            Dim objFun As New GenFunction
            objFun.AddToLogFile("Method : " & System.Reflection.MethodInfo.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl(), ex, "", "")
        End Try

    End Sub
    ''' <summary>
    ''' Queues a script block through ScriptManager, which also covers partial-page postbacks. With
    ''' addScriptTag the code is wrapped in a jQuery document-ready handler so it runs once the DOM
    ''' is built.
    ''' </summary>
    Private Sub RunScript(ByVal Script As String, Optional ByVal addScriptTag As Boolean = False)
        If addScriptTag Then
            Script = "$(document).ready(function() {   " & Script & "});"
        End If
        ' ScriptManager registers only one block per type and key. The key joins the current
        ' second with a Rnd value, so several calls in the same request are each emitted rather
        ' than merged.
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), DateTime.Now.ToString("yyyyMMddHHmmss") + CStr(Rnd(1500)), Script, True)

    End Sub
    ''' <summary>
    ''' Makes the client-side disabled state of each remarks box follow its checkbox. It must run
    ''' after any rebind or restore, since nothing on the server marks these boxes disabled.
    ''' </summary>
    Sub resetCHKdisables()
        If chkTransfusionInfo.Checked Then
            RunScript("$('#txtTransfusionRemarks').removeAttr('disabled');", True)
        Else
            RunScript("$('#txtTransfusionRemarks').attr('disabled', 'disabled');", True)
        End If
        If chkTransfusionReaction.Checked Then
            RunScript("$('#txtReactionRemarks').removeAttr('disabled');", True)
        Else
            RunScript("$('#txtReactionRemarks').attr('disabled', 'disabled');", True)
        End If
        If chkPregnancyHO.Checked Then
            RunScript("$('#txtPregnancyHO').removeAttr('disabled');", True)
        Else
            RunScript("$('#txtPregnancyHO').attr('disabled', 'disabled');", True)
        End If
    End Sub
    ''' <summary>
    ''' Saves the request. Any pending footer entry is added first, then the form is validated,
    ''' copied into a BloodBankBloodRequestDto with one detail DTO per repeater item and passed to
    ''' InsertBloodRequisition. A non-empty return value counts as success and triggers printing.
    ''' </summary>
    Protected Sub btnRegistration_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRegistration.ServerClick
        Try
            ' Text left in the footer is added by calling the item-command handler with AddRow
            ' event args built from the footer's imgAdd button. If that add is rejected, its
            ' warning is queued and the save below continues with the existing rows.
            If CType(rptItemSelection.Controls(rptItemSelection.Controls.Count - 1).Controls(0).FindControl("txtComponentName"), TextBox).Text <> "" Then
                Dim addButton As ImageButton = rptItemSelection.Controls(rptItemSelection.Controls.Count - 1).Controls(0).FindControl("imgAdd")
                Dim args As New CommandEventArgs(addButton.CommandName, addButton.CommandArgument)
                Dim addRowArgs As New RepeaterCommandEventArgs(rptItemSelection.Controls(rptItemSelection.Controls.Count - 1), addButton, args)
                rptItemSelection_ItemCommand(addButton, addRowArgs)
            End If

            ' Snapshot taken after the implicit AddRow, so it restores the values as they stand
            ' after that call when validation fails.
            Dim transfusionInfoChecked As Boolean = chkTransfusionInfo.Checked
            Dim transfusionReactionChecked As Boolean = chkTransfusionReaction.Checked
            Dim pregnancyHOChecked As Boolean = chkPregnancyHO.Checked

            Dim transfusionRemarks As String = txtTransfusionRemarks.Value
            Dim reactionRemarks As String = txtReactionRemarks.Value
            Dim pregnancyHORemarks As String = txtPregnancyHO.Value


            Dim Message As String = ""
            ' validateMandatoryData returns True when a check fails. This branch only restores the
            ' client-side state and leaves without saving.
            If validateMandatoryData() = True Then
                If Session("statusBaseControl").ToString() = "disabled" Then
                    RunScript("$('#txtpatientID').attr('disabled', 'disabled');", True)
                    RunScript("$('#txtPatientName').attr('disabled', 'disabled');", True)
                    RunScript("$('#txtAge').attr('disabled', 'disabled');", True)
                    RunScript("$('#txtGender').attr('disabled', 'disabled');", True)

                    RunScript("$('#txtWardorRoomNo').attr('disabled', 'disabled');", True)
                    RunScript("$('#divDictionary').hide();", True)
                    If CType(rptItemSelection.Controls(rptItemSelection.Controls.Count - 1).Controls(0).FindControl("txtComponentName"), TextBox).Text.Trim().ToUpper() = "RBC" Then
                        RunScript("$('#rptItemSelection_txtTypeName').addClass('Mandatory');$('#rptItemSelection_txtTypeName').removeAttr('disabled');", True)
                        RunScript("$('#rptItemSelection_txtTypeName').attr('placeholder', 'Type');$('#rptItemSelection_txtTypeName').css('color', 'black');", True)
                    End If
                    RunScript("setDateTimesANDconfirmations();", True)
                    chkTransfusionInfo.Checked = transfusionInfoChecked
                    chkTransfusionReaction.Checked = transfusionReactionChecked
                    chkPregnancyHO.Checked = pregnancyHOChecked

                    txtTransfusionRemarks.Value = transfusionRemarks
                    txtReactionRemarks.Value = reactionRemarks
                    txtPregnancyHO.Value = pregnancyHORemarks
                    Call resetCHKdisables()
                End If
                ' Exit Sub inside Try still runs the Finally block, so the save button is
                ' re-enabled on this path too.
                Exit Sub
            End If

            Dim BloodBankBloodRequestDto As New BloodBankBloodRequestDto
            Dim listBloodBankBloodRequestDETAILSDto As New List(Of BloodBankBloodRequestDETAILSDto)
            Dim bloodbankbll As New BloodBankBLL
            Dim ReqBool As Boolean = False
            Dim DateText As String = ""

            Dim RequestedDate As Date = Nothing
            Dim RequiredDate As Date = Nothing
            ' Dates are parsed with en-GB rules, so the day comes before the month, matching the
            ' format used when a saved request is loaded. A blank box leaves the date as Nothing,
            ' which is Date.MinValue.
            Dim EnGBDateFormat As System.Globalization.DateTimeFormatInfo = System.Globalization.CultureInfo.CreateSpecificCulture("en-GB").DateTimeFormat
            DateText = txtRequestedDT.Value.Trim
            If DateText.Trim.Length > 0 Then
                RequestedDate = Convert.ToDateTime(DateText, EnGBDateFormat)
            End If
            DateText = txtRequiredDT.Value.Trim
            If DateText.Trim.Length > 0 Then
                RequiredDate = Convert.ToDateTime(DateText, EnGBDateFormat)
            End If
            ' The request code is left Nothing on both header and detail DTOs; only the BLL call
            ' receives hidEditval and hdneditcode.
            BloodBankBloodRequestDto.BloodRequestCode = Nothing
            BloodBankBloodRequestDto.Patient = txtpatientID.Value.Trim
            BloodBankBloodRequestDto.BloodGroup = hidBloodGroup.Value.Trim
            BloodBankBloodRequestDto.IPNO = hidIPno.Value.Trim
            BloodBankBloodRequestDto.BedNo = hidWardorRoomNo.Value
            BloodBankBloodRequestDto.Indication = hidIndication.Value
            BloodBankBloodRequestDto.RequestedDoctor = hidDoctor.Value
            ' Apostrophes are removed from the common and checkbox remarks, while diagnosis,
            ' blood-borne remarks, HB, other-required text and HDNB have them doubled.
            BloodBankBloodRequestDto.commonremark = txtRemarks.Value.Replace("'", "")


            If (chkTransfusionInfo.Checked = True) Then
                BloodBankBloodRequestDto.PreTransfuse = "Y"c
                BloodBankBloodRequestDto.RemarkPreTransfuse = txtTransfusionRemarks.Value.Trim.Replace("'", "")
            Else
                BloodBankBloodRequestDto.PreTransfuse = "N"c
                BloodBankBloodRequestDto.RemarkPreTransfuse = ""
            End If
            If (chkTransfusionReaction.Checked = True) Then
                BloodBankBloodRequestDto.ReasonPreTransfuse = "Y"c
                BloodBankBloodRequestDto.RemarkReason = txtReactionRemarks.Value.Trim.Replace("'", "")
            Else
                BloodBankBloodRequestDto.ReasonPreTransfuse = "N"c
                BloodBankBloodRequestDto.RemarkReason = ""
            End If
            If (chkPregnancyHO.Checked = True) Then
                BloodBankBloodRequestDto.PregHO = "Y"c
                BloodBankBloodRequestDto.RemarksPregHO = txtPregnancyHO.Value.Replace("'", "")
            Else
                BloodBankBloodRequestDto.PregHO = "N"c
                BloodBankBloodRequestDto.RemarksPregHO = ""
            End If


            BloodBankBloodRequestDto.RequestedDT = RequestedDate
            BloodBankBloodRequestDto.RequiredDT = RequiredDate
            ' "0" is the unselected item. Validation has already rejected "0", and CChar keeps
            ' only the first character of the selected value.
            If Not DRPrequirementType.SelectedValue = "0" Then
                BloodBankBloodRequestDto.Emergency = CChar(DRPrequirementType.SelectedValue)
            End If
            If Not DRPtypeRequest.SelectedValue = "0" Then
                BloodBankBloodRequestDto.RequestType = CChar(DRPtypeRequest.SelectedValue)
            End If
            If Not DRPBloodGroupTest.SelectedValue = "0" Then
                BloodBankBloodRequestDto.GroupTestLab = CChar(DRPBloodGroupTest.SelectedValue)
            End If

            If (chkConfirmBloodSample.Checked = True) Then
                BloodBankBloodRequestDto.SampleCollected = "Y"c
            Else
                BloodBankBloodRequestDto.SampleCollected = "N"c
            End If


            BloodBankBloodRequestDto.User = Session("UserCode")
            ' The blood-borne and stillbirth flags are set only when one of their boxes is
            ' checked; otherwise they keep the DTO's default. The five component flags always get
            ' "Y" or "N".
            BloodBankBloodRequestDto.Diagnosis = txtDiagnosis.Value.Replace("'", "''")
            If (chkBornYes.Checked = True) Then
                BloodBankBloodRequestDto.Bloodborn = "Y"
            ElseIf (chkBornNo.Checked = True) Then
                BloodBankBloodRequestDto.Bloodborn = "N"
            End If
            BloodBankBloodRequestDto.BloodbornRemarks = txtBornYes.Value.Replace("'", "''")
            BloodBankBloodRequestDto.HB = txtHb.Value.Replace("'", "''")

            If (chkFresh.Checked = True) Then
                BloodBankBloodRequestDto.Freshfrozen = "Y"

            Else
                BloodBankBloodRequestDto.Freshfrozen = "N"
            End If
            If (chkPlatelet.Checked = True) Then
                BloodBankBloodRequestDto.Platelet = "Y"

            Else
                BloodBankBloodRequestDto.Platelet = "N"
            End If
            If (chkPacked.Checked = True) Then
                BloodBankBloodRequestDto.Packedred = "Y"

            Else
                BloodBankBloodRequestDto.Packedred = "N"
            End If
            If (chkOthers.Checked = True) Then
                BloodBankBloodRequestDto.Required = "Y"

            Else
                BloodBankBloodRequestDto.Required = "N"
            End If
            If (chkWhole.Checked = True) Then
                BloodBankBloodRequestDto.Wholeblood = "Y"

            Else
                BloodBankBloodRequestDto.Wholeblood = "N"
            End If

            If (chkCryoprecipitate.Checked = True) Then
                BloodBankBloodRequestDto.Cryoprecipitate = "Y"

            Else
                BloodBankBloodRequestDto.Cryoprecipitate = "N"
            End If
            BloodBankBloodRequestDto.RequiredOther = txtRequiredOther.Value.Replace("'", "''")


            BloodBankBloodRequestDto.HDNB = txtChildren.Value.Replace("'", "''")

            If (chkStillYes.Checked = True) Then
                BloodBankBloodRequestDto.StillBirth = "Y"
            ElseIf (chkStillNo.Checked = True) Then
                BloodBankBloodRequestDto.StillBirth = "N"
            End If

            With rptItemSelection

                Dim j As Integer
                For j = 0 To rptItemSelection.Items.Count - 1

                    Dim BloodBankBloodRequestDETAILSDto As New BloodBankBloodRequestDETAILSDto
                    BloodBankBloodRequestDETAILSDto.BloodRequestCode = Nothing
                    ' SortOrder follows the repeater's display order starting at 1, which is the
                    ' same as the SLno numbering the item commands keep.
                    BloodBankBloodRequestDETAILSDto.SortOrder = j + 1
                    BloodBankBloodRequestDETAILSDto.Component = CType((.Items(j)).FindControl("hidComponentCode"), HtmlInputHidden).Value
                    ' Type codes are sent only for RBC rows, tested on the trimmed upper-cased
                    ' name; other components send Nothing even if a type was entered.
                    If CType((.Items(j)).FindControl("hidComponentName"), HtmlInputHidden).Value.Trim().ToUpper() = "RBC" Then
                        BloodBankBloodRequestDETAILSDto.Type = CType((.Items(j)).FindControl("hidTypeCode"), HtmlInputHidden).Value
                    Else
                        BloodBankBloodRequestDETAILSDto.Type = Nothing
                    End If
                    ' Val reads leading digits, so "3 units" gives 3 and non-numeric text gives 0.
                    ' CInt then makes it an Integer.
                    BloodBankBloodRequestDETAILSDto.Pints = CInt(Val(CType((.Items(j)).FindControl("hidPints"), HtmlInputHidden).Value.Trim()))
                    listBloodBankBloodRequestDETAILSDto.Add(BloodBankBloodRequestDETAILSDto)
                Next
            End With
            BloodBankBloodRequestDto.RequestedComponents = listBloodBankBloodRequestDETAILSDto

            ' An empty list is already rejected by validation, so this else branch only catches a
            ' list that changed between the two checks.
            If rptItemSelection.Items.Count > 0 Then

                ' Disables the button on the client right away. Finally re-enables it after the
                ' server work.
                RunScript("$('#btnRegistration').attr('disabled', 'disabled');", False)

                ' Both branches pass hdneditcode; they differ only in whether the trimmed
                ' hidEditval or an empty string goes in as the edit value.
                If hidEditval.Value.Trim.Length > 0 Then
                    Message = bloodbankbll.InsertBloodRequisition(BloodBankBloodRequestDto, hidEditval.Value.Trim, Trim(Session("HoCode")), hdneditcode.Value)
                Else
                    Message = bloodbankbll.InsertBloodRequisition(BloodBankBloodRequestDto, "", Trim(Session("HoCode")), hdneditcode.Value)
                End If

                ' Success is judged only by a non-empty return string; its content is not checked.
                If Len(Message) > 0 Then
                    ReqBool = True
                Else
                    ReqBool = False
                End If
                ' The returned string replaces both edit keys, so a later save from this page
                ' sends it back as the edit value and code.
                hidEditval.Value = Message
                hdneditcode.Value = Message
            Else
                ReqBool = False
                RunScript("ShowError('Warning','No Components Specified.');", False)
            End If

            If ReqBool = True Then

                RunScript("ShowSuccess();", False)
                RunScript("setDateTimesANDconfirmations();", True)
                ' The returned string, trimmed and JavaScript-encoded, is passed to the client
                ' print routine.
                RunScript("processPrinting('" + HttpUtility.JavaScriptStringEncode(Message.Trim) + "');", True)

            Else
                RunScript("ShowError('Warning','Sorry, Unable to save...Something went wrong ');", False)
                RunScript("$('#btnRegistration').removeAttr('disabled');", False)
                RunScript("setDateTimesANDconfirmations();", True)
            End If
            If Request("Cmodule") = "NS" Then
                RunScript("$('.docreg').show();", True)
            End If

        Catch ex As Exception
            RunScript("ShowError('Error','" & HttpUtility.JavaScriptStringEncode(ex.Message) & "');", False)
            Dim objFun As New GenFunction
            objFun.AddToLogFile("Method : " & System.Reflection.MethodInfo.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl(), ex, "", "")

        Finally
            ' Runs on every path, including the early exit and the error path, so the save button
            ' is always re-enabled on the client.
            RunScript("$('#btnRegistration').removeAttr('disabled');", False)
        End Try

    End Sub

    ''' <summary>
    ''' Checks required fields in a fixed order and stops at the first failure. It shows one
    ''' warning, focuses that control and calls NSSetting. It returns True when a check fails and
    ''' False when all pass.
    ''' </summary>
    Public Function validateMandatoryData() As Boolean
        Try
            ' flag is True only when a check fails, which is the reverse of a usual "valid"
            ' result.
            Dim flag As Boolean = False
            ' Validate indication
            If txtIndication.Value = "" Then
                RunScript("ShowError('Warning',' Please enter Indication for bleeding');", False)
                txtIndication.Focus()
                flag = True
                Call NSSetting()
                Return flag
            End If

            If txtDoctor.Value = "" Then
                RunScript("ShowError('Warning','Please enter requested Doctor');", False)
                txtDoctor.Focus()
                flag = True
                Call NSSetting()

                Return flag
            End If
            If txtRequestedDT.Value = "" Then
                RunScript("ShowError('Warning','Requested Date & Time cannot be blank');", False)
                txtRequestedDT.Focus()
                flag = True
                Call NSSetting()

                Return flag

            End If
            If txtRequiredDT.Value = "" Then
                RunScript("ShowError('Warning','Required Date & Time cannot be blank');", False)
                txtRequiredDT.Focus()
                Call NSSetting()
                flag = True
                Return flag
            End If
            ' The three dropdowns use "0" as their not-chosen value.
            If DRPrequirementType.SelectedValue = "0" Then
                RunScript("ShowError('Warning','Please enter requirement Type');", False)
                DRPrequirementType.Focus()
                Call NSSetting()
                flag = True
                Return flag
            End If
            If DRPtypeRequest.SelectedValue = "0" Then
                RunScript("ShowError('Warning',' Please enter requisition Type');", False)
                DRPtypeRequest.Focus()
                Call NSSetting()
                flag = True
                Return flag
            End If

            If DRPBloodGroupTest.SelectedValue = "0" Then
                RunScript("ShowError('Warning','ABO/Rh Test Is Not Specified');", False)
                DRPBloodGroupTest.Focus()
                Call NSSetting()
                flag = True
                Return flag
            End If
            ' Rejects an empty component list. A pending footer entry counts only if
            ' btnRegistration_ServerClick's implicit AddRow has already added it.
            If rptItemSelection.Items.Count <= 0 Then
                RunScript("ShowError('Warning','Cannot be proceed since Components not included');", False)
                flag = True
                Call NSSetting()
                Return flag
            End If

            Return flag
        Catch ex As Exception
            Dim objFun As New GenFunction

            objFun.AddToLogFile("Method : " & System.Reflection.MethodInfo.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl(), ex, "", "")
            ' An exception is logged and returns False, which the caller reads the same as all
            ' checks passing.
            Return False
        End Try


    End Function
    ''' <summary>
    ''' Binds the patient's bag list for reaction notes, filtered by patient and session HoCode, to
    ''' the history repeater. The first filter is passed empty.
    ''' </summary>
    Private Sub LoadTransfusionHistory(ByVal PatientID As String)
        Dim objBloodBankBLL As New BloodBankBLL
        Dim dt As DataTable = objBloodBankBLL.GetBagNumberListForReactionNotes("", PatientID, Trim(Session("HoCode")))

        RptTransHist.DataSource = dt
        RptTransHist.DataBind()


    End Sub
    Protected Sub btnRegClear_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRegClear.ServerClick
        Call clear()
    End Sub
    ''' <summary>
    ''' Blanks a few fields and then reruns IntializeData, which reloads the patient, admission and,
    ''' when "reqno" is present, the saved request. It also empties the repeater through
    ''' FillRepeater. The checkboxes, remarks and dropdowns reset after it, so they end up cleared
    ''' even for a saved request. Dates, diagnosis and component checkboxes are reset here only if
    ''' IntializeData reloads them.
    ''' </summary>
    Sub clear()
        txtBloodGroup.Value = ""
        txtIndication.Value = ""
        txtDoctor.Value = ""
        ' IntializeData reads the query string again, so the same patient and any saved request
        ' come back. It also resets Session("statusBaseControl") to "".
        IntializeData()
        chkTransfusionInfo.Checked = False
        txtTransfusionRemarks.Value = ""
        chkPregnancyHO.Checked = False
        txtPregnancyHO.Value = ""
        txtRemarks.Value = ""
        chkTransfusionReaction.Checked = False
        txtReactionRemarks.Value = ""
        ' Index 0 is used as the reset state, which validation treats as not chosen when its value
        ' is "0".
        DRPrequirementType.SelectedIndex = 0
        DRPBloodGroupTest.SelectedIndex = 0
        DRPtypeRequest.SelectedIndex = 0
        chkConfirmBloodSample.Checked = False
        RunScript("setDateTimesANDconfirmations();", False)
        If Request("Cmodule") = "NS" Then
            RunScript("$('.docreg').show();", True)
        End If
    End Sub
    ''' <summary>
    ''' Resends the client-side settings that every postback needs: the NS-only doctor section when
    ''' Cmodule is exactly "NS", and in every case the setDateTimesANDconfirmations call.
    ''' </summary>
    Sub NSSetting()
        If Request("Cmodule") = "NS" Then
            RunScript("$('.docreg').show();", True)
        End If
        RunScript("setDateTimesANDconfirmations();", True)
    End Sub
End Class
