Namespace Cylaza.Mediware.CAS.Domain

    Public Class CASettingsBLL

        ''' <summary>
        ''' The triage categories with the code each stands for (TriageDefault), in the order
        ''' they were set up; "" gives all, a code only the categories of that code.
        ''' </summary>
        Public Function LoadTriageMaster(ByVal triageCode As String) As DataTable
            Return GetTable("SELECT triagename, triagedefault, color, fontcolor FROM triage_master" &
                            " WHERE @code = '' OR triagedefault = @code ORDER BY tm_slno", Param("code", triageCode))
        End Function

    End Class

End Namespace
