' Renders a triage category picker for an emergency visit, loads any existing assessment for the
' patient and visit into hidden fields and radio buttons, and saves the chosen category. On the
' first request, Page_Load builds the radios and reads the block-edit setting into hdnBlockEdit.
' It then runs SetMode, which calls LoadPatientDetails, then LoadPrevNextAssessments, then
' LoadValuestoControls. Between requests, state lives in the hidden fields hdnNaCode, hdnNaSlno,
' hdnPageMode, hdnVsSlno and hdnTriage. On save, btnSave_Click copies them through FillCareDeskDTO
' into _objCareDeskdto, saves, and reopens the page for the saved record.
Imports Cylaza.Mediware.CAS.Core
Imports System.IO
Imports System.Data
Imports System.Text
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Web.SessionState

Partial Class CareDesk_TriageAssessment
    Inherits System.Web.UI.Page

    Dim _genFun As New GenFunction
    ''' <summary>
    ''' A new page instance is built for each request, so these fields do not carry values across
    ''' postbacks; the hidden fields do that.
    ''' </summary>
    Dim _objCaredeskBLL As New Cylaza.Mediware.CAS.Domain.CareDeskBLL
    Dim _objCareDeskdto As New Cylaza.Mediware.CAS.Core.CareDeskdto
    ''' <summary>
    ''' Set to "PrevHistory" only before a history load, so that LoadPrevNextAssessments leaves the
    ''' controls untouched.
    ''' </summary>
    Dim Resultset As String = ""
    Dim PrevData As String = ""

    '-----Page Load--------
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim objGenFun As New GenFunction

        ' TriageMast is queued on every request, postbacks included, and runs once the client
        ' document is ready.
        objGenFun.CheckSession()
        RunScript("TriageMast();", True)
        ' The rest runs on the first request only; on a postback the hidden fields already hold
        ' the values posted back by the browser.
        If Not IsPostBack Then
            LoadTriage()
            hdnVsSlno.Value = Request.Item("VisitNo")
            ' Must run before SetMode, because LoadPatientDetails and LoadPrevNextAssessments read
            ' hdnBlockEdit to decide whether to disable Save.
            PageParameterSettings()
            SetMode()

        End If
    End Sub

    'Load Triage
    Private Sub LoadTriage()
        Dim objSetDL As New Cylaza.Mediware.CAS.Domain.CASettingsBLL
        Dim dt As New DataTable
        Dim str As New StringBuilder
        dt = objSetDL.LoadTriageMaster("")

        ' With master rows, generated radio markup replaces the static triage block; with none,
        ' the static divtriage is shown and the attended panel is shifted down.
        If dt.Rows.Count > 0 Then

            divtriage.Visible = False
            divtriagemaster.Visible = True

            For Each dr As DataRow In dt.Rows

                ' Each code I, O, W, D or E maps to a fixed element id that LoadValuestoControls
                ' later checks through jQuery; rows with any other code produce no radio. All
                ' radios share the name OPtTriage, so only one can be selected, and each label's
                ' for attribute ties the coloured label to its radio.
                If dr("TriageDefault") = "I" Then
                    str.AppendLine("<input type='radio' class='triageRadio' id='OPtImedte' value='" & dr("TriageDefault") & "'  name='OPtTriage'/>")
                    str.AppendLine("<label for='OPtImedte' class='TriageLblStyle' style='background-color:" & dr("color") & ";color:" & dr("FontColor") & ";cursor:pointer;border:1px solid;border-color:" & dr("color") & "'><b>" & dr("TriageName") & "</b></label>")
                ElseIf dr("TriageDefault") = "O" Then
                    str.AppendLine("<input type='radio' class='triageRadio' id='OPtObser' runat='server' value='" & dr("TriageDefault") & "' name='OPtTriage' />")
                    str.AppendLine("<label for='OPtObser' class='TriageLblStyle' style='background-color:" & dr("color") & ";color:" & dr("FontColor") & ";cursor:pointer;border:1px solid;border-color:" & dr("color") & "'><b>" & dr("TriageName") & "</b></label>")
                ElseIf dr("TriageDefault") = "W" Then
                    str.AppendLine("<input type='radio' class='triageRadio' id='OPtWait' value='" & dr("TriageDefault") & "' name='OPtTriage'/>")
                    str.AppendLine("<label for='OPtWait' class='TriageLblStyle' style='background-color:" & dr("color") & ";color:" & dr("FontColor") & ";cursor:pointer;border:1px solid;border-color:" & dr("color") & "'><b>" & dr("TriageName") & "</b></label>")
                ElseIf dr("TriageDefault") = "D" Then
                    str.AppendLine("<input type='radio' class='triageRadio' id='OPtDismis' value='" & dr("TriageDefault") & "' name='OPtTriage'/>")
                    str.AppendLine("<label for='OPtDismis' class='TriageLblStyle' style='background-color:" & dr("color") & ";color:" & dr("FontColor") & ";cursor:pointer;border:1px solid;border-color:" & dr("color") & "'><b>" & dr("TriageName") & "</b></label>")
                ElseIf dr("TriageDefault") = "E" Then
                    str.AppendLine("<input type='radio' class='triageRadio' id='OPtExptnt' value='" & dr("TriageDefault") & "'  name='OPtTriage'/>")
                    str.AppendLine("<label for='OPtExptnt' class='TriageLblStyle' style='background-color:" & dr("color") & ";color:" & dr("FontColor") & ";cursor:pointer;border:1px solid;border-color:" & dr("color") & "'><b>" & dr("TriageName") & "</b></label>")
                End If
            Next

            str.AppendLine("<br/>")
            divtriagemaster.InnerHtml = str.ToString()
        Else
            RunScript("$('#divAttended').css('margin-top','9%');", True)
            divtriage.Visible = True
            divtriagemaster.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' With addScriptTag True, the script is wrapped in a jQuery document-ready handler, so it runs
    ''' after the generated markup exists.
    ''' </summary>
    Public Sub RunScript(ByVal Script As String, Optional ByVal addScriptTag As Boolean = False)
        If addScriptTag Then Script = "$(document).ready(function() {   " + Script + "});"
        ' The key combines the time to the second with Rnd(1500), a fraction between 0 and 1, so
        ' several scripts registered in one request get distinct keys; a repeated key for the same
        ' type would be ignored.
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), DateTime.Now.ToString("yyyyMMddHHmmss") + CStr(Rnd(1500)), Script, True)
    End Sub
    Public Sub PageParameterSettings()

        Dim ObjGen As New GenFunction

        Try
            Dim objCareDesk As New Cylaza.Mediware.CAS.Core.CareDeskSettingsDto
            Dim _objCareDeskDL As New Cylaza.Mediware.CAS.Domain.CareDeskSettingsBLL
            ' Settings are looked up by the hospital code held in session.
            objCareDesk = _objCareDeskDL.GetCareDeskSettings(Session("hocode"))

            ' The hidden field stores the text form of the Boolean, which later code compares
            ' against True.
            If objCareDesk.BlockAssessmentEdit = True Then
                hdnBlockEdit.Value = True
            Else
                hdnBlockEdit.Value = False
            End If

        Catch sqlex As Exception
            ' On failure the error is logged and hdnBlockEdit keeps whatever value it already had.
            ObjGen.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + sqlex.Message + " Exception Path : " + Web.HttpContext.Current.Request.RawUrl, sqlex, "", "")
        End Try

    End Sub
    ''' <summary>
    ''' Resets the hidden record identifiers to 0, the same state LoadPatientDetails uses for a new
    ''' entry.
    ''' </summary>
    Public Sub clearData()
        hdnNaCode.Value = 0
        hdnNaSlno.Value = 0
        hdnPageMode.Value = 0
        hdnVsSlno.Value = 0
    End Sub
    Public Sub SetMode()
        Dim objgen As New GenFunction
        Dim Ent_Date As Date
        ' LoadPatientDetails runs unless both ENTDate and NASLNO are in the query string while not
        ' in new mode; that case only converts ENTDate into a local.
        If IsNothing(Request.Item("ENTDate")) = False And IsNothing(Request.Item("NASLNO")) = False And hdnNewMode.Value = "0" Then
            objgen.ConvertToDate(Request.Item("ENTDate"), Ent_Date, "dd/MM/yyyy HH:mm:ss")
        Else
            LoadPatientDetails()
        End If
    End Sub
    Public Sub LoadPatientDetails()
        Dim DocCode As String
        ' Pt_No and DoCode come from the query string; if either is missing, the Length checks
        ' inside the Try throw and the error is logged.
        Dim ptno As String = Request.Item("Pt_No")
        DocCode = Request.Item("DoCode")
        Dim dtPtDetails As New DataTable()
        Dim ptname As String
        Dim dtNARecords As New DataTable
        Dim VisitNo As String
        Dim Ent_Date As Date
        Dim AssessmentsLoaded As Integer = 0


        Dim objDrSettings As New Cylaza.Mediware.CAS.Core.DoctorSettingsDto
        Dim objSettingsBL As New Cylaza.Mediware.CAS.Domain.SettingsBLL
        ' Doctor settings are read outside the Try, so a failure here is not caught by this
        ' method.
        objDrSettings = objSettingsBL.GetDoctorSettings(Request.Item("DoCode"))

        If Not IsNothing(Request.Item("VisitNo")) Then
            VisitNo = Request.Item("VisitNo")
        Else
            VisitNo = ""
        End If

        Try
            If (ptno.Length > 0) Then
                ' Ent_Date still holds its default value at this point, because it is assigned
                ' only later from the notes row.
                dtPtDetails = _objCaredeskBLL.GetPatientDetails(ptno, Ent_Date)
                ' Reading Rows(0) needs at least one patient row; an empty table raises an error,
                ' which the Catch logs.
                ptname = IIf(IsDBNull(dtPtDetails.Rows(0)("PTC_PTNAME")), "", dtPtDetails.Rows(0)("PTC_PTNAME"))

                _objCareDeskdto.PatientNo = ptno
                dtNARecords = _objCaredeskBLL.GetNurseNotes(ptno, Request.Item("VisitNo"), "ERASSESSMENT")

                ' Edit path: an existing ER assessment is found and the page is not in new mode.
                ' The first row supplies the record identity, and page mode 1 marks an existing
                ' record. And, not AndAlso, means both sides are always evaluated.
                If dtNARecords IsNot Nothing AndAlso dtNARecords.Rows.Count > 0 And hdnNewMode.Value = "0" Then

                    hdnVsSlno.Value = Request.Item("VisitNo")

                    If Not IsDBNull(dtNARecords.Rows(0)("NA_CODE")) Then hdnNaCode.Value = CInt(dtNARecords.Rows(0)("NA_CODE"))


                    If Not IsDBNull(dtNARecords.Rows(0)("NA_SLNO")) Then
                        hdnNaSlno.Value = CInt(dtNARecords.Rows(0)("NA_SLNO"))
                    Else
                        hdnNaSlno.Value = ""
                    End If

                    hdnPageMode.Value = 1

                    ' The entry date is round-tripped through a fixed-format string before being
                    ' used to look up neighbouring assessments.
                    If Not IsDBNull(dtNARecords.Rows(0)("ENT_DATE")) Then
                        Dim StrDate As String = _genFun.GetDateString(dtNARecords.Rows(0)("ENT_DATE"), "dd/MM/yyyy HH:mm:ss")
                        _genFun.ConvertToDate(StrDate, Ent_Date, "dd/MM/yyyy HH:mm:ss")
                    End If
                    ' With block-edit on, Save is disabled when the stored author differs from the
                    ' session user; a null author leaves the button as it was.
                    If hdnBlockEdit.Value = True Then
                        If Not IsDBNull(dtNARecords.Rows(0)("US_CODE")) Then
                            If dtNARecords.Rows(0)("US_CODE") <> Session("UserCode") Then
                                btnSave.Enabled = False
                            Else
                                btnSave.Enabled = True
                            End If
                        End If
                    End If
                    ' Setting AssessmentsLoaded stops the history load below from also running.
                    If Not IsDBNull(dtNARecords.Rows(0)("NA_SLNO")) Then
                        LoadPrevNextAssessments(Ent_Date, CInt(dtNARecords.Rows(0)("NA_SLNO")), "", "", "")
                        AssessmentsLoaded = 1
                    End If

                ElseIf hdnNewMode.Value = "1" Or dtNARecords.Rows.Count = 0 Then

                    hdnVsSlno.Value = Request.Item("VisitNo")
                    hdnNaCode.Value = 0
                    hdnNaSlno.Value = 0
                    hdnPageMode.Value = 0

                End If

                '-- Loading Previous History---
                If AssessmentsLoaded = 0 AndAlso objDrSettings.LoadHistory = "Y" Then
                    PrevData = "Previous"
                    Resultset = "PrevHistory"
                    LoadPrevNextAssessments(Ent_Date, CInt(Request.Item("NASLNO")), PrevData, Request.Item("pt_no"), Request.Item("DoCode"))
                    hdnPageMode.Value = 0
                End If
                '----- 0 - Enabling Save ----- 1 - Disabling Save -----

                If IsNothing(Request.Item("ENTDate")) = False And hdnNewMode.Value = "0" Then
                    hdnPageMode.Value = 1
                End If
                ' The notes table and the zeroed counters are kept in session for use beyond this
                ' method.
                Session("dtNurse") = dtNARecords
                Session("PrevCount") = 0
                Session("NextCount") = 0
            End If

            ' A specific doctor code fills the department; an empty code or "All" clears it.
            If (DocCode.Length > 0) And DocCode <> "All" Then
                Dim dtDrDept As DataTable = _objCaredeskBLL.GetDoctorName(DocCode)
                ' The department code is taken only when the doctor row has a non-null name.
                If Not IsDBNull(dtDrDept.Rows(0)("DOC_NAME")) Then
                    hdnDeptCode.Value = dtDrDept.Rows(0)("DT_CODE").ToString()

                End If
            Else
                hdnDeptCode.Value = ""
            End If

        Catch sqlex As Exception
            _genFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + sqlex.Message + " Exception Path : " + Web.HttpContext.Current.Request.RawUrl, sqlex, "", "")
        End Try

    End Sub
    ''' <summary>
    ''' dt1 drives both the control filling and the edit lock. Patient and doctor are read from the
    ''' query string for all three queries.
    ''' </summary>
    Public Sub LoadPrevNextAssessments(ByVal ENT_date As Date, ByVal NaSlno As Integer, Optional ByVal PrevData As String = "", Optional ByVal PtNo As String = "", Optional ByVal DoCode As String = "")


        Try
            Dim dt1 As DataTable
            Dim dt2 As DataTable
            Dim dt3 As DataTable

            dt1 = _objCaredeskBLL.LoadPrevNextAssessments(ENT_date, NaSlno, PrevData, Request.Item("pt_no"), Request.Item("DoCode"), "ERASSESSMENT")
            dt2 = _objCaredeskBLL.GetPainAssessments(NaSlno)
            dt3 = _objCaredeskBLL.GetERNursesNotes(NaSlno, PrevData, Request.Item("pt_no"), Request.Item("DoCode"))


            If dt1 IsNot Nothing AndAlso dt1.Rows.Count > 0 Then


                ' In history mode the controls are not filled from dt1.
                If Resultset = "PrevHistory" Then

                Else
                    LoadValuestoControls(dt1)
                End If

                '--Disabling the save button----
                If dt1 IsNot Nothing Then
                    ' Looks up who wrote the note, so the same block-edit rule as in
                    ' LoadPatientDetails can be applied.
                    Dim US_CODE As String = _objCaredeskBLL.GetNurseNotesOnDate(Request.Item("Pt_No"), Request.Item("VisitNo"), NaSlno)
                    If hdnBlockEdit.Value = True Then
                        If Not String.IsNullOrEmpty(US_CODE) Then
                            If US_CODE <> Session("UserCode") Then
                                btnSave.Enabled = False
                            Else
                                btnSave.Enabled = True
                            End If
                        End If
                    End If
                End If

            End If

        Catch sqlex As Exception
            _genFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + sqlex.Message + " Exception Path : " + Web.HttpContext.Current.Request.RawUrl, sqlex, "", "")
        End Try
    End Sub


    'This function is used to Fill the CareDesk Dto. Returns False when filling failed.
    Function FillCareDeskDTO() As Boolean
        Dim objGenFun As New GenFunction
        Try

            If Request.Item("Pt_No").Length > 0 Then
                _objCareDeskdto.MultiHospitalCode = Session("HoCode")

                ' VisitDate from the query string is parsed as dd/MM/yyyy into the DTO.
                objGenFun.ConvertToDate(Request.Item("VisitDate"), _objCareDeskdto.VisitDate, "dd/MM/yyyy")
                _objCareDeskdto.PatientNo = Request.Item("Pt_No")

                _objCareDeskdto.DocCode = Request.Item("DoCode")
                _objCareDeskdto.UserCode = Session("UserCode").ToString()

                ' Page mode 0 means a new record and 1 an existing one, as set by the load methods
                ' and posted back in the hidden field.
                _objCareDeskdto.PageMode = Convert.ToInt32(hdnPageMode.Value)
                _objCareDeskdto.VisitStatus = Request.Item("VisitStatus")
                ' The record identity comes from the hidden fields that were filled on the first
                ' load and posted back.
                _objCareDeskdto.VisitSlNo = hdnVsSlno.Value
                _objCareDeskdto.NACode = hdnNaCode.Value
                _objCareDeskdto.NASlno = hdnNaSlno.Value
                ' The entry and edit dates are both derived from the current time.
                objGenFun.ConvertToDate(System.DateTime.Now.ToString(), _objCareDeskdto.ENT_DATE, "dd/MM/yyyy")
                objGenFun.ConvertToDate(System.DateTime.Now.ToString(), _objCareDeskdto.EditDate, "dd/MM/yyyy")

                ' The triage fields are set only when a category is chosen; the triage date reuses
                ' the visit date.
                If hdnTriage.Value <> "" Then
                    objGenFun.ConvertToDate(Request.Item("VisitDate"), _objCareDeskdto.TRIAGE_DATE, "dd/MM/yyyy")
                    _objCareDeskdto.CATriageExist = True
                    _objCareDeskdto.CATriage = hdnTriage.Value
                End If

            End If
            Return True

        Catch sqlex As Exception
            objGenFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + sqlex.Message + " Exception Path : " + Web.HttpContext.Current.Request.RawUrl, sqlex, "", "")
            Return False
        End Try
    End Function

    'loading Previous Assessments
    Public Sub LoadValuestoControls(ByVal dtAssessment As DataTable)
        Try
            Dim dr As DataRow
            dr = dtAssessment.Rows(0)

            ' IIf evaluates both branches, which is harmless here because reading a DBNull column
            ' does not throw.
            hdnNaCode.Value = IIf(Not IsDBNull(dr("NA_CODE")), dr("NA_CODE"), "0")
            hdnNaSlno.Value = IIf(Not IsDBNull(dr("NA_SLNO")), dr("NA_SLNO"), "0")

            hdnPageMode.Value = 1

            If Not IsDBNull(dr("TRIAGE")) Then

                If dr("TRIAGE").ToString() = "I" Then
                    RunScript("$('#OPtImedte').attr('checked', 'checked');", True)
                    OPtImedte.Checked = True
                    hdnTriage.Value = "I"
                ElseIf dr("TRIAGE").ToString() = "O" Then
                    RunScript("$('#OPtObser').attr('checked', 'checked');", True)
                    OPtObser.Checked = True
                    hdnTriage.Value = "O"
                ElseIf dr("TRIAGE").ToString() = "W" Then
                    RunScript("$('#OPtWait').attr('checked', 'checked');", True)
                    OPtWait.Checked = True
                    hdnTriage.Value = "W"
                ElseIf dr("TRIAGE").ToString() = "D" Then
                    RunScript("$('#OPtDismis').attr('checked', 'checked');", True)
                    OPtDismis.Checked = True
                    hdnTriage.Value = "D"
                ElseIf dr("TRIAGE").ToString() = "E" Then
                    RunScript("$('#OPtExptnt').attr('checked', 'checked');", True)
                    OPtExptnt.Checked = True
                    hdnTriage.Value = "E"
                End If

            End If
        Catch sqlex As Exception
            _genFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + sqlex.Message + " Exception Path : " + Web.HttpContext.Current.Request.RawUrl, sqlex, "", "")
        End Try

    End Sub

    Protected Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' Without a selected category, a warning is shown, the client TriageMast setup is
        ' re-queued and nothing is saved.
        If hdnTriage.Value = "" Then
            _genFun.RunScript(Me, "ShowError('Warning','Please select triage category');", False)
            _genFun.RunScript(Me, "TriageMast();", True)
            Exit Sub
        End If

        If hdnTriage.Value <> "" Then
            ' FillCareDeskDTO returns True for an empty Pt_No, so the Length check is what blocks
            ' a save in that case.
            If FillCareDeskDTO() AndAlso Request.Item("Pt_No").Length > 0 Then

                Dim Istrue As Boolean = _objCaredeskBLL.SaveERCareDeskNote(_objCareDeskdto, Nothing, "TRIAGEASSESSMENT")

                If Istrue Then
                    ' On success the page reopens with the saved NASLNO, VisitDate, Pt_No, VisitNo
                    ' and DoCode, so the next load finds the record; a False result shows nothing.
                    _genFun.RunScript(Me, "window.open('TriageAssessment.aspx?NASLNO=" & QueryValue(_objCareDeskdto.NASlno) & "&VisitDate=" & QueryValue(_objCareDeskdto.VisitDate.ToString("dd/MM/yyyy")) & "&Pt_No=" & QueryValue(_objCareDeskdto.PatientNo) & "&VisitNo=" & QueryValue(_objCareDeskdto.VisitSlNo) & "&DoCode=" & QueryValue(_objCareDeskdto.DocCode) & "','_self')", True)
                    _genFun.RunScript(Me, "ShowError('Info','Data Saved');", False)
                    _genFun.RunScript(Me, "document.location.reload();", False)
                End If
            Else
                ' Reached when Pt_No is empty or the DTO could not be filled, and no save is attempted.
                _genFun.RunScript(Me, "ShowError('Error','Unable to save triage assessments');", False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Percent-encodes the value for the URL, then escapes it for a single-quoted JavaScript
    ''' literal; "A B" becomes "A%20B", and a null value becomes an empty string.
    ''' </summary>
    Private Shared Function QueryValue(ByVal value As Object) As String
        Return System.Web.HttpUtility.JavaScriptStringEncode(Uri.EscapeDataString(Convert.ToString(value)))
    End Function

End Class
