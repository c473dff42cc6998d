// Client functions of the pages
// Sort by a column heading: go to its sort URL
function ew_Sort(e, url, type) {
	window.location = url;
}

// Phrases of the client scripts
var ewLanguage = {
	Phrases: { EnterRequiredField: "Please enter required field", HideHighlight: "Hide highlight", ShowHighlight: "Show highlight" },
	Phrase: function(id) {
		return this.Phrases[id] || id;
	}
};

// Page object: the page's scripts add ValidateRequired, PageID, FormID and the validation function
function ew_Page(name) {
	this.Name = name;
}
ew_Page.prototype = {
	get Form() {
		return ew_GetForm(this.FormID);
	},
	GetElements: function(name) {
		return this.Form.elements[name];
	},
	OnError: function(elm, msg) {
		return ew_OnError(this, elm, msg);
	},
	// No auto-suggest input on these pages, so no value to copy
	PostAutoSuggest: function() {
	},
	// A grid row is blank when no input differs from its old value (o<row>_<field>)
	EmptyRow: function(fobj, infix) {
		var prefix = "x" + infix + "_";
		for (var i = 0; i < fobj.elements.length; i++) {
			var elm = fobj.elements[i];
			var old = elm.name.indexOf(prefix) == 0 ? fobj.elements["o" + elm.name.substr(1)] : null;
			var value = (elm.type == "checkbox" && !elm.checked) ? "" : elm.value;
			if (old && value != old.value)
				return false;
		}
		return true;
	}
};
var ew_Form = ew_Page;

function ew_GetForm(id) {
	return document.getElementById(id);
}

function ew_HasValue(elm) {
	return elm.value != "";
}

// An empty value passes, as on the server
function ew_CheckInteger(value) {
	return value == "" || /^[+-]?\d+$/.test(value.trim());
}

// Tell the message and put the focus on the field; the form is not posted
function ew_OnError(page, elm, msg) {
	alert(msg);
	if (elm.focus)
		elm.focus();
	return false;
}

// Post the form when the page's validation passes (grid links call it; their href is not followed)
function ew_SubmitForm(page, f) {
	if (page.ValidateForm(f))
		f.submit();
	return false;
}

// Add a grid row: copy the template row ($rowindex$) under the next row index, with its action insert
// (k<row>_action, read by the grid edit), and raise key_count
function ew_AddGridRow(lnk) {
	var tpl = lnk.closest(".ewGridContent").querySelector("tr.ewTemplate");
	var keycount = tpl.closest("form").elements["key_count"];
	var index = Number(keycount.value) + 1;
	var row = tpl.cloneNode(false);
	row.innerHTML = tpl.innerHTML.replace(/\$rowindex\$/g, index);
	row.className = "";
	row.id = tpl.id.replace(/^r0_/, "r" + index + "_");
	row.setAttribute("data-rowindex", index);
	row.cells[0].insertAdjacentHTML("beforeend", '<input type="hidden" name="k' + index + '_action" value="insert" />');
	tpl.parentNode.insertBefore(row, tpl);
	keycount.value = index;
}

function ew_ToggleSearchPanel(page) {
	var panel = document.getElementById(page.Name + "_SearchPanel");
	var show = panel.style.display == "none";
	panel.style.display = show ? "" : "none";
	document.getElementById(page.Name + "_SearchImage").src = "aspximages/" + (show ? "collapse" : "expand") + ".gif";
}

// Hide the highlight of the search values (the elements of the class name), or show it again; the link tells which comes next
function ew_ToggleHighlight(page, lnk, name) {
	var hide = !page.HighlightHidden;
	if (hide)
		page.Highlights = Array.prototype.slice.call(document.getElementsByClassName(name));
	for (var i = 0; i < page.Highlights.length; i++)
		page.Highlights[i].classList.toggle(name, !hide);
	page.HighlightHidden = hide;
	lnk.innerHTML = ewLanguage.Phrase(hide ? "ShowHighlight" : "HideHighlight");
}

// Row classes, named by the table's data-rowhighlightclass, data-roweditclass and data-rowselectclass
function ew_RowClass(row, name, on) {
	var cls = row.closest("table").getAttribute("data-row" + name + "class");
	if (cls)
		row.classList.toggle(cls, on);
}

function ew_MouseOver(e, row) {
	ew_RowClass(row, row.edit ? "edit" : "highlight", true);
}

function ew_MouseOut(e, row) {
	ew_RowClass(row, row.edit ? "edit" : "highlight", false);
}

function ew_Click(e, row) {
	ew_RowClass(row, "select", !row.selected);
	row.selected = !row.selected;
}

// Rich text editors: the editor library is not part of this application, so each textarea stays a plain textarea
var ew_DHTMLEditors = [];
function ew_DHTMLEditor(name) {
	this.name = name;
}

// Fill the lists of the search form from their lookups (at page load)
function ew_UpdateOpts(lists) {
	for (var i = 0; i < lists.length; i++)
		ew_UpdateOpt(lists[i][0], lists[i][1]);
}

// Fill a list from ewlookup.aspx: its encrypted SQL (s_<id>) with the parent list's value for {filter_value}.
// "Please select" stays first, and the value chosen before stays chosen when the new options hold it.
function ew_UpdateOpt(id, parentId) {
	var sel = document.getElementById(id);
	var old = sel.value;
	var xhr = new XMLHttpRequest();
	xhr.open("POST", "ewlookup.aspx");
	xhr.setRequestHeader("Content-Type", "application/x-www-form-urlencoded");
	xhr.onload = function() {
		sel.length = 1;
		sel.insertAdjacentHTML("beforeend", xhr.responseText);
		sel.value = old;
		if (sel.selectedIndex < 0)
			sel.selectedIndex = 0;
	};
	xhr.send("s=" + encodeURIComponent(document.getElementById("s_" + id).value) + "&f=" + encodeURIComponent(document.getElementById(parentId).value));
}
