Option Explicit On
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
''' <summary>
''' Page class for the appointment list, built on top of AppointmentList. Its constructor loads
''' shared resources once, and FrameworkInitialize builds the control tree on each request. The tree
''' fills the master page's "Masterhead" and "DoctorContentPlaceHolder" regions. The second region
''' holds an UpdatePanel whose template contains the search inputs, the hidden fields, the
''' appointment Repeater and the action buttons. Implementing IRequiresSessionState gives the page
''' read/write session access, which __RenderContent1 relies on when it reads Session("HoCode").
''' </summary>
Public Class op_appointmentlist_aspx
    Inherits Global.AppointmentList
    Implements Global.System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Shared by every instance of the page in the application domain. The first constructor call
    ''' sets it to True so that the string resource and the dependency list are read only once, not
    ''' on every request.
    ''' </summary>
    Private Shared __initialized As Boolean
    ''' <summary>
    ''' Holds the page's static markup as one resource block. Every WriteUTF8ResourceString and
    ''' CreateResourceBasedLiteralControl call in this class reads a slice of it by offset and
    ''' length. FrameworkInitialize must register it with SetStringResourcePointer before any of
    ''' those calls run.
    ''' </summary>
    Private Shared __stringResource As Object
    ''' <summary>
    ''' Wrapped form of the eight dependency paths built in the constructor. FrameworkInitialize
    ''' adds it to every request, so edits to any listed file invalidate the page.
    ''' </summary>
    Private Shared __fileDependencies As Object

    <DebuggerNonUserCode()>
    Public Sub New()
        ' Set on every instance, unlike the shared fields below, because each page object needs
        ' its own virtual path.
        Me.AppRelativeVirtualPath = "~/OP/AppointmentList.aspx"
        ' Only the first instance enters this block. Later instances reuse the shared resource and
        ' dependency objects as they are.
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            ' A VB array bound of 7 gives eight slots, indexes 0 through 7, which matches the
            ' eight assignments below. Adding a dependency means raising the bound as well.
            Dim dependencies(7) As String
            dependencies(0) = "~/OP/AppointmentList.aspx"
            dependencies(1) = "~/OP/OPHome.master"
            dependencies(2) = "~/OP/OPHome.master.vb"
            dependencies(3) = "~/UIComponents/Alerts.ascx"
            dependencies(4) = "~/UIComponents/Alerts.ascx.vb"
            dependencies(5) = "~/UIComponents/ToolBar.ascx"
            dependencies(6) = "~/UIComponents/ToolBar.ascx.vb"
            dependencies(7) = "~/OP/AppointmentList.aspx.vb"
            ' The paths cover the page, its master page, two user controls and their code files. A
            ' change to any of them is tracked through this list.
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            ' Set only after both shared fields are filled, so the flag never reads True while a
            ' field is still unset.
            __initialized = True
        End If
    End Sub

    ''' <summary>
    ''' False means handlers such as Page_Load are not attached automatically by their names. The
    ''' code-behind must wire its page events explicitly, or they will not run.
    ''' </summary>
    Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
        Get
            Return False
        End Get
    End Property

    <DebuggerNonUserCode()>
    Private Sub __BuildControlContent1(ByVal __ctrl As Control)
        ' The Masterhead content holds no server controls, only static text and two inline values.
        ' It is therefore drawn by a render delegate rather than by building child controls.
        __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf Me.__RenderContent1))
    End Sub

    ''' <summary>
    ''' Writes three consecutive slices of the resource block: offset 0 length 2230, then 2230
    ''' length 9588 (ending at 11818), then 11818 length 2753 (ending at 14571). The request and
    ''' session values sit between the slices. Changing any length shifts every later offset,
    ''' including the 14571 used in __BuildControl__control2.
    ''' </summary>
    Private Sub __RenderContent1(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
        Me.WriteUTF8ResourceString(__w, 0, 2230, True)
        ' Request("From") searches the query string, form, cookies and server variables in turn.
        ' The value is HTML-encoded so that characters like < or " cannot change the surrounding
        ' markup.
        __w.Write(System.Web.HttpUtility.HtmlEncode(Request("From")))
        Me.WriteUTF8ResourceString(__w, 2230, 9588, True)
        ' The session value is written as an object, between the first and second large resource
        ' slices, in the position the surrounding static text expects it.
        __w.Write(Session("HoCode"))
        Me.WriteUTF8ResourceString(__w, 11818, 2753, True)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControltxtAppDate() As HtmlInputText
        Dim ctrl As HtmlInputText = New HtmlInputText()
        ' Assigns the new control to the field inherited from AppointmentList so the code-behind
        ' can reach it. The field stays Nothing until the UpdatePanel instantiates its template.
        txtAppDate = ctrl
        ctrl.TemplateControl = Me
        ' Sets the type attribute explicitly so the rendered input carries type="text".
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
        ctrl.ID = "txtAppDate"
        CType(ctrl, IAttributeAccessor).SetAttribute("readonly", "readonly")
        ctrl.Disabled = True
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhidDocCode() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        hidDocCode = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hidDocCode"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhdntimeortoken() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        hdntimeortoken = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdntimeortoken"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhfSerialNo() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        hfSerialNo = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hfSerialNo"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhfStandby() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        hfStandby = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hfStandby"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhdnMRDSerialNo() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        hdnMRDSerialNo = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdnMRDSerialNo"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhdnTaxRequired() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        hdnTaxRequired = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdnTaxRequired"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhdnPageAutoRefresh() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        hdnPageAutoRefresh = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdnPageAutoRefresh"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnSearch() As HtmlInputButton
        Dim ctrl As HtmlInputButton = New HtmlInputButton()
        btnSearch = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
        ctrl.ID = "btnSearch"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "height:30px;width:100px;")
        CType(ctrl, IAttributeAccessor).SetAttribute("accesskey", "R")
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "NewButton")
        ctrl.Value = "Search [Alt+R]"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control4() As DataBoundLiteralControl
        Dim ctrl As DataBoundLiteralControl = New DataBoundLiteralControl(2, 1)
        ctrl.TemplateControl = Me
        ctrl.SetStaticString(0, vbCrLf &
            "                            <table id=""rptadvTable"" border=""0"" cellspacing=""0"" cellpadding=""0"" class=""CommonTable dataTable""" & vbCrLf &
            "                            style=""margin-left: 0px; width: 100%; table-layout: fixed;"" >" & vbCrLf &
            "                                <thead>" & vbCrLf &
            "                                    <tr>" & vbCrLf &
            "                                        <th width=""3%"">Sl#" & vbCrLf &
            "                                        </th>" & vbCrLf &
            "                                        <th width=""10%"">Session" & vbCrLf &
            "                                        </th>" & vbCrLf &
            "                                        <th width=""15%"" style=""padding-left:5px;"">Patient ID" & vbCrLf &
            "                                        </th>" & vbCrLf &
            "                                        <th width=""15%"">Patient Name" & vbCrLf &
            "                                        </th>" & vbCrLf &
            "                                        <th width=""15%"">Doctor" & vbCrLf &
            "                                        </th>" & vbCrLf &
            "                                        <th width=""17%"">Address" & vbCrLf &
            "                                        </th>" & vbCrLf &
            "                                        <th width=""10%"">")
        ctrl.SetStaticString(1, vbCrLf &
            "                                        </th>" & vbCrLf &
            "                                        <th width=""5%"">Info" & vbCrLf &
            "                                        </th>" & vbCrLf &
            "                                        <th width=""8%"">Mark" & vbCrLf &
            "                                        <input type=""checkbox"" id=""chkMarkAll"" />" & vbCrLf &
            "                                        </th>" & vbCrLf &
            "                                        <th width=""10%"">Status" & vbCrLf &
            "                                        </th>" & vbCrLf &
            "                                    </tr>" & vbCrLf &
            "                                </thead>" & vbCrLf &
            "                        ")
        ' The bound slot is filled only when the header is data-bound. Until the Repeater binds,
        ' the slot is empty.
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBind__control4
        Return ctrl
    End Function

    ''' <summary>
    ''' Fills the header's single slot from hdntimeortoken. The same test appears in
    ''' __DataBind__control13, so the header label and the row cells follow the same flag.
    ''' </summary>
    Public Sub __DataBind__control4(ByVal sender As Object, ByVal e As EventArgs)
        Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        target.SetDataBoundString(0, System.Convert.ToString(IIf(hdntimeortoken.Value = "Y", "Token", "Time"), System.Globalization.CultureInfo.CurrentCulture))
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control3(ByVal __ctrl As Control)
        Dim headerLiteral As DataBoundLiteralControl = Me.__BuildControl__control4()
        Dim parser As IParserAccessor = CType(__ctrl, IParserAccessor)
        parser.AddParsedSubObject(headerLiteral)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control6() As DataBoundLiteralControl
        ' Row-start literal with four static strings and three bound slots. Slots 0 and 1 both
        ' hold the one-based serial number, and slot 2 holds the session description. Static 3
        ' leaves the second <td> open, so the next two hidden fields render inside that cell.
        Dim ctrl As DataBoundLiteralControl = New DataBoundLiteralControl(4, 3)
        ctrl.TemplateControl = Me
        ctrl.SetStaticString(0, vbCrLf &
            "                            <body>" & vbCrLf &
            "                                <tr data-slno=""")
        ctrl.SetStaticString(1, """ class=""trdata"">" & vbCrLf &
            "                                    <td>" & vbCrLf &
            "                                        ")
        ctrl.SetStaticString(2, vbCrLf &
            "                                    </td>" & vbCrLf &
            "                                    <td>" & vbCrLf &
            "                                        ")
        ctrl.SetStaticString(3, vbCrLf &
            "                                        ")
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBind__control6
        Return ctrl
    End Function

    Public Sub __DataBind__control6(ByVal sender As Object, ByVal e As EventArgs)
        Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        ' ItemIndex is zero-based, so 1 is added. The third row (ItemIndex 2) gets data-slno="3"
        ' and shows 3 in its first cell.
        target.SetDataBoundString(0, System.Convert.ToString(Container.ItemIndex + 1, System.Globalization.CultureInfo.CurrentCulture))
        target.SetDataBoundString(1, System.Convert.ToString(Container.ItemIndex + 1, System.Globalization.CultureInfo.CurrentCulture))
        ' Container.DataItem("CSC_DESC") is resolved by late binding at run time. Items in the
        ' bound data source must accept a string column index, as a DataRowView does, or the
        ' lookup fails.
        target.SetDataBoundString(2, System.Convert.ToString(Container.DataItem("CSC_DESC"), System.Globalization.CultureInfo.CurrentCulture))
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control7() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ' The same ID repeats in every row. RepeaterItem is a naming container, so each row's
        ' control still gets a distinct client ID.
        ctrl.ID = "hfcscode"
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control7
        Return ctrl
    End Function

    Public Sub __DataBinding__control7(ByVal sender As Object, ByVal e As EventArgs)
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        ' Me.Eval reads from the page's current data-binding context, which during the Repeater's
        ' binding is the row being bound. It reaches the same row as Container.DataItem, but can
        ' only be called while binding is in progress.
        target.Value = System.Convert.ToString(Me.Eval("CS_CODE"), System.Globalization.CultureInfo.CurrentCulture)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control8() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hfsession"
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control8
        Return ctrl
    End Function

    Public Sub __DataBinding__control8(ByVal sender As Object, ByVal e As EventArgs)
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        ' Repeats the session description already shown as text in the same cell, so it can be
        ' read back as a form value.
        target.Value = System.Convert.ToString(Me.Eval("CSC_DESC"), System.Globalization.CultureInfo.CurrentCulture)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control9() As DataBoundLiteralControl
        ' Closes the session cell and opens the patient ID cell, which has left padding to match
        ' its header. The single bound slot holds PT_NO.
        Dim ctrl As DataBoundLiteralControl = New DataBoundLiteralControl(2, 1)
        ctrl.TemplateControl = Me
        ctrl.SetStaticString(0, vbCrLf &
            "                                    </td>" & vbCrLf &
            "                                    <td style=""padding-left:5px;"">" & vbCrLf &
            "                                        ")
        ctrl.SetStaticString(1, vbCrLf &
            "                                          ")
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBind__control9
        Return ctrl
    End Function

    Public Sub __DataBind__control9(ByVal sender As Object, ByVal e As EventArgs)
        Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        target.SetDataBoundString(0, System.Convert.ToString(Container.DataItem("PT_NO"), System.Globalization.CultureInfo.CurrentCulture))
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control10() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ' Keeps PT_NO in a per-row hidden input next to the visible patient number, so the number
        ' is also posted with the form.
        ctrl.ID = "hdnPtNo"
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control10
        Return ctrl
    End Function

    Public Sub __DataBinding__control10(ByVal sender As Object, ByVal e As EventArgs)
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        target.Value = System.Convert.ToString(Container.DataItem("PT_NO"), System.Globalization.CultureInfo.CurrentCulture)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control11() As DataBoundLiteralControl
        ' Three static and two bound pieces: they close the patient ID cell, place the patient
        ' name in one cell, and open the doctor cell, with the doctor name in between.
        Dim ctrl As DataBoundLiteralControl = New DataBoundLiteralControl(3, 2)
        ctrl.TemplateControl = Me
        ctrl.SetStaticString(0, vbCrLf &
            "                                    </td>" & vbCrLf &
            "                                    <td>" & vbCrLf &
            "                                        ")
        ctrl.SetStaticString(1, vbCrLf &
            "                                    </td>" & vbCrLf &
            "                                    <td>" & vbCrLf &
            "                                        ")
        ctrl.SetStaticString(2, vbCrLf &
            "                                        ")
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBind__control11
        Return ctrl
    End Function

    Public Sub __DataBind__control11(ByVal sender As Object, ByVal e As EventArgs)
        Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        ' Both names are HTML-encoded before being placed in the cells, so markup characters in
        ' the data appear as text.
        target.SetDataBoundString(0, System.Web.HttpUtility.HtmlEncode(System.Convert.ToString(Container.DataItem("PTC_NAME"), System.Globalization.CultureInfo.CurrentCulture)))
        target.SetDataBoundString(1, System.Web.HttpUtility.HtmlEncode(System.Convert.ToString(Container.DataItem("doc_name"), System.Globalization.CultureInfo.CurrentCulture)))
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control12() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ' Hidden doctor code for the row. It sits inside the doctor cell that the previous literal
        ' left open.
        ctrl.ID = "hfdocode"
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control12
        Return ctrl
    End Function

    Public Sub __DataBinding__control12(ByVal sender As Object, ByVal e As EventArgs)
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        target.Value = System.Convert.ToString(Me.Eval("DO_CODE"), System.Globalization.CultureInfo.CurrentCulture)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control13() As DataBoundLiteralControl
        ' Closes the doctor cell, writes the address cell, and opens the time-or-token cell,
        ' filled by the second bound slot.
        Dim ctrl As DataBoundLiteralControl = New DataBoundLiteralControl(3, 2)
        ctrl.TemplateControl = Me
        ctrl.SetStaticString(0, vbCrLf &
            "                                    </td>" & vbCrLf &
            "                                    <td>" & vbCrLf &
            "                                        ")
        ctrl.SetStaticString(1, vbCrLf &
            "                                    </td>" & vbCrLf &
            "                                    <td>" & vbCrLf &
            "                                        ")
        ctrl.SetStaticString(2, vbCrLf &
            "                                        ")
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBind__control13
        Return ctrl
    End Function

    Public Sub __DataBind__control13(ByVal sender As Object, ByVal e As EventArgs)
        Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        target.SetDataBoundString(0, System.Web.HttpUtility.HtmlEncode(System.Convert.ToString(Container.DataItem("PTC_ADD1"), System.Globalization.CultureInfo.CurrentCulture)))
        ' IIf evaluates both of its arguments before choosing, so both don_token and PTD_DATETIME
        ' are looked up on every row. Both columns must exist in the data even though only one is
        ' shown.
        target.SetDataBoundString(1, System.Convert.ToString(IIf(hdntimeortoken.Value = "Y", Container.DataItem("don_token"), Container.DataItem("PTD_DATETIME")), System.Globalization.CultureInfo.CurrentCulture))
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control14() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hidtoken"
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control14
        Return ctrl
    End Function

    Public Sub __DataBinding__control14(ByVal sender As Object, ByVal e As EventArgs)
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        ' Stores the token in every row whatever the hdntimeortoken setting, so script can read it
        ' even when the cell shows the time.
        target.Value = System.Convert.ToString(Me.Eval("don_token"), System.Globalization.CultureInfo.CurrentCulture)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control15() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdnConsfee"
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control15
        Return ctrl
    End Function

    Public Sub __DataBinding__control15(ByVal sender As Object, ByVal e As EventArgs)
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        ' The raw ADC_CONSULTFEE value. Its "Y" value also drives the fee icon and the Mark
        ' checkbox below.
        target.Value = System.Convert.ToString(Container.DataItem("ADC_CONSULTFEE"), System.Globalization.CultureInfo.CurrentCulture)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control16() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdnStatus"
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control16
        Return ctrl
    End Function

    Public Sub __DataBinding__control16(ByVal sender As Object, ByVal e As EventArgs)
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        ' Raw status text. The checkbox and the status cell compare this same value with
        ' "Arrived".
        target.Value = System.Convert.ToString(Container.DataItem("statuss"), System.Globalization.CultureInfo.CurrentCulture)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control17() As DataBoundLiteralControl
        ' Two static pieces and one bound slot. The slot comes first in the Info cell, and the
        ' static tail closes that cell and opens the Mark cell.
        Dim ctrl As DataBoundLiteralControl = New DataBoundLiteralControl(2, 1)
        ctrl.TemplateControl = Me
        ctrl.SetStaticString(0, vbCrLf &
            "                                        ")
        ctrl.SetStaticString(1, vbCrLf &
            "                                    </td>" & vbCrLf &
            "                                    <td>" & vbCrLf &
            "                                        ")
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBind__control17
        Return ctrl
    End Function

    Public Sub __DataBind__control17(ByVal sender As Object, ByVal e As EventArgs)
        Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        ' When ADC_CONSULTFEE equals "Y", the slot receives an image tag written unencoded as
        ' markup. Otherwise it receives an empty string, and the Info cell shows only its hidden
        ' fields.
        target.SetDataBoundString(0, System.Convert.ToString(IIf(Container.DataItem("ADC_CONSULTFEE") = "Y", "<img id='imgfeecollected' title='Fee Collected' src='../img/FullRefund.png' width='14px'>", ""), System.Globalization.CultureInfo.CurrentCulture))
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control18() As CheckBox
        Dim ctrl As CheckBox = New CheckBox()
        ctrl.TemplateControl = Me
        ' Applies the page theme's skin for CheckBox, if any, before the row-specific properties
        ' are set during binding.
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "chkcheckApp"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "margin-left:37%;")
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control18
        Return ctrl
    End Function

    Public Sub __DataBinding__control18(ByVal sender As Object, ByVal e As EventArgs)
        Dim target As CheckBox = CType(sender, CheckBox)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        ' Three cases follow. If statuss is "Arrived", the box is checked but disabled and
        ' invisible, so it is not rendered. Otherwise, if ADC_CONSULTFEE is "Y", it is unchecked,
        ' enabled and visible. Otherwise it is unchecked and hidden. Only rows with the fee marked
        ' and not yet arrived can be marked.
        target.Checked = CBool(IIf(Container.DataItem("statuss") = "Arrived", True, False))
        target.Enabled = CBool(IIf(Container.DataItem("statuss") = "Arrived", False, IIf(Container.DataItem("ADC_CONSULTFEE") = "Y", True, False)))
        target.Visible = CBool(IIf(Container.DataItem("statuss") = "Arrived", False, IIf(Container.DataItem("ADC_CONSULTFEE") = "Y", True, False)))
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control19() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ' The booking serial is kept both as the value and as a data-bkslno attribute, so script
        ' can read it either way.
        ctrl.ID = "hdbkslno"
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control19
        Return ctrl
    End Function

    Public Sub __DataBinding__control19(ByVal sender As Object, ByVal e As EventArgs)
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        target.Value = System.Convert.ToString(Me.Eval("BK_SLNO"), System.Globalization.CultureInfo.CurrentCulture)
        CType(target, IAttributeAccessor).SetAttribute("data-bkslno", System.Convert.ToString(Me.Eval("BK_SLNO"), System.Globalization.CultureInfo.CurrentCulture))
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control20() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hdptcmark"
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBinding__control20
        Return ctrl
    End Function

    Public Sub __DataBinding__control20(ByVal sender As Object, ByVal e As EventArgs)
        Dim target As HtmlInputHidden = CType(sender, HtmlInputHidden)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        target.Value = System.Convert.ToString(Me.Eval("ptc_mark"), System.Globalization.CultureInfo.CurrentCulture)
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControl__control21() As DataBoundLiteralControl
        ' Three static and two bound pieces. The first bound slot goes inside the div's style
        ' attribute, between the quotes that statics 0 and 1 supply. The second becomes the div's
        ' text. Static 2 closes the cell and the row.
        Dim ctrl As DataBoundLiteralControl = New DataBoundLiteralControl(3, 2)
        ctrl.TemplateControl = Me
        ctrl.SetStaticString(0, vbCrLf &
            "                                    </td>" & vbCrLf &
            "                                    <td>" & vbCrLf &
            "                                        <div class=""Arrived RowLegend"" style='")
        ctrl.SetStaticString(1, "'>")
        ctrl.SetStaticString(2, "</div>" & vbCrLf &
            "                                    </td>" & vbCrLf &
            "                                </tr>" & vbCrLf &
            "                            </body>" & vbCrLf &
            "                        ")
        AddHandler ctrl.DataBinding, AddressOf Me.__DataBind__control21
        Return ctrl
    End Function

    Public Sub __DataBind__control21(ByVal sender As Object, ByVal e As EventArgs)
        Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
        Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
        ' An "Arrived" row gets a background colour in its status cell. Every other status keeps
        ' only box-sizing, so only arrived rows are highlighted.
        target.SetDataBoundString(0, System.Convert.ToString(IIf(Container.DataItem("statuss") = "Arrived", "box-sizing:border-box;background-color:#deec8f", "box-sizing:border-box;"), System.Globalization.CultureInfo.CurrentCulture))
        target.SetDataBoundString(1, System.Convert.ToString(Container.DataItem("statuss"), System.Globalization.CultureInfo.CurrentCulture))
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control5(ByVal __ctrl As Control)
        Dim rowStart As DataBoundLiteralControl = Me.__BuildControl__control6()
        Dim parser As IParserAccessor = CType(__ctrl, IParserAccessor)
        parser.AddParsedSubObject(rowStart)
        Dim csCode As HtmlInputHidden = Me.__BuildControl__control7()
        parser.AddParsedSubObject(csCode)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
        Dim sessionField As HtmlInputHidden = Me.__BuildControl__control8()
        parser.AddParsedSubObject(sessionField)
        Dim patientNoCell As DataBoundLiteralControl = Me.__BuildControl__control9()
        parser.AddParsedSubObject(patientNoCell)
        Dim patientNo As HtmlInputHidden = Me.__BuildControl__control10()
        parser.AddParsedSubObject(patientNo)
        Dim nameCells As DataBoundLiteralControl = Me.__BuildControl__control11()
        parser.AddParsedSubObject(nameCells)
        Dim doctorCode As HtmlInputHidden = Me.__BuildControl__control12()
        parser.AddParsedSubObject(doctorCode)
        Dim addressCells As DataBoundLiteralControl = Me.__BuildControl__control13()
        parser.AddParsedSubObject(addressCells)
        Dim tokenField As HtmlInputHidden = Me.__BuildControl__control14()
        parser.AddParsedSubObject(tokenField)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf &
            "                                    </td>" & vbCrLf &
            "                                    <td>" & vbCrLf &
            "                                       "))
        Dim consultFee As HtmlInputHidden = Me.__BuildControl__control15()
        parser.AddParsedSubObject(consultFee)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
        Dim statusField As HtmlInputHidden = Me.__BuildControl__control16()
        parser.AddParsedSubObject(statusField)
        Dim feeCell As DataBoundLiteralControl = Me.__BuildControl__control17()
        parser.AddParsedSubObject(feeCell)
        Dim markBox As CheckBox = Me.__BuildControl__control18()
        parser.AddParsedSubObject(markBox)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
        Dim bookingSerial As HtmlInputHidden = Me.__BuildControl__control19()
        parser.AddParsedSubObject(bookingSerial)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        "))
        Dim patientMark As HtmlInputHidden = Me.__BuildControl__control20()
        parser.AddParsedSubObject(patientMark)
        Dim statusCell As DataBoundLiteralControl = Me.__BuildControl__control21()
        parser.AddParsedSubObject(statusCell)
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control22(ByVal __ctrl As Control)
        Dim parser As IParserAccessor = CType(__ctrl, IParserAccessor)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf &
            "                            </table>" & vbCrLf &
            "                        "))
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlgrdproced() As Repeater
        Dim ctrl As Repeater = New Repeater()
        grdproced = ctrl
        ctrl.TemplateControl = Me
        ctrl.HeaderTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control3))
        ctrl.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control5))
        ctrl.FooterTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control22))
        ctrl.ID = "grdproced"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControldivMessage() As HtmlGenericControl
        ' Holds the "No Appointment for the day" text as a literal child, hidden initially by the
        ' inline display:none. Nothing in this class changes that style.
        Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
        divMessage = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "divMessage")
        ctrl.ID = "divMessage"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "font-size:16px;margin-left:33%;margin-top:10px;display:none;border:1px gray;height:50px;")
        Dim parser As IParserAccessor = CType(ctrl, IParserAccessor)
        parser.AddParsedSubObject(New LiteralControl("No Appointment for the day"))
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnConvert() As HtmlInputButton
        Dim ctrl As HtmlInputButton = New HtmlInputButton()
        btnConvert = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "NewButton")
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 100px;margin-right:16px;")
        ctrl.ID = "btnConvert"
        ctrl.Value = "Convert Visit"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlbtnClose() As HtmlInputButton
        Dim ctrl As HtmlInputButton = New HtmlInputButton()
        btnClose = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "button")
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "NewButton")
        ctrl.ID = "btnClose"
        ctrl.Value = "Close"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "margin-right:27px;width:100px;")
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Function __BuildControlhidGST() As HtmlInputHidden
        Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
        hidGST = ctrl
        ctrl.TemplateControl = Me
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctrl.ID = "hidGST"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControl__control2(ByVal __ctrl As Control)
        Dim parser As IParserAccessor = CType(__ctrl, IParserAccessor)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(14571, 330, True))
        ' The date box is added after the first resource slice, which supplies the opening markup
        ' that this control and the doctor input sit in.
        Dim appDate As HtmlInputText = Me.__BuildControltxtAppDate()
        parser.AddParsedSubObject(appDate)
        parser.AddParsedSubObject(New LiteralControl("</td>" & vbCrLf &
            "                            " & vbCrLf &
            "                             <td>Doctor</td>" & vbCrLf &
            "                                <td style=""width:45%;""><input type=""text"" id=""txtDoctor""  style=""width:100%;""/>" & vbCrLf &
            "                                "))
        Dim docCode As HtmlInputHidden = Me.__BuildControlhidDocCode()
        parser.AddParsedSubObject(docCode)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                "))
        ' Added before grdproced, so it exists before the Repeater binds and can be read by the
        ' header and item binding handlers.
        Dim timeOrToken As HtmlInputHidden = Me.__BuildControlhdntimeortoken()
        parser.AddParsedSubObject(timeOrToken)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                "))
        Dim serialNo As HtmlInputHidden = Me.__BuildControlhfSerialNo()
        parser.AddParsedSubObject(serialNo)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                "))
        Dim standby As HtmlInputHidden = Me.__BuildControlhfStandby()
        parser.AddParsedSubObject(standby)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                 "))
        Dim mrdSerialNo As HtmlInputHidden = Me.__BuildControlhdnMRDSerialNo()
        parser.AddParsedSubObject(mrdSerialNo)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                              " & vbCrLf & "                                 "))
        Dim taxRequired As HtmlInputHidden = Me.__BuildControlhdnTaxRequired()
        parser.AddParsedSubObject(taxRequired)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                 "))
        Dim pageAutoRefresh As HtmlInputHidden = Me.__BuildControlhdnPageAutoRefresh()
        parser.AddParsedSubObject(pageAutoRefresh)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf &
            "                                </td>" & vbCrLf &
            "                                <td style=""width:10%;float:right;"">"))
        Dim searchButton As HtmlInputButton = Me.__BuildControlbtnSearch()
        parser.AddParsedSubObject(searchButton)
        ' Offset 14901 is 14571 + 330, the end of the first slice in this template, so the slices
        ' stay contiguous.
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(14901, 504, True))
        Dim appointmentRepeater As Repeater = Me.__BuildControlgrdproced()
        ' The Repeater follows the search button's closing markup from the resource slice, so its
        ' table renders below the search row.
        parser.AddParsedSubObject(appointmentRepeater)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "              "))
        Dim messageDiv As HtmlGenericControl = Me.__BuildControldivMessage()
        parser.AddParsedSubObject(messageDiv)
        ' Offset 15405 is 14901 + 504, continuing directly after the previous resource slice.
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(15405, 271, True))
        Dim convertButton As HtmlInputButton = Me.__BuildControlbtnConvert()
        parser.AddParsedSubObject(convertButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
        Dim closeButton As HtmlInputButton = Me.__BuildControlbtnClose()
        parser.AddParsedSubObject(closeButton)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "             "))
        Dim gstField As HtmlInputHidden = Me.__BuildControlhidGST()
        parser.AddParsedSubObject(gstField)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf &
            "        </div>" & vbCrLf &
            "       " & vbCrLf &
            "            "))
    End Sub

    <DebuggerNonUserCode()>
    Private Function __BuildControlUpdatePanel1() As UpdatePanel
        Dim ctrl As UpdatePanel = New UpdatePanel()
        UpdatePanel1 = ctrl
        ctrl.TemplateControl = Me
        ctrl.ContentTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControl__control2))
        ctrl.ID = "UpdatePanel1"
        Return ctrl
    End Function

    <DebuggerNonUserCode()>
    Private Sub __BuildControlContent2(ByVal __ctrl As Control)
        Dim parser As IParserAccessor = CType(__ctrl, IParserAccessor)
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(15676, 559, True))
        Dim panel As UpdatePanel = Me.__BuildControlUpdatePanel1()
        parser.AddParsedSubObject(panel)
        parser.AddParsedSubObject(New LiteralControl(vbCrLf &
            "        </div>" & vbCrLf &
            "  " & vbCrLf &
            " "))
    End Sub

    <DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As op_appointmentlist_aspx)
        __ctrl.MasterPageFile = "~/OP/OPHome.master"
        ' Culture is initialised before the content templates are built, so culture-sensitive
        ' formatting in the bound cells, such as the CurrentCulture conversions, reflects it.
        Me.InitializeCulture()
        Me.AddContentTemplate("Masterhead", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContent1)))
        Me.AddContentTemplate("DoctorContentPlaceHolder", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContent2)))
        Dim parser As IParserAccessor = CType(__ctrl, IParserAccessor)
        ' With a master page, the page's own top-level text is the whitespace between the Content
        ' blocks. Only these two whitespace literals are added at page level.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "  "))
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf))
    End Sub

    <DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(__stringResource, 0)
        Me.__BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
        Me.Request.ValidateInput()
    End Sub

    <DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return -2033342800
    End Function

    <DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
