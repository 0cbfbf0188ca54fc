Imports Cylaza.Mediware.CAS.Core
Imports Cylaza.Mediware.CAS.SqlDataLayer

Namespace Cylaza.Mediware.CAS.Domain
    ''' <summary>
    ''' Reads per-doctor, hospital-wide, outlet and menu settings. Each DTO keeps its defaults when
    ''' no row matches.
    ''' </summary>
    Public Class SettingsBLL
        Public Function GetDoctorSettings(ByVal doCode As String) As DoctorSettingsDto
            Dim dto As New DoctorSettingsDto
            Dim dt As DataTable = New ClassDbFunctions().GetDataTable("select * from doctor_settings where do_code = @p0", doCode)
            If dt.Rows.Count > 0 Then
                ' Equals(True) gives True only for a boolean true value, so a database null or
                ' false gives False without a cast.
                dto.EnableTextSelection = dt.Rows(0)("enable_text_selection").Equals(True)
                dto.ShowSignificantData = dt.Rows(0)("show_significant_data").Equals(True)
            End If
            Return dto
        End Function

        Public Function GetHospitalSettings() As HospitalSettingsDto
            Dim dto As New HospitalSettingsDto
            ' limit 1 without an order by leaves open which row is used when the table holds
            ' several.
            Dim dt As DataTable = New ClassDbFunctions().GetDataTable("select * from hospital_settings limit 1")
            If dt.Rows.Count > 0 Then
                Dim dr As DataRow = dt.Rows(0)
                dto.EnablePACSButton = dr("enable_pacs_button").Equals(True)
                ' Appending "" turns a database null column into "".
                dto.PacsLink = dr("pacs_link") & ""
                dto.PacsLinkPublic = dr("pacs_link_public") & ""
                dto.PatNoValueinPACS = dr("patno_value_in_pacs").Equals(True)
                dto.PacsLinkFormat = dr("pacs_link_format") & ""
                dto.PacsUserName = dr("pacs_user_name") & ""
                dto.PacsPassword = dr("pacs_password") & ""
                dto.DefaultUnitOfTemp = dr("default_unit_of_temp") & ""
            End If
            Return dto
        End Function

        ' How patient numbers are made: OPC_CHAR, OPC_PATNOGENMODE, OPC_FIRST.
        Public Function GetParamDetailsForPACS() As DataTable
            ' Returns all rows as stored, with no filter.
            Return New ClassDbFunctions().GetDataTable("select * from patno_params")
        End Function
    End Class

    Public Class NurseStationBLL
        Public Function GetNurseParam(ByVal outletCode As String) As NurseStationDto
            Dim dto As New NurseStationDto
            Dim dt As DataTable = New ClassDbFunctions().GetDataTable("select * from nurse_params where outlet_code = @p0", outletCode)
            ' Same rule as the doctor flags: a missing row or a null value leaves False.
            If dt.Rows.Count > 0 Then dto.SHOWSIGNIFICANTDATA = dt.Rows(0)("showsignificantdata").Equals(True)
            Return dto
        End Function
    End Class

    Public Class MenuBLL
        ' The menu rights (CMENU_UNIQUEID) of a user of a hospital in a module.
        Public Function GetUserMenuData(ByVal hoCode As String, ByVal userCode As String, ByVal userName As String, ByVal moduleCode As String, ByVal ParamArray others() As Object) As DataTable
            ' userName and others are not used. One row comes back per granted menu right, and an
            ' empty table means no rights.
            Return New ClassDbFunctions().GetDataTable("select cmenu_uniqueid from user_menu_rights where ho_code = @p0 and user_code = @p1 and module = @p2", hoCode, userCode, moduleCode)
        End Function
    End Class
End Namespace
