// CMSPro page-wide client script (included by the Header user control).
//
// Rollover popup for values cut short in lists and detail views. The controls render such a
// value as
//   <a OnClick='gPersist=true;' OnMouseOut='detailRolloverPopupClose();'
//      OnMouseOver='SaveMousePosition(event); delayRolloverPopup("PageMethods.GetRecordFieldValue(
//        \"CMSPro.Business.XTable, App_Code\", \"<id>\", \"<column>\", \"<title>\", false, 200, 300,
//        true, PopupDisplayWindowCallBackWith20);", 500);'>first 100 characters...</a>
// The page method answers [title, value (HTML-encoded), persist, width, height, scrollBar, extra],
// and PopupDisplayWindowCallBackWith20 shows it in a small box 20 pixels from the mouse.

// True once the user clicked the link: the popup then stays open after the mouse leaves.
var gPersist = false;

var gMouseX = 0;
var gMouseY = 0;
var gRolloverTimer = null;
var gRolloverActive = false;
var gRolloverPopup = null;

// Remembers where the mouse is (page coordinates), to place the popup next to it.
function SaveMousePosition(e) {
    e = e || window.event;
    if (!e) return;
    if (typeof e.pageX === "number") {
        gMouseX = e.pageX;
        gMouseY = e.pageY;
    } else {
        var doc = document.documentElement, body = document.body;
        gMouseX = e.clientX + (doc.scrollLeft || body.scrollLeft || 0);
        gMouseY = e.clientY + (doc.scrollTop || body.scrollTop || 0);
    }
}

// Runs code (a script string) after delay milliseconds unless the mouse leaves first.
function delayRolloverPopup(code, delay) {
    if (gRolloverTimer) {
        window.clearTimeout(gRolloverTimer);
        gRolloverTimer = null;
    }
    // A new rollover replaces the popup, also one that was kept open by a click.
    gPersist = false;
    hideRolloverPopup();
    gRolloverActive = true;
    gRolloverTimer = window.setTimeout(function () {
        gRolloverTimer = null;
        if (gRolloverActive) {
            (new Function(code))();
        }
    }, delay);
}

// The mouse left the link: cancel a pending popup, and close the shown one unless it was clicked.
function detailRolloverPopupClose() {
    if (gRolloverTimer) {
        window.clearTimeout(gRolloverTimer);
        gRolloverTimer = null;
    }
    if (!gPersist) {
        gRolloverActive = false;
        hideRolloverPopup();
    }
}

// Callback of PageMethods.GetRecordFieldValue / GetImage: shows the value 20 pixels right of and
// below the mouse. result = [title, value, persist, width, height, scrollBar, extra].
function PopupDisplayWindowCallBackWith20(result) {
    if (!result || (!gRolloverActive && !gPersist)) return;
    var title = result[0], value = result[1], persist = result[2];
    var width = parseInt(result[3], 10) || 300;
    var height = parseInt(result[4], 10) || 200;
    var scrollBar = result[5];
    if (persist) gPersist = true;

    var popup = getRolloverPopup();
    var body = popup.valueBox;
    popup.titleBox.textContent = title == null ? "" : String(title);
    body.innerHTML = value == null ? "" : String(value);
    popup.style.width = width + "px";
    body.style.maxHeight = height + "px";
    body.style.overflow = scrollBar ? "auto" : "hidden";

    var left = gMouseX + 20, top = gMouseY + 20;
    var doc = document.documentElement;
    var viewRight = (window.pageXOffset || doc.scrollLeft || 0) + (doc.clientWidth || window.innerWidth || 0);
    if (viewRight > 0 && left + width + 10 > viewRight) left = Math.max(0, viewRight - width - 10);
    popup.style.left = left + "px";
    popup.style.top = top + "px";
    popup.style.display = "block";
}

function hideRolloverPopup() {
    if (gRolloverPopup) gRolloverPopup.style.display = "none";
}

// The popup box: a title bar with a close button, and the value below it. Made once per page.
function getRolloverPopup() {
    if (gRolloverPopup) return gRolloverPopup;
    var popup = document.createElement("div");
    popup.id = "detailRolloverPopup";
    popup.style.cssText = "position:absolute;display:none;z-index:1000;background:#ffffe8;" +
        "border:1px solid #888;box-shadow:2px 2px 6px rgba(0,0,0,.3);font-size:small;";
    var titleBar = document.createElement("div");
    titleBar.style.cssText = "background:#dde;padding:2px 4px;font-weight:bold;";
    var titleText = document.createElement("span");
    var close = document.createElement("a");
    close.href = "#";
    close.title = "Close";
    close.innerHTML = "&times;";
    close.style.cssText = "float:right;text-decoration:none;color:#333;margin-left:8px;";
    close.onclick = function () {
        gPersist = false;
        gRolloverActive = false;
        hideRolloverPopup();
        return false;
    };
    titleBar.appendChild(close);
    titleBar.appendChild(titleText);
    var body = document.createElement("div");
    body.style.cssText = "padding:4px;word-wrap:break-word;";
    popup.appendChild(titleBar);
    popup.appendChild(body);
    popup.titleBox = titleText;
    popup.valueBox = body;
    document.body.appendChild(popup);
    gRolloverPopup = popup;
    return popup;
}

// Completions for a search box (textBoxId, the ClientID of an asp:TextBox): an HTML datalist
// bound to the box, filled as the user types from PageMethods[methodName](prefixText, count),
// a Shared WebMethod of the page returning a String() (e.g. the table control's
// GetAutoCompletionList_<X>SearchArea). The page needs a ScriptManager with EnablePageMethods.
function CMSProAutoComplete(textBoxId, methodName, count) {
    var box = document.getElementById(textBoxId);
    if (!box || typeof PageMethods === "undefined" || !PageMethods[methodName]) return;
    var list = document.createElement("datalist");
    list.id = textBoxId + "_completions";
    box.parentNode.insertBefore(list, box.nextSibling);
    box.setAttribute("list", list.id);
    box.setAttribute("autocomplete", "off");
    var timer = null, asked = null;
    box.addEventListener("input", function () {
        if (timer) window.clearTimeout(timer);
        var text = box.value;
        if (text.replace(/^\s+|\s+$/g, "") === "") {
            list.innerHTML = "";
            return;
        }
        // Ask once the user pauses; answers to older questions are dropped.
        timer = window.setTimeout(function () {
            asked = text;
            PageMethods[methodName](text, count, function (result) {
                if (asked !== text) return;
                list.innerHTML = "";
                for (var i = 0; result && i < result.length; i++) {
                    var option = document.createElement("option");
                    option.value = result[i];
                    list.appendChild(option);
                }
            }, function () { });
        }, 250);
    });
}

// "Toggle all" check box of a list: checks or unchecks every check box whose name ends with
// "$" + idSuffix (or is idSuffix), e.g. the row selection boxes. source may be the check box or
// the span ASP.NET wraps around it.
function cmsproToggleAll(source, idSuffix) {
    var box = source.tagName === "INPUT" ? source : source.getElementsByTagName("input")[0];
    if (!box) return;
    var inputs = (box.form || document).getElementsByTagName("input");
    for (var i = 0; i < inputs.length; i++) {
        var name = inputs[i].name || "";
        if (inputs[i].type === "checkbox" && inputs[i] !== box &&
            (name === idSuffix || name.slice(-idSuffix.length - 1) === "$" + idSuffix)) {
            inputs[i].checked = box.checked;
        }
    }
}
