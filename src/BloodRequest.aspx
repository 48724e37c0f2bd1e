<%@ Page Inherits="BloodBank_BloodRequest" Language="VB"
    AutoEventWireup="false" CodeFile="BloodRequest.aspx.vb" %>

<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>Blood Bank :: Blood Requision Form</title>
    <link rel="shortcut icon" href="../Img/favicon.ico" />
    <link href="../css/EMRStyle.css" rel="stylesheet" type="text/css" />
     <link href="../css/NSStyle.css" rel="stylesheet" type="text/css" />
     <link href="../css/StatusMenuCss/StatusMenu.css" rel="stylesheet" type="text/css" />
    <link href="../CSS/EMRPatientRecord.css" rel="stylesheet" type="text/css" />
     <link href="../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css" rel="stylesheet" />
    <link rel="stylesheet" type="text/css" href="../BloodBank/DTjsCss/jquery.datetimepicker.css" />
    <script type="text/javascript" src="../jqueryui/js/jquery.min.js"></script>
    <script type="text/javascript" src="../jqueryui/js/jquery-ui.min.js"></script>
    <script type="text/javascript" src="../BloodBank/DTjsCss/php-date-formatter.min.js"></script>
    <script type="text/javascript" src="../BloodBank/DTjsCss/jquery.mousewheel.min.js"></script>
    <script type="text/javascript" src="../BloodBank/DTjsCss/jquery.datetimepicker.min.js"></script>
    <script type="text/javascript" src="BloodRequest.js"></script>
    <%= Request("From") %>
</head>
<body>
<div  id="divPatientTitle" runat="server" class="TitleDisplay">
         Blood Requisition Form
    </div>
    <form id="form1" runat="server">
    <asp:ScriptManager ID="ScriptManager1" runat="server">
    </asp:ScriptManager>
    <asp:UpdatePanel ID="UPDpanel" runat="server">
        <ContentTemplate>
            <div class="BlackPanel  BlackBorder" style="width: 100%; height: 100%; padding: 0px; box-sizing: border-box;">
                <div class="LGBorder RoundCornered LGShadow" style="border-bottom-left-radius: 6px; border-bottom-right-radius: 6px;
                    border-top: none; margin-left: 0%; box-sizing: border-box; background-color: White;
                    width: 100%; height: 100%; overflow: auto;">
                    <div style="width: 100%; overflow: auto; height: 100%;">
                             <table style="width:100%">
                            <tr>
                             <td style="width:33%">
                                <input id="txtpatientID" type="text" runat="server" disabled="disabled" name="txtpatientID"
                                            placeholder="Patient ID" style="width: 90%; color: Navy;" autocomplete="off" maxlength="100"
                                            class="NewText Mandatory" />
                                </td>
                                <td style="width:33%">
                                   <input id="txtPatientName" type="text" runat="server" disabled="disabled" name="txtPatientName"
                                            onkeypress="return NumbersOnly(event);" placeholder="Patient Name" style="color: Navy; width: 90%;"
                                            autocomplete="off" maxlength="100" class="NewText Mandatory" />
                                </td>
                                <td  style="width:33%">
                                    <input id="txtAge" type="text" runat="server" disabled="disabled" onkeypress="return NumbersOnly(event);" name="txtAge"
                                            placeholder="Age" style="color: Navy; width: 90%" autocomplete="off" maxlength="100"
                                            class="NewText " />
                                </td>
                          
                             
                                <td style="width:33%">
                                    <input id="txtGender" type="text" runat="server" disabled="disabled" name="txtGender"
                                            placeholder="Gender" style="color: Navy; width: 90%" autocomplete="off" maxlength="100"
                                            class="NewText " />
                                 </td>

                                <td style="width:33%">
                                        <input id="txtBloodGroup" runat="server" type="text" name="txtBloodGroup"
                                            placeholder="Blood Group" style="width: 90%; color: Navy;" autocomplete="off" maxlength="100"
                                            class="NewText" />
                                        <input id="hidBloodGroup" runat="server" type="hidden" />
                                    </td>
                            </tr>
                            <tr>
                            <td style="width:33%">
                                            <input id="txtRoom" type="text" runat="server" disabled="disabled" name="txtWardorRoomNo"
                                                onkeypress="return NumbersOnly(event);" placeholder="Room" style="color: Navy; width: 90%;"
                                                autocomplete="off" maxlength="100" class="NewText" />
                                        </td>
                                        <td style="width:33%">
                                            <input id="txtWardorRoomNo" type="text" runat="server" disabled="disabled" name="txtWardorRoomNo"
                                                onkeypress="return NumbersOnly(event);" placeholder="Ward/Room No" style="color: Navy; width: 90%"
                                                autocomplete="off" maxlength="100" class="NewText" />
                                            <input id="hidWardorRoomNo" runat="server" type="hidden" />
                                            <input id="hidIPno" runat="server" type="hidden" />
                                        </td>
                                    
                                    <td style="width:33%">
                                        <input id="txtIndication" runat="server" type="text" onkeypress="return ValidAlphabet(event);" name="txtIndication"
                                            placeholder="Indication" style="color: Navy; width: 90%;" autocomplete="off" maxlength="100"
                                            class="NewText Mandatory CssIndication" />
                                        <input id="hidIndication" runat="server" type="hidden" />
                                    </td>
                                    </tr>
                                    <tr>
                                        <td style="width:33%">
                                        <input id="txtDoctor" runat="server" type="text" name="txtDoctor" placeholder="Doctor"
                                            style="color: Navy; width: 90%;" autocomplete="off" maxlength="100" class="NewText Mandatory" />
                                        <input id="hidDoctor" runat="server" type="hidden" />
                                    </td>
                                    <td style="width:33%">
                                        <input class="NewText" id="txtdocregno" runat="server" maxlength="100" name="txtdocregno"
                                            readonly="readonly" placeholder="Doctor Reg. No." style="width: 90%; color: Navy;" type="text" />
                                    </td>


                                        <td style="width:33%" valign="top" align="left">
                        <div style="width: 100%; height: 100%; display:block;text-align:left">
                            <div class="innerdivlalel" style="width: 100%; text-align: left">
                                <asp:CheckBox runat="server" ID="chkTransfusionInfo" Style="margin: 0px 5px;"
                                    Text=" Trasfustion history " /></div>
                            <div class="innerdiv" style="width: 100%;">
                                <textarea id="txtTransfusionRemarks" runat="server" name="txtTransfusionRemarks" disabled="true"
                                    ROWS="1" COLS="20" placeholder="Trasfustion history " autocomplete="Off" style="width: 95%; margin-left: 5px; text-align: left; padding-right: 2px; margin-top: 2px;" maxlength="250"></textarea>
                            </div>
                        </div>

                    </td>
                      <td style="width:33%">
                      <asp:CheckBox runat="server" ID="chkTransfusionReaction" Style="margin: 0px 5px;" Text=" Reason for Transfusion " />
                                                         </td>
                                                     
                                                         <td>
                                                             <textarea id="txtReactionRemarks" runat="server" name="txtReactionRemarks" disabled="true"
                                    ROWS="1" COLS="20" placeholder="Transfusion Reason" autocomplete="Off" style="width: 95%; margin-left: 5px; text-align: left; padding-right: 2px; margin-top: 2px;" maxlength="250"></textarea>
                      </td>                                 
                               
                      </tr>
                      <tr>
                      <td style="width:33%">
                      <asp:CheckBox runat="server" ID="chkPregnancyHO" Style="margin: 0px 5px;" Text=" If female, H/O Pregnancy" />
                                                         </td>
                                                     
                                                         <td>
                                                             <textarea id="txtPregnancyHO" runat="server" name="txtPregnancyHO" disabled="true"
                                    ROWS="1" COLS="20" placeholder="Pregnancy H/O Remarks" autocomplete="Off" style="width: 95%; margin-left: 5px; text-align: left; padding-right: 2px; margin-top: 2px;" maxlength="250"></textarea>
                      </td>
                   
                       <td style="width:33%">
                       <textarea id="txtDiagnosis" runat="server" ROWS="2" COLS="20" placeholder="Diagnosis and brief clinical note "
                                            autocomplete="Off" style="width: 95%; margin-left: 5px; text-align: left; padding-right: 2px; margin-top: 2px;" maxlength="3500"></textarea>
                       </td>
                        <td style="width:33%" valign="top" align="left">
                        <div style="width: 100%; height: 100%;display:block;text-align:left">
                            <div style="width: 100%; text-align: left">
                              Any still births of miscarriages?
                            </div>
                            <div style="width: 100%">
                             <input id="chkBornYes" runat="server" type="checkbox" style="vertical-align:middle;" /><label for="chkBornYes" style="margin-left:3px;cursor:pointer;" >Yes</label>
                                                          <input id="chkBornNo" runat="server" type="checkbox" style="vertical-align:middle;" /><label for="chkBornNo" style="margin-left:3px;cursor:pointer;">No</label>
                                                          <input id="txtBornYes" runat="server" type="text" disabled="disabled" style="width:71%;" maxlength="190" />
                            </div>
                              <div style="padding-left:3px;">
                                           Hb
                                        </div>
                                          <div style="width:75%">
                                            <input id="txtHb" runat="server" type="text" maxlength="95" />
                                             </div>
                        </div>
                       </td>
                      </tr>
                      <tr>
                       <td style="width:100%" colspan="3">
                            <input id="chkWhole" runat="server" type="checkbox" style="vertical-align:middle;" class="clsbloodreq"/><label for="chkWhole" style="margin-left:3px;cursor:pointer;">Whole blood</label>
                                                          <input id="chkPacked" runat="server" type="checkbox" style="vertical-align:middle;" class="clsbloodreq"/><label for="chkPacked" style="margin-left:3px;cursor:pointer;">Packed red blood cell</label><br/>
                                                          <input id="chkFresh" runat="server" type="checkbox" style="vertical-align:middle;" class="clsbloodreq"/><label for="chkFresh" style="margin-left:3px;cursor:pointer;">Fresh frozen plasma </label>
                                                          <input id="chkPlatelet" runat="server" type="checkbox" style="vertical-align:middle;" class="clsbloodreq"/><label for="chkPlatelet" style="margin-left:3px;cursor:pointer;">Platelet</label>
                                                          <input id="chkCryoprecipitate" runat="server" type="checkbox" style="vertical-align:middle;" class="clsbloodreq"/><label for="chkCryoprecipitate" style="margin-left:3px;cursor:pointer;">Cryoprecipitate</label>
                                                          <input id="chkOthers" runat="server" type="checkbox" style="vertical-align:middle;" class="clsbloodreq"/><label for="chkOthers" style="margin-left:3px;cursor:pointer;">Others</label>
                                                          <input id="txtRequiredOther" runat="server" type="text" disabled="disabled" style="width:71%;" maxlength="190" />
                       </td>
                      </tr>
                      <tr>
                      <td colspan="4">
                          <div id="divRepeater" runat="server" style="overflow-y: auto; height: 150px; width: 100%; padding: 5px; color: Black; background: none;">
                                                             <asp:UpdatePanel runat="server" ID="updPanel1">
                                                                 <ContentTemplate>
                                                                     <div id="divItemSelection" class="LGBorder LGShadow" style="overflow: auto; width: 98%;">
                                                                         <input type="hidden" id="hdnMode" runat="server" />
                                                                         <asp:Repeater runat="server" ID="rptItemSelection">
                                                                <HeaderTemplate>
                                                                </HeaderTemplate>
                                                                <ItemTemplate>
                                                                                 <tr class="TableData" style="height: 30px;">
                                                                                     <td align="center">
                                                                                         <%# Container.DataItem("SLno") %>
                                                                                         <input type="hidden" id="hidSLno" runat="server" value='<%# Container.DataItem("SLno") %>' />
                                                                                     </td>
                                                                                     <td align="left">
                                                                                         <%# Container.DataItem("ComponentName") %>
                                                                                         <input type="hidden" id="hidComponentName" runat="server" value='<%# Container.DataItem("ComponentName") %>' />
                                                                                         <input type="hidden" id="hidComponentCode" runat="server" value='<%# Container.DataItem("ComponentCode") %>' />
                                                                                     </td>
                                                                                     <td align="left">
                                                                                         <%# Container.DataItem("TypeName") %>
                                                                                         <input type="hidden" id="hidTypeName" runat="server" value='<%# Container.DataItem("TypeName") %>' />
                                                                                         <input type="hidden" id="hidTypeCode" runat="server" value='<%# Container.DataItem("TypeCode") %>' />
                                                                                     </td>
                                                                                     <td align="left">
                                                                                         <%# Container.DataItem("Pints") %>
                                                                                         <input type="hidden" id="hidPints" runat="server" value='<%# Container.DataItem("Pints") %>' />
                                                                        </td>
                                                                        <td align="center" style="padding-left: 5px;">
                                                                            <asp:ImageButton runat="server" ID="imgEdit" Style="padding: 0px" CssClass="NewButton" ImageUrl="../Img/Edit.png"
                                                                                ToolTip="Edit item" CommandName="EditRow" CommandArgument='<%# Container.DataItem("Slno") %>'></asp:ImageButton>
                                                                        </td>
                                                                        <td align="center" style="padding-left: 5px;">
                                                                            <asp:ImageButton runat="server" ID="imgDelete" Style="padding: 0px" CssClass="NewButton"
                                                                                ImageUrl="../Img/boxclose.png" ToolTip="Delete item" CommandName="DeleteRow" CommandArgument='<%# Container.DataItem("Slno") %>'></asp:ImageButton>
                                                                        </td>
                                                                    </tr>
                                                                </ItemTemplate>
                                                                <FooterTemplate>
                                                                    <tr class='TableFooterRow'>
                                                                        <td align="left">
                                                                            <asp:TextBox runat="server" class="Mandatory" ID="txtComponentName"
                                                                                HeaderStyle-HorizontalAlign="left" autocomplete="off"
                                                                                TabIndex="7" spellcheck="false" placeholder="Component" Style="text-align: left; padding-right: 2px;" size="10"
                                                                                onkeypress="return ValidAlphabet(event);" />
                                                                                         <input type="hidden" id="txtComponentNameactiveList" runat="server" />
                                                                                         <input type="hidden" id="txtComponentNamehideList" runat="server" />
                                                                                         <input type="hidden" id="hidExpiryDayVal" runat="server" />
                                                                        </td>
                                                                        <td align="left">
                                                                            <asp:TextBox runat="server" class="Mandatory" ID="txtTypeName"
                                                                                HeaderStyle-HorizontalAlign="left" disabled="disabled" autocomplete="off"
                                                                                TabIndex="7" spellcheck="false" placeholder="Type" Style="text-align: left; padding-right: 2px; margin-left: 5px;" size="11"
                                                                                onkeypress="return ValidAlphabet(event);" />
                                                                                         <input type="hidden" id="txtTypeNameactiveList" runat="server" />
                                                                                         <input type="hidden" id="txtTypeNamehideList" runat="server" />
                                                                        </td>
                                                                        <td align="left">
                                                                            <asp:TextBox runat="server" ID="txtPints" HeaderStyle-HorizontalAlign="right" class="two-digit Mandatory"
                                                                                TabIndex="9" placeholder="No. of Pint(s)" Style="margin-left: 5px; text-align: left; padding-right: 2px; color: Black;"
                                                                                AutoComplete="Off" MaxLength="4" size="12" onkeypress="return NumbersOnly(event);" />
                                                                                         <input type="hidden" id="hidPintsFooter" runat="server" />
                                                                        </td>
                                                                        <td align="left">
                                                                            <asp:ImageButton runat="server" ImageUrl="../Img/OK.png" Style="margin-left: 5px; padding: 2px; margin-right: 5px; margin-top: 2px;"
                                                                                CommandName="AddRow" TabIndex="10" CssClass="NewButton" ID="imgAdd" ToolTip="Add Item"></asp:ImageButton>
                                                                        </td>
                                                                        <td align="left">
                                                                            <input type="hidden" id="hidFootItemSlno" runat="server" />
                                                                                         <asp:ImageButton runat="server" ID="ImageBtnClear" Style="padding: 0px;margin-right: 5px;margin-top: 2px;" ImageUrl="../Img/boxclose.png" CssClass="NewButton" ToolTip="Clear" CommandName="ClearRows" ></asp:ImageButton>
                                                                            
                                                                        </td>
                                                                    </tr>
                                                                </FooterTemplate>
                                                            </asp:Repeater>
                                                                     </div>
                                                                 </ContentTemplate>
                                                             </asp:UpdatePanel>
                                                         </div>
                      </td>
                      </tr>
                        <tr>
                        <td ><input id="txtChildren" runat="server" type="text" maxlength="190" /><br />
                                                              <label>Any still births of miscarriages?</label>
                                                              <input id="chkStillYes" runat="server" type="checkbox" style="vertical-align:middle;" class="clsStill"/><label for="chkStillYes" style="margin-left:3px;cursor:pointer;" >Yes</label>
                                                              <input id="chkStillNo" runat="server" type="checkbox" style="vertical-align:middle;" class="clsStill"/>
                                                 <label for="chkStillNo" style="margin-left:3px;cursor:pointer;">No</label>
                                        </div>
                                    </div>
                                </td>
                        </tr>
                      <tr>
                        <td colspan="4">
                        
                            <asp:Panel ID="PNLBleedingInfo" runat="server" CssClass="LGBorder LGShadow"
                                                            Style="color: Black; width: 100%; box-sizing: border-box; padding: 5px">
                                                            <table style="width: 100%">
                                                                <tr>
                                                                    <td style="width:33%">
                                                        <input type="text" id="txtRequestedDT" runat="server" onclick="javascript: NewCal('txtProcessedDate', 'ddmmyyyy')" name="txtRequestedDT"
                                                        readonly="readonly" placeholder="Requested Date & Time" style="color: Navy; width: 90%;"
                                                        autocomplete="off" onkeypress="return NumbersOnly(event);" class="NewText Mandatory" /></td>
                                                   
                                                
                                                        <td style="width:33%"> <input type="text" id="txtRequiredDT" runat="server" readonly="readonly" name="txtRequiredDT"
                                                    placeholder=" Required Date & Time" style="color: Navy; width: 90%;"
                                                        autocomplete="off" onkeypress="return NumbersOnly(event);" class="NewText Mandatory" /></td>
                                                   <td style="width:33%">
                                                                        <asp:DropDownList ID="DRPrequirementType" runat="server"
                                                                            ToolTip="Requirement Type" CssClass="Mandatory" Width="90%">
                                                                            <asp:ListItem Value="0">--Select--</asp:ListItem>
                                                                            <asp:ListItem Value="R">Routine</asp:ListItem>
                                                                            <asp:ListItem Value="E">Emergency</asp:ListItem>
                                                                            <asp:ListItem Value="P">Pre-OP</asp:ListItem>
                                                                        </asp:DropDownList>
                                                                    </td>
                                                                 
                                                                    <td style="width:33%">
                                                                        <textarea id="txtRemarks" runat="server" name="txtRemarks" rows="1" cols="20" placeholder="Remarks"
                                                                            autocomplete="Off" style="width: 90%; margin-left: 5px; text-align: left; padding-right: 2px; resize: none; margin-top: 2px;" maxlength="250"></textarea></td>
                                                                    
                                                                   
                                                                 
                                                                   <td style="width:33%">
                                                                        <asp:DropDownList ID="DRPtypeRequest" runat="server" ToolTip="Request Type"
                                                                            CssClass="Mandatory" Width="96%">
                                                                            <asp:ListItem Value="0">--Select--</asp:ListItem>
                                                                            <asp:ListItem Value="R">Reserve</asp:ListItem>
                                                                            <asp:ListItem Value="A">Arrange</asp:ListItem>
                                                                        </asp:DropDownList>
                                                                    </td>
                                                                </tr>
                                                                <tr>
                                                                    <td style="width:33%">
                                                                        <asp:DropDownList ID="DRPBloodGroupTest" runat="server"
                                                                            ToolTip="Blood Group Test Done" CssClass="Mandatory" Width="96%">
                                                                            <asp:ListItem Value="0">--Select--</asp:ListItem>
                                                                            <asp:ListItem Value="I">In House</asp:ListItem>
                                                                            <asp:ListItem Value="O">Outside</asp:ListItem>
                                                                            <asp:ListItem Value="T">To be done</asp:ListItem>
                                                                        </asp:DropDownList>
                                                         </td>
                                                         <td align="right">
                                                             <asp:CheckBox ID="chkConfirmBloodSample" runat="server" ToolTip="Confirm whether Patient's Blood Sampled Collected or not?"
                                                             Style="margin-right: 5px;" />
                                                         </td>
                                                                </tr>
                                                            </table>
                                                            
                                                        </asp:Panel>
                        </td>
                      </tr>
                      <tr>
                      <td colspan="4">
                     
                                                                <asp:Repeater runat="server" ID="RptTransHist">
                                                                    <HeaderTemplate>
                                                                        <table id="RepeaterBleedingHistory" style="width: 100%; font-size: 13px;">
                                                                            <tr class="TableHeaderRow" style="width: 100%">
                                                                                <th class="TableHeader" style="height: 30px;">
                                                                                    SL No
                                                                                </th>
                                                                                <th class="TableHeader">
                                                                                    Requested Date
                                                                                </th>
                                                                                <th class="TableHeader">
                                                                                    Processed Date
                                                                                </th>
                                                                                <th class="TableHeader">
                                                                                    Final Bag No
                                                                                </th>
                                                                            </tr>
                                                                    </HeaderTemplate>
                                                                    <ItemTemplate>
                                             <tr>
                                                 <td>
                                                     <%# CInt(Container.ItemIndex) + 1 %>
                                                 </td>
                                                 <td>
                                                     <%# CDate(Container.DataItem("BR_REQUESTEDDT")).ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) %>
                                                 </td>
                                                 <td>
                                                     <%# CDate(Container.DataItem("BBCM_TIMEOFACTION")).ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture) %>
                                                 </td>
                                                 <td>
                                                     <%# Container.DataItem("BCSD_FINALBAGNO") %>
                                                 </td>
                                             </tr>
                                         </ItemTemplate>
                                                                    <FooterTemplate>
                                             </table>
                                         </FooterTemplate>
                                                                </asp:Repeater>
                                                            
                        </td>
                      </tr>
                      <tr>
                      <td colspan="4">
                      <input id="btnRegistration" runat="server" type="button" accesskey="S" title="Click to save" value="Save [Alt+S]"
                                    class="NewButton" style="height: 35px; width: 90px;" />
                                 <input id="btnRegClear" runat="server" type="button" class="NewButton" accesskey="C" title="Click to clear" value="Clear [Alt+C]"
                                    style="height: 35px; width: 90px;" />
                                 <input id="btnRegClose" runat="server" type="button" class="NewButton" accesskey="O" title="Click to close" value="Close [Alt+O]" style="height: 35px; width: 90px;" />
                                 <input id="btnUpdateExpiryDate" runat="server" type="button" class="NewButton" value="Close" style="height: 35px; width: 50px; visibility: hidden;" />
                                 <input id="hidEditval" runat="server" type="hidden" />
                                 <input id="hidCmodule" runat="server" type="hidden" />
                                 <input id="hidTotalBloodUtrilized" runat="server" type="hidden" />
                                 
                                 <input id="hdneditcode" runat="server" type="hidden" />
                             </div>
                         </div>
                              <input id="hidCdate" runat="server" type="hidden" />
                     </ContentTemplate>
    </asp:UpdatePanel>
             </div>
             </div>
    <input id="btnCloseImgUpload" runat="server" type="button" class="NewButton" value="Back" style="display: none; right: 3%; position: absolute; margin-top: 6px" />
    <iframe id="divPhotoCapture" style="padding: 0px 0px 0px 0px; display: none;"></iframe>
    </form>
</body>
</html>
