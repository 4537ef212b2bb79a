/* Stand-in for the client-side editor scripts that WYSIWYGEditor loads and that can't be had here:
 * innovaeditor.js (advanced editor) and, through links to this file, quick/ie/xhtmleditor.js and
 * quick/moz/xhtmleditor.js (quick editor). Not the real editor: it holds only the members that the
 * control's script calls. Each editor is an iframe "idContent" + its variable name whose body is
 * editable; the getters return that body, so the control's submit hook posts the edited HTML. */

// Shared by every editor on the page, whichever of the files loaded first.
var oUtil = window.oUtil || { arrEditor: [], obj: null, oEditor: null };
var onloadOverrided = window.onloadOverrided || false;
var onload_original = window.onload_original || null;

function InnovaEditor(oName) {
    this.oName = oName;
    this.width = "100%";
    this.height = "300px";
    this.viewSource = false;
}

InnovaEditor.prototype.frameDocument = function () {
    return document.getElementById("idContent" + this.oName).contentWindow.document;
};

// Advanced editor: hides the textarea and puts an editable area holding its HTML into the placeholder.
InnovaEditor.prototype.REPLACE = function (idTextArea, idPlaceholder) {
    var textArea = document.getElementById(idTextArea);
    textArea.style.display = "none";
    var frame = document.createElement("iframe");
    frame.id = "idContent" + this.oName;
    frame.style.width = this.width;
    frame.style.height = this.height;
    document.getElementById(idPlaceholder).appendChild(frame);
    var doc = this.frameDocument();
    doc.open("text/html", "replace");
    doc.write("<html><head></head><body>" + textArea.value + "</body></html>");
    doc.close();
    this.init();
    oUtil.arrEditor.push(this.oName);
};

InnovaEditor.prototype.init = function () {
    this.frameDocument().designMode = "on";
};

InnovaEditor.prototype.adjustHeight = function () {
    var frame = document.getElementById("idContent" + this.oName);
    frame.style.height = (parseInt(this.height, 10) + (parseInt(this.heightAdjustment, 10) || 0)) + "px";
};

// Unwraps the presentational elements that HTML no longer has, keeping their content.
InnovaEditor.prototype.cleanDeprecated = function () {
    var old = this.frameDocument().body.querySelectorAll("font, center, strike, big, tt");
    for (var i = 0; i < old.length; i++) {
        while (old[i].firstChild) old[i].parentNode.insertBefore(old[i].firstChild, old[i]);
        old[i].parentNode.removeChild(old[i]);
    }
};

// Shows the markup as text while the box is checked, and the rendered markup again after.
InnovaEditor.prototype.toggleViewSource = function (chk) {
    var body = this.frameDocument().body;
    if (chk.checked && !this.viewSource) body.textContent = body.innerHTML;
    if (!chk.checked && this.viewSource) body.innerHTML = body.textContent;
    this.viewSource = chk.checked;
};

InnovaEditor.prototype.bookmarkSelection = function () {
    var sel = this.frameDocument().defaultView.getSelection();
    this.bookmark = sel.rangeCount > 0 ? sel.getRangeAt(0) : null;
};

InnovaEditor.prototype.getHTMLBody = function () {
    var body = this.frameDocument().body;
    return this.viewSource ? body.textContent : body.innerHTML;
};

InnovaEditor.prototype.getHTML = function () {
    var doc = this.frameDocument();
    return this.viewSource ? doc.body.textContent : doc.documentElement.outerHTML;
};

// The X variants serialize as XML: empty elements close themselves, as in <br />.
function xhtmlOf(node) {
    var s = "";
    for (var c = node.firstChild; c; c = c.nextSibling) s += new XMLSerializer().serializeToString(c);
    return s.replace(/ xmlns="http:\/\/www\.w3\.org\/1999\/xhtml"/g, "");
}

InnovaEditor.prototype.getXHTMLBody = function () {
    var body = this.frameDocument().body;
    return this.viewSource ? body.textContent : xhtmlOf(body);
};

InnovaEditor.prototype.getXHTML = function () {
    var doc = this.frameDocument();
    return this.viewSource ? doc.body.textContent : "<html>" + xhtmlOf(doc.documentElement) + "</html>";
};

// Quick editor in browsers other than IE: once the page has loaded, makes every editor's area
// editable again. The page's own onload (kept in onload_original) still runs as the browser's.
function onload_new() {
    for (var i = 0; i < oUtil.arrEditor.length; i++) eval(oUtil.arrEditor[i]).init();
}
