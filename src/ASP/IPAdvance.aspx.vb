' Builds and renders the Advance Entry web page. When the page object is created, a chain of Build
' methods assembles its control tree in document order. Most of them create one control, set its
' attributes, store it in the page field of the same name and return it to the builder of its
' parent. Static markup between controls comes from inline strings or from byte ranges of a shared
' UTF-8 string resource, which is read once per type and attached in FrameworkInitialize before
' the tree is built. The head is written by a custom render method that places request and session
' values inside the resource's script text. Most of the form sits in UpdatePanel1, whose triggers
' and child buttons drive partial postbacks, and an advance-history repeater fills its rows
' through data-binding handlers.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
''' <summary>
''' Page class served for ~/IP/IPAdvance.aspx; it derives from the code-behind class, which supplies
''' the control fields assigned below and the page's own event logic.
''' </summary>
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class ip_ipadvance_aspx
    Inherits Global.IP_IPAdvance

    ''' <summary>
    ''' Type-wide flag shared by every instance, so the resource and dependency setup in the
    ''' constructor runs only for the first instance created in the application domain.
    ''' </summary>
    Private Shared __initialized As Boolean
    ''' <summary>
    ''' Handle to the page's string resource; markup chunks are read from it by byte offset and
    ''' length, both when building the tree and when rendering the head.
    ''' </summary>
    Private Shared __stringResource As Object
    ''' <summary>
    ''' Wrapped list of the markup and code files this page depends on; FrameworkInitialize
    ''' registers it on each instance.
    ''' </summary>
    Private Shared __fileDependencies As Object

    ''' <summary>
    ''' Sets the virtual path the framework uses to resolve "~/" URLs and relative paths for this
    ''' page, fills the shared static data on the first construction, and raises the request's
    ''' script timeout.
    ''' </summary>
    <DebuggerNonUserCode()>
    Public Sub New()
        Me.AppRelativeVirtualPath = "~/IP/IPAdvance.aspx"
        ' Later instances skip this block and reuse the values the first instance stored in the
        ' shared fields.
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            ' New String(1) allocates indexes 0 and 1 in VB, so the array holds exactly the two
            ' paths assigned below.
            Dim dependencies As String() = New String(1) {}
            dependencies(0) = "~/IP/IPAdvance.aspx"
            dependencies(1) = "~/IP/IPAdvance.aspx.vb"
            ' The wrapped form is stored so that each request only has to add it in
            ' FrameworkInitialize instead of wrapping the paths again.
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        ' ScriptTimeout is measured in seconds, so this sets a very large execution limit for
        ' every request that constructs this page.
        Server.ScriptTimeout = 30000000
    End Sub

    ''' <summary>
    ''' Returning False turns off automatic wiring of page events by method name, so a handler such
    ''' as Page_Load runs only if it is attached explicitly, for example with a Handles clause.
    ''' </summary>
    Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Viewport meta tag fixes the page at device width and blocks user zooming; it becomes child 0
    ''' of the head, the position RenderHead writes first.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildViewportMeta() As HtmlMeta
        Dim ctl As New HtmlMeta()
        ctl.Content = "width=device-width, initial-scale=1.0, maximum-scale=1.0, user-scalable=0"
        ctl.Name = "viewport"
        Return ctl
    End Function

    ''' <summary>
    ''' Title control holding the literal text Advance Entry; it is child 1 of the head.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildTitle() As HtmlTitle
        Dim ctl As New HtmlTitle()
        Dim parser As IParserAccessor = ctl
        parser.AddParsedSubObject(New LiteralControl("Advance Entry"))
        Return ctl
    End Function

    ''' <summary>
    ''' Stylesheet link for EMRStyle.css. The href is relative to the page folder (one level up from
    ''' /IP/), and rel and type are set as raw attributes, so they are written exactly as given. It
    ''' is child 2 of the head.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildEmrStyleLink() As HtmlLink
        Dim ctl As New HtmlLink()
        ctl.Href = "../css/EMRStyle.css"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "text/css")
        Return ctl
    End Function

    ''' <summary>
    ''' Patient-record stylesheet link, built the same way as the previous one; it becomes child 3
    ''' of the head.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildPatientRecordStyleLink() As HtmlLink
        Dim ctl As New HtmlLink()
        ctl.Href = "../css/EMRPatientRecord.css"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "text/css")
        Return ctl
    End Function

    ''' <summary>
    ''' jQuery UI theme stylesheet link; it becomes child 4 of the head, and RenderHead writes it
    ''' only after the first resource chunk.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildJqueryUiStyleLink() As HtmlLink
        Dim ctl As New HtmlLink()
        ctl.Href = "../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "text/css")
        Return ctl
    End Function

    ''' <summary>
    ''' Pagination stylesheet link; it is child 5, the last child of the head.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildPaginationStyleLink() As HtmlLink
        Dim ctl As New HtmlLink()
        ctl.Href = "../CSS/jquery-DT-pagination.css"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "text/css")
        Return ctl
    End Function

    ''' <summary>
    ''' Builds the server-side head. The six children are added with no whitespace literals between
    ''' them, so their positions are exactly 0 to 5. RenderHead depends on that order, so adding,
    ''' removing or reordering a child here changes what each Controls(n) index in RenderHead
    ''' writes.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildHead() As HtmlHead
        Dim ctl As New HtmlHead("head")
        Dim parser As IParserAccessor = ctl
        parser.AddParsedSubObject(Me.BuildViewportMeta())
        parser.AddParsedSubObject(Me.BuildTitle())
        parser.AddParsedSubObject(Me.BuildEmrStyleLink())
        parser.AddParsedSubObject(Me.BuildPatientRecordStyleLink())
        parser.AddParsedSubObject(Me.BuildJqueryUiStyleLink())
        parser.AddParsedSubObject(Me.BuildPaginationStyleLink())
        ' With a render delegate set, the head no longer renders its children by itself:
        ' RenderHead decides what is written and in what order, and any child it does not name is
        ' never output.
        ctl.SetRenderMethodDelegate(New RenderMethod(AddressOf Me.RenderHead))
        Return ctl
    End Function

    ''' <summary>
    ''' Writes the whole head, interleaving the six child controls with chunks of the string
    ''' resource, the encoded CallFrom query value, the session HoCode value and the client id of
    ''' the hidden delete button. Each chunk is given as a start offset and a byte length.
    ''' </summary>
    Private Sub RenderHead(ByVal writer As HtmlTextWriter, ByVal parameterContainer As Control)
        ' Children 0 to 3 (viewport, title and the two EMR stylesheets) are written back to back
        ' before any resource text.
        parameterContainer.Controls(0).RenderControl(writer)
        parameterContainer.Controls(1).RenderControl(writer)
        parameterContainer.Controls(2).RenderControl(writer)
        parameterContainer.Controls(3).RenderControl(writer)
        ' The resource chunks are contiguous: this one covers 0 to 349, the next starts at 349
        ' with 372 bytes (ending at 721), then 721 plus 5960 gives 6681, and so on. Lengthening or
        ' shortening any chunk means every later offset in this method and in the tree builders
        ' has to move by the same amount.
        Me.WriteUTF8ResourceString(writer, 0, 349, True)
        parameterContainer.Controls(4).RenderControl(writer)
        Me.WriteUTF8ResourceString(writer, 349, 372, True)
        parameterContainer.Controls(5).RenderControl(writer)
        Me.WriteUTF8ResourceString(writer, 721, 5960, True)
        ' Request("CallFrom") searches the query string, form, cookies and server variables.
        ' JavaScriptStringEncode escapes quotes, backslashes and control characters so the value
        ' stays inside the script string literal that the surrounding resource text opens, and a
        ' missing value produces an empty string.
        writer.Write(HttpUtility.JavaScriptStringEncode(Request("CallFrom")))
        Me.WriteUTF8ResourceString(writer, 6681, 1687, True)
        writer.Write(HttpUtility.JavaScriptStringEncode(Request("CallFrom")))
        Me.WriteUTF8ResourceString(writer, 8368, 810, True)
        writer.Write(HttpUtility.JavaScriptStringEncode(Request("CallFrom")))
        ' Closes the string literal that holds the encoded CallFrom value and completes the
        ' comparison with 'PB'. In that branch the script navigates to IPPatientSearch.aspx with
        ' from=advance and CallFrom=PB; the else branch written two lines later drops CallFrom.
        ' Both branches append HoCode, opening a quoted literal for it.
        writer.Write("') == 'PB') {" & vbCrLf & "                    window.location.href = ""../IP/IPPatientSearch.aspx?from=advance&CallFrom=PB&HoCode="" + '")
        ' The HoCode session value is written between the quotes opened by the preceding string,
        ' so it ends up as part of the target URL in the PB branch.
        writer.Write(Session("HoCode"))
        ' Ends the PB branch and opens the else branch; its URL differs only in leaving out
        ' CallFrom=PB, and it takes the same session HoCode value.
        writer.Write("';" & vbCrLf & "                }" & vbCrLf & "                else {" & vbCrLf & "                    window.location.href = ""../IP/IPPatientSearch.aspx?from=advance&HoCode="" + '")
        writer.Write(Session("HoCode"))
        ' This chunk starts right after the inline writes, at 9178, because those inline strings
        ' are not part of the resource; they take no resource bytes, so the next offset follows
        ' 8368 plus 810.
        Me.WriteUTF8ResourceString(writer, 9178, 27071, True)
        writer.Write(HttpUtility.JavaScriptStringEncode(Request("CallFrom")))
        Me.WriteUTF8ResourceString(writer, 36249, 7976, True)
        writer.Write(Session("HoCode"))
        Me.WriteUTF8ResourceString(writer, 44225, 8251, True)
        writer.Write(HttpUtility.JavaScriptStringEncode(Request("CallFrom")))
        Me.WriteUTF8ResourceString(writer, 52476, 1247, True)
        ' The hidden delete button's rendered client id is written into the script so the browser
        ' can find that element. The field is assigned when UpdatePanel1's content template is
        ' instantiated, which happens before the head renders.
        writer.Write(btHidDelete.ClientID)
        Me.WriteUTF8ResourceString(writer, 53723, 559, True)
        writer.Write(Session("HoCode"))
        ' Final head chunk: 54282 plus 19856 ends at 74138, which is exactly where
        ' BuildCurrencyCell's first resource literal begins.
        Me.WriteUTF8ResourceString(writer, 54282, 19856, True)
    End Sub

    ''' <summary>
    ''' Script manager for the partial-page features. It is added to the form ahead of the
    ''' UpdateProgress and UpdatePanel controls, which need it to be on the page.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildScriptManager1() As ScriptManager
        Dim ctl As New ScriptManager()
        ScriptManager1 = ctl
        ctl.ID = "ScriptManager1"
        Return ctl
    End Function

    ''' <summary>
    ''' Progress template body: a static message div, built again each time the template is
    ''' instantiated into the progress control.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub BuildLoadMessageTemplate(ByVal container As Control)
        Dim parser As IParserAccessor = container
        parser.AddParsedSubObject(New LiteralControl("  " & vbCrLf & "            <div class=""divNormalMessage"">" & vbCrLf & "                Processing.. Please Wait..." & vbCrLf & "            </div>  " & vbCrLf & "        "))
    End Sub

    ''' <summary>
    ''' With no associated panel id set, this progress control shows its template during any
    ''' asynchronous postback on the page, not only those of one panel.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildDivLoadMessage() As UpdateProgress
        Dim ctl As New UpdateProgress()
        divLoadMessage = ctl
        ctl.ProgressTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.BuildLoadMessageTemplate))
        ctl.ID = "divLoadMessage"
        Return ctl
    End Function

    ''' <summary>
    ''' Server-side iframe rendered with display:none and no src, so it stays empty and invisible
    ''' until something sets its source and reveals it.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildCallingPageDivSearch() As HtmlGenericControl
        Dim ctl As New HtmlGenericControl("iframe")
        CallingPageDivSearch = ctl
        ctl.ID = "CallingPageDivSearch"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "width:95%; height: 600px; border: 0px;display:none;")
        Dim parser As IParserAccessor = ctl
        parser.AddParsedSubObject(New LiteralControl("                " & vbCrLf & "            "))
        Return ctl
    End Function

    ''' <summary>
    ''' Hidden input pattern used for many fields below: a server HtmlInputHidden posts its value
    ''' back on every submit or partial postback, so both server code and browser script can read
    ''' and change it.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildHidOpnKey() As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hidOpnKey = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hidOpnKey"
        Return ctl
    End Function

    ''' <summary>
    ''' Hidden input that posts its value back with each submit or partial postback.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildHidMode() As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hidMode = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hidMode"
        Return ctl
    End Function

    ''' <summary>
    ''' Hidden input that posts its value back with each submit or partial postback.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildHdAllowMinAdvance() As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hdAllowMinAdvance = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hdAllowMinAdvance"
        Return ctl
    End Function

    ''' <summary>
    ''' Hidden input that posts its value back with each submit or partial postback.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildHdMinAmount() As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hdMinAmount = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hdMinAmount"
        Return ctl
    End Function

    ''' <summary>
    ''' Patient id entry box. It starts empty, limited to 10 characters and first in tab order, and
    ''' carries the Mandatory class name alongside AppSearchText.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildTxtPatientID() As TextBox
        Dim ctl As New TextBox()
        txtPatientID = ctl
        ctl.TemplateControl = Me
        ' The style sheet skin is applied before any property is set, so the explicit values
        ' assigned afterwards override anything the theme skin supplies.
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "txtPatientID"
        ctl.Text = ""
        DirectCast(ctl, IAttributeAccessor).SetAttribute("placeholder", "PatientID")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("Style", "width: 150px;" & vbCrLf & "                                        font-size: 16px;")
        ctl.TabIndex = 1
        ' MaxLength renders as the maxlength attribute, which the browser enforces while typing;
        ' the posted text is not cut to 10 characters on the server by this setting.
        ctl.MaxLength = 10
        DirectCast(ctl, IAttributeAccessor).SetAttribute("class", "AppSearchText Mandatory")
        Return ctl
    End Function

    ''' <summary>
    ''' Search control built as a server div with a nested image and the word Search. It has no
    ''' server click event; any behaviour on click comes from the page's script.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildDivImgSearch() As HtmlGenericControl
        Dim ctl As New HtmlGenericControl("div")
        divimgSearch = ctl
        ctl.TemplateControl = Me
        ctl.ID = "divimgSearch"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("title", "Search Patient")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("class", "NewButton")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "float: right;" & vbCrLf & "                                        width: 65px; margin-top: -1px;")
        Dim parser As IParserAccessor = ctl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                        <img id=""imgSearch"" src=""../img/search.png"" title=""Search Patient"" style=""margin-top: -1px;"" />Search"))
        Return ctl
    End Function

    ''' <summary>
    ''' The "~/img/nophoto.png" path is resolved against the application root when rendered, so the
    ''' default picture shows until ImageUrl is changed.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildImgPhoto() As Image
        Dim ctl As New Image()
        imgPhoto = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "imgPhoto"
        ctl.ImageUrl = "~/img/nophoto.png"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("class", "LGShadow LGBorder")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("Style", "padding: 4px; border-color: rgb(168, 168, 168); height: 75px; float: right;" & vbCrLf & "                                            margin: 5px 5px;")
        Return ctl
    End Function

    ''' <summary>
    ''' Read-only display fields for patient details follow this pattern: borderless text inputs
    ''' with the readonly attribute. Unlike disabled fields, readonly inputs are still posted back,
    ''' so values written into them by script reach the server.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildPtname() As HtmlInputText
        Dim ctl As New HtmlInputText()
        ptname = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "text")
        ctl.ID = "ptname"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("class", "ValueText")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "border: none;" & vbCrLf & "                                        background: none;")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("readonly", "readonly")
        Return ctl
    End Function

    ''' <summary>
    ''' Read-only display field in the same pattern as the name field.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildGender() As HtmlInputText
        Dim ctl As New HtmlInputText()
        gender = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "text")
        ctl.ID = "gender"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("class", "ValueText")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "border: none;" & vbCrLf & "                                        background: none;")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("readonly", "readonly")
        Return ctl
    End Function

    ''' <summary>
    ''' Read-only display field in the same pattern as the name field.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildAge() As HtmlInputText
        Dim ctl As New HtmlInputText()
        age = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "text")
        ctl.ID = "age"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("class", "ValueText")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "border: none;" & vbCrLf & "                                        background: none;")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("readonly", "readonly")
        Return ctl
    End Function

    ''' <summary>
    ''' Read-only display field; a second address line follows it.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildAddress() As HtmlInputText
        Dim ctl As New HtmlInputText()
        address = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "text")
        ctl.ID = "address"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("class", "ValueText")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "border: none;" & vbCrLf & "                                        background: none;")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("readonly", "readonly")
        Return ctl
    End Function

    ''' <summary>
    ''' Second read-only address line, rendered under the first after a line break.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildAddress2() As HtmlInputText
        Dim ctl As New HtmlInputText()
        address2 = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "text")
        ctl.ID = "address2"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("class", "ValueText")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "border: none;" & vbCrLf & "                                        background: none;")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("readonly", "readonly")
        Return ctl
    End Function

    ''' <summary>
    ''' Read-only display field in the same pattern as the name field.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildMobile() As HtmlInputText
        Dim ctl As New HtmlInputText()
        mobile = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "text")
        ctl.ID = "mobile"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("class", "ValueText")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "border: none;" & vbCrLf & "                                        background: none;")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("readonly", "readonly")
        Return ctl
    End Function

    ''' <summary>
    ''' Despite the lbl prefix, this is a readonly text input like the patient fields, so it is
    ''' posted back rather than rendered as a label.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildLblRoom() As HtmlInputText
        Dim ctl As New HtmlInputText()
        lblRoom = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "text")
        ctl.ID = "lblRoom"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("class", "ValueText")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "border: none;" & vbCrLf & "                                        background: none;")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("readonly", "readonly")
        Return ctl
    End Function

    ''' <summary>
    ''' Same readonly text-input pattern as the room field.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildLblBed() As HtmlInputText
        Dim ctl As New HtmlInputText()
        lblBed = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "text")
        ctl.ID = "lblBed"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("class", "ValueText")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "border: none;" & vbCrLf & "                                        background: none;")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("readonly", "readonly")
        Return ctl
    End Function

    ''' <summary>
    ''' Same readonly text-input pattern; the preceding markup labels it Adm Date.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildLblAdmDate() As HtmlInputText
        Dim ctl As New HtmlInputText()
        lbladmdate = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "text")
        ctl.ID = "lbladmdate"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("class", "ValueText")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "border: none;" & vbCrLf & "                                        background: none;")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("readonly", "readonly")
        Return ctl
    End Function

    ''' <summary>
    ''' Label element whose initial content is a line break, indentation and 000000. A server label
    ''' is not posted back, so a value shown here reaches the server only through a separate field
    ''' such as the hidden inputs that follow.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildAdvNo() As HtmlGenericControl
        Dim ctl As New HtmlGenericControl("label")
        advno = ctl
        ctl.TemplateControl = Me
        ctl.ID = "advno"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("class", "ValueText")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "margin-left: 4%;")
        Dim parser As IParserAccessor = ctl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                        000000"))
        Return ctl
    End Function

    ''' <summary>
    ''' These hidden inputs start with an explicit empty value, so each fresh render clears whatever
    ''' they held earlier in the browser.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildHdnArSlno() As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hdnarslno = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hdnarslno"
        ctl.Value = ""
        Return ctl
    End Function

    ''' <summary>
    ''' Hidden input that starts empty on each fresh render.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildHdnArCancel() As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hdnarcancel = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hdnarcancel"
        ctl.Value = ""
        Return ctl
    End Function

    ''' <summary>
    ''' Hidden input that starts empty on each fresh render.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildHdnArcFinYear() As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hdnarcfinyear = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hdnarcfinyear"
        ctl.Value = ""
        Return ctl
    End Function

    ''' <summary>
    ''' Hidden input that starts empty on each fresh render.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildHdnFinYear() As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hdnFinYear = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hdnFinYear"
        ctl.Value = ""
        Return ctl
    End Function

    ''' <summary>
    ''' Hidden input that starts empty on each fresh render.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildHdnEdit() As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hdnedit = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hdnedit"
        ctl.Value = ""
        Return ctl
    End Function

    ''' <summary>
    ''' Hidden input that starts empty on each fresh render.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildHdnAdvNo() As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hdnadvno = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hdnadvno"
        ctl.Value = ""
        Return ctl
    End Function

    ''' <summary>
    ''' Hidden input that starts empty on each fresh render.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildHdIpNo() As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hdIpNo = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hdIpNo"
        ctl.Value = ""
        Return ctl
    End Function

    ''' <summary>
    ''' Hidden input that starts empty on each fresh render.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildHdArcRefund() As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hdArcRefund = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hdArcRefund"
        ctl.Value = ""
        Return ctl
    End Function

    ''' <summary>
    ''' Hidden input that starts empty on each fresh render.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildHdIpCounter() As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hdIpCounter = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hdIpCounter"
        ctl.Value = ""
        Return ctl
    End Function

    ''' <summary>
    ''' No initial value is set for this hidden input or the next two, so they render without a
    ''' preset value until code or script fills them.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildHfSwipeMachineCode() As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hfswaipeMachineCode = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hfswaipeMachineCode"
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildHfSwCode() As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hfswcode = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hfswcode"
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildHdnSwipe() As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hdnswipe = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hdnswipe"
        Return ctl
    End Function

    ''' <summary>
    ''' Label element with only whitespace as content, so it shows blank until its content is set.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildAdvDate() As HtmlGenericControl
        Dim ctl As New HtmlGenericControl("label")
        advdate = ctl
        ctl.TemplateControl = Me
        ctl.ID = "advdate"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("class", "ValueText")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "margin-left: 4%;")
        Dim parser As IParserAccessor = ctl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                    "))
        Return ctl
    End Function

    ''' <summary>
    ''' Large orange total label; it starts with 0.00 as content and, being a label, is not posted
    ''' back.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildAdvTotal() As HtmlGenericControl
        Dim ctl As New HtmlGenericControl("label")
        advtotal = ctl
        ctl.TemplateControl = Me
        ctl.ID = "advtotal"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("class", "ValueText")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "font-size: 30px; color: rgb(237, 80, 11);" & vbCrLf & "                                                        line-height: 24px; margin-left: 4%;")
        Dim parser As IParserAccessor = ctl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                        0.00"))
        Return ctl
    End Function

    ''' <summary>
    ''' Hidden inputs in this group carry no preset value and are read back on postback.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildHdnApcBefore() As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hdnapcbefore = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hdnapcbefore"
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildHdnReason() As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hdnreason = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hdnreason"
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildHdnAuthCode() As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hdnauthcode = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hdnauthcode"
        Return ctl
    End Function

    ''' <summary>
    ''' The width style has no visible effect on a hidden input; it is carried as a plain attribute,
    ''' as in the hidden fields that follow.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildHidCurrency() As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hidCurrency = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hidCurrency"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "width:20px")
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildHidCrCode() As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hidCrCode = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hidCrCode"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "width:20px")
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildHidNotation() As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hidNotation = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hidNotation"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "width:20px")
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildHidExchAmt() As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hidExchAmt = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hidExchAmt"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "width:20px")
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildHidExchRate() As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hidExchRate = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hidExchRate"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "width:20px")
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildHidCash() As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hidCash = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hidCash"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "width:20px")
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildHidPan() As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hidPan = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hidPan"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "width:20px")
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildHidFrom() As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hidFrom = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hidFrom"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "width:20px")
        Return ctl
    End Function

    <DebuggerNonUserCode()>
    Private Function BuildHidDmcSlno() As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hidDmcSlno = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hidDmcSlno"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "width:20px")
        Return ctl
    End Function

    ''' <summary>
    ''' Cash amount entry. It starts at 0.00, and keypresses go through NumbersOnly: returning false
    ''' from an onkeypress handler cancels the key, so only what that function allows is typed. The
    ''' onfocus handler selects the whole value so typing replaces it.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildTxtCashAmt() As HtmlInputText
        Dim ctl As New HtmlInputText()
        txtCashAmt = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "text")
        ctl.ID = "txtCashAmt"
        ctl.Value = "0.00"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("class", "RedNumericValue")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "width: 150px; font-size: 16px; text-align: right;")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("autofill", "off")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("onkeypress", "return NumbersOnly(event);")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("onfocus", "$(this).select()")
        Return ctl
    End Function

    ''' <summary>
    ''' Currency input inside the currency row. Unlike most controls here, no TemplateControl is set
    ''' on it.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildTxtCurrency() As HtmlInputText
        Dim ctl As New HtmlInputText()
        txtCurrency = ctl
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "text")
        ctl.ID = "txtCurrency"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "width: 100px; ")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("autofill", "off")
        Return ctl
    End Function

    ''' <summary>
    ''' Exchange amount field inside the currency row.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildTxtExchAmt() As HtmlInputText
        Dim ctl As New HtmlInputText()
        txtExchAmt = ctl
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "text")
        ctl.ID = "txtExchAmt"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "width: 100px;text-align: right;")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("autofill", "off")
        ' A disabled input is rendered with the disabled attribute, and browsers leave disabled
        ' fields out of the posted form, so this value does not come back to the server.
        ctl.Disabled = True
        Return ctl
    End Function

    ''' <summary>
    ''' First cell of the currency row: resource markup at 74138 (542 bytes), the currency box,
    ''' markup at 74680 (564 bytes), the exchange-amount box, then markup at 75244 (258 bytes). Each
    ''' offset equals the previous offset plus its length.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildCurrencyCell() As HtmlTableCell
        Dim ctl As New HtmlTableCell("td")
        Dim parser As IParserAccessor = ctl
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(74138, 542, True))
        parser.AddParsedSubObject(Me.BuildTxtCurrency())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(74680, 564, True))
        parser.AddParsedSubObject(Me.BuildTxtExchAmt())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(75244, 258, True))
        Return ctl
    End Function

    ''' <summary>
    ''' Empty second cell, so the currency row always has two columns.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildEmptyCurrencyCell() As HtmlTableCell
        Dim ctl As New HtmlTableCell("td")
        Return ctl
    End Function

    ''' <summary>
    ''' Adds the two cells in order, filled cell first, then the empty one.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub BuildCurrencyCells(ByVal cells As HtmlTableCellCollection)
        cells.Add(Me.BuildCurrencyCell())
        cells.Add(Me.BuildEmptyCurrencyCell())
    End Sub

    ''' <summary>
    ''' Table row for currency details, held in trCurrency so server code can switch it on.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildTrCurrency() As HtmlTableRow
        Dim ctl As New HtmlTableRow()
        trCurrency = ctl
        ctl.TemplateControl = Me
        ctl.ID = "trCurrency"
        ' With Visible False, the row and both its cells are left out of the HTML entirely, not
        ' merely hidden, so browser script cannot show it until server code sets Visible to True.
        ctl.Visible = False
        Me.BuildCurrencyCells(ctl.Cells)
        Return ctl
    End Function

    ''' <summary>
    ''' Cancellation notice label. It is left out of the output until server code makes it visible.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildLblCancel() As HtmlGenericControl
        Dim ctl As New HtmlGenericControl("label")
        lblCancel = ctl
        ctl.TemplateControl = Me
        ctl.ID = "lblCancel"
        ' Hidden on first render; because Visible is server-side, the label appears only after a
        ' postback that sets it.
        ctl.Visible = False
        ' Each style property is named once: Mono throws on a repeated one, and the browser applied the later values.
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "color: Red;" & vbCrLf & "                                                            padding-right: 2%; font-size: 14px; box-shadow: 8px 2px 7px -3px rgba(121,139,145,0.99);" & vbCrLf & "                                                            border-radius: 18px; text-align: center; border: solid 1.5px; border-color: rgb(240, 240, 240);" & vbCrLf & "                                                            padding-left: 2%; padding-bottom: 1%; padding-top: 1%; margin-right: 30%; -webkit-linear-gradient(top, #ffffff 1%,#eaeaea 100%);")
        Dim parser As IParserAccessor = ctl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                        "))
        Return ctl
    End Function

    ''' <summary>
    ''' Cheque/DD amount entry with the same numeric-only keypress filter, select-on-focus behaviour
    ''' and 0.00 starting value as the cash box.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildTxtChequeDDAmt() As HtmlInputText
        Dim ctl As New HtmlInputText()
        txtChequeDDAmt = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "text")
        ctl.ID = "txtChequeDDAmt"
        ctl.Value = "0.00"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("class", "RedNumericValue")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "width: 150px; font-size: 16px; text-align: right;")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("autofill", "off")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("onkeypress", "return NumbersOnly(event);")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("onfocus", "$(this).select()")
        Return ctl
    End Function

    ''' <summary>
    ''' Instrument number box; focusing it selects its existing text.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildTxtInstrumentNo() As TextBox
        Dim ctl As New TextBox()
        txtInstrumentNo = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "txtInstrumentNo"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("Style", "width: 100%;")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("onfocus", "$(this).select()")
        Return ctl
    End Function

    ''' <summary>
    ''' Date-on-instrument box, 100px wide.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildTxtDateOnInstrument() As TextBox
        Dim ctl As New TextBox()
        txtDateOnInstrument = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "txtDateOnInstrument"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("Style", "width: 100px;")
        Return ctl
    End Function

    ''' <summary>
    ''' Bank name box, full width.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildTxtBankName() As TextBox
        Dim ctl As New TextBox()
        txtBankName = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "txtBankName"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("Style", "width: 100%;")
        Return ctl
    End Function

    ''' <summary>
    ''' Reference box, full width.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildTxtReference() As TextBox
        Dim ctl As New TextBox()
        txtReference = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "txtReference"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("Style", "width: 100%;")
        Return ctl
    End Function

    ''' <summary>
    ''' Card amount entry with the numeric filter. It also carries the DisableClass class name, used
    ''' by the card-related boxes below.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildTxtCardAmt() As HtmlInputText
        Dim ctl As New HtmlInputText()
        txtCardAmt = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "text")
        ctl.ID = "txtCardAmt"
        ctl.Value = "0.00"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("class", "RedNumericValue DisableClass")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "width: 150px; font-size: 16px; text-align: right;")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("autofill", "off")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("onkeypress", "return NumbersOnly(event);")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("onfocus", "$(this).select()")
        Return ctl
    End Function

    ''' <summary>
    ''' Card number box carrying the DisableClass CSS class, like the other card fields.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildTxtCardNo() As TextBox
        Dim ctl As New TextBox()
        txtCardNo = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "txtCardNo"
        ctl.CssClass = "DisableClass"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("Style", "width: 100%;")
        Return ctl
    End Function

    ''' <summary>
    ''' Card holder name box carrying the DisableClass CSS class.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildTxtCreditCardName() As TextBox
        Dim ctl As New TextBox()
        txtCreditCardName = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "txtCreditCardName"
        ctl.CssClass = "DisableClass"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("Style", "width: 100px;")
        Return ctl
    End Function

    ''' <summary>
    ''' Authorisation code box carrying the DisableClass CSS class.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildTxtAuthCode() As TextBox
        Dim ctl As New TextBox()
        txtAuthCode = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "txtAuthCode"
        ctl.CssClass = "DisableClass"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("Style", "width: 100px;")
        Return ctl
    End Function

    ''' <summary>
    ''' Receipt number box carrying the DisableClass CSS class.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildTxtReceiptNo() As TextBox
        Dim ctl As New TextBox()
        txtReceiptNo = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "txtReceiptNo"
        ctl.CssClass = "DisableClass"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("Style", "width: 100%;")
        Return ctl
    End Function

    ''' <summary>
    ''' Card expiry date box carrying the DisableClass CSS class.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildTxtCardExpDate() As TextBox
        Dim ctl As New TextBox()
        txtCardExpDate = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "txtCardExpDate"
        ctl.CssClass = "DisableClass"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("Style", "width: 100px;")
        Return ctl
    End Function

    ''' <summary>
    ''' Hidden flag input placed right after the expiry date box.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildHdnExpdtFlag() As HtmlInputHidden
        Dim ctl As New HtmlInputHidden()
        hdnExpdtflag = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "hidden")
        ctl.ID = "hdnExpdtflag"
        Return ctl
    End Function

    ''' <summary>
    ''' Swipe-machine list. Changing the selection calls SelectBank() in the browser. It starts
    ''' disabled, so it neither accepts input nor posts its selection until script enables it.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildDdlSwipeMachine() As DropDownList
        Dim ctl As New DropDownList()
        Ddlswipemachine = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "Ddlswipemachine"
        ctl.CssClass = "AppSearchText Mandatory"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("onchange", "SelectBank();")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("disabled", "disabled")
        Return ctl
    End Function

    ''' <summary>
    ''' Bank transfer amount entry. Its 0.00 starting value is set as a raw value attribute rather
    ''' than through Text, and it uses the same numeric filter and select-on-focus handlers as the
    ''' other amount boxes.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildTxtBankTransferAmount() As TextBox
        Dim ctl As New TextBox()
        txtBanktnsfrAmnt = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "txtBanktnsfrAmnt"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("value", "0.00")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("class", "RedNumericValue DisableClass")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("Style", "width: 150px; font-size: 16px; text-align: right;")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("autofill", "off")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("onkeypress", "return NumbersOnly(event);")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("onfocus", "$(this).select()")
        Return ctl
    End Function

    ''' <summary>
    ''' Transfer date box carrying the DisableClass CSS class.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildTxtTransferDate() As TextBox
        Dim ctl As New TextBox()
        txtTransferDate = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "txtTransferDate"
        ctl.CssClass = "DisableClass"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("Style", "width: 31%;")
        Return ctl
    End Function

    ''' <summary>
    ''' Reference number box carrying the DisableClass CSS class.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildTxtReferenceNo() As TextBox
        Dim ctl As New TextBox()
        txtReferenceNo = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "txtReferenceNo"
        ctl.CssClass = "DisableClass"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("Style", "width: 100%;")
        Return ctl
    End Function

    ''' <summary>
    ''' Server submit button for the advance/refund history. Its colours are RGB values, and the
    ''' absolute left and top percentages place it relative to its nearest positioned ancestor
    ''' instead of the normal flow.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildBtnShowHistory() As Button
        Dim ctl As New Button()
        btnShowHistory = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "btnShowHistory"
        ctl.Text = "Show Advance/Refund Details"
        ctl.BackColor = System.Drawing.Color.FromArgb(0, 153, 255)
        ctl.BorderColor = System.Drawing.Color.FromArgb(51, 51, 51)
        ctl.BorderStyle = BorderStyle.Solid
        ctl.Font.Bold = True
        ctl.Font.Overline = False
        ctl.ForeColor = System.Drawing.Color.FromArgb(244, 244, 244)
        DirectCast(ctl, IAttributeAccessor).SetAttribute("Style", "display: block; position: absolute;" & vbCrLf & "                                                                        left: 75%; top: 85.5%;")
        Return ctl
    End Function

    ''' <summary>
    ''' Template body of the small update panel: the history button surrounded by whitespace
    ''' literals.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub BuildHistoryButtonPanelContent(ByVal container As Control)
        Dim parser As IParserAccessor = container
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                                    "))
        parser.AddParsedSubObject(Me.BuildBtnShowHistory())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                                "))
    End Sub

    ''' <summary>
    ''' Update panel with no ID, so the framework assigns it one. With the default
    ''' children-as-triggers setting, clicking the history button inside it starts an asynchronous
    ''' postback.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildHistoryButtonPanel() As UpdatePanel
        Dim ctl As New UpdatePanel()
        ctl.TemplateControl = Me
        ctl.ContentTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.BuildHistoryButtonPanelContent))
        Return ctl
    End Function

    ''' <summary>
    ''' Bank payment list; it starts disabled and is not posted until enabled in the browser.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildDdlBankPayment() As DropDownList
        Dim ctl As New DropDownList()
        Ddlbankpayment = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "Ddlbankpayment"
        ctl.CssClass = "AppSearchText Mandatory"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("disabled", "disabled")
        Return ctl
    End Function

    ''' <summary>
    ''' Description text area with two rows and a maxlength attribute of 500. The text added below
    ''' becomes its initial value, so that text is submitted unless the user changes it.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildTxtDescription() As HtmlTextArea
        Dim ctl As New HtmlTextArea()
        txtDescription = ctl
        ctl.TemplateControl = Me
        ctl.ID = "txtDescription"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("class", "AppSearchText Mandatory")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("placeholder", "")
        ctl.Rows = 2
        DirectCast(ctl, IAttributeAccessor).SetAttribute("maxlength", "500")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "width: 100%; margin-bottom: 10px;")
        Dim parser As IParserAccessor = ctl
        parser.AddParsedSubObject(New LiteralControl("Amount Received Towards Advance"))
        Return ctl
    End Function

    ''' <summary>
    ''' Deposit bank list; it starts disabled like the other bank lists.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildDdlDepositBank() As DropDownList
        Dim ctl As New DropDownList()
        DdlDepositBank = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "DdlDepositBank"
        ctl.CssClass = "AppSearchText Mandatory"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("disabled", "disabled")
        Return ctl
    End Function

    ''' <summary>
    ''' Checkbox rendered with disabled; a disabled checkbox is not posted, so it reads as unchecked
    ''' on the server while it stays disabled.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildChkIncDisbill() As CheckBox
        Dim ctl As New CheckBox()
        chkIncDisbill = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "chkIncDisbill"
        ctl.Text = " Include Only In Discharge Bill"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("disabled", "disabled")
        Return ctl
    End Function

    ''' <summary>
    ''' PAN card box, a quarter of the row wide, carrying the DisableClass CSS class.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildTxtPanCard() As TextBox
        Dim ctl As New TextBox()
        txtPanCard = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "txtPanCard"
        ctl.CssClass = "DisableClass"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("Style", "width: 25%;")
        Return ctl
    End Function

    ''' <summary>
    ''' Delete button rendered with display:none. Its client id is written into the head script by
    ''' RenderHead, which is how the page's script refers to it.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildBtHidDelete() As HtmlInputButton
        Dim ctl As New HtmlInputButton()
        btHidDelete = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "button")
        ctl.ID = "btHidDelete"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("cssclass", "NewButton")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("tooltip", "Delete Advance")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "text-align: center; margin-left: 5%; display: none;")
        Return ctl
    End Function

    ''' <summary>
    ''' Visible Cancel button with access key T. Its ServerClick, like the other buttons here, posts
    ''' back through the update panel it sits in.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildBtDelete() As HtmlInputButton
        Dim ctl As New HtmlInputButton()
        BtDelete = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "button")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("class", "NewButton")
        ctl.ID = "BtDelete"
        ctl.Value = " Cancel [Alt+T]"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("tooltip", "Delete Advance")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("accesskey", "T")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "text-align: center; margin-left: 5%; width: 100px;")
        Return ctl
    End Function

    ''' <summary>
    ''' Search button with access key R; its value text shows the shortcut.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildBtnSearch() As HtmlInputButton
        Dim ctl As New HtmlInputButton()
        btnSearch = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "button")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("class", "NewButton")
        ctl.ID = "btnSearch"
        ctl.Value = " Search [Alt+R] "
        DirectCast(ctl, IAttributeAccessor).SetAttribute("accesskey", "R")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("tooltip", "Click to search")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "text-align: center; margin-left: 5%; width: 100px;")
        Return ctl
    End Function

    ''' <summary>
    ''' Server Button, so clicking it submits the form; because it sits inside UpdatePanel1's
    ''' content, that submit becomes an asynchronous postback by default.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildBtnPrint() As Button
        Dim ctl As New Button()
        btnPrint = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "btnPrint"
        ctl.CssClass = "NewButton"
        ctl.AccessKey = "p"
        ctl.Text = " Print [Alt+P] "
        ctl.ToolTip = "Print"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("Style", "text-align: center; margin-left: 1%; width: 100px;")
        Return ctl
    End Function

    ''' <summary>
    ''' Clear button with access key C.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildBtnCancel() As HtmlInputButton
        Dim ctl As New HtmlInputButton()
        btnCancel = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "button")
        ctl.ID = "btnCancel"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("class", "NewButton")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "text-align: center;" & vbCrLf & "                    margin-left:1%; width: 100px;")
        ctl.Value = "Clear [Alt+C]"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("accesskey", "C")
        Return ctl
    End Function

    ''' <summary>
    ''' Save button with access key S; its 50% left margin pushes it well to the right.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildBtSave() As HtmlInputButton
        Dim ctl As New HtmlInputButton()
        btSave = ctl
        ctl.TemplateControl = Me
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "button")
        ctl.ID = "btSave"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("class", "NewButton")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("accesskey", "S")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "text-align: center;" & vbCrLf & "                    margin-left: 50%; width: 100px;")
        ctl.Value = "Save  [Alt+S]"
        Return ctl
    End Function

    ''' <summary>
    ''' HtmlButton renders a button element whose label is its child literal. Inside a form a button
    ''' element defaults to submit when no type is given, and none is set here.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildBtnClose() As HtmlButton
        Dim ctl As New HtmlButton()
        btnClose = ctl
        ctl.TemplateControl = Me
        ctl.ID = "btnClose"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("class", "NewButton")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("accesskey", "O")
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "width: 100px; text-align: center;" & vbCrLf & "                    margin-left: 1%;")
        Dim parser As IParserAccessor = ctl
        parser.AddParsedSubObject(New LiteralControl("Close[Alt+O]"))
        Return ctl
    End Function

    ''' <summary>
    ''' Button rendered with display:none, so users never see it. Its ServerClick is registered as
    ''' an asynchronous trigger of UpdatePanel1 in BuildAdvanceSaveTrigger.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildBtnAdvSave() As HtmlInputButton
        Dim ctl As New HtmlInputButton()
        btnadvsav = ctl
        ctl.TemplateControl = Me
        ctl.ID = "btnadvsav"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "button")
        ctl.Value = "button"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "display: none;")
        Return ctl
    End Function

    ''' <summary>
    ''' Another invisible button; BuildAmountLimitTrigger registers its ServerClick as an
    ''' asynchronous trigger of UpdatePanel1.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildBtnGetAmountLimit() As HtmlInputButton
        Dim ctl As New HtmlInputButton()
        BtnGetAmntLimit = ctl
        ctl.TemplateControl = Me
        ctl.ID = "BtnGetAmntLimit"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("type", "button")
        ctl.Value = "button"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("style", "display: none;")
        Return ctl
    End Function

    ''' <summary>
    ''' Reason box, 85% wide, placed in the last table row of the panel.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildTxtReason() As TextBox
        Dim ctl As New TextBox()
        txtreason = ctl
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "txtreason"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("Style", "width: 85%;")
        Return ctl
    End Function

    ''' <summary>
    ''' Repeater header template: a single resource chunk at 75502 of 1226 bytes, written once per
    ''' binding before the first item.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub BuildHistoryHeaderTemplate(ByVal container As Control)
        Dim parser As IParserAccessor = container
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(75502, 1226, True))
    End Sub

    ''' <summary>
    ''' Builds the data-bound literal for one history row. It holds 5 static strings and 4 bound
    ''' strings, which render alternately: static 0, bound 0, static 1, and so on up to static 4.
    ''' Static 4 opens the right-aligned cell that the amount label fills.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildHistoryItemLiteral() As DataBoundLiteralControl
        ' The constructor sizes the two slot arrays; SetStaticString indexes 0 to 4 and
        ' SetDataBoundString indexes 0 to 3 below must stay within them.
        Dim ctl As New DataBoundLiteralControl(5, 4)
        ctl.TemplateControl = Me
        ctl.SetStaticString(0, vbCrLf & "                                    <body>" & vbCrLf & "                                        <tr>" & vbCrLf & "                                            <td>" & vbCrLf & "                                                ")
        ctl.SetStaticString(1, vbCrLf & "                                            </td>" & vbCrLf & "                                            <td>" & vbCrLf & "                                                ")
        ctl.SetStaticString(2, vbCrLf & "                                            </td>" & vbCrLf & "                                            <td>" & vbCrLf & "                                                ")
        ctl.SetStaticString(3, vbCrLf & "                                            </td>" & vbCrLf & "                                            <td>" & vbCrLf & "                                                ")
        ctl.SetStaticString(4, vbCrLf & "                                            </td>" & vbCrLf & "                                            <td align=""right"">" & vbCrLf & "                                                ")
        ' DataBinding fires when the repeater binds each item, and only then are the four bound
        ' slots filled from that item's data.
        AddHandler ctl.DataBinding, AddressOf Me.BindHistoryItemLiteral
        Return ctl
    End Function

    ''' <summary>
    ''' Fills the row cells from the current data item in order ind, ArdDate, AdvNo, refNo. For
    ''' example, a row with ind 1 and AdvNo A12 renders the first cell as 1 and the third as A12.
    ''' Convert.ToString turns Nothing or DBNull into an empty string, so missing columns values
    ''' give blank cells.
    ''' </summary>
    Public Sub BindHistoryItemLiteral(ByVal sender As Object, ByVal e As EventArgs)
        Dim literal As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
        ' The cast needs the literal to sit directly in a RepeaterItem; used elsewhere, the cast
        ' would throw InvalidCastException.
        Dim container As RepeaterItem = CType(literal.BindingContainer, RepeaterItem)
        ' DataItem is indexed by column name through late binding, so the bound source has to
        ' expose these column names, for example as rows of a DataView.
        literal.SetDataBoundString(0, Convert.ToString(container.DataItem("ind"), System.Globalization.CultureInfo.CurrentCulture))
        literal.SetDataBoundString(1, Convert.ToString(container.DataItem("ArdDate"), System.Globalization.CultureInfo.CurrentCulture))
        literal.SetDataBoundString(2, Convert.ToString(container.DataItem("AdvNo"), System.Globalization.CultureInfo.CurrentCulture))
        literal.SetDataBoundString(3, Convert.ToString(container.DataItem("refNo"), System.Globalization.CultureInfo.CurrentCulture))
    End Sub

    ''' <summary>
    ''' Amount label for each history row. No page field holds it because a new instance exists in
    ''' every repeater item, so it can only be reached through the item that contains it.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildLblAmt() As Label
        Dim ctl As New Label()
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "lblamt"
        AddHandler ctl.DataBinding, AddressOf Me.BindLblAmt
        Return ctl
    End Function

    ''' <summary>
    ''' Sets the label text to the item's AdvAmnt value, formatted with the current culture; a null
    ''' value gives empty text.
    ''' </summary>
    Public Sub BindLblAmt(ByVal sender As Object, ByVal e As EventArgs)
        Dim amountLabel As Label = CType(sender, Label)
        Dim container As RepeaterItem = CType(amountLabel.BindingContainer, RepeaterItem)
        amountLabel.Text = Convert.ToString(container.DataItem("AdvAmnt"), System.Globalization.CultureInfo.CurrentCulture)
    End Sub

    ''' <summary>
    ''' Item template: the bound literal first, then the amount label inside the right-aligned cell,
    ''' then a literal closing the cell and row.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub BuildHistoryItemTemplate(ByVal container As Control)
        Dim itemLiteral As DataBoundLiteralControl = Me.BuildHistoryItemLiteral()
        Dim parser As IParserAccessor = container
        parser.AddParsedSubObject(itemLiteral)
        parser.AddParsedSubObject(Me.BuildLblAmt())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                " & vbCrLf & "                                            </td>" & vbCrLf & "                                        </tr>" & vbCrLf & "                                    </body>" & vbCrLf & "                                "))
    End Sub

    ''' <summary>
    ''' Total-advance label in the footer; it shows the placeholder word Label until code sets its
    ''' text through the footer item.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildLblTotalAdvance() As Label
        Dim ctl As New Label()
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "lblTotalAdvance"
        ctl.Text = "Label"
        Return ctl
    End Function

    ''' <summary>
    ''' Refund label in the footer, left as the word Label unless changed.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildLblRefundAdvance() As Label
        Dim ctl As New Label()
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "lblRefundAdvance"
        ctl.Text = "Label"
        Return ctl
    End Function

    ''' <summary>
    ''' Balance label in the footer, left as the word Label unless changed.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildLblBalance() As Label
        Dim ctl As New Label()
        ctl.TemplateControl = Me
        ctl.ApplyStyleSheetSkin(Me)
        ctl.ID = "lblBalance"
        ctl.Text = "Label"
        Return ctl
    End Function

    ''' <summary>
    ''' Footer template: resource chunks at 76728 (422), 77150 (448) and 77598 (632) alternate with
    ''' the three summary labels. Each offset is the previous offset plus its length, e.g. 76728 +
    ''' 422 = 77150.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub BuildHistoryFooterTemplate(ByVal container As Control)
        Dim parser As IParserAccessor = container
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(76728, 422, True))
        parser.AddParsedSubObject(Me.BuildLblTotalAdvance())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(77150, 448, True))
        parser.AddParsedSubObject(Me.BuildLblRefundAdvance())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(77598, 632, True))
        parser.AddParsedSubObject(Me.BuildLblBalance())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                            </span>" & vbCrLf & "                                        </td>" & vbCrLf & "                                    </tr>" & vbCrLf & "                                    </table>" & vbCrLf & "                                "))
    End Sub

    ''' <summary>
    ''' History repeater. The header and footer each render once per data binding and the item
    ''' template once per data row; with an empty data source only the header and footer appear.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildRptAdvanceHistory() As Repeater
        Dim ctl As New Repeater()
        rptAdvanceHistory = ctl
        ctl.TemplateControl = Me
        ctl.HeaderTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.BuildHistoryHeaderTemplate))
        ctl.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.BuildHistoryItemTemplate))
        ctl.FooterTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.BuildHistoryFooterTemplate))
        ctl.ID = "rptAdvanceHistory"
        Return ctl
    End Function

    ''' <summary>
    ''' Content of the inner update panel: just the history repeater.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub BuildUpdate1Content(ByVal container As Control)
        Dim parser As IParserAccessor = container
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            "))
        parser.AddParsedSubObject(Me.BuildRptAdvanceHistory())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        "))
    End Sub

    ''' <summary>
    ''' Update panel around the history repeater, so it can be refreshed on its own during
    ''' asynchronous postbacks.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildUpdate1() As UpdatePanel
        Dim ctl As New UpdatePanel()
        update1 = ctl
        ctl.ContentTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.BuildUpdate1Content))
        ctl.ID = "update1"
        Return ctl
    End Function

    ''' <summary>
    ''' History popup container. Because Visible is False, neither it nor the repeater inside it is
    ''' rendered until server code makes it visible.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildDivAdvHistory() As HtmlGenericControl
        Dim ctl As New HtmlGenericControl("div")
        DivAdvHistory = ctl
        ctl.TemplateControl = Me
        ctl.ID = "DivAdvHistory"
        DirectCast(ctl, IAttributeAccessor).SetAttribute("class", "POPWindow LGShadow")
        ctl.Visible = False
        Dim parser As IParserAccessor = ctl
        ' Popup heading markup at 78230, 707 bytes long; it ends at 78937, where UpdatePanel1's
        ' content begins.
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(78230, 707, True))
        parser.AddParsedSubObject(Me.BuildUpdate1())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                </div>" & vbCrLf & "            "))
        Return ctl
    End Function

    ''' <summary>
    ''' Builds everything inside UpdatePanel1 in page order: hidden state fields, patient search and
    ''' details, advance header fields, payment sections for cash, cheque/DD, card and bank
    ''' transfer, then description, options, action buttons, reason and the history popup.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub BuildUpdatePanel1Content(ByVal container As Control)
        Dim parser As IParserAccessor = container
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
        parser.AddParsedSubObject(Me.BuildHidOpnKey())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
        parser.AddParsedSubObject(Me.BuildHidMode())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
        parser.AddParsedSubObject(Me.BuildHdAllowMinAdvance())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
        parser.AddParsedSubObject(Me.BuildHdMinAmount())
        ' Resource chunks in this method continue the contiguous layout: 78937 + 1121 = 80058,
        ' which is the offset of the next chunk after the search box. An edited chunk length
        ' shifts every later offset.
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(78937, 1121, True))
        parser.AddParsedSubObject(Me.BuildTxtPatientID())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    " & vbCrLf & "                                    "))
        parser.AddParsedSubObject(Me.BuildDivImgSearch())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(80058, 489, True))
        parser.AddParsedSubObject(Me.BuildImgPhoto())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    </div>" & vbCrLf & "                                    <label>" & vbCrLf & "                                        Name</label><br />" & vbCrLf & "                                    " & vbCrLf & "                                    "))
        parser.AddParsedSubObject(Me.BuildPtname())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    <label>" & vbCrLf & "                                        Gender</label><br />" & vbCrLf & "                                    " & vbCrLf & "                                    "))
        parser.AddParsedSubObject(Me.BuildGender())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    <br />" & vbCrLf & "                                    <label>" & vbCrLf & "                                        Age</label><br />" & vbCrLf & "                                    " & vbCrLf & "                                    "))
        parser.AddParsedSubObject(Me.BuildAge())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(80547, 328, True))
        parser.AddParsedSubObject(Me.BuildAddress())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    <br />" & vbCrLf & "                                      "))
        parser.AddParsedSubObject(Me.BuildAddress2())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(80875, 271, True))
        parser.AddParsedSubObject(Me.BuildMobile())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(81146, 272, True))
        parser.AddParsedSubObject(Me.BuildLblRoom())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(81418, 271, True))
        parser.AddParsedSubObject(Me.BuildLblBed())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                    <br />" & vbCrLf & "                                    <br />" & vbCrLf & "                                    <label >" & vbCrLf & "                                        Adm Date  </label><br />" & vbCrLf & "                                         "))
        parser.AddParsedSubObject(Me.BuildLblAdmDate())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(81689, 807, True))
        parser.AddParsedSubObject(Me.BuildAdvNo())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                    "))
        ' Hidden state inputs for the advance record; they sit inside the panel, so each
        ' asynchronous postback carries their current values.
        parser.AddParsedSubObject(Me.BuildHdnArSlno())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                    "))
        parser.AddParsedSubObject(Me.BuildHdnArCancel())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                    "))
        parser.AddParsedSubObject(Me.BuildHdnArcFinYear())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                    "))
        parser.AddParsedSubObject(Me.BuildHdnFinYear())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                    "))
        parser.AddParsedSubObject(Me.BuildHdnEdit())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                    "))
        parser.AddParsedSubObject(Me.BuildHdnAdvNo())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                    "))
        parser.AddParsedSubObject(Me.BuildHdIpNo())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                    "))
        parser.AddParsedSubObject(Me.BuildHdArcRefund())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                    "))
        parser.AddParsedSubObject(Me.BuildHdIpCounter())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                    "))
        parser.AddParsedSubObject(Me.BuildHfSwipeMachineCode())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                         "))
        parser.AddParsedSubObject(Me.BuildHfSwCode())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                       "))
        parser.AddParsedSubObject(Me.BuildHdnSwipe())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "                                                </td>" & vbCrLf & "                                                <td align=""left"">" & vbCrLf & "                                                    Date" & vbCrLf & "                                                    "))
        parser.AddParsedSubObject(Me.BuildAdvDate())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                </td>" & vbCrLf & "                                                <td align=""left"">" & vbCrLf & "                                                    Total Amount" & vbCrLf & "                                                    "))
        parser.AddParsedSubObject(Me.BuildAdvTotal())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                    "))
        parser.AddParsedSubObject(Me.BuildHdnApcBefore())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                    "))
        parser.AddParsedSubObject(Me.BuildHdnReason())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                    "))
        parser.AddParsedSubObject(Me.BuildHdnAuthCode())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                    "))
        parser.AddParsedSubObject(Me.BuildHidCurrency())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                    "))
        parser.AddParsedSubObject(Me.BuildHidCrCode())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                    "))
        parser.AddParsedSubObject(Me.BuildHidNotation())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                    "))
        parser.AddParsedSubObject(Me.BuildHidExchAmt())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                    "))
        parser.AddParsedSubObject(Me.BuildHidExchRate())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                    "))
        parser.AddParsedSubObject(Me.BuildHidCash())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                    "))
        parser.AddParsedSubObject(Me.BuildHidPan())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                    "))
        parser.AddParsedSubObject(Me.BuildHidFrom())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                    "))
        parser.AddParsedSubObject(Me.BuildHidDmcSlno())
        ' Markup chunk opening the payment area, 1232 bytes from 82496; the cash amount box
        ' follows it.
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(82496, 1232, True))
        parser.AddParsedSubObject(Me.BuildTxtCashAmt())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(83728, 272, True))
        parser.AddParsedSubObject(Me.BuildTrCurrency())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(84000, 506, True))
        parser.AddParsedSubObject(Me.BuildLblCancel())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(84506, 318, True))
        parser.AddParsedSubObject(Me.BuildTxtChequeDDAmt())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(84824, 786, True))
        parser.AddParsedSubObject(Me.BuildTxtInstrumentNo())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(85610, 559, True))
        parser.AddParsedSubObject(Me.BuildTxtDateOnInstrument())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(86169, 559, True))
        parser.AddParsedSubObject(Me.BuildTxtBankName())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(86728, 564, True))
        parser.AddParsedSubObject(Me.BuildTxtReference())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(87292, 1320, True))
        parser.AddParsedSubObject(Me.BuildTxtCardAmt())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(88612, 780, True))
        parser.AddParsedSubObject(Me.BuildTxtCardNo())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(89392, 567, True))
        parser.AddParsedSubObject(Me.BuildTxtCreditCardName())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(89959, 565, True))
        parser.AddParsedSubObject(Me.BuildTxtAuthCode())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(90524, 564, True))
        parser.AddParsedSubObject(Me.BuildTxtReceiptNo())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(91088, 571, True))
        parser.AddParsedSubObject(Me.BuildTxtCardExpDate())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                                    "))
        parser.AddParsedSubObject(Me.BuildHdnExpdtFlag())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(91659, 571, True))
        parser.AddParsedSubObject(Me.BuildDdlSwipeMachine())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(92230, 1273, True))
        parser.AddParsedSubObject(Me.BuildTxtBankTransferAmount())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(93503, 781, True))
        parser.AddParsedSubObject(Me.BuildTxtTransferDate())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(94284, 502, True))
        parser.AddParsedSubObject(Me.BuildTxtReferenceNo())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                                                            "))
        ' The history button sits in its own nested update panel among the bank-transfer fields.
        parser.AddParsedSubObject(Me.BuildHistoryButtonPanel())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(94786, 595, True))
        parser.AddParsedSubObject(Me.BuildDdlBankPayment())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(95381, 1422, True))
        parser.AddParsedSubObject(Me.BuildTxtDescription())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(96803, 640, True))
        parser.AddParsedSubObject(Me.BuildDdlDepositBank())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(97443, 356, True))
        parser.AddParsedSubObject(Me.BuildChkIncDisbill())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(97799, 562, True))
        parser.AddParsedSubObject(Me.BuildTxtPanCard())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(98361, 1077, True))
        parser.AddParsedSubObject(Me.BuildBtHidDelete())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
        parser.AddParsedSubObject(Me.BuildBtDelete())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                " & vbCrLf & "                         "))
        parser.AddParsedSubObject(Me.BuildBtnSearch())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "              " & vbCrLf & "                "))
        parser.AddParsedSubObject(Me.BuildBtnPrint())
        ' Plain HTML button, not a server control. It has the same access key p as the Print
        ' button, with display:none.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                <button id=""btnHidPrint"" class=""NewButton"" accesskey=""p"" style=""width: 100px;margin-left: 1%;display: none;"">" & vbCrLf & "                    </button>" & vbCrLf & "                " & vbCrLf & "                "))
        parser.AddParsedSubObject(Me.BuildBtnCancel())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
        parser.AddParsedSubObject(Me.BuildBtSave())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                   " & vbCrLf & "                " & vbCrLf & "                "))
        parser.AddParsedSubObject(Me.BuildBtnClose())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
        parser.AddParsedSubObject(Me.BuildBtnAdvSave())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                "))
        parser.AddParsedSubObject(Me.BuildBtnGetAmountLimit())
        parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(99438, 813, True))
        parser.AddParsedSubObject(Me.BuildTxtReason())
        ' Closes the last row, the table and its wrapper div before the history popup is added.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                        </td>" & vbCrLf & "                    </tr>" & vbCrLf & "                    " & vbCrLf & "                </table>" & vbCrLf & "            </div>" & vbCrLf & "            "))
        parser.AddParsedSubObject(Me.BuildDivAdvHistory())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
    End Sub

    ''' <summary>
    ''' Asynchronous trigger: a ServerClick on the control with ID btnadvsav refreshes UpdatePanel1
    ''' without a full page reload.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildAdvanceSaveTrigger() As AsyncPostBackTrigger
        Dim trigger As New AsyncPostBackTrigger()
        trigger.ControlID = "btnadvsav"
        trigger.EventName = "ServerClick"
        Return trigger
    End Function

    ''' <summary>
    ''' Asynchronous trigger for the ServerClick event of the control with ID BtnGetAmntLimit.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildAmountLimitTrigger() As AsyncPostBackTrigger
        Dim trigger As New AsyncPostBackTrigger()
        trigger.ControlID = "BtnGetAmntLimit"
        trigger.EventName = "ServerClick"
        Return trigger
    End Function

    ''' <summary>
    ''' Asynchronous trigger naming btDelete with the ServerClick event.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildDeleteTrigger() As AsyncPostBackTrigger
        Dim trigger As New AsyncPostBackTrigger()
        trigger.ControlID = "btDelete"
        trigger.EventName = "ServerClick"
        Return trigger
    End Function

    ''' <summary>
    ''' Asynchronous trigger naming btnShowHistory with the event name click.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildShowHistoryTrigger() As AsyncPostBackTrigger
        Dim trigger As New AsyncPostBackTrigger()
        trigger.ControlID = "btnShowHistory"
        trigger.EventName = "click"
        Return trigger
    End Function

    ''' <summary>
    ''' Registers the four triggers in the order they are built; the order has no effect on which
    ''' postbacks refresh the panel.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub BuildUpdatePanel1Triggers(ByVal triggers As UpdatePanelTriggerCollection)
        triggers.Add(Me.BuildAdvanceSaveTrigger())
        triggers.Add(Me.BuildAmountLimitTrigger())
        triggers.Add(Me.BuildDeleteTrigger())
        triggers.Add(Me.BuildShowHistoryTrigger())
    End Sub

    ''' <summary>
    ''' Main update panel. Its content is built from the template when the panel instantiates it,
    ''' and the triggers are added after the ID is set.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildUpdatePanel1() As UpdatePanel
        Dim ctl As New UpdatePanel()
        UpdatePanel1 = ctl
        ctl.ContentTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.BuildUpdatePanel1Content))
        ctl.ID = "UpdatePanel1"
        Me.BuildUpdatePanel1Triggers(ctl.Triggers)
        Return ctl
    End Function

    ''' <summary>
    ''' Server form. The script manager is added first, then the progress indicator, plain message
    ''' divs, the hidden iframe and the main update panel.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function BuildForm1() As HtmlForm
        Dim ctl As New HtmlForm()
        form1 = ctl
        ctl.ID = "form1"
        Dim parser As IParserAccessor = ctl
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
        parser.AddParsedSubObject(Me.BuildScriptManager1())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
        parser.AddParsedSubObject(Me.BuildDivLoadMessage())
        ' Plain message and error divs, not server controls, so only browser script can fill them.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <div id=""divMessage"" class=""divNormalMessage"" style=""display: none"">" & vbCrLf & "    </div>" & vbCrLf & "      <div id=""divErrorMessage1"" style="" margin-top:10%;"">" & vbCrLf & "        </div>" & vbCrLf & "            "))
        parser.AddParsedSubObject(Me.BuildCallingPageDivSearch())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
        parser.AddParsedSubObject(Me.BuildUpdatePanel1())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
        Return ctl
    End Function

    ''' <summary>
    ''' Root of the tree. InitializeCulture runs first so that any culture it sets applies while the
    ''' controls are created, then the doctype and html opening, head, body with the form, and
    ''' closing tags are added in that order.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub BuildControlTree(ByVal target As ip_ipadvance_aspx)
        InitializeCulture()
        Dim parser As IParserAccessor = target
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
        parser.AddParsedSubObject(Me.BuildHead())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
        parser.AddParsedSubObject(Me.BuildForm1())
        parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
    End Sub

    ''' <summary>
    ''' Per-request setup. The string resource pointer is set before BuildControlTree because the
    ''' resource-based literals and RenderHead read from it, and file dependencies are added after
    ''' the tree exists.
    ''' </summary>
    <DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(__stringResource, 0)
        Me.BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
        ' ValidateInput switches on request validation, so form, query string and cookie values
        ' are checked for markup-like content when they are first read, and a request that fails
        ' raises an exception.
        Request.ValidateInput()
    End Sub

    ''' <summary>
    ''' Fixed hash for this page type; it takes no input and returns the same number on every
    ''' request. ASP.NET uses it when protecting view state, so changing it makes view state from
    ''' earlier renders fail validation.
    ''' </summary>
    <DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return -1092019161
    End Function

    ''' <summary>
    ''' Passes straight to the base page's request processing, which runs the page lifecycle.
    ''' </summary>
    <DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
