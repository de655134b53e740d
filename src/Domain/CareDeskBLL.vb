Imports Cylaza.Mediware.CAS.Core
Imports Npgsql

Namespace Cylaza.Mediware.CAS.Domain

    ''' <summary>
    ''' The care desk's patients, doctors and nurse notes. A visit's ER care desk note is its
    ''' nurse note of type ERASSESSMENT.
    ''' </summary>
    Public Class CareDeskBLL

        Private Const ERAssessment As String = "ERASSESSMENT"
        Private Const NoteColumns As String = "na_code, na_slno, ent_date, us_code, triage"

        ''' <summary>The patient's row, with PTC_PTNAME.</summary>
        Public Function GetPatientDetails(ByVal ptNo As String, ByVal entDate As Date) As DataTable
            Return GetTable("SELECT ptc_ptno, ptc_ptname FROM patient_master WHERE ptc_ptno = @pt_no", Param("pt_no", ptNo))
        End Function

        ''' <summary>The visit's notes of the given type, newest first.</summary>
        Public Function GetNurseNotes(ByVal ptNo As String, ByVal visitNo As String, ByVal naType As String) As DataTable
            Return GetTable("SELECT " & NoteColumns & " FROM nurse_notes WHERE pt_no = @pt_no AND vs_slno = @vs_slno" &
                            " AND na_type = @na_type ORDER BY ent_date DESC, na_slno DESC",
                            Param("pt_no", ptNo), Param("vs_slno", visitNo), Param("na_type", naType))
        End Function

        ''' <summary>
        ''' Note naSlno of the given type; with prevData "Previous", the patient's latest note of
        ''' that type instead, which the caller asks for when the visit has none of its own.
        ''' </summary>
        Public Function LoadPrevNextAssessments(ByVal entDate As Date, ByVal naSlno As Integer, ByVal prevData As String, ByVal ptNo As String, ByVal doCode As String, ByVal naType As String) As DataTable
            Dim filter As String = If(prevData = "Previous", "pt_no = @pt_no", "na_slno = @na_slno")
            Return GetTable("SELECT " & NoteColumns & " FROM nurse_notes WHERE na_type = @na_type AND " & filter &
                            " ORDER BY ent_date DESC, na_slno DESC LIMIT 1",
                            Param("na_type", naType), Param("pt_no", ptNo), Param("na_slno", naSlno))
        End Function

        ''' <summary>The pain assessments of the visit that note naSlno belongs to.</summary>
        Public Function GetPainAssessments(ByVal naSlno As Integer) As DataTable
            Return GetTable("SELECT " & NoteColumns & " FROM nurse_notes WHERE na_type = 'PAINASSESSMENT' AND (pt_no, vs_slno) =" &
                            " (SELECT pt_no, vs_slno FROM nurse_notes WHERE na_slno = @na_slno) ORDER BY ent_date DESC",
                            Param("na_slno", naSlno))
        End Function

        ''' <summary>
        ''' The ER nurses' notes of the visit that note naSlno belongs to; with prevData
        ''' "Previous", all of the patient's.
        ''' </summary>
        Public Function GetERNursesNotes(ByVal naSlno As Integer, ByVal prevData As String, ByVal ptNo As String, ByVal doCode As String) As DataTable
            Dim filter As String = If(prevData = "Previous", "", " AND vs_slno = (SELECT vs_slno FROM nurse_notes WHERE na_slno = @na_slno)")
            Return GetTable("SELECT " & NoteColumns & " FROM nurse_notes WHERE na_type = 'ERNURSESNOTES' AND pt_no = @pt_no" & filter &
                            " ORDER BY ent_date DESC", Param("pt_no", ptNo), Param("na_slno", naSlno))
        End Function

        ''' <summary>The US_CODE of the visit's note naSlno, or "" when there is none.</summary>
        Public Function GetNurseNotesOnDate(ByVal ptNo As String, ByVal visitNo As String, ByVal naSlno As Integer) As String
            Return Convert.ToString(GetValue("SELECT us_code FROM nurse_notes WHERE pt_no = @pt_no AND vs_slno = @vs_slno AND na_slno = @na_slno",
                                             Param("pt_no", ptNo), Param("vs_slno", visitNo), Param("na_slno", naSlno)))
        End Function

        ''' <summary>The doctor's row, with DOC_NAME and the department DT_CODE.</summary>
        Public Function GetDoctorName(ByVal docCode As String) As DataTable
            Return GetTable("SELECT doc_name, dt_code FROM doctor_master WHERE doc_code = @doc_code", Param("doc_code", docCode))
        End Function

        ''' <summary>
        ''' Saves the visit's ER care desk note. PageMode 0 creates it and sets dto.NASlno; PageMode
        ''' 1 updates note dto.NASlno and keeps its author. The form name says which part of the
        ''' note is written: TRIAGEASSESSMENT writes the triage category and its date, when
        ''' CATriageExist. The page passes Nothing for details, which no part written here needs.
        ''' Returns True when the note is stored.
        ''' </summary>
        Public Function SaveERCareDeskNote(ByVal dto As CareDeskdto, ByVal details As Object, ByVal formName As String) As Boolean
            Dim writeTriage As Boolean = formName = "TRIAGEASSESSMENT" AndAlso dto.CATriageExist
            Dim sql As String
            If dto.PageMode = 0 Then
                sql = "INSERT INTO nurse_notes (na_type, pt_no, vs_slno, visit_date, visit_status, doc_code, ho_code, us_code, ent_date, edit_date, triage, triage_date)" &
                      " VALUES (@na_type, @pt_no, @vs_slno, @visit_date, @visit_status, @doc_code, @ho_code, @us_code, @ent_date, @edit_date, @triage, @triage_date) RETURNING na_slno"
            Else
                sql = "UPDATE nurse_notes SET edit_date = @edit_date" & If(writeTriage, ", triage = @triage, triage_date = @triage_date", "") &
                      " WHERE na_slno = @na_slno AND na_type = @na_type RETURNING na_slno"
            End If
            Using conn As NpgsqlConnection = NewConnection(), cmd As New NpgsqlCommand(sql, conn)
                cmd.Parameters.AddRange({Param("na_type", ERAssessment), Param("na_slno", dto.NASlno), Param("pt_no", dto.PatientNo),
                    Param("vs_slno", dto.VisitSlNo), Param("visit_date", dto.VisitDate.Date), Param("visit_status", dto.VisitStatus),
                    Param("doc_code", dto.DocCode), Param("ho_code", dto.MultiHospitalCode), Param("us_code", dto.UserCode),
                    Param("ent_date", dto.ENT_DATE), Param("edit_date", dto.EditDate),
                    Param("triage", If(writeTriage, dto.CATriage, Nothing)), Param("triage_date", If(writeTriage, CObj(dto.TRIAGE_DATE), Nothing))})
                Dim naSlno As Object = cmd.ExecuteScalar()
                If naSlno Is Nothing Then Return False
                dto.NASlno = CInt(naSlno)
                Return True
            End Using
        End Function

    End Class

End Namespace
