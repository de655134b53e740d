Namespace Cylaza.Mediware.CAS.Domain

    ''' <summary>
    ''' Created by the triage assessment page, which calls none of its members.
    ''' </summary>
    Public Class InPatientBLL
    End Class

End Namespace
