// Client script of the triage assessment page.

// The chosen triage category lives in hdnTriage, which the server reads on save. A click on a
// triage radio records its value there; after a partial postback re-renders the radios, the one
// that matches hdnTriage is checked again.
function TriageMast() {
    $(document).off('click.triage').on('click.triage', "input[name='OPtTriage']", function () {
        $('#hdnTriage').val(this.value);
    });
    var triage = $('#hdnTriage').val();
    if (triage) {
        $("input[name='OPtTriage']").filter(function () { return this.value == triage; }).prop('checked', true);
    }
}

// Shows a message of kind 'Warning', 'Info' or 'Error': Info in divMessage, the others in
// divErrorMessage.
function ShowError(kind, text) {
    var info = kind == 'Info';
    $('#divMessage').text(info ? text : '').toggle(info);
    $('#divErrorMessage').text(info ? '' : text).attr('class', info ? '' : 'div' + kind + 'Message');
}

// Makes each radio reachable with Tab and Shift+Tab, which a browser otherwise stops on only one
// radio of a group, and chosen with Space or Enter.
$.fn.radioTabbable = function () {
    var radios = this;
    return this.on('keydown', function (e) {
        var next = radios.index(this) + (e.shiftKey ? -1 : 1);
        if (e.which == 9 && next >= 0 && next < radios.length) {
            e.preventDefault();
            radios.eq(next).focus();
        } else if (e.which == 13 || e.which == 32) {
            e.preventDefault();
            $(this).click();
        }
    });
};
