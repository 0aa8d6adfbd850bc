// Stand-in for the client script library that the pages call (the real library is not part of
// this site): page and form objects, the required-field check with its message and focus,
// ewLanguage phrases, and editor calls that leave the plain textarea.
var _width_multiplier = 8, _height_multiplier = 16;

function ew_Page(name) {
	this.Name = name;
	this.ValidateRequired = false;
	this.Form_CustomValidate = function (fobj) { return true; };
}

function ew_Form(id) {
	this.ID = id;
	this.SetupRowObj = function (infix) { this.Infix = infix; };
}

function ew_Language(phrases) {
	this.Phrases = phrases || {};
	this.Phrase = function (id) { return this.Phrases[id] || id; };
}

// True when the element (or one of a group of radio buttons or check boxes) has a value
function ew_HasValue(elm) {
	if (elm.type === undefined && elm.length) {
		for (var i = 0; i < elm.length; i++)
			if (ew_HasValue(elm[i])) return true;
		return false;
	}
	if (elm.type == "checkbox" || elm.type == "radio")
		return elm.checked;
	return String(elm.value).replace(/^\s+|\s+$/g, "") != "";
}

// Show the message, focus the element and stop the submit
function ew_OnError(page, elm, msg) {
	alert(msg.replace(/<[^>]*>/g, ""));
	if (elm.focus) elm.focus();
	return false;
}

function ew_CreateEditor(formid, name, cols, rows, readonly) {
}

function ew_ReadOnlyTextArea(id, width, height) {
	var elm = document.getElementById(id);
	if (elm) elm.readOnly = true;
}

function ew_EmailDialogShow(options) {
}
