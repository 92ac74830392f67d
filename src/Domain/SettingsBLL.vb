Imports Cylaza.Mediware.CAS.Core

Namespace Cylaza.Mediware.CAS.Domain
    Public Class SettingsBLL
        Public Function GetHospitalSettings() As HospitalSettingsDto
            Dim hsDto As New HospitalSettingsDto
            ' With no ORDER BY, LIMIT 1 reads whichever row the database returns first; no row
            ' gives an empty path.
            hsDto.WebImagePath = DBHelper.GetString("SELECT webimagepath FROM hospitalsettings LIMIT 1", "")
            Return hsDto
        End Function

        'FixedConsultPanel: 0 none, 1 menu, 2 patient panel, 3 both
        Public Function GetDoctorSettings(ByVal sDoCode As String) As DoctorSettingsDto
            Dim dsDto As New DoctorSettingsDto
            ' No settings row yields the default 0; CInt throws if the stored text is not a
            ' number.
            dsDto.FixedConsultPanel = CInt(DBHelper.GetString("SELECT fixedconsultpanel FROM doctorsettings WHERE docode = @p0", "0", sDoCode))
            Return dsDto
        End Function
    End Class
End Namespace
