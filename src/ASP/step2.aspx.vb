Imports Telerik.Web.UI

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()> _
Partial Public Class upgrades_step2_aspx
    Inherits Global.upgrades_step2

    ''' <summary>
    ''' Set by the first constructor call once the string resource and file dependencies are loaded.
    ''' Later instances see True and reuse the shared values instead of reading them again.
    ''' </summary>
    Private Shared __initialized As Boolean

    ''' <summary>
    ''' Shared by all instances. FrameworkInitialize hands it to SetStringResourcePointer, and every
    ''' WriteUTF8ResourceString call in __RenderRadCodeBlock1 reads its slices from it, so it must
    ''' be loaded before any instance renders.
    ''' </summary>
    Private Shared __stringResource As Object

    ''' <summary>
    ''' Wrapped form of the two paths listed in the constructor. FrameworkInitialize adds this same
    ''' object to every instance, so the page depends on both the markup file and the code file.
    ''' </summary>
    Private Shared __fileDependencies As Object

    ''' <summary>
    ''' Resolved once when the type is initialized. It is Nothing when the tracing helper type
    ''' cannot be loaded, and then __PageInspector_SetTraceData skips every call made by the
    ''' builders.
    ''' </summary>
    Private Shared __PageInspector_SetTraceDataMethod As System.Reflection.MethodInfo = upgrades_step2_aspx.__PageInspector_LoadHelper("SetTraceData")

    ''' <summary>
    ''' Comes from the same lookup helper as the other two method fields. When the helper type is
    ''' missing, all three are Nothing and tracing is off everywhere.
    ''' </summary>
    Private Shared __PageInspector_BeginRenderTracingMethod As System.Reflection.MethodInfo = upgrades_step2_aspx.__PageInspector_LoadHelper("BeginRenderTracing")

    ''' <summary>
    ''' Closes each tracing span that the begin-render method opens in __RenderRadCodeBlock1; each
    ''' begin call there is followed by exactly one end call.
    ''' </summary>
    Private Shared __PageInspector_EndRenderTracingMethod As System.Reflection.MethodInfo = upgrades_step2_aspx.__PageInspector_LoadHelper("EndRenderTracing")

    ''' <summary>
    ''' Runs for every page instance. The shared setup inside the If runs only while __initialized
    ''' is False, so the resource and the wrapped dependencies are read once and then shared.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        ' Set on every instance, not only the first, because each page object needs its own
        ' virtual path to resolve app-relative ~ URLs such as the favicon and stylesheet links.
        Me.AppRelativeVirtualPath = "~/upgrades/step2.aspx"
        If (upgrades_step2_aspx.__initialized = False) Then
            upgrades_step2_aspx.__stringResource = Me.ReadStringResource()
            ' New String(1) {} declares an upper bound of 1, which gives exactly two slots
            ' (indices 0 and 1) for the next two lines to fill.
            Dim dependencies() As String = New String(1) {}
            dependencies(0) = "~/upgrades/step2.aspx"
            dependencies(1) = "~/upgrades/step2.aspx.vb"
            ' Wrapped once and cached in the shared field; FrameworkInitialize adds this same
            ' wrapped object on every request rather than wrapping the paths again.
            upgrades_step2_aspx.__fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            upgrades_step2_aspx.__initialized = True
        End If
        ' ScriptTimeout is measured in seconds, so 30000000 allows about 347 days (30000000 /
        ' 86400). That is far beyond the one-hour async postback timeout set on RadScriptManager1.
        Server.ScriptTimeout = 30000000 ' set to large value, because this is a long running asynchronous java script call
    End Sub

    ''' <summary>
    ''' Returning False means handlers such as Page_Load are not bound by their names. The page's
    ''' event handlers must be attached explicitly, for example with Handles clauses.
    ''' </summary>
    Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' First node of the tree: line breaks, the HTML5 doctype and the opening html tag, sent as
    ''' plain text ahead of the head control.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control2() As System.Web.UI.LiteralControl
        Dim ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf)
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 192, 68, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Looks up the helper type by its assembly-qualified name with throwOnError set to False, so a
    ''' missing tracing assembly yields Nothing instead of an exception. Each of the three shared
    ''' method fields calls this once.
    ''' </summary>
    Private Shared Function __PageInspector_LoadHelper(ByVal helperName As String) As System.Reflection.MethodInfo
        Dim helperClass As System.Type = System.Type.GetType("Microsoft.VisualStudio.Web.PageInspector.Runtime.WebForms.TraceHelpers, Microsoft.VisualStudio.Web.PageInspector.Tracing, Version=15.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
        If helperClass IsNot Nothing Then
            ' GetMethod matches by name only. If the type exists but has no public method of that
            ' name, the result is Nothing, and the wrappers below treat that as tracing off too.
            Return helperClass.GetMethod(helperName)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Invokes the helper as a static method (target Nothing) with the caller's argument array.
    ''' Every builder calls this after configuring its control, and the call does nothing when the
    ''' method was not found.
    ''' </summary>
    Private Sub __PageInspector_SetTraceData(ByVal parameters() As Object)
        If upgrades_step2_aspx.__PageInspector_SetTraceDataMethod IsNot Nothing Then
            upgrades_step2_aspx.__PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
        End If
    End Sub

    ''' <summary>
    ''' Uses the same guard as the other wrappers. __RenderRadCodeBlock1 passes the writer, the page
    ''' path, two integers and a flag, and the call is skipped when tracing is off.
    ''' </summary>
    Private Sub __PageInspector_BeginRenderTracing(ByVal parameters() As Object)
        If upgrades_step2_aspx.__PageInspector_BeginRenderTracingMethod IsNot Nothing Then
            upgrades_step2_aspx.__PageInspector_BeginRenderTracingMethod.Invoke(Nothing, parameters)
        End If
    End Sub

    ''' <summary>
    ''' Takes only the writer and closes the span opened by the begin call just before it in the
    ''' render delegate.
    ''' </summary>
    Private Sub __PageInspector_EndRenderTracing(ByVal parameters() As Object)
        If upgrades_step2_aspx.__PageInspector_EndRenderTracingMethod IsNot Nothing Then
            upgrades_step2_aspx.__PageInspector_EndRenderTracingMethod.Invoke(Nothing, parameters)
        End If
    End Sub

    ''' <summary>
    ''' Favicon link. Rel and type go through IAttributeAccessor because HtmlLink has no typed
    ''' properties for them, while Href is typed and its ~ path is resolved against the application
    ''' when rendered.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control3() As System.Web.UI.HtmlControls.HtmlLink
        Dim ctrl As System.Web.UI.HtmlControls.HtmlLink = New System.Web.UI.HtmlControls.HtmlLink()
        CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("rel", "shortcut icon")
        CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("type", "image/x-icon")
        ctrl.Href = "~/images/favicon.ico"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 294, 76, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Stylesheet link, set up like the favicon link. It is added to the head before the inline
    ''' style block, so where rules tie on specificity, that later block wins.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control4() As System.Web.UI.HtmlControls.HtmlLink
        Dim ctrl As System.Web.UI.HtmlControls.HtmlLink = New System.Web.UI.HtmlControls.HtmlLink()
        ctrl.Href = "~/App_Themes/stylesheet-8000.css"
        CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("rel", "stylesheet")
        CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("type", "text/css")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 372, 81, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Script tags as literal text. Their root-relative src paths are written as they stand, with
    ''' none of the ~ resolution the link controls get, and the browser loads them in the order
    ''' written.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control5() As System.Web.UI.LiteralControl
        Dim ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf &
            "<script type=""text/javascript"" src=""/App_JScript/jquery-1.12.4.min.js""></script>" & vbCrLf &
            "<script type=""text/javascript"" src=""/App_JScript/cs_library-8397.min.js""></script>" & vbCrLf &
            "    ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 453, 172, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Empty title control: the title element it renders holds whatever Page.Title has at render
    ''' time, which stays empty unless page code sets it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control6() As System.Web.UI.HtmlControls.HtmlTitle
        Dim ctrl As System.Web.UI.HtmlControls.HtmlTitle = New System.Web.UI.HtmlControls.HtmlTitle()
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 625, 15, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Empty Literal placed in the head after the title and stored in litHead. Whatever Text page
    ''' code gives it before render is written at that spot in the head.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControllitHead() As System.Web.UI.WebControls.Literal
        Dim ctrl As System.Web.UI.WebControls.Literal = New System.Web.UI.WebControls.Literal()
        Me.litHead = ctrl
        ctrl.ID = "litHead"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 642, 43, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Layout rules lock html, body and form at full height with overflow hidden. The header takes
    ''' 72px, the content is placed absolutely from 74px below the top (a 2px gap) to 40px above the
    ''' bottom, and the footer fills that last 40px. As a result, only the inner page container,
    ''' which has overflow auto, scrolls.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control7() As System.Web.UI.LiteralControl
        Dim ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf &
            "<style type=""text/css"">" & vbCrLf &
            "html, body, form " & vbCrLf &
            "{" & vbCrLf &
            "height:100%;" & vbCrLf &
            "margin:0;" & vbCrLf &
            "padding:0;" & vbCrLf &
            "overflow:hidden;" & vbCrLf &
            "}" & vbCrLf &
            vbCrLf &
            "#wrapper {" & vbCrLf &
            "width: 100%;" & vbCrLf &
            "height: 100%;" & vbCrLf &
            "margin: auto;" & vbCrLf &
            "position: relative;" & vbCrLf &
            "}" & vbCrLf &
            vbCrLf &
            "#header {" & vbCrLf &
            "height: 72px !important;" & vbCrLf &
            "}" & vbCrLf &
            vbCrLf &
            "#headerTable {" & vbCrLf &
            "    height: 36px !important; /* 36 pixels less than #header  */" & vbCrLf &
            "}" & vbCrLf &
            vbCrLf &
            "#content {" & vbCrLf &
            "position:absolute;" & vbCrLf &
            "top: 74px !important;" & vbCrLf &
            "bottom: 40px !important;" & vbCrLf &
            "width:100%;" & vbCrLf &
            "overflow: none;" & vbCrLf &
            "}" & vbCrLf &
            vbCrLf &
            "#footer {" & vbCrLf &
            "height: 40px !important;" & vbCrLf &
            "width:100%;" & vbCrLf &
            "position:absolute;" & vbCrLf &
            "bottom:0;" & vbCrLf &
            "color: #fff;" & vbCrLf &
            "}      " & vbCrLf &
            "</style>" & vbCrLf &
            "     ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 685, 554, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' The block's output comes from __RenderRadCodeBlock1 through SetRenderMethodDelegate rather
    ''' than from child controls. This means the ClientIDs it writes are read at render time, not
    ''' while the tree is being built.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlRadCodeBlock1() As RadCodeBlock
        Dim ctrl As RadCodeBlock = New RadCodeBlock()
        Me.RadCodeBlock1 = ctrl
        ctrl.ID = "RadCodeBlock1"
        ' Head1 is built before form1, so the fields for UpgradeProgress, UpgradeBuildNo and
        ' UpgradeValid are still Nothing at this point. Deferring their use to the render delegate
        ' is what lets the script name them.
        ctrl.SetRenderMethodDelegate(New System.Web.UI.RenderMethod(AddressOf Me.__RenderRadCodeBlock1))
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1239, 2751, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Writes the script as five resource slices with four ClientIDs between them: UpgradeBuildNo,
    ''' then UpgradeProgress twice, then UpgradeValid. The resource offsets chain end to end: 0 +
    ''' 764 = 764, 764 + 262 = 1026, 1026 + 525 = 1551 and 1551 + 580 = 2131, and the last slice
    ''' runs 429 further, to 2560.
    ''' </summary>
    Private Sub __RenderRadCodeBlock1(ByVal __w As System.Web.UI.HtmlTextWriter, ByVal parameterContainer As System.Web.UI.Control)
        ' The fourth array element, 764, equals the size of the resource slice written next; the
        ' later begin calls for slices pair the same way, with 262, 525, 580 and 429.
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Passwordstate8/upgrades/step2.aspx", 1295, 764, True})
        ' WriteUTF8ResourceString takes an offset, a size and an ASCII-only flag, so this writes
        ' the first 764 bytes of the shared resource.
        Me.WriteUTF8ResourceString(__w, 0, 764, True)
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Passwordstate8/upgrades/step2.aspx", 2059, 28, False})
        ' Places UpgradeBuildNo's rendered id inside the script text, so client code can find that
        ' hidden box by the id ASP.NET actually gives it.
        __w.Write(UpgradeBuildNo.ClientID)
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Passwordstate8/upgrades/step2.aspx", 2087, 262, True})
        Me.WriteUTF8ResourceString(__w, 764, 262, True)
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Passwordstate8/upgrades/step2.aspx", 2349, 29, False})
        ' First of two places where UpgradeProgress's rendered id is written; the second comes
        ' after the next 525-byte slice.
        __w.Write(UpgradeProgress.ClientID)
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Passwordstate8/upgrades/step2.aspx", 2378, 525, True})
        Me.WriteUTF8ResourceString(__w, 1026, 525, True)
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Passwordstate8/upgrades/step2.aspx", 2903, 29, False})
        ' Second write of UpgradeProgress's id, so two separate points in the script text refer to
        ' the progress box.
        __w.Write(UpgradeProgress.ClientID)
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Passwordstate8/upgrades/step2.aspx", 2932, 580, True})
        Me.WriteUTF8ResourceString(__w, 1551, 580, True)
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Passwordstate8/upgrades/step2.aspx", 3512, 26, False})
        ' UpgradeValid's rendered id. That box starts with the text OK and is refreshed by both
        ' ajax settings.
        __w.Write(UpgradeValid.ClientID)
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
        Me.__PageInspector_BeginRenderTracing(New Object() {__w, "/Passwordstate8/upgrades/step2.aspx", 3538, 429, True})
        ' Final 429-byte slice, starting at offset 2131, which finishes the script text.
        Me.WriteUTF8ResourceString(__w, 2131, 429, True)
        Me.__PageInspector_EndRenderTracing(New Object() {__w})
    End Sub

    ''' <summary>
    ''' Builds the head in source order: favicon, stylesheet, library scripts, title, litHead,
    ''' inline styles and then the code block. The code block's script therefore comes after the two
    ''' script tags in the page.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlHead1() As System.Web.UI.HtmlControls.HtmlHead
        ' Stored in Head1 before any child is built, and the children are appended in the order
        ' the calls below run, which is also their render order.
        Dim ctrl As System.Web.UI.HtmlControls.HtmlHead = New System.Web.UI.HtmlControls.HtmlHead("head")
        Me.Head1 = ctrl
        ctrl.ID = "Head1"
        Dim parser As System.Web.UI.IParserAccessor = CType(ctrl, System.Web.UI.IParserAccessor)
        parser.AddParsedSubObject(Me.__BuildControl__control3())
        parser.AddParsedSubObject(Me.__BuildControl__control4())
        parser.AddParsedSubObject(Me.__BuildControl__control5())
        parser.AddParsedSubObject(Me.__BuildControl__control6())
        parser.AddParsedSubObject(Me.__BuildControllitHead())
        parser.AddParsedSubObject(Me.__BuildControl__control7())
        parser.AddParsedSubObject(Me.__BuildControlRadCodeBlock1())
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 260, 3739, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control8() As System.Web.UI.LiteralControl
        ' Opening body tag as literal text. The body is not a server control, so its
        ' PageBackground class is fixed markup.
        Dim ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf & "<body class=""PageBackground"">" & vbCrLf)
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3999, 33, True})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control9() As System.Web.UI.LiteralControl
        ' Whitespace literal that keeps the markup's indentation between form controls. The other
        ' short literals with the same text do the same job.
        Dim ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf & "    ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4064, 6, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Added to the form ahead of the RadAjaxManager and every ajax-enabled control, because those
    ''' controls look up the page's script manager when they initialize.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlRadScriptManager1() As RadScriptManager
        Dim ctrl As RadScriptManager = New RadScriptManager()
        Me.RadScriptManager1 = ctrl
        ctrl.ID = "RadScriptManager1"
        ' AsyncPostBackTimeout is in seconds, so 3600 lets one async postback run for up to an
        ' hour before the client stops waiting.
        ctrl.AsyncPostBackTimeout = 3600
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4070, 119, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control10() As System.Web.UI.LiteralControl
        Dim ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf & "    ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4189, 6, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Each AjaxUpdatedControl names its target by server ID, so the string must match the ID of a
    ''' control in the same naming container. Here the targets are form1's StatusLabel,
    ''' UpgradeValid, UpgradeBuildNo and OldBuildNo.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control14() As AjaxUpdatedControl
        Dim ctrl As AjaxUpdatedControl = New AjaxUpdatedControl()
        ctrl.ControlID = "StatusLabel"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control15() As AjaxUpdatedControl
        Dim ctrl As AjaxUpdatedControl = New AjaxUpdatedControl()
        ctrl.ControlID = "UpgradeValid"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control16() As AjaxUpdatedControl
        Dim ctrl As AjaxUpdatedControl = New AjaxUpdatedControl()
        ctrl.ControlID = "UpgradeBuildNo"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control17() As AjaxUpdatedControl
        Dim ctrl As AjaxUpdatedControl = New AjaxUpdatedControl()
        ctrl.ControlID = "OldBuildNo"
        Return ctrl
    End Function

    ''' <summary>
    ''' Adds the four targets to the collection it is handed. An async postback whose source is this
    ''' setting's control re-renders all four.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control13(ByVal __ctrl As AjaxUpdatedControlsCollection)
        __ctrl.Add(Me.__BuildControl__control14())
        __ctrl.Add(Me.__BuildControl__control15())
        __ctrl.Add(Me.__BuildControl__control16())
        __ctrl.Add(Me.__BuildControl__control17())
    End Sub

    ''' <summary>
    ''' Setting keyed by BeginUpgradeButton. That button's OnClientClick ends in return false, so a
    ''' click runs StartUpgrade without a postback of its own; the setting applies to any postback
    ''' raised with the button as its source.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control12() As AjaxSetting
        Dim ctrl As AjaxSetting = New AjaxSetting()
        ctrl.AjaxControlID = "BeginUpgradeButton"
        Me.__BuildControl__control13(ctrl.UpdatedControls)
        Return ctrl
    End Function

    ''' <summary>
    ''' Same four targets as before, built as new objects because each AjaxSetting owns its own
    ''' UpdatedControls collection.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control20() As AjaxUpdatedControl
        Dim ctrl As AjaxUpdatedControl = New AjaxUpdatedControl()
        ctrl.ControlID = "StatusLabel"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control21() As AjaxUpdatedControl
        Dim ctrl As AjaxUpdatedControl = New AjaxUpdatedControl()
        ctrl.ControlID = "UpgradeValid"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control22() As AjaxUpdatedControl
        Dim ctrl As AjaxUpdatedControl = New AjaxUpdatedControl()
        ctrl.ControlID = "UpgradeBuildNo"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control23() As AjaxUpdatedControl
        Dim ctrl As AjaxUpdatedControl = New AjaxUpdatedControl()
        ctrl.ControlID = "OldBuildNo"
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control19(ByVal __ctrl As AjaxUpdatedControlsCollection)
        __ctrl.Add(Me.__BuildControl__control20())
        __ctrl.Add(Me.__BuildControl__control21())
        __ctrl.Add(Me.__BuildControl__control22())
        __ctrl.Add(Me.__BuildControl__control23())
    End Sub

    ''' <summary>
    ''' Setting keyed by UpgradeButton, which is styled display:none and has no caption. A postback
    ''' with it as the source refreshes the same four controls as the first setting.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control18() As AjaxSetting
        Dim ctrl As AjaxSetting = New AjaxSetting()
        ctrl.AjaxControlID = "UpgradeButton"
        Me.__BuildControl__control19(ctrl.UpdatedControls)
        Return ctrl
    End Function

    ''' <summary>
    ''' Adds the two settings in order: BeginUpgradeButton first, then UpgradeButton.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control11(ByVal __ctrl As AjaxSettingsCollection)
        __ctrl.Add(Me.__BuildControl__control12())
        __ctrl.Add(Me.__BuildControl__control18())
    End Sub

    ''' <summary>
    ''' Receives the ajax manager's client events and sets none of them, leaving every client-side
    ''' handler at its default.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control24(ByVal __ctrl As AjaxClientEvents)
    End Sub

    ''' <summary>
    ''' The ajax manager is built in this order: theme skin, then ID and attributes, then the ajax
    ''' settings, then the client events.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlRadAjaxManager1() As RadAjaxManager
        Dim ctrl As RadAjaxManager = New RadAjaxManager()
        Me.RadAjaxManager1 = ctrl
        ' ApplyStyleSheetSkin runs before any property is set, so the explicit values that follow
        ' override the stylesheet theme's skin. Every skinned control in this page calls it first
        ' in the same way.
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "RadAjaxManager1"
        ' Passed through IAttributeAccessor as the text 3600, unlike the typed
        ' AsyncPostBackTimeout property used on RadScriptManager1.
        CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("AsyncPostBackTimeout", "3600")
        Me.__BuildControl__control11(ctrl.AjaxSettings)
        Me.__BuildControl__control24(ctrl.ClientEvents)
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4195, 1153, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Opens the page wrapper, the header and the home link. The anchor is left open here and
    ''' closed by the literal after the logo image, so the image control must stay between the two
    ''' literals.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control25() As System.Web.UI.LiteralControl
        Dim ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf &
            "    <div style=""height: 100%;"" class=""PageBackground"">" & vbCrLf &
            "        <div id=""wrapper"">" & vbCrLf &
            "            <!-- Header -->" & vbCrLf &
            "            <div id=""header"" class=""BaseColor"">" & vbCrLf &
            "                <table style=""width: 100%; border-style: none;"">" & vbCrLf &
            "                    <tr>" & vbCrLf &
            "                        <td style=""padding-top: 3px; vertical-align: top;"">" & vbCrLf &
            "                            <a href=""/"" title=""Passwordstate Home Page"">" & vbCrLf &
            "                                ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5348, 439, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Logo image inside the header link. Its root-relative Src is written as it stands, and the
    ''' float with a -3px left margin pulls it to the cell edge while keeping 10px of padding on its
    ''' right.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlPasswordstateLogo() As System.Web.UI.HtmlControls.HtmlImage
        Dim ctrl As System.Web.UI.HtmlControls.HtmlImage = New System.Web.UI.HtmlControls.HtmlImage()
        Me.PasswordstateLogo = ctrl
        ctrl.ID = "PasswordstateLogo"
        ctrl.Src = "/images/logos/passwordstate_logo.png"
        ctrl.Alt = "Passwordstate Home Page"
        CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "float: left; border-style: none; margin-left: -3px; padding-right: 10px;")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5787, 199, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Closes the header, opens the content area and the scrolling page container, and leaves a
    ''' title div open for the icon and the next literal to complete.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control26() As System.Web.UI.LiteralControl
        Dim ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf &
            "                            </a>" & vbCrLf &
            "                        </td>" & vbCrLf &
            "                    </tr>" & vbCrLf &
            "                </table>" & vbCrLf &
            "                <div style=""height: 35px; background-color: #f5f6f7; padding-top: 7px;"">" & vbCrLf &
            "                    <div id=""NavTitle"" class=""panelTitle"" style=""float: left; width: 270px; margin-left: 7px;"">Passwordstate Upgrade</div>" & vbCrLf &
            "                </div>" & vbCrLf &
            "            </div>" & vbCrLf &
            vbCrLf &
            "            <!-- Content -->" & vbCrLf &
            "            <div id=""content"">" & vbCrLf &
            "                <div id=""pageContainer"" class=""pageContainer"" style=""height: 100%; overflow: auto;"">" & vbCrLf &
            "                    <div class=""title"">")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5986, 599, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Title icon. Its ~ URL is resolved by the Image control, and Baseline alignment lines it up
    ''' with the title text that follows.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlImage2() As System.Web.UI.WebControls.Image
        Dim ctrl As System.Web.UI.WebControls.Image = New System.Web.UI.WebControls.Image()
        Me.Image2 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "Image2"
        ctrl.ImageUrl = "~/images/black-upgrade-16.png"
        ctrl.ImageAlign = System.Web.UI.WebControls.ImageAlign.Baseline
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6585, 103, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Finishes the title div and the instructions, ending on the Current Build caption that
    ''' CurrentBuildLabel follows directly.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control27() As System.Web.UI.LiteralControl
        Dim ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl("&nbsp;Step 2 - Upgrade the Database</div> " & vbCrLf &
            "                    <div class=""line"" style=""width: 280px;""></div>" & vbCrLf &
            "                     To upgrade to the latest version of Passwordstate, please click on the <strong>'Start Upgrade'</strong> button at the bottom of the page." & vbCrLf &
            "                    <br /><br />" & vbCrLf &
            vbCrLf &
            "                    Current Build:&nbsp;")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 6688, 348, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Bold label for the current build, empty when built. It shows whatever Text is assigned
    ''' before render, and it renders an empty span when nothing is assigned.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlCurrentBuildLabel() As System.Web.UI.WebControls.Label
        Dim ctrl As System.Web.UI.WebControls.Label = New System.Web.UI.WebControls.Label()
        Me.CurrentBuildLabel = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "CurrentBuildLabel"
        ctrl.Text = ""
        ctrl.Font.Bold = True
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7036, 86, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Three non-breaking spaces separate the two build labels, followed by the New Build caption.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control28() As System.Web.UI.LiteralControl
        Dim ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf &
            "                        &nbsp;&nbsp;&nbsp;" & vbCrLf &
            "                        New Build:&nbsp;")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7122, 86, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Bold label for the new build, configured exactly like CurrentBuildLabel.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlProposedBuildLabel() As System.Web.UI.WebControls.Label
        Dim ctrl As System.Web.UI.WebControls.Label = New System.Web.UI.WebControls.Label()
        Me.ProposedBuildLabel = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "ProposedBuildLabel"
        ctrl.Text = ""
        ctrl.Font.Bold = True
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7208, 87, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control29() As System.Web.UI.LiteralControl
        Dim ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf &
            "                    <br /><br />" & vbCrLf &
            vbCrLf &
            "                    ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7295, 58, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Red warning text held by SchemaNotificationDiv. It is built and attached even while that div
    ''' stays hidden.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control30() As System.Web.UI.LiteralControl
        Dim ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf &
            "                        <img src=""/images/red-info-16.png"" />&nbsp;Note: A database schema update is required for this build of Passwordstate, and it appears you still have SQL Server Replication in place, or possibly deleting the replication was not 100% successful." & vbCrLf &
            "                        <br /><br />" & vbCrLf &
            "                        In order to perform this database upgrade, you must first delete the both the Subscriber and Publisher details using the SQL Server Management Studio tool. " & vbCrLf &
            "                        <br /><br />" & vbCrLf &
            "                        If you continue to see this warning after removing the Replication, please run the SQL Stored Procedure to clean up the replication tables.<br /><br />" & vbCrLf &
            "                        USE Master<br />" & vbCrLf &
            "                        EXEC sp_removedbreplication passwordstate" & vbCrLf &
            "                        <br /><br />" & vbCrLf &
            "                    ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7436, 873, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Visible False on the server means neither the div nor its warning is rendered at all, unlike
    ''' a display:none style. Page code must set Visible to True before render for the warning to
    ''' reach the browser.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlSchemaNotificationDiv() As System.Web.UI.HtmlControls.HtmlGenericControl
        Dim ctrl As System.Web.UI.HtmlControls.HtmlGenericControl = New System.Web.UI.HtmlControls.HtmlGenericControl("div")
        Me.SchemaNotificationDiv = ctrl
        ctrl.ID = "SchemaNotificationDiv"
        ctrl.Visible = False
        CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "color: red;")
        Dim parser As System.Web.UI.IParserAccessor = CType(ctrl, System.Web.UI.IParserAccessor)
        parser.AddParsedSubObject(Me.__BuildControl__control30())
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7353, 962, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control31() As System.Web.UI.LiteralControl
        Dim ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf &
            "            " & vbCrLf &
            "                    ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 8315, 36, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Leading whitespace inside UpgradeDiv, ahead of the tab strip.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control32() As System.Web.UI.LiteralControl
        Dim ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf &
            "                                            " & vbCrLf &
            "                        ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 8387, 72, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' The only tab. SelectedIndex is 0 on both the strip and the multipage, so this tab and
    ''' UpgradePage start selected together.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control34() As RadTab
        Dim ctrl As RadTab = New RadTab()
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.Text = "Step 2 - Upgrade the Database"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 8709, 70, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControl__control33(ByVal __ctrl As RadTabCollection)
        __ctrl.Add(Me.__BuildControl__control34())
    End Sub

    ''' <summary>
    ''' MultiPageID links the strip to RadMultiPage1 by its server ID string, so renaming either
    ''' control also means changing that value.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlRadTabStrip1() As RadTabStrip
        Dim ctrl As RadTabStrip = New RadTabStrip()
        Me.RadTabStrip1 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "RadTabStrip1"
        ctrl.Orientation = TabStripOrientation.HorizontalTop
        ctrl.SelectedIndex = 0
        ctrl.MultiPageID = "RadMultiPage1"
        ctrl.Skin = "Metro"
        ctrl.CausesValidation = False
        ' The strip is 822px wide, against 820px for the multipage below it and 823px for the
        ' button table under both.
        ctrl.Width = New System.Web.UI.WebControls.Unit(822.0R, System.Web.UI.WebControls.UnitType.Pixel)
        Me.__BuildControl__control33(ctrl.Tabs)
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 8459, 405, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Sits between the strip and the multipage; the HTML comment it carries is sent to the browser
    ''' as part of the page.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control35() As System.Web.UI.LiteralControl
        Dim ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf &
            "                         <!-- no spaces between the tabstrip and multipage, in order to remove unnecessary whitespace -->" & vbCrLf &
            "                        ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 8864, 149, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Whitespace and a marker comment inside the multipage, ahead of its only page view.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control36() As System.Web.UI.LiteralControl
        Dim ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf &
            "               " & vbCrLf &
            "                            <!-- Beginning of Perform Upgrade Tab -->" & vbCrLf &
            "                            ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 9137, 118, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Explanatory text and the Upgrade Progress heading, inside a div that pads 10px on the top,
    ''' left and bottom and 0px on the right.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control37() As System.Web.UI.LiteralControl
        Dim ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf &
            "                                <div style=""padding: 10px; padding-right: 0px;"">" & vbCrLf &
            vbCrLf &
            "                                    Progress of the upgrade will be logged below, as well as in the file /upgrades/upgradelog.txt.<br /><br />" & vbCrLf &
            vbCrLf &
            "                                    <strong>Upgrade Progress</strong><br />" & vbCrLf &
            "                                    ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 9364, 345, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Multi-line progress box, 755 by 290 pixels. Its ClientID is written twice into the head
    ''' script.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlUpgradeProgress() As System.Web.UI.WebControls.TextBox
        Dim ctrl As System.Web.UI.WebControls.TextBox = New System.Web.UI.WebControls.TextBox()
        Me.UpgradeProgress = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "UpgradeProgress"
        ctrl.Width = New System.Web.UI.WebControls.Unit(755.0R, System.Web.UI.WebControls.UnitType.Pixel)
        ctrl.Height = New System.Web.UI.WebControls.Unit(290.0R, System.Web.UI.WebControls.UnitType.Pixel)
        ctrl.TextMode = System.Web.UI.WebControls.TextBoxMode.MultiLine
        ' Fourteen rows at the 20px line-height set below take 280px, which fits inside the 290px
        ' Height with 10px to spare.
        ctrl.Rows = 14
        ' Exempts this box from request validation under 4.5 request validation mode. A posted
        ' progress log containing characters such as < then raises no validation error, even
        ' though FrameworkInitialize turns on validation for the rest of the request. Mono's
        ' System.Web has no ValidateRequestMode, so a build for Mono (MONO) leaves the line out.
#If Not MONO Then
        ctrl.ValidateRequestMode = System.Web.UI.ValidateRequestMode.Disabled
#End If
        CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "line-height: 20px;")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 9709, 181, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control38() As System.Web.UI.LiteralControl
        Dim ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf &
            "                            </div>" & vbCrLf &
            "                            ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 9890, 66, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' The only page view in RadMultiPage1. Selected True agrees with SelectedIndex 0 on both the
    ''' multipage and the strip, and the white background is set through the typed BackColor
    ''' property.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlUpgradePage() As RadPageView
        Dim ctrl As RadPageView = New RadPageView()
        Me.UpgradePage = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "UpgradePage"
        ctrl.Selected = True
        ctrl.BackColor = System.Drawing.Color.White
        CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "z-index: 100;")
        Dim parser As System.Web.UI.IParserAccessor = CType(ctrl, System.Web.UI.IParserAccessor)
        parser.AddParsedSubObject(Me.__BuildControl__control37())
        parser.AddParsedSubObject(Me.__BuildControlUpgradeProgress())
        parser.AddParsedSubObject(Me.__BuildControl__control38())
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 9255, 723, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control39() As System.Web.UI.LiteralControl
        Dim ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf &
            "                            <!-- End of Perform Upgrade Tab -->" & vbCrLf &
            vbCrLf &
            "                        ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 9978, 93, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Multipage with a fixed size of 820 by 380 pixels. It holds the single page view that
    ''' contains the progress box.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlRadMultiPage1() As RadMultiPage
        Dim ctrl As RadMultiPage = New RadMultiPage()
        Me.RadMultiPage1 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "RadMultiPage1"
        ctrl.SelectedIndex = 0
        ctrl.Width = New System.Web.UI.WebControls.Unit(820.0R, System.Web.UI.WebControls.UnitType.Pixel)
        ctrl.Height = New System.Web.UI.WebControls.Unit(380.0R, System.Web.UI.WebControls.UnitType.Pixel)
        ctrl.CssClass = "multiPage"
        Dim parser As System.Web.UI.IParserAccessor = CType(ctrl, System.Web.UI.IParserAccessor)
        parser.AddParsedSubObject(Me.__BuildControl__control36())
        parser.AddParsedSubObject(Me.__BuildControlUpgradePage())
        parser.AddParsedSubObject(Me.__BuildControl__control39())
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 9013, 1081, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Opens a one-row table: the left cell holds the status label and loading image, and the
    ''' right-aligned cell holds the start button.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control40() As System.Web.UI.LiteralControl
        Dim ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf &
            "                        <table cellpadding=""0"" cellspacing=""0"" border=""0"" style=""width: 823px; padding-top: 8px;"">" & vbCrLf &
            "                            <tr>" & vbCrLf &
            "                                 <td>" & vbCrLf &
            "                                    ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 10094, 227, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' The initial text ends in ChrW(160), a non-breaking space, so the gap after the colon
    ''' survives HTML whitespace collapsing. As an ajax target, this text can be replaced by either
    ''' button's postback.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlStatusLabel() As System.Web.UI.WebControls.Label
        Dim ctrl As System.Web.UI.WebControls.Label = New System.Web.UI.WebControls.Label()
        Me.StatusLabel = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "StatusLabel"
        ctrl.Text = "Status:" & ChrW(160)
        CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "float: left;")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 10321, 97, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Spinner image hidden with display:none. Unlike a control with Visible False, it is still
    ''' rendered, so it exists in the browser ready to be shown.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlloadingImage1() As System.Web.UI.WebControls.Image
        Dim ctrl As System.Web.UI.WebControls.Image = New System.Web.UI.WebControls.Image()
        Me.loadingImage1 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "loadingImage1"
        ctrl.ImageUrl = "~/images/loading.gif"
        ' An explicit empty CssClass set after ApplyStyleSheetSkin clears any class the skin
        ' supplied.
        ctrl.CssClass = ""
        CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "display: none; padding-left: 10px; padding-top: 4px;")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 10418, 152, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control41() As System.Web.UI.LiteralControl
        Dim ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf &
            "                                </td>" & vbCrLf &
            "                                <td align=""right"">" & vbCrLf &
            "                                    ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 10570, 129, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Button caption built as a child literal. A LinkButton with no Text renders its child
    ''' controls as its content.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control42() As System.Web.UI.LiteralControl
        Dim ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl("Start Upgrade")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 10819, 13, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' The visible start button. OnClientClick calls StartUpgrade and then returns false, which
    ''' cancels the LinkButton's own postback script, so a click never posts back by itself.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlBeginUpgradeButton() As System.Web.UI.WebControls.LinkButton
        Dim ctrl As System.Web.UI.WebControls.LinkButton = New System.Web.UI.WebControls.LinkButton()
        Me.BeginUpgradeButton = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "BeginUpgradeButton"
        ctrl.CssClass = "stLink2"
        ctrl.OnClientClick = "StartUpgrade(); return false;"
        Dim parser As System.Web.UI.IParserAccessor = CType(ctrl, System.Web.UI.IParserAccessor)
        parser.AddParsedSubObject(Me.__BuildControl__control42())
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 10699, 150, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control43() As System.Web.UI.LiteralControl
        Dim ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf &
            "                                </td>" & vbCrLf &
            "                            </tr>" & vbCrLf &
            "                        </table>" & vbCrLf &
            vbCrLf &
            "                    ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 10849, 132, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Container for the tab strip, the multipage, the status row and the start button. Its server
    ''' ID and the UpgradeDiv field let page code reach the whole block as one control.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlUpgradeDiv() As System.Web.UI.HtmlControls.HtmlGenericControl
        Dim ctrl As System.Web.UI.HtmlControls.HtmlGenericControl = New System.Web.UI.HtmlControls.HtmlGenericControl("div")
        Me.UpgradeDiv = ctrl
        ctrl.ID = "UpgradeDiv"
        Dim parser As System.Web.UI.IParserAccessor = CType(ctrl, System.Web.UI.IParserAccessor)
        parser.AddParsedSubObject(Me.__BuildControl__control32())
        parser.AddParsedSubObject(Me.__BuildControlRadTabStrip1())
        parser.AddParsedSubObject(Me.__BuildControl__control35())
        parser.AddParsedSubObject(Me.__BuildControlRadMultiPage1())
        parser.AddParsedSubObject(Me.__BuildControl__control40())
        parser.AddParsedSubObject(Me.__BuildControlStatusLabel())
        parser.AddParsedSubObject(Me.__BuildControlloadingImage1())
        parser.AddParsedSubObject(Me.__BuildControl__control41())
        parser.AddParsedSubObject(Me.__BuildControlBeginUpgradeButton())
        parser.AddParsedSubObject(Me.__BuildControl__control43())
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 8351, 2636, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control44() As System.Web.UI.LiteralControl
        Dim ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf &
            "                    <br /><br /><br />" & vbCrLf &
            "                </div>" & vbCrLf &
            "            </div>" & vbCrLf &
            "        </div>" & vbCrLf &
            "    </div>" & vbCrLf &
            "    ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 10987, 118, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' LinkButton with no caption, hidden by display:none. It is the source control of the second
    ''' ajax setting.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlUpgradeButton() As System.Web.UI.WebControls.LinkButton
        Dim ctrl As System.Web.UI.WebControls.LinkButton = New System.Web.UI.WebControls.LinkButton()
        Me.UpgradeButton = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "UpgradeButton"
        CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "display: none;")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 11105, 90, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control45() As System.Web.UI.LiteralControl
        Dim ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf & "    ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 11195, 6, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Hidden only by CSS, so it is still a form field whose value posts back and can be refreshed
    ''' by the ajax manager. It starts as OK, and its ClientID is written into the head script.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlUpgradeValid() As System.Web.UI.WebControls.TextBox
        Dim ctrl As System.Web.UI.WebControls.TextBox = New System.Web.UI.WebControls.TextBox()
        Me.UpgradeValid = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "UpgradeValid"
        ctrl.Text = "OK"
        CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "display: none;")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 11201, 93, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control46() As System.Web.UI.LiteralControl
        Dim ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf & "    ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 11294, 6, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Hidden build-number box, empty at first. Its ClientID is written into the head script, and
    ''' both ajax settings refresh it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlUpgradeBuildNo() As System.Web.UI.WebControls.TextBox
        Dim ctrl As System.Web.UI.WebControls.TextBox = New System.Web.UI.WebControls.TextBox()
        Me.UpgradeBuildNo = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "UpgradeBuildNo"
        ctrl.Text = ""
        CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "display: none;")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 11300, 93, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control47() As System.Web.UI.LiteralControl
        Dim ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf & "    ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 11393, 6, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Hidden box for the old build number. Both ajax settings refresh it, but unlike the other
    ''' hidden boxes, its ClientID is not written into the head script.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlOldBuildNo() As System.Web.UI.WebControls.TextBox
        Dim ctrl As System.Web.UI.WebControls.TextBox = New System.Web.UI.WebControls.TextBox()
        Me.OldBuildNo = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "OldBuildNo"
        ctrl.Text = ""
        CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("style", "display: none;")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 11399, 89, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control48() As System.Web.UI.LiteralControl
        Dim ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(vbCrLf & "    ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 11488, 6, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Empty div with class popupmessage, placed inside the form so this page has its own message
    ''' container.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlPopUpMessage() As System.Web.UI.HtmlControls.HtmlGenericControl
        Dim ctrl As System.Web.UI.HtmlControls.HtmlGenericControl = New System.Web.UI.HtmlControls.HtmlGenericControl("div")
        Me.PopUpMessage = ctrl
        ctrl.ID = "PopUpMessage"
        CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "popupmessage")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 11494, 65, False})
        Return ctrl
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control49() As System.Web.UI.LiteralControl
        Dim ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl(" <!-- This is needed here, because the top.PopUpMessage() is not available from this screen  -->" & vbCrLf)
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 11559, 98, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Form holding every interactive control, in render order: the two managers, the header, the
    ''' build labels, the schema notice, the upgrade area, and then the hidden controls and the
    ''' popup div.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControlform1() As System.Web.UI.HtmlControls.HtmlForm
        Dim ctrl As System.Web.UI.HtmlControls.HtmlForm = New System.Web.UI.HtmlControls.HtmlForm()
        Me.form1 = ctrl
        ctrl.ID = "form1"
        Dim parser As System.Web.UI.IParserAccessor = CType(ctrl, System.Web.UI.IParserAccessor)
        parser.AddParsedSubObject(Me.__BuildControl__control9())
        parser.AddParsedSubObject(Me.__BuildControlRadScriptManager1())
        parser.AddParsedSubObject(Me.__BuildControl__control10())
        parser.AddParsedSubObject(Me.__BuildControlRadAjaxManager1())
        parser.AddParsedSubObject(Me.__BuildControl__control25())
        parser.AddParsedSubObject(Me.__BuildControlPasswordstateLogo())
        parser.AddParsedSubObject(Me.__BuildControl__control26())
        parser.AddParsedSubObject(Me.__BuildControlImage2())
        parser.AddParsedSubObject(Me.__BuildControl__control27())
        parser.AddParsedSubObject(Me.__BuildControlCurrentBuildLabel())
        parser.AddParsedSubObject(Me.__BuildControl__control28())
        parser.AddParsedSubObject(Me.__BuildControlProposedBuildLabel())
        parser.AddParsedSubObject(Me.__BuildControl__control29())
        parser.AddParsedSubObject(Me.__BuildControlSchemaNotificationDiv())
        parser.AddParsedSubObject(Me.__BuildControl__control31())
        parser.AddParsedSubObject(Me.__BuildControlUpgradeDiv())
        parser.AddParsedSubObject(Me.__BuildControl__control44())
        parser.AddParsedSubObject(Me.__BuildControlUpgradeButton())
        parser.AddParsedSubObject(Me.__BuildControl__control45())
        parser.AddParsedSubObject(Me.__BuildControlUpgradeValid())
        parser.AddParsedSubObject(Me.__BuildControl__control46())
        parser.AddParsedSubObject(Me.__BuildControlUpgradeBuildNo())
        parser.AddParsedSubObject(Me.__BuildControl__control47())
        parser.AddParsedSubObject(Me.__BuildControlOldBuildNo())
        parser.AddParsedSubObject(Me.__BuildControl__control48())
        parser.AddParsedSubObject(Me.__BuildControlPopUpMessage())
        parser.AddParsedSubObject(Me.__BuildControl__control49())
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4032, 7632, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Closes the body and html elements after the form.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Function __BuildControl__control50() As System.Web.UI.LiteralControl
        Dim ctrl As System.Web.UI.LiteralControl = New System.Web.UI.LiteralControl("            " & vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf)
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 11664, 32, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds the whole page: first the view state encryption mode and culture, then the doctype
    ''' text, head, body tag, form and closing tags, in render order.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlTree(ByVal __ctrl As upgrades_step2_aspx)
        ' Always forces view state encryption for this page, whether or not any control requests
        ' it.
        __ctrl.ViewStateEncryptionMode = System.Web.UI.ViewStateEncryptionMode.Always
        ' Runs before any control is built, so culture settings chosen here are already in place
        ' while properties are assigned.
        Me.InitializeCulture()
        Dim parser As System.Web.UI.IParserAccessor = CType(__ctrl, System.Web.UI.IParserAccessor)
        parser.AddParsedSubObject(Me.__BuildControl__control2())
        parser.AddParsedSubObject(Me.__BuildControlHead1())
        parser.AddParsedSubObject(Me.__BuildControl__control8())
        parser.AddParsedSubObject(Me.__BuildControlform1())
        parser.AddParsedSubObject(Me.__BuildControl__control50())
    End Sub

    ''' <summary>
    ''' Called before the page lifecycle starts, and the order of its steps matters. The resource
    ''' pointer must be set before __RenderRadCodeBlock1 can write slices, and the tree must exist
    ''' before dependencies and validation are added.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        ' Offset 0 into the shared resource that the constructor loaded for the first instance.
        Me.SetStringResourcePointer(upgrades_step2_aspx.__stringResource, 0)
        Me.__BuildControlTree(Me)
        Me.AddWrappedFileDependencies(upgrades_step2_aspx.__fileDependencies)
        ' Enables validation of this request's input for the rest of the request. The checks run
        ' when the input collections are first read, not at this call.
        Me.Request.ValidateInput()
    End Sub

    ''' <summary>
    ''' Returns a fixed integer that the framework uses to identify this page type.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Overrides Function GetTypeHashCode() As Integer
        Return 2003530791
    End Function

    ''' <summary>
    ''' Hands the request to the base Page pipeline without adding any steps.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub

End Class
End Namespace
