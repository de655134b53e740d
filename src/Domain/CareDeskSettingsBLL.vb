Imports Cylaza.Mediware.CAS.Core

Namespace Cylaza.Mediware.CAS.Domain

    ''' <summary>
    ''' Reads a hospital's care desk settings from caredesk_settings by its hospital code.
    ''' </summary>
    Public Class CareDeskSettingsBLL

        ''' <summary>The hospital's care desk settings; a hospital with none gets the defaults.</summary>
        Public Function GetCareDeskSettings(ByVal hoCode As String) As CareDeskSettingsDto
            ' A new DTO starts with BlockAssessmentEdit False, and a hospital with no row keeps
            ' that.
            Dim settings As New CareDeskSettingsDto
            Dim blockEdit As Object = GetValue("SELECT block_assessment_edit FROM caredesk_settings WHERE ho_code = @ho_code", Param("ho_code", hoCode))
            ' GetValue gives Nothing when no row matches, so only a found row replaces the
            ' default, through CBool.
            If blockEdit IsNot Nothing Then settings.BlockAssessmentEdit = CBool(blockEdit)
            Return settings
        End Function

    End Class

End Namespace
