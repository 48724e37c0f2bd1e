// The Blood Requisition Form's own client script: the functions that the page and the scripts
// its code-behind registers call. Needs jQuery, jQuery UI and the DateTimePicker plug-in.

function showMessage(title, message) {
    $(function () {
        $('<div class="formMessage"></div>').text(message).dialog({
            title: title, modal: true, buttons: { OK: function () { $(this).dialog('close').remove(); } }
        });
    });
}

function ShowError(title, message) {
    showMessage(title, $.trim(message));
}

function ShowSuccess() {
    showMessage('Success', 'Blood requisition saved.');
}

function processPrinting(requestNumber) {
    showMessage('Printing', 'Request number ' + requestNumber);
    window.print();
}

// Date-and-time pickers in the form that the save reads back with the en-GB culture, remark
// fields enabled while their check box is ticked, Yes/No pairs exclusive, Close, and the look-up
// of the component list's footer.
function setDateTimesANDconfirmations() {
    $('#txtRequestedDT, #txtRequiredDT').datetimepicker({ format: 'd/m/Y h:i:s A', formatTime: 'h:i A', step: 15 });
    $.each({ chkTransfusionInfo: 'txtTransfusionRemarks', chkTransfusionReaction: 'txtReactionRemarks',
        chkPregnancyHO: 'txtPregnancyHO', chkOthers: 'txtRequiredOther', chkBornYes: 'txtBornYes' }, function (box, remark) {
        $('#' + box).off('.form').on('change.form', function () {
            $('#' + remark).prop('disabled', !this.checked);
        }).trigger('change.form');
    });
    $.each([['chkBornYes', 'chkBornNo'], ['chkStillYes', 'chkStillNo']], function (i, pair) {
        $('#' + pair[0] + ', #' + pair[1]).off('click.form').on('click.form', function () {
            if (this.checked) {
                $('#' + (this.id === pair[0] ? pair[1] : pair[0])).prop('checked', false).trigger('change');
            }
        });
    });
    $('#btnRegClose').off('.form').on('click.form', function () { window.close(); });
    lookUp('txtComponentName', 'components', enableType);
    lookUp('txtTypeName', 'types');
    enableType($('[name$="$txtComponentName"]').closest('tr'));
}

// The footer's Type field is open for RBC alone; for another component it is emptied.
function enableType(row) {
    var rbc = $.trim(row.find('[name$="$txtComponentName"]').val()).toUpperCase() === 'RBC';
    row.find('[name$="$txtTypeName"]').prop('disabled', !rbc);
    if (!rbc) row.find('[name$="$txtTypeName"], [name$="$txtTypeNamehideList"]').val('');
}

// A jQuery UI autocomplete on a footer field: the picked name goes in the field and its code in
// the hidden field beside it.
function lookUp(field, list, picked) {
    $('[name$="$' + field + '"]').autocomplete({
        source: function (request, response) {
            $.getJSON('BloodLookup.ashx', { list: list }, function (items) {
                response($.ui.autocomplete.filter(items, request.term));
            });
        },
        minLength: 0,
        select: function (event, ui) {
            var row = $(this).closest('tr');
            $(this).val(ui.item.label);
            row.find('[name$="$' + field + 'hideList"]').val(ui.item.value);
            if (picked) picked(row);
            return false;
        }
    }).off('focus.form').on('focus.form', function () { $(this).autocomplete('search', $(this).val()); });
}

function NewCal(id, format) {
    if ($('#' + id).length) $('#' + id).datetimepicker('show');
}

function NumbersOnly(event) {
    var key = event.which || event.keyCode;
    return key < 32 || (key >= 48 && key <= 57);
}

function ValidAlphabet(event) {
    var key = event.which || event.keyCode;
    return key < 32 || key === 32 || /[A-Za-z]/.test(String.fromCharCode(key));
}

$(function () {
    setDateTimesANDconfirmations();
    Sys.WebForms.PageRequestManager.getInstance().add_endRequest(setDateTimesANDconfirmations);
});
