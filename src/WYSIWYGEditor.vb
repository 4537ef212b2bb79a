' Server control that puts a browser-side rich-text editor on a page and carries its HTML through
' a textarea named by the control's UniqueID. Most settings live in plain fields, and only Text is
' kept in view state. OnPreRender registers the script includes and a form-submit hook, then
' Render writes the textarea plus an inline script that builds and configures the client editor
' object. On submit the hook copies each editor's content back into its textarea, and LoadPostData
' reads that value under the same key, raising TextChanged when it differs. Data binding can fill
' Text from a named field, and inside an update panel a startup script re-runs script blocks that
' arrive in partial responses.
Imports System.Web.HttpContext
Imports System
Imports System.Web
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing
Imports System.Drawing.Text
Imports System.Drawing.Drawing2D
Imports System.Web.UI
Imports System.Web.UI.Design
Imports System.Collections
Imports System.Web.UI.WebControls
Imports System.Collections.Generic

''' <summary>
''' ParseChildren(True) makes nested markup fill properties rather than child controls. That is how
''' inner elements populate the read-only collections ToolbarTabs, EditingStyles,
''' ToolbarCustomButtons, CustomTags and CustomDialogs.
''' </summary>
<ParseChildren(True), PersistChildren(False), ToolboxData("<{0}:WYSIWYGEditor runat=server></{0}:WYSIWYGEditor>"), _
DefaultProperty("Text")> _
Public Class WYSIWYGEditor
    Inherits DataBoundControl
    Implements System.Web.UI.IPostBackDataHandler

    ''' <summary>
    ''' Raised through OnTextChanged from RaisePostDataChangedEvent. ASP.NET calls that method only
    ''' after LoadPostData has returned True, so the event fires once per postback in which the
    ''' posted HTML differs from the stored Text.
    ''' </summary>
    Public Event TextChanged As System.EventHandler

#Region "Appearance Properties"

    ''' <summary>
    ''' These appearance overrides only delegate to the base class while hiding the members from the
    ''' property grid and from IntelliSense. None of them is read by Render or the Render* helpers,
    ''' which write their own markup, so setting them has no visible effect on the editor.
    ''' </summary>
    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
    Overrides Property [BackColor]() As System.Drawing.Color
        Get
            Return MyBase.BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            MyBase.BackColor = Value
        End Set
    End Property

    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
    Overrides Property [BorderColor]() As System.Drawing.Color
        Get
            Return MyBase.BorderColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            MyBase.BorderColor = Value
        End Set
    End Property

    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
    Overrides Property [BorderStyle]() As BorderStyle
        Get
            Return MyBase.BorderStyle
        End Get
        Set(ByVal Value As BorderStyle)
            MyBase.BorderStyle = Value
        End Set
    End Property

    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
    Overrides Property [BorderWidth]() As Unit
        Get
            Return MyBase.BorderWidth
        End Get
        Set(ByVal Value As Unit)
            MyBase.BorderWidth = Value
        End Set
    End Property

    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
    Public Overrides Property [CssClass]() As String
        Get
            Return MyBase.CssClass
        End Get
        Set(ByVal Value As String)
            MyBase.CssClass = Value
        End Set
    End Property

    ''' <summary>
    ''' Font has no setter because WebControl exposes it read-only; callers change sub-properties of
    ''' the returned FontInfo, which this control's rendering never reads.
    ''' </summary>
    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
    Public Overrides ReadOnly Property [Font]() As FontInfo
        Get
            Return MyBase.Font
        End Get
    End Property

    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
    Overrides Property [ForeColor]() As System.Drawing.Color
        Get
            Return MyBase.ForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            MyBase.ForeColor = Value
        End Set
    End Property

    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
    Public Overrides Property [AccessKey]() As String
        Get
            Return MyBase.AccessKey
        End Get
        Set(ByVal Value As String)
            MyBase.AccessKey = Value
        End Set
    End Property

    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
    Public Overrides Property [TabIndex]() As Short
        Get
            Return MyBase.TabIndex
        End Get
        Set(ByVal Value As Short)
            MyBase.TabIndex = Value
        End Set
    End Property

    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
    Public Overrides Property [Enabled]() As Boolean
        Get
            Return (MyBase.Enabled)
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Enabled = Value
        End Set
    End Property

    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
    Public Overrides Property [EnableTheming]() As Boolean
        Get
            Return MyBase.EnableTheming
        End Get
        Set(ByVal Value As Boolean)
            MyBase.EnableTheming = Value
        End Set
    End Property

    ''' <summary>
    ''' Text is the only value here stored in ViewState. The configuration fields are plain members,
    ''' so they must be set again on every request, for example from markup, or they fall back to
    ''' their initializers.
    ''' </summary>
    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
    Public Overrides Property [EnableViewState]() As Boolean
        Get
            Return MyBase.EnableViewState
        End Get
        Set(ByVal Value As Boolean)
            MyBase.EnableViewState = Value
        End Set
    End Property

    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
    Public Overrides Property [SkinID]() As String
        Get
            Return MyBase.SkinID
        End Get
        Set(ByVal Value As String)
            MyBase.SkinID = Value
        End Set
    End Property

    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
    Public Overrides Property [ToolTip]() As String
        Get
            Return MyBase.ToolTip
        End Get
        Set(ByVal Value As String)
            MyBase.ToolTip = Value
        End Set
    End Property


    ''' <summary>
    ''' Backed by ViewState so the last known HTML survives postbacks. LoadPostData compares the
    ''' posted textarea value against it to decide whether TextChanged should fire.
    ''' </summary>
    <Localizable(True), Bindable(True), Category("Appearance"), DefaultValue("")> _
    Property Text() As String
        Get
            Dim _text As String = CType(Me.ViewState("Text"), String)
            ' A missing ViewState entry, or one set to Nothing, reads as an empty string, so the
            ' rendering code can call Replace and HtmlEncode on Text without a null check.
            If _text Is Nothing Then
                Return String.Empty
            Else
                Return _text
            End If
        End Get
        Set(ByVal Value As String)
            Me.ViewState("Text") = Value
        End Set
    End Property

#End Region

#Region "Public Properties"
    ''' <summary>
    ''' Only the value Quick selects the lightweight iframe editor in OnPreRender and Render. Every
    ''' other value takes the advanced path, which also serves non-IE browsers.
    ''' </summary>
    Private sEditorType As EditorTypeEnum = EditorTypeEnum.Advance
    <Category("Settings")> _
    Public Property EditorType() As EditorTypeEnum
        Get
            Return sEditorType
        End Get
        Set(ByVal Value As EditorTypeEnum)
            sEditorType = Value
        End Set
    End Property

    ''' <summary>
    ''' Relative by default, so the browser resolves it against the current page's URL. All script
    ''' includes and the language file are built by appending file names to this value.
    ''' </summary>
    Private sScriptPath As String = "scripts/"
    <Category("Settings")> _
    Public Property scriptPath() As String
        Get
            Return sScriptPath
        End Get
        Set(ByVal Value As String)
            ' Normalises to a trailing slash so plain concatenation yields a valid path: "editor"
            ' becomes "editor/", and later "editor/innovaeditor.js" is requested. A value that
            ' already ends in "/" is kept as is.
            If Value.EndsWith("/") Then
                sScriptPath = Value
            Else
                sScriptPath = Value & "/"
            End If
        End Set
    End Property

    ''' <summary>
    ''' Chooses which client getter the submit hook uses to copy content back, and which mode string
    ''' the advanced editor receives. The quick editors only tell HTMLBody apart from the rest, and
    ''' then only to decide whether cleanDeprecated runs.
    ''' </summary>
    Private sEditMode As EditorModeEnum = EditorModeEnum.XHTMLBody
    <Category("Settings")> _
    Public Property EditMode() As EditorModeEnum
        Get
            Return sEditMode
        End Get
        Set(ByVal Value As EditorModeEnum)
            sEditMode = Value
        End Set
    End Property


    ''' <summary>
    ''' The starting width comes from New, and this attribute names the same 700px for designer serialization.
    ''' </summary>
    <DefaultValue(GetType(Unit), "700px")> _
    Public Overrides Property Width() As Unit
        Get
            Return MyBase.Width
        End Get
        Set(ByVal Value As Unit)
            MyBase.Width = Value
        End Set
    End Property

    <DefaultValue(GetType(Unit), "300px")> _
    Public Overrides Property Height() As Unit
        Get
            Return MyBase.Height
        End Get
        Set(ByVal Value As Unit)
            MyBase.Height = Value
        End Set
    End Property

    ''' <summary>
    ''' When True, only "&lt;" is escaped in the rendered textarea and the client editor is told
    ''' encodeIO=true; when False, Text is fully HTML-encoded. The same switch is used by all three
    ''' render methods.
    ''' </summary>
    Private bEncodeIO As Boolean = False
    <Category("Settings")> _
    Public Property EncodeIO() As Boolean
        Get
            Return bEncodeIO
        End Get
        Set(ByVal Value As Boolean)
            bEncodeIO = Value
        End Set
    End Property

    ''' <summary>
    ''' Each entry is quoted and joined into the client features array. Nothing is written when the
    ''' array is Nothing or empty, so the client keeps its own default button set.
    ''' </summary>
    Private sButtonFeatures() As String
    <Category("Settings"), TypeConverter(GetType(StringArrayConverter)), NotifyParentProperty(True), PersistenceMode(PersistenceMode.Attribute), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), Editor(GetType(BravoFen.Design.ButtonsListEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property ButtonFeatures() As String()
        Get
            Return sButtonFeatures
        End Get
        Set(ByVal Value() As String)
            sButtonFeatures = Value
        End Set
    End Property

    ''' <summary>
    ''' Only the quick editors use this. It is written before the opening html tag of the iframe
    ''' document, so it must be a complete doctype declaration or empty.
    ''' </summary>
    Private sDocType As String = ""
    <Category("Settings")> _
    Public Property DocType() As String
        Get
            Return sDocType
        End Get
        Set(ByVal Value As String)
            sDocType = Value
        End Set
    End Property

    ''' <summary>
    ''' A non-empty value is passed to the advanced client editor as spellCheckMode. One exact value
    ''' also makes both PreRender methods add a fixed spelling script include from the site root.
    ''' </summary>
    Private sSpellCheck As String = ""
    <Category("Settings")> _
    Public Property spellCheck() As String
        Get
            Return sSpellCheck
        End Get
        Set(ByVal Value As String)
            sSpellCheck = Value
        End Set
    End Property


    ''' <summary>
    ''' Defaults to True, and only the False case is written to the client, so leaving it unset
    ''' keeps the client's own default.
    ''' </summary>
    Private bUseDIV As Boolean = True
    <Category("Settings")> _
    Public Property UseDIV() As Boolean
        Get
            Return bUseDIV
        End Get
        Set(ByVal Value As Boolean)
            bUseDIV = Value
        End Set
    End Property

    Private bUseBR As Boolean = False
    <Category("Settings")> _
    Public Property UseBR() As Boolean
        Get
            Return bUseBR
        End Get
        Set(ByVal Value As Boolean)
            bUseBR = Value
        End Set
    End Property

    ''' <summary>
    ''' -1 acts as "not set": RenderAdvanceEditor writes returnKeyMode only for other values, and it
    ''' writes them as a bare number.
    ''' </summary>
    Private intReturnKeyMode As Integer = -1
    <Category("Settings")> _
    Public Property ReturnKeyMode() As Integer
        Get
            Return intReturnKeyMode
        End Get
        Set(ByVal Value As Integer)
            intReturnKeyMode = Value
        End Set
    End Property

    Private bPreserveSpace As Boolean = False
    <Category("Settings")> _
    Public Property PreserveSpace() As Boolean
        Get
            Return bPreserveSpace
        End Get
        Set(ByVal Value As Boolean)
            bPreserveSpace = Value
        End Set
    End Property

    Private bUseTagSelector As Boolean = True
    <Category("Settings")> _
    Public Property UseTagSelector() As Boolean
        Get
            Return bUseTagSelector
        End Get
        Set(ByVal Value As Boolean)
            bUseTagSelector = Value
        End Set
    End Property


    ''' <summary>
    ''' Compared case-sensitively with "top". Any other value, and every value when UseTagSelector
    ''' is False, writes nothing, which leaves the client's default position.
    ''' </summary>
    Private sTagSelectorPosition As String = "bottom"
    <Category("Settings")> _
    Public Property TagSelectorPosition() As String
        Get
            Return sTagSelectorPosition
        End Get
        Set(ByVal Value As String)
            sTagSelectorPosition = Value
        End Set
    End Property

    ''' <summary>
    ''' "en-US" loads no language file. Any other value, such as "fr-FR", makes
    ''' PreRenderAdvanceEditor include scriptPath &amp; "language/fr-FR/editor_lang.js" before the
    ''' main editor script, so a matching folder must exist.
    ''' </summary>
    Private sLanguage As String = "en-US"
    <Category("Settings")> _
    Public Property Language() As String
        Get
            Return sLanguage
        End Get
        Set(ByVal Value As String)
            sLanguage = Value
        End Set
    End Property

    ''' <summary>
    ''' For the advanced editor a comma-separated value becomes a JavaScript array of style-sheet
    ''' URLs and a single value becomes a string. The quick editors put the whole string into one
    ''' link href, commas included.
    ''' </summary>
    Private sCss As String = ""
    <Category("Settings")> _
    Public Property Css() As String
        Get
            Return sCss
        End Get
        Set(ByVal Value As String)
            sCss = Value
        End Set
    End Property

    ''' <summary>
    ''' Split on commas and written on every advanced render, because Split yields at least one
    ''' element even for an empty string.
    ''' </summary>
    Private sExcludeCssFromselector As String = ""
    <Category("Settings")> _
    Public Property ExcludeCssFromSelector() As String
        Get
            Return sExcludeCssFromselector
        End Get
        Set(ByVal Value As String)
            sExcludeCssFromselector = Value
        End Set
    End Property


    Private sCssPrefix As String = ""
    <Category("Settings")> _
    Public Property CssPrefix() As String
        Get
            Return sCssPrefix
        End Get
        Set(ByVal Value As String)
            sCssPrefix = Value
        End Set
    End Property

    Private bBtnStyles As Boolean = False
    <Category("Buttons")> _
    Public Property btnStyles() As Boolean
        Get
            Return bBtnStyles
        End Get
        Set(ByVal Value As Boolean)
            bBtnStyles = Value
        End Set
    End Property

    ''' <summary>
    ''' Used only by the quick editors, where it is wrapped in a style element inside the iframe's
    ''' head after any Css link.
    ''' </summary>
    Private sCssText As String = ""
    <Category("Settings")> _
    Public Property CssText() As String
        Get
            Return sCssText
        End Get
        Set(ByVal Value As String)
            sCssText = Value
        End Set
    End Property


    ''' <summary>
    ''' The four drop adjustments and HeightAdjustment are written as bare numbers only when
    ''' non-zero, so zero means the client's default. The _moz variants are separate client settings
    ''' and are emitted independently.
    ''' </summary>
    Private nDropTopAdjustment As Int32 = 0
    <Category("Adjustments")> _
    Public Property DropTopAdjustment() As Int32
        Get
            Return nDropTopAdjustment
        End Get
        Set(ByVal Value As Integer)
            nDropTopAdjustment = Value
        End Set
    End Property


    Private nDropLeftAdjustment As Int32 = 0
    <Category("Adjustments")> _
    Public Property DropLeftAdjustment() As Int32
        Get
            Return nDropLeftAdjustment
        End Get
        Set(ByVal Value As Integer)
            nDropLeftAdjustment = Value
        End Set
    End Property


    Private nDropTopAdjustment_moz As Int32 = 0
    <Category("Adjustments")> _
    Public Property DropTopAdjustment_moz() As Int32
        Get
            Return nDropTopAdjustment_moz
        End Get
        Set(ByVal Value As Integer)
            nDropTopAdjustment_moz = Value
        End Set
    End Property


    Private nDropLeftAdjustment_moz As Int32 = 0
    <Category("Adjustments")> _
    Public Property DropLeftAdjustment_moz() As Int32
        Get
            Return nDropLeftAdjustment_moz
        End Get
        Set(ByVal Value As Integer)
            nDropLeftAdjustment_moz = Value
        End Set
    End Property


    Private nHeightAdjustment As Int32 = 0
    <Category("Adjustments")> _
    Public Property HeightAdjustment() As Int32
        Get
            Return nHeightAdjustment
        End Get
        Set(ByVal Value As Integer)
            nHeightAdjustment = Value
        End Set
    End Property

    ''' <summary>
    ''' Used only by the IE quick editor. It is written as a quoted string before adjustHeight()
    ''' runs, so it affects that first height calculation.
    ''' </summary>
    Private nQuickHeightAdjustment As Int32 = 0
    <Category("Adjustments")> _
    Public Property QuickHeightAdjustment() As Int32
        Get
            Return nQuickHeightAdjustment
        End Get
        Set(ByVal Value As Integer)
            nQuickHeightAdjustment = Value
        End Set
    End Property


    Private sStyleSelectionHoverFg As String = ""
    <Category("Adjustments")> _
    Public Property styleSelectionHoverFg() As String
        Get
            Return sStyleSelectionHoverFg
        End Get
        Set(ByVal Value As String)
            sStyleSelectionHoverFg = Value
        End Set
    End Property


    Private sStyleSelectionHoverBg As String = ""
    <Category("Adjustments")> _
    Public Property styleSelectionHoverBg() As String
        Get
            Return sStyleSelectionHoverBg
        End Get
        Set(ByVal Value As String)
            sStyleSelectionHoverBg = Value
        End Set
    End Property


    ''' <summary>
    ''' Written to the client as initialRefresh=true only when True; False writes nothing.
    ''' </summary>
    <Category("Settings")> _
    Private bInitialRefresh As Boolean = False
    Public Property InitialRefresh() As Boolean
        Get
            Return bInitialRefresh
        End Get
        Set(ByVal Value As Boolean)
            bInitialRefresh = Value
        End Set
    End Property


    Private bSecurityRestricted As Boolean = False
    <Category("Settings")> _
    Public Property IsSecurityRestricted() As Boolean
        Get
            Return bSecurityRestricted
        End Get
        Set(ByVal Value As Boolean)
            bSecurityRestricted = Value
        End Set
    End Property

    Private sPublishingPath As String = ""
    <Category("Settings")> _
    Public Property PublishingPath() As String
        Get
            Return sPublishingPath
        End Get
        Set(ByVal Value As String)
            sPublishingPath = Value
        End Set
    End Property

    ''' <summary>
    ''' When set, the client receives a command string of the form modalDialogShow('url',w,h). For
    ''' example "assets.aspx" with the default sizes gives "modalDialogShow('assets.aspx',600,400)".
    ''' Width and height are inserted without quotes, so they should be plain numbers.
    ''' </summary>
    Private sAssetManager As String = ""
    <Category("Add-On")> _
    Public Property AssetManager() As String
        Get
            Return sAssetManager
        End Get
        Set(ByVal Value As String)
            sAssetManager = Value
        End Set
    End Property

    Private sAssetManagerWidth As String = "600"
    <Category("Add-On")> _
    Public Property AssetManagerWidth() As String
        Get
            Return sAssetManagerWidth
        End Get
        Set(ByVal Value As String)
            sAssetManagerWidth = Value
        End Set
    End Property

    Private sAssetManagerHeight As String = "400"
    <Category("Add-On")> _
    Public Property AssetManagerHeight() As String
        Get
            Return sAssetManagerHeight
        End Get
        Set(ByVal Value As String)
            sAssetManagerHeight = Value
        End Set
    End Property


    Private sImageManager As String = ""
    <Category("Add-On")> _
    Public Property ImageManager() As String
        Get
            Return sImageManager
        End Get
        Set(ByVal Value As String)
            sImageManager = Value
        End Set
    End Property

    ''' <summary>
    ''' Like the other dialog add-ons below, the width and height start empty, unlike the asset
    ''' manager's 600 and 400, so they should be set whenever the matching page is set.
    ''' </summary>
    Private sImageManagerWidth As String = ""
    <Category("Add-On")> _
    Public Property ImageManagerWidth() As String
        Get
            Return sImageManagerWidth
        End Get
        Set(ByVal Value As String)
            sImageManagerWidth = Value
        End Set
    End Property

    Private sImageManagerHeight As String = ""
    <Category("Add-On")> _
    Public Property ImageManagerHeight() As String
        Get
            Return sImageManagerHeight
        End Get
        Set(ByVal Value As String)
            sImageManagerHeight = Value
        End Set
    End Property


    Private sFileManager As String = ""
    <Category("Add-On")> _
    Public Property FileManager() As String
        Get
            Return sFileManager
        End Get
        Set(ByVal Value As String)
            sFileManager = Value
        End Set
    End Property

    Private sFileManagerWidth As String = ""
    <Category("Add-On")> _
    Public Property FileManagerWidth() As String
        Get
            Return sFileManagerWidth
        End Get
        Set(ByVal Value As String)
            sFileManagerWidth = Value
        End Set
    End Property

    Private sFileManagerHeight As String = ""
    <Category("Add-On")> _
    Public Property FileManagerHeight() As String
        Get
            Return sFileManagerHeight
        End Get
        Set(ByVal Value As String)
            sFileManagerHeight = Value
        End Set
    End Property

    Private sMediaManager As String = ""
    <Category("Add-On")> _
    Public Property MediaManager() As String
        Get
            Return sMediaManager
        End Get
        Set(ByVal Value As String)
            sMediaManager = Value
        End Set
    End Property

    Private sMediaManagerWidth As String = ""
    <Category("Add-On")> _
    Public Property MediaManagerWidth() As String
        Get
            Return sMediaManagerWidth
        End Get
        Set(ByVal Value As String)
            sMediaManagerWidth = Value
        End Set
    End Property

    Private sMediaManagerHeight As String = ""
    <Category("Add-On")> _
    Public Property MediaManagerHeight() As String
        Get
            Return sMediaManagerHeight
        End Get
        Set(ByVal Value As String)
            sMediaManagerHeight = Value
        End Set
    End Property


    Private sFlashManager As String = ""
    <Category("Add-On")> _
    Public Property FlashManager() As String
        Get
            Return sFlashManager
        End Get
        Set(ByVal Value As String)
            sFlashManager = Value
        End Set
    End Property

    Private sFlashManagerWidth As String = ""
    <Category("Add-On")> _
    Public Property FlashManagerWidth() As String
        Get
            Return sFlashManagerWidth
        End Get
        Set(ByVal Value As String)
            sFlashManagerWidth = Value
        End Set
    End Property

    Private sFlashManagerHeight As String = ""
    <Category("Add-On")> _
    Public Property FlashManagerHeight() As String
        Get
            Return sFlashManagerHeight
        End Get
        Set(ByVal Value As String)
            sFlashManagerHeight = Value
        End Set
    End Property


    ''' <summary>
    ''' Unlike the dialog add-ons, this is passed to the client as a plain quoted string
    ''' (fileBrowser) with no size.
    ''' </summary>
    Private sFileBrowser As String = ""
    <Category("Add-On")> _
    Public Property FileBrowser() As String
        Get
            Return sFileBrowser
        End Get
        Set(ByVal Value As String)
            sFileBrowser = Value
        End Set
    End Property


    ''' <summary>
    ''' InternalLink, InternalImage, ContentBlock and CustomObject follow the same pattern as the
    ''' add-on managers: a page URL plus width and height that become a modalDialogShow command on
    ''' the client.
    ''' </summary>
    Private sInternalLink As String = ""
    <Category("Settings")> _
    Public Property InternalLink() As String
        Get
            Return sInternalLink
        End Get
        Set(ByVal Value As String)
            sInternalLink = Value
        End Set
    End Property

    Private sInternalLinkWidth As String = ""
    <Category("Settings")> _
    Public Property InternalLinkWidth() As String
        Get
            Return sInternalLinkWidth
        End Get
        Set(ByVal Value As String)
            sInternalLinkWidth = Value
        End Set
    End Property

    Private sInternalLinkHeight As String = ""
    <Category("Settings")> _
    Public Property InternalLinkHeight() As String
        Get
            Return sInternalLinkHeight
        End Get
        Set(ByVal Value As String)
            sInternalLinkHeight = Value
        End Set
    End Property


    Private sInternalImage As String = ""
    <Category("Settings")> _
    Public Property InternalImage() As String
        Get
            Return sInternalImage
        End Get
        Set(ByVal Value As String)
            sInternalImage = Value
        End Set
    End Property

    Private sInternalImageWidth As String = ""
    <Category("Settings")> _
    Public Property InternalImageWidth() As String
        Get
            Return sInternalImageWidth
        End Get
        Set(ByVal Value As String)
            sInternalImageWidth = Value
        End Set
    End Property

    Private sInternalImageHeight As String = ""
    <Category("Settings")> _
    Public Property InternalImageHeight() As String
        Get
            Return sInternalImageHeight
        End Get
        Set(ByVal Value As String)
            sInternalImageHeight = Value
        End Set
    End Property


    Private sContentBlock As String = ""
    <Category("Settings")> _
    Public Property ContentBlock() As String
        Get
            Return sContentBlock
        End Get
        Set(ByVal Value As String)
            sContentBlock = Value
        End Set
    End Property

    Private sContentBlockWidth As String = ""
    <Category("Settings")> _
    Public Property ContentBlockWidth() As String
        Get
            Return sContentBlockWidth
        End Get
        Set(ByVal Value As String)
            sContentBlockWidth = Value
        End Set
    End Property

    Private sContentBlockHeight As String = ""
    <Category("Settings")> _
    Public Property ContentBlockHeight() As String
        Get
            Return sContentBlockHeight
        End Get
        Set(ByVal Value As String)
            sContentBlockHeight = Value
        End Set
    End Property

    Private bContentBlock As Boolean = False

    Private sCustomObject As String = ""
    <Category("Settings")> _
    Public Property CustomObject() As String
        Get
            Return sCustomObject
        End Get
        Set(ByVal Value As String)
            sCustomObject = Value
        End Set
    End Property

    Private sCustomObjectWidth As String = ""
    <Category("Settings")> _
    Public Property CustomObjectWidth() As String
        Get
            Return sCustomObjectWidth
        End Get
        Set(ByVal Value As String)
            sCustomObjectWidth = Value
        End Set
    End Property

    Private sCustomObjectHeight As String = ""
    <Category("Settings")> _
        Public Property CustomObjectHeight() As String
        Get
            Return sCustomObjectHeight
        End Get
        Set(ByVal Value As String)
            sCustomObjectHeight = Value
        End Set
    End Property

    ''' <summary>
    ''' A two-dimensional array with zero length in each dimension, so its Length is 0 and nothing
    ''' is written until it is replaced. Replacements must have exactly two columns: column 0 is
    ''' written raw and column 1 in quotes.
    ''' </summary>
    Private sParagraphList As Array = New String(-1, -1) {}
    <Category("Settings"), Browsable(False)> _
    Public Property ParagraphList() As Array
        Get
            Return sParagraphList
        End Get
        Set(ByVal Value As Array)
            sParagraphList = Value
        End Set
    End Property

    ''' <summary>
    ''' Button flags that default to True are written only when switched off, and those defaulting
    ''' to False, from btnAutoTable onward, only when switched on. Any flag left at its default
    ''' therefore leaves the client's setting alone.
    ''' </summary>
    Private bBtnParagraph As Boolean = True
    <Category("Buttons")> _
    Public Property btnParagraph() As Boolean
        Get
            Return bBtnParagraph
        End Get
        Set(ByVal Value As Boolean)
            bBtnParagraph = Value
        End Set
    End Property


    ''' <summary>
    ''' One-dimensional; each element is written as a quoted string into arrFontName. The empty
    ''' default writes nothing.
    ''' </summary>
    Private sFontList As Array = New String() {}
    <Category("Settings"), Browsable(False)> _
    Public Property FontList() As Array
        Get
            Return sFontList
        End Get
        Set(ByVal Value As Array)
            sFontList = Value
        End Set
    End Property

    ''' <summary>
    ''' Emitted under the client name btnFontName, not btnFont; btnSize likewise maps to
    ''' btnFontSize.
    ''' </summary>
    Private bBtnFont As Boolean = True
    <Category("Buttons")> _
    Public Property btnFont() As Boolean
        Get
            Return bBtnFont
        End Get
        Set(ByVal Value As Boolean)
            bBtnFont = Value
        End Set
    End Property


    ''' <summary>
    ''' Same layout as ParagraphList: two columns, column 0 written raw and column 1 quoted, into
    ''' arrFontSize.
    ''' </summary>
    Private sSizeList As Array = New String(-1, -1) {}
    <Category("Settings"), Browsable(False)> _
    Public Property SizeList() As Array
        Get
            Return sSizeList
        End Get
        Set(ByVal Value As Array)
            sSizeList = Value
        End Set
    End Property

    Private bBtnSize As Boolean = True
    <Category("Buttons")> _
    Public Property btnSize() As Boolean
        Get
            Return bBtnSize
        End Get
        Set(ByVal Value As Boolean)
            bBtnSize = Value
        End Set
    End Property


    ''' <summary>
    ''' The field is typed as Array but holds the String() values the property exchanges. Each entry
    ''' is quoted into the client customColors array, and the empty default writes nothing.
    ''' </summary>
    Private sCustomColors As Array = New String() {}
    <Category("Settings"), TypeConverter(GetType(StringArrayConverter)), NotifyParentProperty(True), PersistenceMode(PersistenceMode.Attribute), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Property CustomColors() As String()
        Get
            Return sCustomColors
        End Get
        Set(ByVal Value() As String)
            sCustomColors = Value
        End Set
    End Property

    Private bBtnSave As Boolean = False
    <Category("Buttons")> _
    Public Property btnSave() As Boolean
        Get
            Return bBtnSave
        End Get
        Set(ByVal Value As Boolean)
            bBtnSave = Value
        End Set
    End Property


    ''' <summary>
    ''' When non-empty, RenderAdvanceEditor turns on the client save button and wraps this text as
    ''' the body of a new Function. The text is placed between double quotes as is, so it must not
    ''' contain a bare double quote.
    ''' </summary>
    Private sOnSave As String = ""
    <Category("Settings")> _
    Public Property onSave() As String
        Get
            Return sOnSave
        End Get
        Set(ByVal Value As String)
            sOnSave = Value
        End Set
    End Property

    ''' <summary>
    ''' Written raw as a JavaScript expression, not wrapped in a Function, so it should name or
    ''' define a function, for example a global handler's name.
    ''' </summary>
    Private sOnRender As String = ""
    <Category("Settings")> _
    Public Property onRender() As String
        Get
            Return sOnRender
        End Get
        Set(ByVal Value As String)
            sOnRender = Value
        End Set
    End Property


    Private bBtnPreview As Boolean = True
    <Category("Buttons")> _
    Public Property btnPreview() As Boolean
        Get
            Return bBtnPreview
        End Get
        Set(ByVal Value As Boolean)
            bBtnPreview = Value
        End Set
    End Property

    Private bBtnFullScreen As Boolean = True
    <Category("Buttons")> _
    Public Property btnFullScreen() As Boolean
        Get
            Return bBtnFullScreen
        End Get
        Set(ByVal Value As Boolean)
            bBtnFullScreen = Value
        End Set
    End Property

    ''' <summary>
    ''' Like onSave, these two become function bodies via new Function("...") and are only written
    ''' when non-empty.
    ''' </summary>
    Private sOnFullScreen As String = ""
    <Category("Buttons")> _
    Public Property onFullScreen() As String
        Get
            Return sOnFullScreen
        End Get
        Set(ByVal Value As String)
            sOnFullScreen = Value
        End Set
    End Property

    Private sOnNormalScreen As String = ""
    <Category("Buttons")> _
    Public Property onNormalScreen() As String
        Get
            Return sOnNormalScreen
        End Get
        Set(ByVal Value As String)
            sOnNormalScreen = Value
        End Set
    End Property

    Private bBtnSearch As Boolean = True
    <Category("Buttons")> _
    Public Property btnSearch() As Boolean
        Get
            Return bBtnSearch
        End Get
        Set(ByVal Value As Boolean)
            bBtnSearch = Value
        End Set
    End Property

    Private bBtnTextFormatting As Boolean = True
    <Category("Buttons")> _
    Public Property btnTextFormatting() As Boolean
        Get
            Return bBtnTextFormatting
        End Get
        Set(ByVal Value As Boolean)
            bBtnTextFormatting = Value
        End Set
    End Property


    Private bBtnParagraphFormatting As Boolean = True
    <Category("Buttons")> _
    Public Property btnParagraphFormatting() As Boolean
        Get
            Return bBtnParagraphFormatting
        End Get
        Set(ByVal Value As Boolean)
            bBtnParagraphFormatting = Value
        End Set
    End Property

    Private bBtnListFormatting As Boolean = True
    <Category("Buttons")> _
    Public Property btnListFormatting() As Boolean
        Get
            Return bBtnListFormatting
        End Get
        Set(ByVal Value As Boolean)
            bBtnListFormatting = Value
        End Set
    End Property

    Private bBtnBoxFormatting As Boolean = True
    <Category("Buttons")> _
    Public Property btnBoxFormatting() As Boolean
        Get
            Return bBtnBoxFormatting
        End Get
        Set(ByVal Value As Boolean)
            bBtnBoxFormatting = Value
        End Set
    End Property


    Private bBtnCssText As Boolean = True
    <Category("Buttons")> _
    Public Property btnCssText() As Boolean
        Get
            Return bBtnCssText
        End Get
        Set(ByVal Value As Boolean)
            bBtnCssText = Value
        End Set
    End Property

    Private bBtnCut As Boolean = True
    <Category("Buttons")> _
    Public Property btnCut() As Boolean
        Get
            Return bBtnCut
        End Get
        Set(ByVal Value As Boolean)
            bBtnCut = Value
        End Set
    End Property

    Private bBtnCopy As Boolean = True
    <Category("Buttons")> _
    Public Property btnCopy() As Boolean
        Get
            Return bBtnCopy
        End Get
        Set(ByVal Value As Boolean)
            bBtnCopy = Value
        End Set
    End Property

    Private bBtnPaste As Boolean = True
    <Category("Buttons")> _
    Public Property btnPaste() As Boolean
        Get
            Return bBtnPaste
        End Get
        Set(ByVal Value As Boolean)
            bBtnPaste = Value
        End Set
    End Property

    Private bBtnUndo As Boolean = True
    <Category("Buttons")> _
    Public Property btnUndo() As Boolean
        Get
            Return bBtnUndo
        End Get
        Set(ByVal Value As Boolean)
            bBtnUndo = Value
        End Set
    End Property

    Private bBtnRedo As Boolean = True
    <Category("Buttons")> _
    Public Property btnRedo() As Boolean
        Get
            Return bBtnRedo
        End Get
        Set(ByVal Value As Boolean)
            bBtnRedo = Value
        End Set
    End Property

    Private bBtnBold As Boolean = True
    <Category("Buttons")> _
    Public Property btnBold() As Boolean
        Get
            Return bBtnBold
        End Get
        Set(ByVal Value As Boolean)
            bBtnBold = Value
        End Set
    End Property

    Private bBtnItalic As Boolean = True
    <Category("Buttons")> _
    Public Property btnItalic() As Boolean
        Get
            Return bBtnItalic
        End Get
        Set(ByVal Value As Boolean)
            bBtnItalic = Value
        End Set
    End Property

    Private bBtnUnderline As Boolean = True
    <Category("Buttons")> _
    Public Property btnUnderline() As Boolean
        Get
            Return bBtnUnderline
        End Get
        Set(ByVal Value As Boolean)
            bBtnUnderline = Value
        End Set
    End Property

    Private bBtnJustifyLeft As Boolean = True
    <Category("Buttons")> _
    Public Property btnJustifyLeft() As Boolean
        Get
            Return bBtnJustifyLeft
        End Get
        Set(ByVal Value As Boolean)
            bBtnJustifyLeft = Value
        End Set
    End Property

    Private bBtnJustifyCenter As Boolean = True
    <Category("Buttons")> _
    Public Property btnJustifyCenter() As Boolean
        Get
            Return bBtnJustifyCenter
        End Get
        Set(ByVal Value As Boolean)
            bBtnJustifyCenter = Value
        End Set
    End Property


    Private bBtnJustifyRight As Boolean = True
    <Category("Buttons")> _
    Public Property btnJustifyRight() As Boolean
        Get
            Return bBtnJustifyRight
        End Get
        Set(ByVal Value As Boolean)
            bBtnJustifyRight = Value
        End Set
    End Property

    Private bBtnJustifyFull As Boolean = True
    <Category("Buttons")> _
    Public Property btnJustifyFull() As Boolean
        Get
            Return bBtnJustifyFull
        End Get
        Set(ByVal Value As Boolean)
            bBtnJustifyFull = Value
        End Set
    End Property


    Private bBtnNumbering As Boolean = True
    <Category("Buttons")> _
    Public Property btnNumbering() As Boolean
        Get
            Return bBtnNumbering
        End Get
        Set(ByVal Value As Boolean)
            bBtnNumbering = Value
        End Set
    End Property


    Private bBtnBullets As Boolean = True
    <Category("Buttons")> _
    Public Property btnBullets() As Boolean
        Get
            Return bBtnBullets
        End Get
        Set(ByVal Value As Boolean)
            bBtnBullets = Value
        End Set
    End Property

    Private bBtnIndent As Boolean = True
    <Category("Buttons")> _
    Public Property btnIndent() As Boolean
        Get
            Return bBtnIndent
        End Get
        Set(ByVal Value As Boolean)
            bBtnIndent = Value
        End Set
    End Property

    Private bBtnOutdent As Boolean = True
    <Category("Buttons")> _
    Public Property btnOutdent() As Boolean
        Get
            Return bBtnOutdent
        End Get
        Set(ByVal Value As Boolean)
            bBtnOutdent = Value
        End Set
    End Property

    Private bBtnForeColor As Boolean = True
    <Category("Buttons")> _
    Public Property btnForeColor() As Boolean
        Get
            Return bBtnForeColor
        End Get
        Set(ByVal Value As Boolean)
            bBtnForeColor = Value
        End Set
    End Property

    Private bBtnBackColor As Boolean = True
    <Category("Buttons")> _
    Public Property btnBackColor() As Boolean
        Get
            Return bBtnBackColor
        End Get
        Set(ByVal Value As Boolean)
            bBtnBackColor = Value
        End Set
    End Property


    Private bBtnHyperlink As Boolean = True
    <Category("Buttons")> _
    Public Property btnHyperlink() As Boolean
        Get
            Return bBtnHyperlink
        End Get
        Set(ByVal Value As Boolean)
            bBtnHyperlink = Value
        End Set
    End Property


    Private bBtnBookmark As Boolean = True
    <Category("Buttons")> _
    Public Property btnBookmark() As Boolean
        Get
            Return bBtnBookmark
        End Get
        Set(ByVal Value As Boolean)
            bBtnBookmark = Value
        End Set
    End Property


    Private bBtnCharacters As Boolean = True
    <Category("Buttons")> _
    Public Property btnCharacters() As Boolean
        Get
            Return bBtnCharacters
        End Get
        Set(ByVal Value As Boolean)
            bBtnCharacters = Value
        End Set
    End Property

    ''' <summary>
    ''' Turned on at the client with enableFlickr=true, and FlickrUSer is passed as flickrUser. Both
    ''' are written only when set.
    ''' </summary>
    Private bBtnEnableFlickr As Boolean = False
    <Category("Buttons")> _
    Public Property EnableFlickr() As Boolean
        Get
            Return bBtnEnableFlickr
        End Get
        Set(ByVal Value As Boolean)
            bBtnEnableFlickr = Value
        End Set
    End Property

    Private sFlickrUser As String = ""
    <Category("Add-On")> _
    Public Property FlickrUSer() As String
        Get
            Return sFlickrUser
        End Get
        Set(ByVal Value As String)
            sFlickrUser = Value
        End Set
    End Property

    Private bBtnImage As Boolean = True
    <Category("Buttons")> _
    Public Property btnImage() As Boolean
        Get
            Return bBtnImage
        End Get
        Set(ByVal Value As Boolean)
            bBtnImage = Value
        End Set
    End Property

    Private bBtnFlash As Boolean = False
    <Category("Buttons")> _
    Public Property btnFlash() As Boolean
        Get
            Return bBtnFlash
        End Get
        Set(ByVal Value As Boolean)
            bBtnFlash = Value
        End Set
    End Property

    Private bBtnMedia As Boolean = False
    <Category("Buttons")> _
    Public Property btnMedia() As Boolean
        Get
            Return bBtnMedia
        End Get
        Set(ByVal Value As Boolean)
            bBtnMedia = Value
        End Set
    End Property

    Private bBtnYoutubeVideo As Boolean = True
    <Category("Buttons")> _
    Public Property btnYoutubeVideo() As Boolean
        Get
            Return bBtnYoutubeVideo
        End Get
        Set(ByVal Value As Boolean)
            bBtnYoutubeVideo = Value
        End Set
    End Property

    Private bBtnTable As Boolean = True
    <Category("Buttons")> _
    Public Property btnTable() As Boolean
        Get
            Return bBtnTable
        End Get
        Set(ByVal Value As Boolean)
            bBtnTable = Value
        End Set
    End Property

    Private bBtnGuidelines As Boolean = True
    <Category("Buttons")> _
    Public Property btnGuidelines() As Boolean
        Get
            Return bBtnGuidelines
        End Get
        Set(ByVal Value As Boolean)
            bBtnGuidelines = Value
        End Set
    End Property


    Private bBtnAutoTable As Boolean = False
    <Category("Buttons")> _
    Public Property btnAutoTable() As Boolean
        Get
            Return bBtnAutoTable
        End Get
        Set(ByVal Value As Boolean)
            bBtnAutoTable = Value
        End Set
    End Property

    Private bBtnAbsolute As Boolean = True
    <Category("Buttons")> _
    Public Property btnAbsolute() As Boolean
        Get
            Return bBtnAbsolute
        End Get
        Set(ByVal Value As Boolean)
            bBtnAbsolute = Value
        End Set
    End Property

    Private bBtnPasteWord As Boolean = True
    <Category("Buttons")> _
    Public Property btnPasteWord() As Boolean
        Get
            Return bBtnPasteWord
        End Get
        Set(ByVal Value As Boolean)
            bBtnPasteWord = Value
        End Set
    End Property

    Private bBtnLine As Boolean = True
    <Category("Buttons")> _
    Public Property btnLine() As Boolean
        Get
            Return bBtnLine
        End Get
        Set(ByVal Value As Boolean)
            bBtnLine = Value
        End Set
    End Property

    Private bBtnForm As Boolean = True
    <Category("Buttons")> _
    Public Property btnForm() As Boolean
        Get
            Return bBtnForm
        End Get
        Set(ByVal Value As Boolean)
            bBtnForm = Value
        End Set
    End Property

    Private bBtnRemoveFormat As Boolean = True
    <Category("Buttons")> _
    Public Property btnRemoveFormat() As Boolean
        Get
            Return bBtnRemoveFormat
        End Get
        Set(ByVal Value As Boolean)
            bBtnRemoveFormat = Value
        End Set
    End Property

    Private bBtnPasteText As Boolean = False
    <Category("Buttons")> _
    Public Property btnPasteText() As Boolean
        Get
            Return bBtnPasteText
        End Get
        Set(ByVal Value As Boolean)
            bBtnPasteText = Value
        End Set
    End Property

    Private bBtnStrikethrough As Boolean = False
    <Category("Buttons")> _
    Public Property btnStrikethrough() As Boolean
        Get
            Return bBtnStrikethrough
        End Get
        Set(ByVal Value As Boolean)
            bBtnStrikethrough = Value
        End Set
    End Property

    Private bBtnSuperscript As Boolean = False
    <Category("Buttons")> _
    Public Property btnSuperscript() As Boolean
        Get
            Return bBtnSuperscript
        End Get
        Set(ByVal Value As Boolean)
            bBtnSuperscript = Value
        End Set
    End Property

    Private bBtnSubscript As Boolean = False
    <Category("Buttons")> _
    Public Property btnSubscript() As Boolean
        Get
            Return bBtnSubscript
        End Get
        Set(ByVal Value As Boolean)
            bBtnSubscript = Value
        End Set
    End Property

    Private bBtnLTR As Boolean = False
    <Category("Buttons")> _
    Public Property btnLTR() As Boolean
        Get
            Return bBtnLTR
        End Get
        Set(ByVal Value As Boolean)
            bBtnLTR = Value
        End Set
    End Property

    Private bBtnRTL As Boolean = False
    <Category("Buttons")> _
    Public Property btnRTL() As Boolean
        Get
            Return bBtnRTL
        End Get
        Set(ByVal Value As Boolean)
            bBtnRTL = Value
        End Set
    End Property

    Private bBtnClearAll As Boolean = False
    <Category("Buttons")> _
    Public Property btnClearAll() As Boolean
        Get
            Return bBtnClearAll
        End Get
        Set(ByVal Value As Boolean)
            bBtnClearAll = Value
        End Set
    End Property

    Private bBtnSpellCheck As Boolean = False
    <Category("Buttons")> _
    Public Property btnSpellCheck() As Boolean
        Get
            Return bBtnSpellCheck
        End Get
        Set(ByVal Value As Boolean)
            bBtnSpellCheck = Value
        End Set
    End Property

    Private bBtnPrint As Boolean = False
    <Category("Buttons")> _
    Public Property btnPrint() As Boolean
        Get
            Return bBtnPrint
        End Get
        Set(ByVal Value As Boolean)
            bBtnPrint = Value
        End Set
    End Property

    Private bBtnHTMLSource As Boolean = False
    <Category("Buttons")> _
    Public Property btnHTMLSource() As Boolean
        Get
            Return bBtnHTMLSource
        End Get
        Set(ByVal Value As Boolean)
            bBtnHTMLSource = Value
        End Set
    End Property

    Private bBtnHTMLFullSource As Boolean = False
    <Category("Buttons")> _
    Public Property btnHTMLFullSource() As Boolean
        Get
            Return bBtnHTMLFullSource
        End Get
        Set(ByVal Value As Boolean)
            bBtnHTMLFullSource = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the flags, this is emitted as a method call, addonCSSBuilder(true). It is placed
    ''' after all property assignments and before REPLACE, so the add-on is registered before the
    ''' editor is built.
    ''' </summary>
    Private bUseCSSBuilder As Boolean = False
    <Category("Buttons")> _
    Public Property UseCSSBuilder() As Boolean
        Get
            Return bUseCSSBuilder
        End Get

        Set(ByVal Value As Boolean)
            bUseCSSBuilder = Value
        End Set
    End Property


    ''' <summary>
    ''' Filled from inner markup because of ParseChildren. Each tab's groups are flattened by
    ''' RenderAdvanceEditor into the client's tabs and groups arrays, and an empty list writes
    ''' neither.
    ''' </summary>
    Private tbTabs As New List(Of ISTab)
    <Category("Settings"), NotifyParentProperty(True), PersistenceMode(PersistenceMode.InnerProperty), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Editor(GetType(BravoFen.Design.TabToolbarEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public ReadOnly Property ToolbarTabs() As List(Of ISTab)
        Get
            Return tbTabs
        End Get
    End Property

    Private bUseTab As Boolean = True
    <Category("Settings")> _
    Public Property UseTab() As Boolean
        Get
            Return bUseTab
        End Get
        Set(ByVal Value As Boolean)
            bUseTab = Value
        End Set
    End Property

    Private bShowResize As Boolean = True
    <Category("Settings")> _
    Public Property ShowResize() As Boolean
        Get
            Return bShowResize
        End Get
        Set(ByVal Value As Boolean)
            bShowResize = Value
        End Set
    End Property

    ''' <summary>
    ''' 2 is treated as the client default and not written; any other value is emitted as a bare
    ''' number.
    ''' </summary>
    Private intToolbarMode As Integer = 2
    <Category("Settings")> _
    Public Property ToolbarMode() As Integer
        Get
            Return intToolbarMode
        End Get
        Set(ByVal Value As Integer)
            intToolbarMode = Value
        End Set
    End Property

    Private bPasteTextOnCtrlV As Boolean = False
    <Category("Settings")> _
    Public Property PasteTextOnCtrlV() As Boolean
        Get
            Return bPasteTextOnCtrlV
        End Get
        Set(ByVal Value As Boolean)
            bPasteTextOnCtrlV = Value
        End Set
    End Property

    Private bEnableCssButtons As Boolean = False
    <Category("Settings")> _
    Public Property EnableCssButtons() As Boolean
        Get
            Return bEnableCssButtons
        End Get
        Set(ByVal Value As Boolean)
            bEnableCssButtons = Value
        End Set
    End Property

    Private bEnableImageStyles As Boolean = True
    <Category("Settings")> _
    Public Property EnableImageStyles() As Boolean
        Get
            Return bEnableImageStyles
        End Get
        Set(ByVal Value As Boolean)
            bEnableImageStyles = Value
        End Set
    End Property

    Private bEnableYTVideoStyles As Boolean = True
    <Category("Settings")> _
    Public Property EnableYTVideoStyles() As Boolean
        Get
            Return bEnableYTVideoStyles
        End Get
        Set(ByVal Value As Boolean)
            bEnableYTVideoStyles = Value
        End Set
    End Property

    Private bEnableLightbox As Boolean = False
    <Category("Settings")> _
    Public Property EnableLightbox() As Boolean
        Get
            Return bEnableLightbox
        End Get
        Set(ByVal Value As Boolean)
            bEnableLightbox = Value
        End Set
    End Property

    Private bEnableTableAutoFormat As Boolean = False
    <Category("Settings")> _
    Public Property EnableTableAutoFormat() As Boolean
        Get
            Return bEnableTableAutoFormat
        End Get
        Set(ByVal Value As Boolean)
            bEnableTableAutoFormat = Value
        End Set
    End Property

    ''' <summary>
    ''' Each entry becomes a four-item client array: rule, show-in-selector flag, caption, CSS text.
    ''' </summary>
    Private edtStyles As New List(Of EditingStyle)
    <Category("Settings"), NotifyParentProperty(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), PersistenceMode(PersistenceMode.InnerProperty)> _
    Public ReadOnly Property EditingStyles() As List(Of EditingStyle)
        Get
            Return edtStyles
        End Get
    End Property

    ''' <summary>
    ''' Each button may carry its own dropdown items; see the arrCustomButtons step in
    ''' RenderAdvanceEditor for how the icon width and the items are laid out.
    ''' </summary>
    Private cstButtons As New List(Of CustomButton)
    <Category("Settings"), NotifyParentProperty(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), PersistenceMode(PersistenceMode.InnerProperty)> _
    Public ReadOnly Property ToolbarCustomButtons() As List(Of CustomButton)
        Get
            Return cstButtons
        End Get
    End Property

    ''' <summary>
    ''' Name/value pairs written as two-item arrays to arrCustomTag; CustomDialogs below uses the
    ''' same shape for customDialog.
    ''' </summary>
    Private cstTags As New List(Of Param)
    <Category("Settings"), NotifyParentProperty(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), PersistenceMode(PersistenceMode.InnerProperty)> _
    Public ReadOnly Property CustomTags() As List(Of Param)
        Get
            Return cstTags
        End Get
    End Property

    Private cstDlgs As New List(Of Param)
    <Category("Settings"), NotifyParentProperty(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), PersistenceMode(PersistenceMode.InnerProperty)> _
    Public ReadOnly Property CustomDialogs() As List(Of Param)
        Get
            Return cstDlgs
        End Get
    End Property

    ''' <summary>
    ''' 0 chooses the pageLoaded-based update panel script in OnPreRender, and any other value,
    ''' including the default 1, chooses the endRequest-based one. The value matters only when the
    ''' control sits inside an update panel.
    ''' </summary>
    Private updPanelOpt As Integer = 1
    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
    Public Property UpdatePanelOption() As Integer
        Get
            Return updPanelOpt
        End Get
        Set(ByVal Value As Integer)
            updPanelOpt = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Script registration runs in pre-render rather than in Render so that the head literal and
    ''' the client-script blocks are still accepted by the page. The editor type decides which set
    ''' of includes is registered.
    ''' </summary>
    Protected Overrides Sub OnPreRender(ByVal e As System.EventArgs)
        MyBase.OnPreRender(e)
        If EditorType = EditorTypeEnum.Quick Then
            PreRenderQuickEditor()
        Else
            PreRenderAdvanceEditor()
        End If
        If UpdatePanelOption = 0 Then
            If IsInUpdatePanel() = True Then
                Dim strInitGetScript As String = ""
                strInitGetScript &= "<script language=""JavaScript"">" & vbCrLf
                strInitGetScript &= "//<![CDATA[" & vbCrLf
                ' pageLoaded fires after a partial update has been applied. panelsUpdated gives
                ' the refreshed panel elements, whose innerHTML is searched for script blocks that
                ' were inserted as inert text.
                strInitGetScript &= "Sys.WebForms.PageRequestManager.getInstance().add_pageLoaded(WYSIWYGEndRequestHandler);"
                strInitGetScript &= "function WYSIWYGEndRequestHandler(sender, args) {"
                ' The closing tag is split into two literals so that the page's parser does not
                ' end the enclosing script block at this point.
                strInitGetScript &= "  var clsTag = ""</scr"" + ""ipt>"";"
                strInitGetScript &= "  var panels = args.get_panelsUpdated();"
                strInitGetScript &= "  if(panels && panels.length>0) {"
                strInitGetScript &= "    for(var i=0;i<panels.length;i++) {"
                strInitGetScript &= "      var resp = panels[i].innerHTML;"
                ' Each pass cuts out the next script block and runs it by appending a new SCRIPT
                ' element. For "a<script type=x>f()</script>b" the text after ">" is
                ' "f()</script>b", s becomes "f()" and resp continues from "</script>b". That
                ' remainder has no opening tag, so the next pass ends the loop.
                strInitGetScript &= "      while (true) {"
                strInitGetScript &= "        if (resp.toLowerCase().indexOf(""<script"") == -1) { break; };"
                strInitGetScript &= "        var s = resp.substr(resp.toLowerCase().indexOf(""<script""));"
                strInitGetScript &= "        s = s.substr(s.indexOf("">"")+1);"
                strInitGetScript &= "        resp = s.substr(s.toLowerCase().indexOf(clsTag));"
                strInitGetScript &= "        s = s.substring(0, s.toLowerCase().indexOf(clsTag));"
                strInitGetScript &= "        scp = document.createElement(""SCRIPT"");"
                strInitGetScript &= "        scp.text = s;"
                strInitGetScript &= "        document.body.appendChild(scp);" & vbCrLf
                strInitGetScript &= "      };"
                strInitGetScript &= "    };"
                strInitGetScript &= "  };"
                strInitGetScript &= "};"
                strInitGetScript &= vbCrLf & "//]]>" & vbCrLf
                strInitGetScript &= "</script>" & vbCrLf
                ' Both branches use the key "clientUpdatePanel", and the page keeps only one
                ' startup script per type and key. Several editors on one page therefore register
                ' the handler once.
                Me.Page.ClientScript.RegisterStartupScript(Me.GetType(), "clientUpdatePanel", strInitGetScript)

            End If
        Else
            If IsInUpdatePanel() = True Then
                Dim strInitGetScript As String = ""
                strInitGetScript &= "<script language=""JavaScript"">" & vbCrLf
                strInitGetScript &= "//<![CDATA[" & vbCrLf
                ' This variant reads the raw partial-response text from endRequest instead of the
                ' updated panels, and its search is case-sensitive, so only lower-case "<script"
                ' tags are found.
                strInitGetScript &= "Sys.WebForms.PageRequestManager.getInstance().add_endRequest(WYSIWYGEndRequestHandler);"
                strInitGetScript &= "function WYSIWYGEndRequestHandler(sender, args) {"
                strInitGetScript &= "  var clsTag = ""</scr"" + ""ipt>"";"
                strInitGetScript &= "  var resp =args.get_response().get_responseData();"
                strInitGetScript &= "  while (true) { "
                strInitGetScript &= "    if (resp.indexOf(""<script"") == -1) { break; };"
                strInitGetScript &= "    var s = resp.substr(resp.indexOf(""<script""));"
                strInitGetScript &= "    s = s.substr(s.indexOf("">"")+1);"
                strInitGetScript &= "    resp = s.substr(s.indexOf(clsTag));"
                strInitGetScript &= "    s = s.substring(0, s.indexOf(clsTag));"
                strInitGetScript &= "    scp = document.createElement(""SCRIPT"");"
                strInitGetScript &= "    scp.text = s;"
                strInitGetScript &= "    document.body.appendChild(scp);" & vbCrLf
                strInitGetScript &= "  };"
                strInitGetScript &= "};"
                strInitGetScript &= vbCrLf & "//]]>" & vbCrLf
                strInitGetScript &= "</script>" & vbCrLf
                Me.Page.ClientScript.RegisterStartupScript(Me.GetType(), "clientUpdatePanel", strInitGetScript)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Registers the quick editor's script include and the submit function that copies each quick
    ''' editor's content into its textarea. The returned string mirrors what was registered.
    ''' </summary>
    Private Function PreRenderQuickEditor() As String
        Dim str As String = ""

        If spellCheck = "NetSpell" Then
            str &= "<script language=""JavaScript"" src=""/NetSpell/spell.js""></script>"
        End If
        ' InStr returns the 1-based position of "IE" in the browser type, or 0, so any browser
        ' type containing "IE" gets the ie script folder and all others the moz folder. Both
        ' edit-mode branches request the same file name.
        If InStr(HttpContext.Current.Request.Browser.Type, "IE") Then
            If EditMode = EditorModeEnum.HTMLBody Then
                str &= "<script language=""JavaScript"" src=""" & scriptPath & "quick/ie/xhtmleditor.js""></script>" & vbCrLf
            Else
                str &= "<script language=""JavaScript"" src=""" & scriptPath & "quick/ie/xhtmleditor.js""></script>" & vbCrLf
            End If
        Else
            If EditMode = EditorModeEnum.HTMLBody Then
                str &= "<script language=""JavaScript"" src=""" & scriptPath & "quick/moz/xhtmleditor.js""></script>" & vbCrLf
            Else
                str &= "<script language=""JavaScript"" src=""" & scriptPath & "quick/moz/xhtmleditor.js""></script>" & vbCrLf
            End If
        End If
        str &= "<script language=""JavaScript"">" & vbCrLf
        str &= "//<![CDATA[" & vbCrLf
        ' oUtil.arrEditor holds names of the form "edt" & UniqueID, so substr(3) strips those
        ' three letters to get the textarea id. For example "edtctl00$Body" gives "ctl00$Body".
        str &= "function _editing_finished(){"
        str &= "  for(var i=0;i<oUtil.arrEditor.length;i++){"
        str &= "var oEdit = eval(oUtil.arrEditor[i]);"
        If EditMode = EditorModeEnum.HTMLBody Then
            str &= "      document.getElementById(oUtil.arrEditor[i].substr(3)).value=oEdit.getHTMLBody();"
        Else
            str &= "      document.getElementById(oUtil.arrEditor[i].substr(3)).value=oEdit.getXHTMLBody();"
        End If
        str &= "      }"
        str &= "  }"
        str &= vbCrLf & "//]]>" & vbCrLf
        str &= "</script>" & vbCrLf

        ' Registered under fixed keys, so with several quick editors the block and the submit
        ' statement are added once and the loop covers all of them.
        Me.Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "clientTop", str)
        Me.Page.ClientScript.RegisterOnSubmitStatement(Me.GetType(), "clientSubmit", "_editing_finished();")

        Return str
    End Function

    ''' <summary>
    ''' Builds one include block: the optional language file first, so it is defined before the main
    ''' script, then the optional spelling script, the main editor script, and the submit function.
    ''' The block goes into the page head when possible.
    ''' </summary>
    Private Function PreRenderAdvanceEditor() As String
        Dim str As String = ""

        If Language <> "en-US" Then
            str = "<script language=""JavaScript"" src=""" & scriptPath & "language/" & Language & "/editor_lang.js""></script>"
        End If

        If spellCheck = "NetSpell" Then
            str &= "<script language=""JavaScript"" src=""/NetSpell/spell.js""></script>"
        End If

        str &= "<script language=""JavaScript"" src=""" & scriptPath & "innovaeditor.js""></script>" & vbCrLf
        str &= "<script language=""JavaScript"">" & vbCrLf
        str &= "//<![CDATA[" & vbCrLf

        ' Entries here are expected to be "oEdit_" & UniqueID, matching the variable names
        ' RenderAdvanceEditor creates, so substr(6) strips the six-character prefix.
        ' "oEdit_ctl00$Body" yields the textarea id "ctl00$Body".
        str &= "function wysiwyg_editing_finished(){"
        str &= "  for(var i=0;i<oUtil.arrEditor.length;i++){"
        str &= "var oEdit = eval(oUtil.arrEditor[i]);"
        ' Names that do not resolve to an editor object, or whose textarea is not on the page, for
        ' example after a partial update removed it, are skipped instead of failing the submit.
        str &= "if(!oEdit) continue;"
        str &= "if(!document.getElementById(oUtil.arrEditor[i].substr(6))) continue;"
        If EditMode = EditorModeEnum.HTMLBody Then
            str &= "      document.getElementById(oUtil.arrEditor[i].substr(6)).value=oEdit.getHTMLBody();"
        ElseIf EditMode = EditorModeEnum.XHTMLBody Then
            str &= "      document.getElementById(oUtil.arrEditor[i].substr(6)).value=oEdit.getXHTMLBody();"
        ElseIf EditMode = EditorModeEnum.HTML Then
            str &= "      document.getElementById(oUtil.arrEditor[i].substr(6)).value=oEdit.getHTML();"
        ElseIf EditMode = EditorModeEnum.XHTML Then
            str &= "      document.getElementById(oUtil.arrEditor[i].substr(6)).value=oEdit.getXHTML();"
        End If
        str &= "      }"
        str &= "  };" & vbCrLf
        str &= vbCrLf & "//]]>" & vbCrLf
        str &= "</script>" & vbCrLf

        ' With a server-side head, the block is added once as a literal with the fixed ID
        ' "editorinclude". A second editor finds it and adds nothing, so the scripts are not
        ' loaded twice.
        If (Me.Page.Header Is Nothing) = False Then

            If (Me.Page.Header.FindControl("editorinclude") Is Nothing) Then
                Dim c As New LiteralControl
                c.ID = "editorinclude"
                c.Text = str
                Me.Page.Header.Controls.Add(c)
            End If
        Else
            ' Without a server-side head the block is registered in the form instead, under the
            ' same key the quick editor uses.
            Me.Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "clientTop", str)
        End If

        ' Runs before the form submits, so the textareas hold the edited HTML by the time the
        ' browser builds the post data that LoadPostData reads.
        Me.Page.ClientScript.RegisterOnSubmitStatement(Me.GetType(), "clientSubmit", "wysiwyg_editing_finished();")

        Return str
    End Function


    ''' <summary>
    ''' Writes only the editor's own markup and never calls the base Render, so no wrapping span and
    ''' none of the hidden style properties are emitted.
    ''' </summary>
    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        Dim isIE As Boolean = True
        Try
            ' InStr's position converts to False only when it is 0. If reading the browser
            ' information throws, isIE keeps its True default and the IE branch is used.
            isIE = InStr(HttpContext.Current.Request.Browser.Type, "IE")
        Catch ex As System.Exception
        End Try
        If isIE Then
            If EditorType = EditorTypeEnum.Quick Then
                writer.Write(RenderIEQuickEditor())
            Else
                writer.Write(RenderAdvanceEditor())
            End If
        Else
            If EditorType = EditorTypeEnum.Quick Then
                writer.Write(RenderMozQuickEditor())
            Else
                ' The advanced editor uses one markup path for every browser; only the quick
                ' editor has separate IE and non-IE markup.
                writer.Write(RenderAdvanceEditor())
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the textarea holding the current Text, an empty span the client editor is placed
    ''' into, and a script that creates a global editor object and assigns only the settings that
    ''' differ from their defaults. REPLACE is called last.
    ''' </summary>
    Private Function RenderAdvanceEditor() As String
        Dim ctrlspace As String

        Dim ab, bb As String()
        Dim i As Integer
        Dim t, t2 As String

        ctrlspace = ""
        ' The textarea's name and id are both UniqueID. The browser posts its value under that
        ' name, and that is the postDataKey LoadPostData reads. With EncodeIO only "<" is escaped,
        ' so "<p>a & b</p>" is written as "&lt;p>a & b&lt;/p>". Otherwise full HTML encoding gives
        ' "&lt;p&gt;a &amp; b&lt;/p&gt;", and only that branch is trimmed.
        ctrlspace += "<textarea name=""" & Me.UniqueID & """ id=""" & Me.UniqueID & """>" & IIf(EncodeIO, Text.Replace("<", "&lt;"), HttpUtility.HtmlEncode(Text).Trim()) & "</textarea>" & vbCrLf
        ' The span's id is "div" & UniqueID; REPLACE at the end receives this id together with the
        ' textarea id to know where the editor goes.
        ctrlspace += "<span id=""div" & Me.UniqueID & """></span>" & vbCrLf

        ctrlspace += "<script language=""JavaScript"">" & vbCrLf
        ctrlspace += "//<![CDATA[" & vbCrLf

        ' UniqueID becomes part of a global JavaScript variable name, so each editor on the page
        ' gets its own object. The submit hook later strips the "oEdit_" prefix again.
        ctrlspace += "var oEdit_" & Me.UniqueID & " = new InnovaEditor(""oEdit_" & Me.UniqueID & """);"
        ' Unit.ToString keeps the unit, so the default width is written as the string "700px".
        ctrlspace += "oEdit_" & Me.UniqueID & ".width=""" & Me.Width.ToString & """;"
        ctrlspace += "oEdit_" & Me.UniqueID & ".height=""" & Me.Height.ToString & """;"

        Dim S As String = ""
        ' For {"Bold","Italic"} S becomes ,"Bold","Italic". Mid(S, 2) starts at the second
        ' character, dropping the leading comma, which gives ["Bold","Italic"]. The same
        ' leading-comma trick is used for every list below.
        If ButtonFeatures IsNot Nothing AndAlso ButtonFeatures.Length > 0 Then
            For Each t In ButtonFeatures
                S += ",""" & t & """"
            Next
            ctrlspace += "oEdit_" & Me.UniqueID & ".features=[" & Mid(S, 2) & "];"
        End If

        ' The four modes map one-to-one to client mode strings. They match the getters chosen by
        ' the submit hook in PreRenderAdvanceEditor, so content is read back in the mode it was
        ' edited in.
        If EditMode = EditorModeEnum.HTMLBody Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".mode='HTMLBody';"
        ElseIf EditMode = EditorModeEnum.XHTMLBody Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".mode='XHTMLBody';"
        ElseIf EditMode = EditorModeEnum.HTML Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".mode='HTML';"
        ElseIf EditMode = EditorModeEnum.XHTML Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".mode='XHTML';"
        End If

        If spellCheck <> "" Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".spellCheckMode=""" & spellCheck & """;"
        End If
        If UseDIV = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".useDIV=false;"
        End If
        If UseBR = True Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".useBR=true;"
        End If
        If ReturnKeyMode <> -1 Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".returnKeyMode=" & ReturnKeyMode & ";"
        End If
        If PreserveSpace = True Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".preserveSpace=true;"
        End If

        If UseTagSelector = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".useTagSelector=false;"
        Else
            If TagSelectorPosition = "top" Then
                ctrlspace += "oEdit_" & Me.UniqueID & ".TagSelectorPosition=""top"";"
            End If
        End If

        If EncodeIO = True Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".encodeIO=true;"
        End If

        ' "a.css,b.css" splits into two parts and is written as ["a.css","b.css"]; a value with no
        ' comma is written as one quoted string.
        ab = Css.Split(",")
        If ab.Length > 1 Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".css=[""" & String.Join(""",""", ab) & """];"
        Else
            ctrlspace += "oEdit_" & Me.UniqueID & ".css=""" & Css & """;"
        End If

        bb = ExcludeCssFromSelector.Split(",")
        If bb.Length >= 1 Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".excludeCssFromSelector=[""" & String.Join(""",""", bb) & """];"
        End If
        If CssPrefix <> "" Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".styleSelectorPrefix=""" & CssPrefix & """;"
        End If

        S = ""
        If EditingStyles.Count > 0 Then
            For Each edtStyle As EditingStyle In EditingStyles
                ' LCase turns Boolean.ToString ("True"/"False") into a JavaScript boolean literal.
                ' A style with rule "p.note", shown, caption "Note" and text "color:red" becomes
                ' ["p.note",true,"Note","color:red"].
                S += ",[""" & edtStyle.Rule & """," & LCase(edtStyle.ShowInSelector.ToString) & ",""" & _
                        edtStyle.Caption & """,""" & edtStyle.CssText & """]"
            Next
            ctrlspace += "oEdit_" & Me.UniqueID & ".arrStyle=[" & Mid(S, 2) & "];"
        End If

        If PasteTextOnCtrlV = True Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".pasteTextOnCtrlV=true;"
        End If

        If UseTab = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".useTab=false;"
        End If
        If ToolbarMode <> 2 Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".toolbarMode=" & ToolbarMode & ";"
        End If
        If EnableCssButtons = True Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".enableCssButtons=true;"
        End If
        If EnableImageStyles = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".enableImageStyles=false;"
        End If

        If EnableYTVideoStyles = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".enableYTVideoStyles=false;"
        End If

        If EnableLightbox = True Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".enableLightbox=true;"
        End If

        If EnableTableAutoFormat = True Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".enableTableAutoformat =true;"
        End If

        If ShowResize = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".showResizeBar=false;"
        End If

        ' Builds two parallel client arrays. A tab "t1" with groups "g1" and "g2" gives tabs
        ' [["t1","Home",["g1","g2"]]], while groups holds
        ' [["g1",text,[buttons]],["g2",text,[buttons]]] for every tab's groups together.
        If ToolbarTabs.Count > 0 Then
            Dim tbTab As String = ""
            Dim tbGroups As String = ""
            Dim tbGroupIds As String = ""

            For Each sTab As ISTab In ToolbarTabs
                If tbTab <> "" Then tbTab += ","
                tbTab += "[""" & sTab.Id & ""","
                tbTab += """" & sTab.Text & ""","
                ' The id list is reset for each tab, while tbGroups keeps growing across all tabs.
                tbGroupIds = ""
                For Each sGroup As ISGroup In sTab.Groups
                    If tbGroupIds <> "" Then tbGroupIds += ","
                    tbGroupIds = tbGroupIds & """" & sGroup.Id & """"
                    If tbGroups <> "" Then tbGroups += ","
                    tbGroups += "[""" & sGroup.Id & ""","
                    tbGroups += """" & sGroup.Text & ""","
                    ' Join puts the group's button names between quote-comma-quote, and the outer
                    ' quotes close the first and last names, so {"Bold","Italic"} becomes
                    ' ["Bold","Italic"].
                    tbGroups += "[""" & Join(sGroup.Buttons, """,""") & """]]"
                Next
                tbTab = tbTab & "[" & tbGroupIds & "]" & "]"
            Next
            tbGroups = "[" & tbGroups & "];"
            ctrlspace += "oEdit_" & Me.UniqueID & ".groups=" & tbGroups
            tbTab = "[" & tbTab & "];"
            ctrlspace += "oEdit_" & Me.UniqueID & ".tabs=" & tbTab
        End If

        If DropTopAdjustment <> 0 Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".dropTopAdjustment=" & DropTopAdjustment & ";"
        End If

        If DropLeftAdjustment <> 0 Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".dropLeftAdjustment=" & DropLeftAdjustment & ";"
        End If


        If DropTopAdjustment_moz <> 0 Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".dropTopAdjustment_moz=" & DropTopAdjustment_moz & ";"
        End If

        If DropLeftAdjustment_moz <> 0 Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".dropLeftAdjustment_moz=" & DropLeftAdjustment_moz & ";"
        End If

        If HeightAdjustment <> 0 Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".heightAdjustment=" & HeightAdjustment & ";"
        End If

        If styleSelectionHoverFg <> "" Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".styleSelectionHoverFg=""" & styleSelectionHoverFg & """;"
        End If

        If styleSelectionHoverBg <> "" Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".styleSelectionHoverBg=""" & styleSelectionHoverBg & """;"
        End If
        If InitialRefresh = True Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".initialRefresh=true;"
        End If
        If IsSecurityRestricted = True Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".IsSecurityRestricted=true;"
        End If

        If PublishingPath <> "" Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".publishingPath=""" & PublishingPath & """;"
        End If

        S = ""
        If ParagraphList.Length <> 0 Then
            ' Length counts every cell, so with two columns Length / 2 is the row count. Three
            ' rows give Length 6 and i runs 0 to 2. A row {"1","Normal"} is written as
            ' [1,"Normal"], with the first column unquoted.
            For i = 0 To ParagraphList.Length / 2 - 1
                S += ",[" & ParagraphList(i, 0) & ",""" & ParagraphList(i, 1) & """]"
            Next
            ctrlspace += "oEdit_" & Me.UniqueID & ".arrParagraph=[" & Mid(S, 2) & "];"
        End If


        S = ""
        If FontList.Length <> 0 Then
            For Each t In FontList
                S += ",""" & t & """"
            Next
            ctrlspace += "oEdit_" & Me.UniqueID & ".arrFontName=[" & Mid(S, 2) & "];"
        End If

        S = ""
        If SizeList.Length <> 0 Then
            For i = 0 To SizeList.Length / 2 - 1
                S += ",[" & SizeList(i, 0) & ",""" & SizeList(i, 1) & """]"
            Next
            ctrlspace += "oEdit_" & Me.UniqueID & ".arrFontSize=[" & Mid(S, 2) & "];"
        End If


        S = ""
        ' Each button is [name, action, tooltip, icon], followed by the width when non-zero. If it
        ' has dropdown items and no width, ", 0" is written first so the items stay the sixth
        ' element. A button with width 0 and one item gives ["b","act","tip","i.gif",
        ' 0,[["n","a","t"]]].
        If ToolbarCustomButtons.Count > 0 Then
            t2 = ""
            For Each sci As CustomButton In ToolbarCustomButtons
                t2 = ""
                For Each scs As CustomDropDownItem In sci.DropDownItems
                    t2 &= ",[""" & scs.Name & """,""" & scs.Action & """,""" & scs.Text & """]"
                Next
                S &= ",[""" & sci.Name & """,""" & sci.Action & """,""" & sci.ToolTips & """,""" & sci.Icon & """"
                If sci.IconWidth <> 0 Then S &= ", " & sci.IconWidth
                If t2 <> "" Then
                    If sci.IconWidth = 0 Then
                        S &= ", " & sci.IconWidth & ",[" & Mid(t2, 2) & "]"
                    Else
                        S &= ",[" & Mid(t2, 2) & "]"
                    End If
                End If
                S &= "]"
            Next
            ctrlspace += "oEdit_" & Me.UniqueID & ".arrCustomButtons=[" & Mid(S, 2) & "];"
        End If

        S = ""
        If CustomTags.Count > 0 Then
            For Each scs As Param In CustomTags
                S &= ",[""" & scs.Name & """,""" & scs.Value & """]"

            Next
            ctrlspace += "oEdit_" & Me.UniqueID & ".arrCustomTag=[" & Mid(S, 2) & "];"
        End If

        S = ""
        If CustomDialogs.Count > 0 Then
            For Each scs As Param In CustomDialogs
                S &= ",[""" & scs.Name & """,""" & scs.Value & """]"

            Next
            ctrlspace += "oEdit_" & Me.UniqueID & ".customDialog=[" & Mid(S, 2) & "];"
        End If

        S = ""
        If CustomColors.Length <> 0 Then
            For Each t In CustomColors
                S += ",""" & t & """"
            Next
            ctrlspace += "oEdit_" & Me.UniqueID & ".customColors=[" & Mid(S, 2) & "];"
        End If


        ' Any non-empty onSave forces the client save button on and attaches the handler.
        If onSave <> "" Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnSave=true;"
            ctrlspace += "oEdit_" & Me.UniqueID & ".onSave=new Function(""" & onSave & """);"
        End If

        If onFullScreen <> "" Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".onFullScreen=new Function(""" & onFullScreen & """);"
        End If

        If onNormalScreen <> "" Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".onNormalScreen=new Function(""" & onNormalScreen & """);"
        End If

        If btnParagraph = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnParagraph=false;"
        End If

        If btnFont = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnFontName=false;"
        End If

        If btnSize = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnFontSize=false;"
        End If

        If btnPreview = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnPreview=false;"
        End If

        If btnFullScreen = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnFullScreen=false;"
        End If

        If btnSearch = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnSearch=false;"
        End If

        If btnTextFormatting = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnTextFormatting=false;"
        End If

        If btnParagraphFormatting = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnParagraphFormatting=false;"
        End If

        If btnListFormatting = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnListFormatting=false;"
        End If

        If btnBoxFormatting = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnBoxFormatting=false;"
        End If

        If btnCssText = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnCssText=false;"
        End If

        If btnCut = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnCut=false;"
        End If

        If btnCopy = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnCopy=false;"
        End If

        If btnPaste = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnPaste=false;"
        End If

        If btnUndo = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnUndo=false;"
        End If

        If btnRedo = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnRedo=false;"
        End If

        If btnBold = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnBold=false;"
        End If

        If btnItalic = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnItalic=false;"
        End If

        If btnUnderline = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnUnderline=false;"
        End If

        If btnJustifyLeft = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnJustifyLeft=false;"
        End If

        If btnJustifyCenter = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnJustifyCenter=false;"
        End If

        If btnJustifyRight = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnJustifyRight=false;"
        End If

        If btnJustifyFull = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnJustifyFull=false;"
        End If

        If btnNumbering = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnNumbering=false;"
        End If

        If btnBullets = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnBullets=false;"
        End If

        If btnIndent = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnIndent=false;"
        End If

        If btnOutdent = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnOutdent=false;"
        End If

        If btnForeColor = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnForeColor=false;"
        End If

        If btnBackColor = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnBackColor=false;"
        End If


        If btnHyperlink = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnHyperlink=false;"
        End If

        If btnBookmark = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnBookmark=false;"
        End If

        If btnCharacters = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnCharacters=false;"
        End If

        If btnImage = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnImage=false;"
        End If

        If EnableFlickr = True Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".enableFlickr=true;"
        End If

        If btnTable = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnTable=false;"
        End If

        If btnGuidelines = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnGuidelines=false;"
        End If

        If btnAbsolute = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnAbsolute=false;"
        End If

        If btnPasteWord = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnPasteWord=false;"
        End If

        If btnLine = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnLine=false;"
        End If

        If btnForm = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnForm=false;"
        End If

        If btnRemoveFormat = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnRemoveFormat=false;"
        End If

        If btnYoutubeVideo = False Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnYoutubeVideo=false;"
        End If

        If btnAutoTable = True Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnAutoTable=true;"
        End If

        If btnStyles = True Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnStyles=true;"
        End If

        If btnPasteText = True Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnPasteText=true;"
        End If

        If btnStrikethrough = True Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnStrikethrough=true;"
        End If

        If btnSuperscript = True Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnSuperscript=true;"
        End If

        If btnSubscript = True Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnSubscript=true;"
        End If

        If btnLTR = True Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnLTR=true;"
        End If

        If btnRTL = True Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnRTL=true;"
        End If

        If btnFlash = True Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnFlash=true;"
        End If

        If btnMedia = True Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnMedia=true;"
        End If

        If btnClearAll = True Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnClearAll=true;"
        End If

        If btnSpellCheck = True Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnSpellCheck=true;"
        End If

        If btnPrint = True Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnPrint=true;"
        End If

        If btnHTMLSource = True Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnHTMLSource=true;"
        End If

        If btnHTMLFullSource = True Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".btnHTMLFullSource=true;"
        End If

        ' The seven dialog commands share one shape, modalDialogShow('page',width,height), and
        ' each is written only when its page is set.
        If AssetManager <> "" Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".cmdAssetManager=""modalDialogShow('" & AssetManager & "'," & AssetManagerWidth & "," & AssetManagerHeight & ")"";"
        End If

        If FileManager <> "" Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".cmdFileManager=""modalDialogShow('" & FileManager & "'," & FileManagerWidth & "," & FileManagerHeight & ")"";"
        End If

        If FileBrowser <> "" Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".fileBrowser=""" & FileBrowser & """;"
        End If

        If FlickrUSer <> "" Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".flickrUser=""" & FlickrUSer & """;"
        End If

        If ImageManager <> "" Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".cmdImageManager=""modalDialogShow('" & ImageManager & "'," & ImageManagerWidth & "," & ImageManagerHeight & ")"";"
        End If

        If FlashManager <> "" Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".cmdFlashManager=""modalDialogShow('" & FlashManager & "'," & FlashManagerWidth & "," & FlashManagerHeight & ")"";"
        End If

        If MediaManager <> "" Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".cmdMediaManager=""modalDialogShow('" & MediaManager & "'," & MediaManagerWidth & "," & MediaManagerHeight & ")"";"
        End If

        If InternalLink <> "" Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".cmdInternalLink=""modalDialogShow('" & InternalLink & "'," & InternalLinkWidth & "," & InternalLinkHeight & ")"";"
        End If

        If InternalImage <> "" Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".cmdInternalImage=""modalDialogShow('" & InternalImage & "'," & InternalImageWidth & "," & InternalImageHeight & ")"";"
        End If

        If ContentBlock <> "" Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".cmdContentBlock=""modalDialogShow('" & ContentBlock & "'," & ContentBlockWidth & "," & ContentBlockHeight & ")"";"
        End If

        If CustomObject <> "" Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".cmdCustomObject=""modalDialogShow('" & CustomObject & "'," & CustomObjectWidth & "," & CustomObjectHeight & ")"";"
        End If

        If UseCSSBuilder Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".addonCSSBuilder(true);"
        End If

        ' Set just before REPLACE, so the handler is in place when the editor is built.
        If onRender <> "" Then
            ctrlspace += "oEdit_" & Me.UniqueID & ".onRender=" & onRender & ";"
        End If

        ' Must come after every setting, because REPLACE swaps the textarea for the live editor
        ' using the configuration as it stands at that moment.
        ctrlspace += "oEdit_" & Me.UniqueID & ".REPLACE(""" & Me.UniqueID & """,""div" & Me.UniqueID & """);"

        ctrlspace += vbCrLf & "//]]>" & vbCrLf
        ctrlspace += "</script>" & vbCrLf

        Return ctrlspace
    End Function

    ''' <summary>
    ''' IE-only quick editor: a hidden textarea carries Text, an editable iframe shows it, and an
    ''' inline script loads the textarea's HTML into the iframe, registers the editor globally and
    ''' fits its height. The name "edt" &amp; UniqueID links the script object, the iframe and the
    ''' checkbox.
    ''' </summary>
    Private Function RenderIEQuickEditor() As String
        Dim sName As String = ""
        Dim ctrlspace As String
        Dim sCss As String
        Dim sCssText As String

        sName = "edt" & Me.UniqueID
        ctrlspace = "<table id=""idArea" & sName & """ border=""0"" cellpadding=""0"" cellspacing=""0"" style=""width:" & Width.ToString & ";height:" & Height.ToString & ";""><tr><td height=""100%"" width=""100%"">"
        ' Hidden, but still posted under UniqueID, so the submit function's copy into it is what
        ' reaches LoadPostData. The escaping matches the advanced editor.
        ctrlspace += "<textarea style='display:none' name=""" & Me.UniqueID & """ id=""" & Me.UniqueID & """>" & IIf(EncodeIO, Text.Replace("<", "&lt;"), HttpUtility.HtmlEncode(Text).Trim()) & "</textarea>"

        ctrlspace += "<table border=""0"" cellpadding=""0"" cellspacing=""0"" width=""100%"" height=""100%"" style=""border:#cccccc 1px solid"">" & _
                "<tr><td width=""100%"" height=""100%"">" & _
                "<iframe frameborder=""no"" style=""width:100%;height:100%;"" name=""idContent" & sName & """ id=""idContent" & sName & """ contentEditable=""true""></iframe>" & _
                "</td></tr>" & _
                "</table>"


        ctrlspace &= "<table cellpadding=""1"" cellspacing=""0"" align=""left""><tr><td>"
        ' The checkbox calls the editor object named by sName, which the script below creates as a
        ' global variable.
        ctrlspace += "<input type=""checkbox"" name=""chkViewSource" & sName & """ id=""chkViewSource" & sName & """ onclick=""" & _
            sName & ".toggleViewSource(this)"" />"
        ctrlspace += "</td><td><label style='font-size:x-small' for=""chkViewSource" & sName & """>HTML Source</label></td></tr></table>"

        ctrlspace += "<script language=""JavaScript"">" & vbCrLf
        ctrlspace += "//<![CDATA[" & vbCrLf
        ' The browser decodes the textarea's entities, so value returns the original HTML and not
        ' the encoded form written by the server.
        ctrlspace += "  var sPreloadHTML = document.getElementById(""" & Me.UniqueID & """).value;"

        sCss = ""
        If Css <> "" Then
            sCss = "<link href='" & Css & "' rel='stylesheet' type='text/css'>"
        End If
        sCssText = ""
        If CssText <> "" Then
            sCssText = "<style>" & CssText & "</style>"
        End If

        ' Backslashes are doubled before quotes are escaped, so the backslashes added for quotes
        ' are not doubled again. CssText p{font-family:"Arial"} becomes p{font-family:\"Arial\"}
        ' inside the JavaScript string. The loaded HTML is concatenated at run time and needs no
        ' escaping.
        ctrlspace += "  sPreloadHTML=""" & (DocType & "<html><head>" & sCss & sCssText).Replace("\", "\\").Replace("""", "\""") & "</head><body contentEditable=true>"" + sPreloadHTML + ""</body></html>"";"
        ctrlspace += "  var edtFrame = document.getElementById('idContent" & sName & "').contentWindow;"
        ' Opening with "replace" and writing a whole document replaces the iframe's blank page, so
        ' the doctype, style sheets and content apply from the first paint.
        ctrlspace += "  var oDoc=edtFrame.document.open(""text/html"",""replace"");"
        ctrlspace += "  oDoc.write(sPreloadHTML);"
        ctrlspace += "  oDoc.close();"

        ' Making the body editable after the write, and turning on the positioning,
        ' multiple-selection and live-resize commands, only takes effect once the document exists,
        ' so these lines follow oDoc.close().
        ctrlspace += "  edtFrame.document.body.contentEditable=true;"
        ctrlspace += "  edtFrame.document.execCommand(""2D-Position"", true, true);" '//positionable element
        ctrlspace += "  edtFrame.document.execCommand(""MultipleSelection"", true, true);"
        ctrlspace += "  edtFrame.document.execCommand(""LiveResize"", true, true);"

        ' Each mouse or key release marks this editor as the current one and stores its selection,
        ' so toolbar commands act on the editor the user last touched when several are on the
        ' page.
        ctrlspace += "  edtFrame.document.body.onmouseup=function() {oUtil.obj=" & sName & ";oUtil.obj.bookmarkSelection(); oUtil.oEditor = eval(""idContent" & sName & """); } ;"
        ctrlspace += "  edtFrame.document.body.onkeyup=function() {oUtil.obj=" & sName & ";oUtil.obj.bookmarkSelection(); oUtil.oEditor = eval(""idContent" & sName & """); } ;"

        ctrlspace += "  oUtil.arrEditor.push(""" & sName & """);"
        ' Points the shared current-editor reference at the first registered editor's iframe, so
        ' with several quick editors the first one is current until the user clicks another.
        ctrlspace += "  oUtil.oEditor=eval(""idContent"" + oUtil.arrEditor[0]);"
        ctrlspace += "  var " & sName & " = new InnovaEditor(""" & sName & """);"
        ctrlspace += sName & "  .init();"
        ctrlspace += "  oUtil.obj=" & sName & ";"

        ' heightAdjustment, if any, is set before adjustHeight() runs, so the initial fit already
        ' includes it.
        ctrlspace += sName & ".height=""" & Height.ToString & """;"
        If QuickHeightAdjustment <> 0 Then
            ctrlspace += sName & ".heightAdjustment=""" & QuickHeightAdjustment.ToString & """;"
        End If

        ctrlspace += sName & ".adjustHeight();"

        ' Every mode except HTMLBody asks the client to clean deprecated markup right after
        ' loading.
        If EditMode <> EditorModeEnum.HTMLBody Then
            ctrlspace += sName & ".cleanDeprecated();"
        End If

        If EncodeIO = True Then
            ctrlspace += sName & ".encodeIO=true;"
        End If

        ctrlspace += vbCrLf & "//]]>" & vbCrLf
        ctrlspace += "</script>" & vbCrLf

        ctrlspace += "</td></tr></table>"

        Return ctrlspace

    End Function

    ''' <summary>
    ''' Non-IE quick editor with the same textarea, iframe and checkbox layout as the IE version.
    ''' Size is set by table attributes, editing state comes from the editor's init, and a window
    ''' load hook is chained once per page.
    ''' </summary>
    Private Function RenderMozQuickEditor() As String
        Dim sName As String = ""
        Dim ctrlspace As String
        Dim sCss As String
        Dim sCssText As String

        sName = "edt" & Me.UniqueID
        ctrlspace = "<table border=""0"" cellpadding=""0"" cellspacing=""0"" width=""" & Width.ToString & """ height=""" & Height.ToString & """ >" & _
        "<tr><td height=""100%"" width=""100%"">"
        ctrlspace += "<textarea style='display:none' name=""" & Me.UniqueID & """ id=""" & Me.UniqueID & """>" & IIf(EncodeIO, Text.Replace("<", "&lt;"), HttpUtility.HtmlEncode(Text).Trim()) & "</textarea>"

        ctrlspace += "<table border=""0"" cellpadding=""0"" cellspacing=""0""  width=""100%"" height=""100%"">"
        ctrlspace += "<tr><td width=""100%"" height=""100%"">" & _
            "<iframe frameborder=""no"" style=""border:#cccccc 1px solid;width:100%;height:100%;"" name=""idContent" & sName & """ id=""idContent" & sName & """ ></iframe>" & _
            "</td></tr>"

        ctrlspace += "<tr><td>"
        ctrlspace += "  <table cellpadding=""1"" cellspacing=""0"" align=""left""><tr><td>"
        ctrlspace += "  <input type=""checkbox"" name=""chkViewSource" & sName & """ id=""chkViewSource" & sName & """ onclick=""" & sName & ".toggleViewSource(this)"" />"
        ctrlspace += "  </td><td><label style='font-size:x-small' for=""chkViewSource" & sName & """>HTML Source</label></td></tr></table>"
        ctrlspace += "</td></tr>"

        ctrlspace += "</table>"

        ctrlspace += "<script language=""JavaScript"">" & vbCrLf
        ctrlspace += "//<![CDATA[" & vbCrLf
        ctrlspace += "  var sPreloadHTML = document.getElementById(""" & Me.UniqueID & """).value;"

        sCss = ""
        If Css <> "" Then
            sCss = "<link href='" & Css & "' rel='stylesheet' type='text/css'>"
        End If
        sCssText = ""
        If CssText <> "" Then
            sCssText = "<style>" & CssText & "</style>"
        End If

        ctrlspace += "  sPreloadHTML=""" & (DocType & "<html><head>" & sCss & sCssText).Replace("\", "\\").Replace("""", "\""") & "</head><body>"" + sPreloadHTML + ""</body></html>"";"

        ctrlspace += "  var editDoc = document.getElementById('idContent" & sName & "').contentWindow; "
        ctrlspace += "  editDoc.document.open(""text/html"",""replace"");"
        ctrlspace += "  editDoc.document.write(sPreloadHTML);"
        ctrlspace += "  editDoc.document.close();"

        ' Registered in the capture phase on the iframe's document, so a click anywhere in it
        ' makes this editor current before other handlers run.
        ctrlspace += "  editDoc.document.addEventListener(""mouseup"", new Function(""oUtil.oEditor=document.getElementById('idContent" & sName & "').contentWindow; oUtil.obj=" & sName & """), true);"
        ctrlspace += "  oUtil.arrEditor.push(""" & sName & """);"
        ctrlspace += "  oUtil.oEditor=document.getElementById(""idContent""+oUtil.arrEditor[0]).contentWindow;"
        ctrlspace += "  var " & sName & " = new InnovaEditor(""" & sName & """);"
        ctrlspace += sName & ".init();"
        ctrlspace += "  oUtil.obj=" & sName & ";"

        If EncodeIO = True Then
            ctrlspace += sName & ".encodeIO=true;"
        End If
        ' onloadOverrided and onload_new are globals this script expects from the quick-editor
        ' include. The flag keeps several editors from adding the load listener more than once,
        ' and any earlier window.onload is kept in onload_original.
        ctrlspace += "  if (!onloadOverrided) { " & vbCrLf
        ctrlspace += "  if(window.onload)onload_original=window.onload; " & vbCrLf
        ctrlspace += "  window.addEventListener(""load"", new Function(""onload_new()""), true); " & vbCrLf
        ctrlspace += "  onloadOverrided = true; "
        ctrlspace += "  } " & vbCrLf

        ctrlspace += vbCrLf & "//]]>" & vbCrLf
        ctrlspace += "</script>" & vbCrLf

        ctrlspace += "</td></tr></table>"

        Return ctrlspace

    End Function

#Region "IPostBackDataHandler"
    ''' <summary>
    ''' ASP.NET calls this because the textarea is named with UniqueID, so the posted form has a key
    ''' matching this control. The key passed in is that same name.
    ''' </summary>
    Public Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As System.Collections.Specialized.NameValueCollection) As Boolean Implements System.Web.UI.IPostBackDataHandler.LoadPostData

        Dim _PresetText As String = Me.Text
        Dim _PostValue As String = postCollection.Item(postDataKey)

        ' On any difference the posted HTML replaces Text and True is returned, which asks the
        ' page to call RaisePostDataChangedEvent later and so raise TextChanged. An identical post
        ' returns False and raises nothing.
        If _PresetText Is Nothing Or Not _PostValue.Equals(_PresetText) Then
            Me.Text = _PostValue
            Return True
        Else
            Return False
        End If
    End Function
    Public Sub RaisePostDataChangedEvent() Implements System.Web.UI.IPostBackDataHandler.RaisePostDataChangedEvent
        OnTextChanged(EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Overridable so a subclass can act on the change before or instead of raising the public
    ''' event.
    ''' </summary>
    Protected Overridable Sub OnTextChanged(ByVal e As EventArgs)
        RaiseEvent TextChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Walks up the parents until it reaches the Page. The type is matched by its full name, so no
    ''' compile-time reference to the UpdatePanel type is needed, but only that exact type is found
    ''' and subclasses are not.
    ''' </summary>
    Private Function IsInUpdatePanel() As Boolean
        Dim ctrlParent As System.Web.UI.Control
        Dim ret As Boolean = False
        ctrlParent = Me.Parent
        ' The walk stops at the Page, so only containers between this control and the page are
        ' checked. The first update panel found ends the search.
        While ctrlParent IsNot Me.Page
            If ctrlParent.GetType.ToString = "System.Web.UI.UpdatePanel" Then
                ret = True
                Exit While
            End If
            ctrlParent = ctrlParent.Parent
        End While
        Return ret
    End Function


#End Region

#Region "Data Binding"
    ''' <summary>
    ''' Names the property read from each data item; empty means binding leaves Text unchanged.
    ''' </summary>
    Private sDataTextField As String = ""
    <Bindable(True), Category("Data"), DefaultValue("")> _
    Public Property DataTextField() As String
        Get
            Return sDataTextField
        End Get

        Set(ByVal Value As String)
            ' After initialisation a change marks the control as needing to bind again, so the new
            ' field is applied on the next data-binding pass.
            If Me.Initialized Then
                OnDataPropertyChanged()
            End If

            sDataTextField = Value
        End Set

    End Property

    ''' <summary>
    ''' Fetches data asynchronously from the control's data source view and hands it to
    ''' RetrieveDataCallbackHandler, then marks the control as bound and raises DataBound. Designer
    ''' mode skips all of this.
    ''' </summary>
    Protected Overrides Sub PerformSelect()
        If Me.DesignMode Then
            Return
        End If

        ' With a plain DataSource, DataBinding is raised here before the select. With a
        ' DataSourceID it is raised in the callback instead, so that handlers run only once data
        ' is available.
        If Not Me.IsBoundUsingDataSourceID Then
            Me.OnDataBinding(EventArgs.Empty)
        End If

        Dim sources As DataSourceSelectArguments = Me.CreateDataSourceSelectArguments
        Dim view As DataSourceView = Me.GetData

        view.Select(sources, AddressOf Me.RetrieveDataCallbackHandler)

        ' Clearing RequiresDataBinding and marking the control bound keeps the framework from
        ' binding again on later requests until a data property changes.
        Me.RequiresDataBinding = False
        Me.MarkAsDataBound()
        Me.OnDataBound(EventArgs.Empty)
    End Sub

    Private Sub RetrieveDataCallbackHandler(ByVal data As IEnumerable)
        If Me.IsBoundUsingDataSourceID Then
            Me.OnDataBinding(EventArgs.Empty)
        End If
        PerformDataBinding(data)
    End Sub

    Protected Overrides Sub PerformDataBinding(ByVal data As System.Collections.IEnumerable)
        MyBase.PerformDataBinding(data)
        If (Not data Is Nothing) Then
            If DataTextField <> "" Then
                ' Each item overwrites Text, so with several rows the last row's value is the one
                ' kept; an empty source leaves Text unchanged.
                For Each dataItem As Object In data
                    Text = DataBinder.GetPropertyValue(dataItem, DataTextField, Nothing)
                Next
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' These are the sizes a new editor actually starts with. The DefaultValue attributes on Width
    ''' and Height name the same sizes, so the designer leaves only other values out of the markup.
    ''' </summary>
    Public Sub New()
        MyBase.Width = New Unit("700px")
        MyBase.Height = New Unit("300px")
    End Sub

End Class
