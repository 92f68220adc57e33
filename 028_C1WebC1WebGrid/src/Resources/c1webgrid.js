// 2.01 client script of the grid
// Group rows have ids ending in "GH<n>-<level>" (header) or "GF<n>-<level>" (footer).
function c1g_level(row) {
    var m = /_G[HF]\d+-(\d+)$/.exec(row.id || "");
    return m ? parseInt(m[1], 10) : 0;
}

// Opens or closes the group whose header holds the clicked image, and notes the new state in the
// grid's hidden field ("GH0-1=0;...") so the server keeps it.
function c1g_showHide(e, collapsedImage, expandedImage, expand) {
    var img = e.target || e.srcElement;
    var row = img;
    while (row.tagName != "TR") row = row.parentNode;
    var table = row;
    while (table.tagName != "TABLE") table = table.parentNode;
    var open = img.src.indexOf(collapsedImage) >= 0 || img.getAttribute("src") == collapsedImage;
    img.src = open ? expandedImage : collapsedImage;
    var level = c1g_level(row);
    for (var r = row.nextSibling; r; r = r.nextSibling) {
        if (r.nodeType != 1) continue;
        var l = c1g_level(r);
        if (l > 0 && l <= level) break;
        r.style.display = open ? "" : "none";
    }
    var field = document.getElementById(table.id + "_EI");
    var key = row.id.substring(table.id.length + 1);
    var state = field.value.replace(new RegExp("(^|;)" + key + "=[01]"), "");
    field.value = state + ";" + key + "=" + (open ? "1" : "0");
}

// Group by the column whose header holds the clicked image, or take a column out of the grouping.
function c1g_group(id, e) { c1g_post(id, e, "Group"); }
function c1g_ungroup(id, e) { c1g_post(id, e, "Ungroup"); }
function c1g_post(id, e, command) {
    var cell = e.target || e.srcElement;
    while (!cell.getAttribute("Idx")) cell = cell.parentNode;
    __doPostBack(id.replace(/_/g, "$"), command + "$" + cell.getAttribute("Idx"));
}

// The answer to a callback is the grid's new content; context is "<grid id>|<after function>".
function c1g_cbDone(result, context) {
    var parts = context.split("|");
    document.getElementById(parts[0] + "_c1g").innerHTML = result;
    if (parts[1] && window[parts[1]]) window[parts[1]](parts[0]);
}

// Hooks around callbacks; a page may replace them. A before hook returning false stops the call.
function c1g_beforeCbSorting(id) { return true; }
function c1g_afterCbSorting(id) { }
function c1g_beforeCbEdit(id) { return true; }
function c1g_afterCbEdit(id) { }
function c1g_beforeCbSelection(id) { return true; }
function c1g_afterCbSelection(id) { }
function c1g_beforeCbExpanding(id) { return true; }
function c1g_afterCbExpanding(id) { }
