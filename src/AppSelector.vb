''' <summary>
''' Code-behind of AppSelector.aspx: fills the hospital and module lists, the menu, the header and the
''' licence labels, and saves the signed-in user's default hospital and module.
''' </summary>
Public Class AppSelector
    Inherits Page
    Implements IRequiresSessionState

    ''' <summary>The licence is read once and kept for the application; Refresh License reads it again.</summary>
    Private Shared CurrentLicense As License = DataStore.ReadLicense()

    Protected WithEvents form1 As HtmlForm
    Protected WithEvents DivTopHeader, lblHospital, lblHospitalAddress, divAppSelector, divMenu As HtmlGenericControl
    Protected WithEvents lblLicenseInfo, lblLicenseCompany, lblLicenseInfoPopup, lblLicenseCompanyPopup, lblLicenseSerialPopup As HtmlGenericControl
    Protected WithEvents cmbDefaultHospital, cmbModules As DropDownList
    Protected WithEvents btnSaveHospital, btnSave, btnRefreshLicense As HtmlInputButton

    Private ReadOnly Property UserName As String
        Get
            Return CStr(Session("UserName"))
        End Get
    End Property

    ''' <summary>
    ''' Runs before the click handlers. On the first request it binds the page and fills both lists
    ''' with the user's saved defaults preselected. On every request it rebuilds the menu.
    ''' </summary>
    Private Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim modules As List(Of AppModule) = DataStore.GetModules()
        ' On a postback the lists come back from view state with the posted selection, so filling
        ' them again would duplicate their items and lose that selection.
        If Not IsPostBack Then
            ' Binding fills the Module value in the close-button script; the lists are filled after it.
            DataBind()
            Dim defaults As UserDefault = DataStore.GetUserDefault(UserName)
            For Each hospital As Hospital In DataStore.GetHospitals()
                cmbDefaultHospital.Items.Add(New ListItem(hospital.Name, hospital.Id) With {.Selected = hospital.Id = defaults.HospitalId})
            Next
            For Each appModule As AppModule In modules
                cmbModules.Items.Add(New ListItem(appModule.Name, appModule.Code) With {.Selected = appModule.Code = defaults.ModuleCode})
            Next
        End If
        ' Anchors added in code are not kept in view state, so the menu must be added on each
        ' request, postbacks included.
        For Each appModule As AppModule In modules
            divMenu.Controls.Add(New HtmlAnchor With {.HRef = appModule.Link, .InnerText = appModule.Name})
        Next
    End Sub

    ''' <summary>
    ''' PreRender runs after the click handlers, so the header already shows a hospital saved in the
    ''' same postback. It re-reads the defaults from the file for that reason.
    ''' </summary>
    Private Sub Page_PreRender(sender As Object, e As EventArgs) Handles Me.PreRender
        Dim hospitals As List(Of Hospital) = DataStore.GetHospitals()
        Dim defaultId As String = DataStore.GetUserDefault(UserName).HospitalId
        ' A user with no saved hospital, or one whose saved Id is no longer listed, gets the first
        ' hospital. An empty hospital list makes First throw.
        Dim hospital As Hospital = If(hospitals.FirstOrDefault(Function(h) h.Id = defaultId), hospitals.First())
        lblHospital.InnerText = hospital.Name
        lblHospitalAddress.InnerText = hospital.Address
        ' CurrentLicense is Nothing when no licence file exists, and an empty License then clears
        ' the labels instead of failing.
        Dim license As License = If(CurrentLicense, New License)
        lblLicenseInfo.InnerText = license.Info
        lblLicenseInfoPopup.InnerText = license.Info
        lblLicenseCompany.InnerText = license.Company
        lblLicenseCompanyPopup.InnerText = license.Company
        lblLicenseSerialPopup.InnerText = license.SerialNumber
    End Sub

    Private Sub btnSaveHospital_ServerClick(sender As Object, e As EventArgs) Handles btnSaveHospital.ServerClick
        ' Only the hospital is changed; the module keeps the value that SaveDefault read from the
        ' file.
        SaveDefault(Sub(defaults) defaults.HospitalId = cmbDefaultHospital.SelectedValue)
    End Sub

    Private Sub btnSave_ServerClick(sender As Object, e As EventArgs) Handles btnSave.ServerClick
        SaveDefault(Sub(defaults) defaults.ModuleCode = cmbModules.SelectedValue)
    End Sub

    ''' <summary>Saves one of the user's defaults, then shows "Saved." or the error's message.</summary>
    Private Sub SaveDefault(change As Action(Of UserDefault))
        ' Starts as the success message and is replaced only if reading, changing or saving
        ' throws.
        Dim script As String = "$('#divSaveMessage').show();"
        Try
            ' Reading the stored defaults first keeps the field that this click does not change.
            Dim defaults As UserDefault = DataStore.GetUserDefault(UserName)
            change(defaults)
            DataStore.SaveUserDefault(defaults)
        Catch ex As Exception
            ' The message is encoded so that quotes or line breaks in it cannot end the
            ' single-quoted string literal.
            script = "$('#divErrorMessage').text('" & HttpUtility.JavaScriptStringEncode(ex.Message) & "').show();"
        End Try
        ' The fixed key registers at most one message per request, and True wraps the script in
        ' script tags.
        ClientScript.RegisterStartupScript(GetType(AppSelector), "SaveMessage", script, True)
    End Sub

    Private Sub btnRefreshLicense_ServerClick(sender As Object, e As EventArgs) Handles btnRefreshLicense.ServerClick
        ' The field is Shared, so the new licence shows for every user in the application, and
        ' nothing else reads the file again.
        CurrentLicense = DataStore.ReadLicense()
    End Sub

End Class
