Namespace Cylaza.Mediware.CAS.Core

    ''' <summary>
    ''' A doctor's settings.
    ''' </summary>
    Public Class DoctorSettingsDto
        ''' <summary>"Y" loads the patient's earlier assessment when a visit has none.</summary>
        Public Property LoadHistory As String = ""
    End Class

End Namespace
