// General functions of the pharmacy store's pages.

// Shows the message in a dialog titled with its kind (Warning, Info, Error).
function ShowError(kind, text) {
    $('<div></div>').text(text).dialog({
        title: kind, modal: true, resizable: false,
        buttons: { OK: function () { $(this).dialog('close'); } },
        close: function () { $(this).dialog('destroy').remove(); }
    });
}

// onkeypress of a quantity: lets in only digits and one decimal point.
function numOnly(e) {
    var c = e.which || e.keyCode, field = e.target || e.srcElement;
    if (c < 32) return true;
    if (c === 46) return field.value.indexOf('.') < 0 || field.selectionEnd - field.selectionStart === field.value.length;
    return c >= 48 && c <= 57;
}

// Opens a calendar on the field; a pick writes the date in the format ('ddmmyyyy': dd/mm/yyyy).
function NewCal(id, format) {
    var field = $('#' + id), formats = { ddmmyyyy: 'dd/mm/yy' };
    if (!field.hasClass('hasDatepicker')) field.datepicker({ dateFormat: formats[format] });
    field.datepicker('show');
}
