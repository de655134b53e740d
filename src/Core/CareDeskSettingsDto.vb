Namespace Cylaza.Mediware.CAS.Core

    ''' <summary>
    ''' A hospital's care desk settings.
    ''' </summary>
    Public Class CareDeskSettingsDto
        ''' <summary>When True, only its author may edit an assessment.</summary>
        Public Property BlockAssessmentEdit As Boolean
    End Class

End Namespace
