Imports Cylaza.Mediware.CAS.Core

Namespace Cylaza.Mediware.CAS.Domain

    Public Class SettingsBLL

        ''' <summary>The doctor's settings; a doctor with none gets the defaults.</summary>
        Public Function GetDoctorSettings(ByVal docCode As String) As DoctorSettingsDto
            ' The new DTO's LoadHistory is "". Because only "Y" loads history, a doctor without a
            ' doctor_settings row never loads it.
            Dim settings As New DoctorSettingsDto
            Dim loadHistory As Object = GetValue("SELECT load_history FROM doctor_settings WHERE doc_code = @doc_code", Param("doc_code", docCode))
            ' Only a found row replaces the default, and its value is kept as text, so a stored
            ' "Y" stays "Y".
            If loadHistory IsNot Nothing Then settings.LoadHistory = loadHistory.ToString()
            Return settings
        End Function

    End Class

End Namespace
