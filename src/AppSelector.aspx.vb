' Builds and renders the application-selector page entirely in code, on top of the AppSelector
' class it inherits. The constructor records the virtual path and, on the first construction only,
' loads a shared string resource and the list of file dependencies. FrameworkInitialize then
' points the page at that resource, builds the control tree and turns on request validation. Each
' __BuildControl function creates one server control, stores it in the inherited field of the same
' name, sets its ID and attributes, and returns it to its parent, which adds children in page
' order. The render delegates mix resource text and session values with child controls picked by
' index, so the order children are added must match those indexes.
Imports CylazaFx40.Sysatro.CAS.Domain
Imports CylazaFx40.Sysatro.CAS.Core

Namespace ASP
''' <summary>
''' Page class served for ~/AppSelector.aspx. It inherits AppSelector, so the control fields
''' assigned by the builders below are the same fields that the base class's code reads.
''' </summary>
Public Class appselector_aspx
    Inherits Global.AppSelector

    ''' <summary>
    ''' Set after the first constructor run, so the resource read and the dependency wrapping happen
    ''' once per AppDomain and not once per request. It guards the two shared fields below.
    ''' </summary>
    Private Shared __initialized As Boolean
    ''' <summary>
    ''' Holds the page's static text. FrameworkInitialize hands it to SetStringResourcePointer, and
    ''' CreateResourceBasedLiteralControl and WriteUTF8ResourceString then read slices of it by
    ''' offset and length.
    ''' </summary>
    Private Shared __stringResource As Object
    ''' <summary>
    ''' Wrapped dependency list, built once and added to every page instance in FrameworkInitialize.
    ''' </summary>
    Private Shared __fileDependencies As Object

    ''' <summary>
    ''' Runs for every request, because each request gets a new page object. Only the shared fields
    ''' are filled lazily.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        ' Set per instance before the shared check, so every page object knows its own path,
        ' including those created after initialization.
        Me.AppRelativeVirtualPath = "~/AppSelector.aspx"
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            ' Dim dependencies(1) declares indexes 0 and 1, which is room for exactly the markup
            ' file and its code file.
            Dim dependencies(1) As String
            dependencies(0) = "~/AppSelector.aspx"
            dependencies(1) = "~/AppSelector.aspx.vb"
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
    End Sub

#Region "Overrides"

    ''' <summary>
    ''' False means the page does not wire handlers such as Page_Load by name. Any handler in the
    ''' base class must be attached explicitly or it will never run.
    ''' </summary>
    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
        Get
            Return False
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Builds the literal that carries most of the inline script, the page style block and the
    ''' opening body tag. Its single data-bound slot holds the Module query value.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControl__control2() As System.Web.UI.DataBoundLiteralControl
        ' The arguments (2, 1) mean two static strings and one bound string. They render as static
        ' 0, then bound 0, then static 1, so the Module value lands between "if ('" and "' ==
        ' 'WP')".
        Dim ctrl As New System.Web.UI.DataBoundLiteralControl(2, 1)
        ' Starts with "');", which closes the SaveLocalStorage call left open by the page render
        ' delegate. That delegate renders this control straight after writing IdleMinutes, so
        ' moving this control breaks the script.
        ctrl.SetStaticString(0, "');" & vbCrLf &
            "            }" & vbCrLf &
            vbCrLf &
            "            $(""#divMenuContainer"").css({ ""height"": $(window).height() - headHeight - 80 + ""px"" });" & vbCrLf &
            vbCrLf &
            "            $('body').on('click', '#DivRightCloseButton', '', function () {" & vbCrLf &
            vbCrLf &
            "                if ('")
        ' Both branches of the WP test call the same dialog close, so the Module value does not
        ' change what the close button does. The sign-out div gets tabindex 1 before focus()
        ' because a div cannot take focus without it, and its blur handler would never fire.
        ctrl.SetStaticString(1, "' == 'WP') {" & vbCrLf &
            "                    window.parent.$('#CallingPageDiv').dialog('close');" & vbCrLf &
            "                }" & vbCrLf &
            "                else {" & vbCrLf &
            "                    window.parent.$('#CallingPageDiv').dialog('close');" & vbCrLf &
            "                }" & vbCrLf &
            vbCrLf &
            vbCrLf &
            "            });" & vbCrLf &
            vbCrLf &
            "            $('body').on('click', '#btnLicenseInfo', '', function () {" & vbCrLf &
            "                var wWidth = 400;" & vbCrLf &
            "                var wHeight = 100;" & vbCrLf &
            "                var url;" & vbCrLf &
            "                var titlename = ""License Information"";" & vbCrLf &
            vbCrLf &
            "                var dialogOpts = {" & vbCrLf &
            "                    modal: true," & vbCrLf &
            "                    title: titlename," & vbCrLf &
            "                    position: ['center', 'center']," & vbCrLf &
            "                    width: wWidth, height: wHeight," & vbCrLf &
            "                    focus: function (event, ui) {" & vbCrLf &
            "                        $('#dialogcloser').click(function () {" & vbCrLf &
            "                            $dialog.dialog('close');" & vbCrLf &
            vbCrLf &
            "                        });" & vbCrLf &
            "                    }," & vbCrLf &
            "                    buttons: {" & vbCrLf &
            "                        'Refresh License': function () {" & vbCrLf &
            "                            $('#btnRefreshLicense').click();" & vbCrLf &
            "                        }" & vbCrLf &
            "                    }," & vbCrLf &
            "                    close: function () {" & vbCrLf &
            vbCrLf &
            "                        //  $(""#CallingPageDiv"").attr(""src"", 'html/PageLoad.html');" & vbCrLf &
            "                        $("".ui-dialog-titlebar"").show();" & vbCrLf &
            "                    }" & vbCrLf &
            "                };" & vbCrLf &
            vbCrLf &
            vbCrLf &
            "                $(""#divLicenseInfo"").dialog(dialogOpts);" & vbCrLf &
            "                $(""#divLicenseInfo"").css({ width: wWidth + 'px', height: wHeight + 'px', padding: '0px' });" & vbCrLf &
            "            });" & vbCrLf &
            vbCrLf &
            "            //Show SignOut Menu Division" & vbCrLf &
            "            $('body').on('click', '#SignOutArrow, #UserNameID', '', function () {" & vbCrLf &
            "                $('#DivSignOut').show('slow', function () {" & vbCrLf &
            vbCrLf &
            "                    $('#DivSearchFilter').hide('fast');" & vbCrLf &
            "                    $('#DivSignOut').attr(""tabindex"", ""1"")" & vbCrLf &
            "                    $('#DivSignOut').focus();" & vbCrLf &
            vbCrLf &
            "                });" & vbCrLf &
            "            });" & vbCrLf &
            vbCrLf &
            "            //Close Signout Div" & vbCrLf &
            "            $('body').on('click', '#imgSigoutClose', '', function () {" & vbCrLf &
            "                //alert($(this).attr(""id""));" & vbCrLf &
            "                $('#DivSignOut').hide('slow', function () {" & vbCrLf &
            "                    $('#DivSearchFilter').slideUp('fast');" & vbCrLf &
            "                    $('#DivSignOut').removeAttr(""tabindex"", ""1"");" & vbCrLf &
            "                });" & vbCrLf &
            vbCrLf &
            "            });" & vbCrLf &
            vbCrLf &
            "            //Hide SignOut Menu" & vbCrLf &
            "            $('body').on('blur', '#DivSignOut,#DivSearchFilter', '', function () {" & vbCrLf &
            "                $('#DivSignOut').hide('slow', function () {" & vbCrLf &
            "                    $('#DivSignOut').removeAttr(""tabindex"", ""1"");" & vbCrLf &
            "                });" & vbCrLf &
            vbCrLf &
            "            });" & vbCrLf &
            vbCrLf &
            "            ////Click event for Change Password //////////////////////////////" & vbCrLf &
            "            $('body').on('click', '#mnuPassword', '', function () {" & vbCrLf &
            "                var wWidth = 600;" & vbCrLf &
            "                var wHeight = 300;" & vbCrLf &
            "                var url;" & vbCrLf &
            "                var titlename;" & vbCrLf &
            "                switch (this.id) {" & vbCrLf &
            "                    case 'mnuPassword': url = 'Common/ChangePassword.aspx';" & vbCrLf &
            "                        titlename = 'Change Password';" & vbCrLf &
            "                        break;" & vbCrLf &
            "                }" & vbCrLf &
            "                var dialogOpts = {" & vbCrLf &
            "                    modal: true," & vbCrLf &
            "                    title: titlename," & vbCrLf &
            "                    position: ['center', 'center']," & vbCrLf &
            "                    width: wWidth, height: wHeight," & vbCrLf &
            "                    focus: function (event, ui) {" & vbCrLf &
            "                        $('#dialogcloser').click(function () {" & vbCrLf &
            "                            $dialog.dialog('close');" & vbCrLf &
            vbCrLf &
            "                        });" & vbCrLf &
            "                    }," & vbCrLf &
            "                    close: function () {" & vbCrLf &
            vbCrLf &
            "                        $(""#CallingPageDiv"").attr(""src"", 'html/PageLoad.html');" & vbCrLf &
            "                        $("".ui-dialog-titlebar"").show();" & vbCrLf &
            "                    }" & vbCrLf &
            "                };" & vbCrLf &
            vbCrLf &
            vbCrLf &
            "                $(""#CallingPageDiv"").attr(""src"", url).dialog(dialogOpts);" & vbCrLf &
            "                $(""#CallingPageDiv"").css({ width: wWidth + 'px', height: wHeight + 'px', padding: '0px' });" & vbCrLf &
            "                $("".ui-dialog-titlebar"").hide();" & vbCrLf &
            vbCrLf &
            "            });" & vbCrLf &
            vbCrLf &
            "            $(window).on('resize', '', '', function (event) {" & vbCrLf &
            "                $(""#divMenu"").css({ ""height"": $(window).height() - 140 + ""px"" });" & vbCrLf &
            "            });" & vbCrLf &
            vbCrLf &
            "            //            $(""body"").on('click', 'a[data-mode]', '', function (e) {" & vbCrLf &
            "            //                var Link = $(this);" & vbCrLf &
            "            //                var x = e;" & vbCrLf &
            "            //               " & vbCrLf &
            "            //                var paramData = {};" & vbCrLf &
            "            //                paramData.Mode = Link.attr(""data-mode"");" & vbCrLf &
            "            //                $.ajax({" & vbCrLf &
            "            //                    type: ""POST""," & vbCrLf &
            "            //                    url: ""AppSelector.aspx/GetMisUrl""," & vbCrLf &
            "            //                    data: JSON.stringify({ paramData: paramData })," & vbCrLf &
            "            //                    contentType: ""application/json; charset=utf-8""," & vbCrLf &
            "            //                    dataType: ""json""," & vbCrLf &
            "            //                    success: function (data) {" & vbCrLf &
            "            //                        Link.attr(""target"", ""_blank"")" & vbCrLf &
            "            //                        Link.attr(""href"", data.d);" & vbCrLf &
            "            //                        //x.originalEvent.currentTarget.href = data.d;" & vbCrLf &
            "            //                        e.preventDefault();" & vbCrLf &
            "            //                        return false;" & vbCrLf &
            "            //                    }" & vbCrLf &
            "            //                });" & vbCrLf &
            vbCrLf &
            "            //            });" & vbCrLf &
            "        });" & vbCrLf &
            "        " & vbCrLf &
            "    </script>" & vbCrLf &
            "    " & vbCrLf &
            "    <style type=""text/css"">" & vbCrLf &
            "        #divFooter{box-sizing:border-box;padding: 5px; background-color:#E7E6E6;}" & vbCrLf &
            "        .DropDownPanel{height:14px;}" & vbCrLf &
            "        .DropDownPanel:after {margin-top:0px !important;}" & vbCrLf &
            "    </style>" & vbCrLf &
            "</head>" & vbCrLf &
            "<body>" & vbCrLf &
            vbCrLf)
        ' The bound slot is only filled when this control's DataBinding event is raised, that is,
        ' when data binding reaches this control.
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBind__control2
        Return ctrl
    End Function

    ''' <summary>
    ''' Public handler that fills slot 0 of the script literal from the request's Module value.
    ''' </summary>
    Public Sub __DataBind__control2(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim target As System.Web.UI.DataBoundLiteralControl = CType(sender, System.Web.UI.DataBoundLiteralControl)
        ' Request("Module") searches query string, form, cookies and server variables in turn.
        ' Convert.ToString turns a missing value into an empty string, so the script then compares
        ' '' with 'WP'. JavaScriptStringEncode escapes quotes and backslashes so the value stays
        ' inside the single-quoted literal.
        target.SetDataBoundString(0, System.Web.HttpUtility.JavaScriptStringEncode(System.Convert.ToString(Request("Module"), System.Globalization.CultureInfo.CurrentCulture)))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllblHospital() As System.Web.UI.HtmlControls.HtmlGenericControl
        ' The h1 whose text the base class can set. It must be added first to DivTopHeader,
        ' because __RenderDivTopHeader renders Controls(0) as this label.
        Dim ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("h1")
        lblHospital = ctrl
        CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "HospName")
        ctrl.ID = "lblHospital"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllblHospitalAddress() As System.Web.UI.HtmlControls.HtmlGenericControl
        ' Second child of DivTopHeader, rendered as Controls(1).
        Dim ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("h2")
        lblHospitalAddress = ctrl
        CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "HospAddress")
        ctrl.ID = "lblHospitalAddress"
        ctrl.Visible = True
        Dim parser As System.Web.UI.IParserAccessor = CType(ctrl, System.Web.UI.IParserAccessor)
        ' Static placeholder text. Any text set on this control at runtime replaces the parsed
        ' child literal.
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl("Address, City, State.  38245385"))
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlDivTopHeader() As System.Web.UI.HtmlControls.HtmlGenericControl
        ' Header container. Its children are built here, but their output and order come from
        ' __RenderDivTopHeader and not from the default child rendering.
        Dim ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
        DivTopHeader = ctrl
        ctrl.ID = "DivTopHeader"
        CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "TopHeader")
        Dim parser As System.Web.UI.IParserAccessor = CType(ctrl, System.Web.UI.IParserAccessor)
        parser.AddParsedSubObject(Me.__BuildControllblHospital())
        parser.AddParsedSubObject(Me.__BuildControllblHospitalAddress())
        ' With a render delegate set, the control's children are written only where the delegate
        ' calls RenderControl on them.
        ctrl.SetRenderMethodDelegate(New System.Web.UI.RenderMethod(AddressOf Me.__RenderDivTopHeader))
        Return ctrl
    End Function

    ''' <summary>
    ''' Writes the logo and hospital block, then the user's name and designation taken from session.
    ''' </summary>
    Private Sub __RenderDivTopHeader(ByVal __w As System.Web.UI.HtmlTextWriter, ByVal parameterContainer As System.Web.UI.Control)
        __w.Write(vbCrLf &
            "<div id=""DivProductLogo"" >" & vbCrLf &
            "        <img src=""img/ElliderLogo.png"" border=""0"" style=""height: 57px;padding: 3px 8px;"" alt=""""/>" & vbCrLf &
            "    </div>" & vbCrLf &
            "<div id=""DivHospitalInfo""  >" & vbCrLf &
            "    " & vbTab)
        ' Controls(0) is lblHospital and Controls(1) is lblHospitalAddress, in the order
        ' __BuildControlDivTopHeader added them. Swapping those adds swaps the headings.
        parameterContainer.Controls(0).RenderControl(__w)
        __w.Write(vbCrLf & "        ")
        parameterContainer.Controls(1).RenderControl(__w)
        ' Writes 291 characters of resource text starting at offset 0, which opens the span that
        ' the user name below fills.
        Me.WriteUTF8ResourceString(__w, 0, 291, True)
        ' Shows UserRealName if it is not blank after trimming, otherwise UserName. For example, "
        ' " falls back to UserName, and "SYSTEM ADMIN" becomes "System Admin" through ProperCase.
        ' IIf evaluates both arguments, and ToString() needs UserRealName to be present in
        ' session.
        __w.Write(StrConv(CStr(IIf(Session("UserRealName").ToString().Trim().Length > 0, Session("UserRealName"), Session("UserName"))), VbStrConv.ProperCase, 0))
        __w.Write("</span><br/>" & vbCrLf & "                <span class=""TextNormal"">")
        ' Designation from session, also proper-cased with locale 0.
        __w.Write(StrConv(CStr(Session("Designation")), VbStrConv.ProperCase, 0))
        ' The next 260 resource characters follow straight on from the earlier 291, at offset 291.
        ' The two slices are contiguous.
        Me.WriteUTF8ResourceString(__w, 291, 260, True)
        ' Same name rule as above, written a second time into the later part of the header markup.
        __w.Write(StrConv(CStr(IIf(Session("UserRealName").ToString().Trim().Length > 0, Session("UserRealName"), Session("UserName"))), VbStrConv.ProperCase, 0))
        __w.Write("</span>" & vbCrLf & "        " & vbCrLf & "    </div>" & vbCrLf & vbCrLf)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllblLicenseInfo() As System.Web.UI.HtmlControls.HtmlGenericControl
        ' License summary label inside divAppSelector. Its text is left to the base class.
        Dim ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("label")
        lblLicenseInfo = ctrl
        ctrl.ID = "lblLicenseInfo"
        CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "font-size: 11px;")
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllblLicenseCompany() As System.Web.UI.HtmlControls.HtmlGenericControl
        ' Shown next to the license summary. The EnableSelection class and the text cursor let the
        ' user select and copy the company name.
        Dim ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("label")
        lblLicenseCompany = ctrl
        ctrl.ID = "lblLicenseCompany"
        CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "EnableSelection")
        CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "cursor: text;font-weight: bold;color: #616161;")
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldivAppSelector() As System.Web.UI.HtmlControls.HtmlGenericControl
        ' Selector strip: a long resource literal, then the two license labels separated by
        ' whitespace literals, then the closing div text.
        Dim ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
        divAppSelector = ctrl
        ctrl.ID = "divAppSelector"
        CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "background-color: #E7E6E6;")
        Dim parser As System.Web.UI.IParserAccessor = CType(ctrl, System.Web.UI.IParserAccessor)
        ' 11737 characters from offset 551. This follows on from the 291 and 260 characters used
        ' by the header, so offset 551 is their sum.
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(551, 11737, True))
        parser.AddParsedSubObject(Me.__BuildControllblLicenseInfo())
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "    "))
        parser.AddParsedSubObject(Me.__BuildControllblLicenseCompany())
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl("    " & vbCrLf & "</div>" & vbCrLf))
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControldivMenu() As System.Web.UI.HtmlControls.HtmlGenericControl
        ' Menu host. Its height is set client-side on window resize to window height minus 140, so
        ' a 900px window gives 760px.
        Dim ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
        divMenu = ctrl
        ctrl.ID = "divMenu"
        Dim parser As System.Web.UI.IParserAccessor = CType(ctrl, System.Web.UI.IParserAccessor)
        ' Holds only an HTML comment as a placeholder, so any menu markup has to be added to this
        ' control.
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl("     " & vbCrLf & "     <!-- Fill Menu Here -->" & vbCrLf & "    "))
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlcmbDefaultHospital() As System.Web.UI.WebControls.DropDownList
        Dim ctrl As New System.Web.UI.WebControls.DropDownList()
        cmbDefaultHospital = ctrl
        ' Called before ID and other properties, so any skin from the page's style sheet theme is
        ' applied first and values set later override it.
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "cmbDefaultHospital"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtnSaveHospital() As System.Web.UI.HtmlControls.HtmlInputButton
        ' HtmlInputButton defaults to a submit input. Forcing type="button" keeps a click from
        ' posting the form, so only client script reacts to it.
        Dim ctrl As New System.Web.UI.HtmlControls.HtmlInputButton()
        btnSaveHospital = ctrl
        CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("type", "button")
        ctrl.ID = "btnSaveHospital"
        CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "NewButton")
        ' Value sets the caption shown on the rendered input.
        ctrl.Value = "Set as Default Hospital"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlcmbModules() As System.Web.UI.WebControls.DropDownList
        Dim ctrl As New System.Web.UI.WebControls.DropDownList()
        cmbModules = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "cmbModules"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtnSave() As System.Web.UI.HtmlControls.HtmlInputButton
        Dim ctrl As New System.Web.UI.HtmlControls.HtmlInputButton()
        btnSave = ctrl
        CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("type", "button")
        ctrl.ID = "btnSave"
        CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "NewButton")
        ctrl.Value = "Set as Default Module"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllblLicenseInfoPopup() As System.Web.UI.HtmlControls.HtmlGenericControl
        ' Popup copy of the license text, at 13px, placed inside the hidden divLicenseInfo block.
        Dim ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("label")
        lblLicenseInfoPopup = ctrl
        ctrl.ID = "lblLicenseInfoPopup"
        CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "font-size: 13px;")
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllblLicenseCompanyPopup() As System.Web.UI.HtmlControls.HtmlGenericControl
        Dim ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("label")
        lblLicenseCompanyPopup = ctrl
        ctrl.ID = "lblLicenseCompanyPopup"
        CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "EnableSelection")
        CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "cursor: text;font-weight: bold;color: #616161;")
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControllblLicenseSerialPopup() As System.Web.UI.HtmlControls.HtmlGenericControl
        ' Serial number label inside the popup, selectable like the company name.
        Dim ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("label")
        lblLicenseSerialPopup = ctrl
        ctrl.ID = "lblLicenseSerialPopup"
        CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "EnableSelection")
        CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "cursor: text;font-size: 13px; font-weight:bold;color: #616161;")
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlbtnRefreshLicense() As System.Web.UI.HtmlControls.HtmlInputButton
        ' Clicked from script by the "Refresh License" button of the license dialog, through
        ' $('#btnRefreshLicense').click().
        Dim ctrl As New System.Web.UI.HtmlControls.HtmlInputButton()
        btnRefreshLicense = ctrl
        CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("type", "button")
        ctrl.ID = "btnRefreshLicense"
        ' display:none hides it in the browser, while Visible = True keeps it rendered, so the
        ' script can still find and click it.
        CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "display:none")
        ctrl.Value = "Refresh License"
        CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "NewButton")
        ctrl.Visible = True
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Function __BuildControlform1() As System.Web.UI.HtmlControls.HtmlForm
        ' The single server form. Everything interactive is added inside it, in page order.
        Dim ctrl As New System.Web.UI.HtmlControls.HtmlForm()
        form1 = ctrl
        ctrl.ID = "form1"
        Dim parser As System.Web.UI.IParserAccessor = CType(ctrl, System.Web.UI.IParserAccessor)
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        parser.AddParsedSubObject(Me.__BuildControlDivTopHeader())
        ' Fixed message divs that client script can show or fill. They are plain literals with no
        ' server field.
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf &
            "<div id=""divSaveMessage"" style=""width:300px;"">Saved.</div>" & vbCrLf &
            "<div id=""divErrorMessage"" style=""""></div>" & vbCrLf))
        parser.AddParsedSubObject(Me.__BuildControldivAppSelector())
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "<div id=""divMenuContainer"">" & vbCrLf & "    "))
        parser.AddParsedSubObject(Me.__BuildControldivMenu())
        ' 277 characters from offset 12288, which is 551 + 11737. It sits between divMenu and the
        ' hospital drop-down.
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(12288, 277, True))
        parser.AddParsedSubObject(Me.__BuildControlcmbDefaultHospital())
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "    "))
        parser.AddParsedSubObject(Me.__BuildControlbtnSaveHospital())
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "        "))
        parser.AddParsedSubObject(Me.__BuildControlcmbModules())
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "         "))
        parser.AddParsedSubObject(Me.__BuildControlbtnSave())
        ' divLicenseInfo starts hidden. The #btnLicenseInfo click handler turns it into a 400 by
        ' 100 modal jQuery UI dialog.
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf &
            "    </div>" & vbCrLf &
            "    <div id=""divLicenseInfo"" style=""display:none;padding:10px; box-sizing: border-box;background-color: white;font-size: 13px;"">" & vbCrLf &
            "       <div style=""padding:10px; box-sizing: border-box;"">" & vbCrLf &
            "         "))
        parser.AddParsedSubObject(Me.__BuildControllblLicenseInfoPopup())
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "         "))
        parser.AddParsedSubObject(Me.__BuildControllblLicenseCompanyPopup())
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl("<p/>" & vbCrLf & "         Serial Number  "))
        parser.AddParsedSubObject(Me.__BuildControllblLicenseSerialPopup())
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl("<p/>" & vbCrLf & "         "))
        parser.AddParsedSubObject(Me.__BuildControlbtnRefreshLicense())
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf & "         </div>" & vbCrLf & "    </div>" & vbCrLf & "    "))
        Return ctrl
    End Function

    ''' <summary>
    ''' Adds the two top-level children to the page and hands its rendering to __Render__control1.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As appselector_aspx)
        ' Runs before any child control is created, so culture-dependent setup works in the
        ' request's culture.
        Me.InitializeCulture()
        Dim parser As System.Web.UI.IParserAccessor = CType(__ctrl, System.Web.UI.IParserAccessor)
        ' Index 0 of the page's Controls is the script literal. __Render__control1 relies on that
        ' index.
        parser.AddParsedSubObject(Me.__BuildControl__control2())
        ' Index 1 is form1.
        parser.AddParsedSubObject(Me.__BuildControlform1())
        __ctrl.SetRenderMethodDelegate(New System.Web.UI.RenderMethod(AddressOf Me.__Render__control1))
    End Sub

    ''' <summary>
    ''' Writes the head and the start of the script, injects IdleMinutes, then renders the script
    ''' literal and the form, and closes the document.
    ''' </summary>
    Private Sub __Render__control1(ByVal __w As System.Web.UI.HtmlTextWriter, ByVal parameterContainer As System.Web.UI.Control)
        ' 895 characters from offset 12565, which is 12288 + 277. This opens the script, ending
        ' just before the IdleMinutes value in a quoted comparison.
        Me.WriteUTF8ResourceString(__w, 12565, 895, True)
        ' Written as is. Write(Object) prints an empty string for a missing value, which the
        ' script's != "" test then skips.
        __w.Write(Session("IdleMinutes"))
        ' Closes the comparison and opens the SaveLocalStorage('IdleTimoutMinutes', ...) call. The
        ' next write supplies its value, and the literal rendered after that closes the call.
        __w.Write("' != """") {" & vbCrLf & "                SaveLocalStorage('IdleTimoutMinutes', '")
        __w.Write(Session("IdleMinutes"))
        ' Must render straight after the second IdleMinutes write, because this control's text
        ' begins with "');".
        parameterContainer.Controls(0).RenderControl(__w)
        parameterContainer.Controls(1).RenderControl(__w)
        __w.Write(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf & vbCrLf)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        ' Must come before __BuildControlTree, because the resource-based literals created there
        ' read from this pointer.
        Me.SetStringResourcePointer(__stringResource, 0)
        ' Builds the tree on this same instance.
        Me.__BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
        ' Turns on request validation for the form, query string and cookie collections. They are
        ' checked when first read, so the Request("Module") lookup during data binding is also
        ' validated.
        Me.Request.ValidateInput()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        ' Fixed per page type. ASP.NET uses it to tie view state to this page type.
        Return -664248832
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub

End Class
End Namespace
