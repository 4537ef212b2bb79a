Imports System.Collections.Specialized
Imports System.Net
Imports System.Text.RegularExpressions

''' <summary>
''' The control in its host: pages of the example and of tests/site, served by the site that
''' test.sh starts (BRAVOFEN_URL); the test site's pages are under /t/.
''' </summary>
Public Class PageTests
    ''' <summary>
    ''' The site's base URL comes from BRAVOFEN_URL, falling back to a local port.
    ''' </summary>
    Private Shared ReadOnly Site As String = If(Environment.GetEnvironmentVariable("BRAVOFEN_URL"), "http://127.0.0.1:18080")
    ''' <summary>
    ''' An old Internet Explorer user agent, so pages that tell browsers apart render their IE
    ''' variant.
    ''' </summary>
    Private Const MSIE As String = "Mozilla/4.0 (compatible; MSIE 8.0; Windows NT 6.1)"

    ''' <summary>
    ''' GETs the path, or POSTs the form fields when a form is given, decoding the response as UTF-8
    ''' in both cases.
    ''' </summary>
    Private Shared Function Fetch(ByVal path As String, Optional ByVal agent As String = "Mozilla/5.0 Firefox/115.0", Optional ByVal form As NameValueCollection = Nothing) As String
        Using web As New WebClient()
            web.Encoding = Text.Encoding.UTF8
            web.Headers(HttpRequestHeader.UserAgent) = agent
            If form Is Nothing Then Return web.DownloadString(Site & path)
            Return web.Encoding.GetString(web.UploadValues(Site & path, form))
        End Using
    End Function

    ''' <summary>
    ''' Returns the text from the first occurrence of first up to, but not including, the next last
    ''' after it; for "&lt;head&gt;x&lt;/head&gt;" with "&lt;head&gt;" and "&lt;/head&gt;" it gives
    ''' "&lt;head&gt;x". If first is missing, Substring gets -1 and throws.
    ''' </summary>
    Private Shared Function Between(ByVal page As String, ByVal first As String, ByVal last As String) As String
        Dim start As Integer = page.IndexOf(first)
        Return page.Substring(start, page.IndexOf(last, start) - start)
    End Function

    <Fact>
    Public Sub AdvancedEditorRendersItsSettingsAndIncludes()
        Dim page As String = Fetch("/t/Advanced.aspx")
        ' The editor's text is HTML-encoded inside the textarea.
        Assert.Contains("<textarea name=""Editor1"" id=""Editor1"">a &lt; b &amp; c</textarea>", page)
        Assert.Contains("var oEdit_Editor1 = new InnovaEditor(""oEdit_Editor1"");", page)
        ' Groups and tabs are written as nested script arrays: each group as id, caption and its
        ' buttons, each tab as id, caption and its group ids.
        Assert.Contains(".groups=[[""grpEdit"",""Edit"",[""Bold"",""Italic""]]];oEdit_Editor1.tabs=[[""tabHome"",""Home"",[""grpEdit""]]];", page)
        Assert.Contains(".arrCustomButtons=[[""Snippets"",""act()"",""Tip"",""s.gif"", 0,[[""Sign"",""sign()"",""Signature""]]]];", page)
        Assert.Contains(".arrStyle=[["".note"",false,""Note"",""color:red""],["".plain"",true,""Plain"",""""]];", page)
        Assert.Contains(".arrCustomTag=[[""Name"",""{%name%}""]];", page)
        Assert.Contains(".customDialog=[[""Gallery"",""gallery.aspx""]];", page)
        Assert.Contains(".btnBold=false;", page)
        Assert.Contains(".btnYoutubeVideo=false;", page)
        ' No "=true;" appears anywhere on the page.
        Assert.DoesNotContain("=true;", page)
        ' The editor's script line ends with the REPLACE call, after all the settings above it.
        Assert.EndsWith("oEdit_Editor1.REPLACE(""Editor1"",""divEditor1"");", Between(page, "var oEdit_", vbCrLf))
        Assert.Contains("onsubmit=""javascript:return window.WebForm_OnSubmit();""", page)
        Assert.Contains("wysiwyg_editing_finished();", page)
        Assert.Contains("src=""scripts/innovaeditor.js""", Between(page, "<head>", "</head>"))

        ' Without a server-side head the same includes go into the form as a script block.
        page = Fetch("/t/NoHead.aspx")
        ' The includes land in head when the page has a server-side head, and in the form
        ' otherwise.
        Assert.DoesNotContain("innovaeditor.js", Between(page, "<head>", "</head>"))
        Assert.Contains("src=""scripts/innovaeditor.js""", Between(page, "<form", "</form>"))
    End Sub

    <Fact>
    Public Sub QuickEditorRendersTheVariantOfTheBrowser()
        ' The same page is fetched as IE and as another browser; each gets its own script folder,
        ' and only the IE one has the idArea table.
        Dim ie As String = Fetch("/t/Quick.aspx", MSIE)
        Assert.Contains("src=""scripts/quick/ie/xhtmleditor.js""", ie)
        Assert.Contains("<table id=""idAreaedtEditor1""", ie)
        Assert.Contains("edtEditor1.cleanDeprecated();", ie)
        Dim other As String = Fetch("/t/Quick.aspx")
        Assert.Contains("src=""scripts/quick/moz/xhtmleditor.js""", other)
        Assert.Contains("if (!onloadOverrided)", other)
        Assert.DoesNotContain("idArea", other)
        For Each page As String In {ie, other}
            Assert.Contains("<textarea style='display:none' name=""Editor1"" id=""Editor1"">&lt;b&gt;q&lt;/b&gt;</textarea>", page)
            Assert.Contains("function _editing_finished()", page)
            ' The doctype's quotes are escaped in the script string.
            Assert.Contains("sPreloadHTML=""<!DOCTYPE HTML PUBLIC \""-//W3C//DTD HTML 4.01//EN\""><html><head></head><body", page)
            ' Line endings are made uniform first, so the check holds whichever ending the page
            ' uses.
            Assert.Contains("_editing_finished();" & vbLf & "return true;", page.Replace(vbCrLf, vbLf))
        Next
    End Sub

    ''' <summary>
    ''' Copies ASP.NET's hidden fields from the page into a new form, sets the editor's field and
    ''' posts it back; the pattern expects the attributes in type, name, id, value order.
    ''' </summary>
    Private Shared Function PostBack(ByVal path As String, ByVal page As String, ByVal editor As String, ByVal text As String) As String
        Dim form As New NameValueCollection()
        For Each m As Match In Regex.Matches(page, "<input type=""hidden"" name=""(__\w+)"" id=""\w+"" value=""([^""]*)""")
            form(m.Groups(1).Value) = m.Groups(2).Value
        Next
        form(editor) = text
        Return Fetch(path, form:=form)
    End Function

    <Fact>
    Public Sub PostedChangeSetsTextAndRaisesTextChanged()
        ' The page must be served as UTF-8, as Fetch decodes it that way.
        Using response As WebResponse = WebRequest.Create(Site & "/Default.aspx").GetResponse()
            Assert.Contains("charset=utf-8", response.ContentType)
        End Using
        ' The posted text reaches the label HTML-encoded, as the page's TextChanged handler writes
        ' it, and the editor renders the new text encoded too.
        Dim page As String = PostBack("/Default.aspx", Fetch("/Default.aspx"), "Advanced", "<p>changed & saved</p>")
        Assert.Contains("<span id=""Result"">&lt;p&gt;changed &amp; saved&lt;/p&gt;</span>", page)
        Assert.Contains("id=""Advanced"">&lt;p&gt;changed &amp; saved&lt;/p&gt;</textarea>", page)

        ' Posting the same text again raises nothing.
        page = PostBack("/Default.aspx", page, "Advanced", "<p>changed & saved</p>")
        Assert.Contains("<span id=""Result""></span>", page)
    End Sub

    <Fact>
    Public Sub BoundQuickEditorKeepsThePostedText()
        Dim page As String = PostBack("/Quick.aspx", Fetch("/Quick.aspx"), "Quick", "<p>edited</p>")
        Assert.Contains("id=""Quick"">&lt;p&gt;edited&lt;/p&gt;</textarea>", page)
    End Sub

    <Fact>
    Public Sub DataTextFieldTakesTheLastRow()
        Dim page As String = Fetch("/t/Bound.aspx")
        ' A bound editor shows the text of the last data row, while one without a binding keeps
        ' its own text.
        Assert.Contains("<textarea name=""Bound"" id=""Bound"">last</textarea>", page)
        Assert.Contains("<textarea name=""Kept"" id=""Kept"">kept</textarea>", page)
    End Sub

    <Fact>
    Public Sub UpdatePanelHooksTheEventOfItsOption()
        Dim page As String = Fetch("/t/Panel0.aspx")
        ' Each UpdatePanel option hooks a different client event, and a page without the panel
        ' gets no handler at all.
        Assert.Contains("Sys.WebForms.PageRequestManager.getInstance().add_pageLoaded(WYSIWYGEndRequestHandler);", page)
        Assert.DoesNotContain("add_endRequest", page)
        page = Fetch("/t/Panel1.aspx")
        Assert.Contains("Sys.WebForms.PageRequestManager.getInstance().add_endRequest(WYSIWYGEndRequestHandler);", page)
        Assert.DoesNotContain("add_pageLoaded", page)
        page = Fetch("/t/Advanced.aspx")
        Assert.DoesNotContain("WYSIWYGEndRequestHandler", page)
    End Sub
End Class
