<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="TriageAssessment.aspx.vb" Inherits="CareDesk_TriageAssessment" %>

<!DOCTYPE html>

<html xmlns="http://www.w3.org/1999/xhtml">
<head runat="server">
    <title>Triage Assessment</title>
    <link href="../css/EMRPatientRecord.css" rel="stylesheet" type="text/css" />
      <link href="../css/NSStyle.css" rel="stylesheet" type="text/css" />
<link href="../css/EMRStyle.css" rel="stylesheet" type="text/css" />
  <link rel="Stylesheet" href="../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css" type="text/css" />
     <link rel="stylesheet" href="../CSS/jquery.datetimepicker.css" type="text/css" media="all" />
    <script src="../Scripts/jquery-1.10.2.min.js" type="text/javascript"></script>
    <script src="../Scripts/TriageAssessment.js" type="text/javascript"></script>
    <script type="text/javascript">
        $(document).ready(function () {
            $(function () {
                $('.triageRadio').radioTabbable();
            });

            if ('<%=HttpUtility.JavaScriptStringEncode(Request("FromDyn"))%>' == "N") {
                $('#divtriagemaster .navChk').each(function () {
                    LoadTriage($(this).attr('slno'));

                });
            }
            else {
                $('#divtriagemaster .navChk').each(function () {
                    if ($(this).text() == 'Fast Track') {
                        LoadTriage($(this).attr('slno'));
                    }
                });
            }
            $('#divtriagemaster .navChk:first').click();
            window.parent.postMessage($(document).height() + 30, '*');
        });
    </script>
   
</head>
<body>
    <div class="TitleDisplay">
        <span id="spnTriageTitle">Triage Assessments</span> <span id="EntryDate" runat="server"></span>
    </div>
    <form id="form1" runat="server">
        
        <div id="divErrorMessage">
        </div>
        <div id="divMessage" class="divNormalMessage" style="display: none">
        </div>
        <asp:ScriptManager ID="ScriptManager1" runat="server">
        </asp:ScriptManager>
        <div class="contents_container">
            <asp:UpdatePanel ID="updatepanel4" runat="server">
                <ContentTemplate>                                
             
                                    <input id="hdnTriage" type="hidden" runat="server" />
                                    <div id="divtriage" runat="server" style="float: left;">
                                        <input id="OPtImedte" runat="server" type="radio" name="OPtTriage" value="I" /><label class="adt-radio-label" for="OPtImedte">Immediate</label><label class="adt-radio-label minCircle" style="background-color: limegreen; border: 1px solid #4CAB4C"></label>
                                        <input id="OPtObser" runat="server" type="radio" name="OPtTriage" value="O" /><label class="adt-radio-label" for="OPtObser">Observe</label><label class="adt-radio-label minCircle" style="background-color: yellow; border: 1px solid #E1E10E"></label>
                                        <input id="OPtWait" runat="server" type="radio" name="OPtTriage" value="W" /><label class="adt-radio-label" for="OPtWait">Wait</label><label class="adt-radio-label minCircle" style="background-color: gold; border: 1px solid #DDA40B"></label>
                                        <input id="OPtDismis" runat="server" type="radio" name="OPtTriage" value="D" /><label class="adt-radio-label" for="OPtDismis">Dismis</label><label class="adt-radio-label minCircle" style="background-color: orange; border: 1px solid #E1E10E"></label>
                                        <input id="OPtExptnt" runat="server" type="radio" name="OPtTriage" value="E" /><label class="adt-radio-label" for="OPtExptnt">Expectant</label><label class="adt-radio-label minCircle" style="background-color: red; border: 1px solid red"></label>
                                    </div>
                                    <div id="divtriagemaster" runat="server" style="float: left;">
                                    </div>
                                    <div class="LineSeperator"></div>
                </ContentTemplate>
            </asp:UpdatePanel>

            <div id="div3" class="LGBorder LGShadow" style="position: fixed; bottom: -4px; left: 0px; background-color: #f1f1f1; width: 100%; padding: 10px; text-align: right;">
                <asp:HiddenField ID="hdnSelectedTab" runat="server" Value="0" />
                <div style="float: left; padding-top: 2px;">
                </div>
                <asp:UpdatePanel ID="updatepanel9" runat="server">
                        <ContentTemplate>
                            <asp:Button ID="btnSave" runat="server" class="NewButton eventSave SaveRights" UseSubmitBehavior="False" Text="Save" value="Save" Style="margin-right: 25px; margin-left: 3px;" />
                        </ContentTemplate>
                    </asp:UpdatePanel>
                
                <asp:HiddenField ID="hdnVsSlno" runat="server" Value="0" />
                <asp:HiddenField ID="hdnNaCode" runat="server" Value="0" />
                <asp:HiddenField ID="hdnNaSlno" runat="server" Value="0" />
                <asp:HiddenField ID="hdnPageMode" runat="server" Value="0" />
                <asp:HiddenField ID="hdnDeptCode" runat="server" Value="0" />
                <asp:HiddenField ID="hdnNewMode" runat="server" Value="0" />
                <asp:HiddenField ID="hdnBlockEdit" runat="server" Value="False" />
            </div>
        </div>
    </form>
</body>
</html>
