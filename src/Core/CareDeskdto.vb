Namespace Cylaza.Mediware.CAS.Core

    ''' <summary>
    ''' A care desk note of a patient's visit, as a page saves it.
    ''' </summary>
    Public Class CareDeskdto
        Public Property MultiHospitalCode As String
        Public Property PatientNo As String
        Public Property DocCode As String
        Public Property UserCode As String
        ''' <summary>0 creates the note, 1 updates note NASlno.</summary>
        Public Property PageMode As Integer
        Public Property VisitDate As Date
        Public Property VisitStatus As String
        Public Property VisitSlNo As String
        Public Property NACode As Integer
        ''' <summary>The note's serial number; a save in PageMode 0 sets it.</summary>
        Public Property NASlno As Integer
        Public Property ENT_DATE As Date
        Public Property EditDate As Date
        ''' <summary>True when CATriage and TRIAGE_DATE are to be written.</summary>
        Public Property CATriageExist As Boolean
        Public Property CATriage As String
        Public Property TRIAGE_DATE As Date
    End Class

End Namespace
