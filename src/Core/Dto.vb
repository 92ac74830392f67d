Namespace Cylaza.Mediware.CAS.Core
    Public Class HospitalSettingsDto
        ''' <summary>
        ''' Stays empty when hospitalsettings has no row or a null path, because SettingsBLL falls
        ''' back to an empty default.
        ''' </summary>
        Public Property WebImagePath As String = ""
    End Class

    Public Class DoctorSettingsDto
        ''' <summary>
        ''' 0 when the doctor has no settings row.
        ''' </summary>
        Public Property FixedConsultPanel As Integer
    End Class

    Public Class DoctorDto
        Public Property Salutation As String = ""
        Public Property DocName As String = ""
        Public Property DocQualification As String = ""
    End Class

    Public Class VisitDto
        Public Property IsDonor As Boolean
    End Class
End Namespace
