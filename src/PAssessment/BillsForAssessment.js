// Browser side of the Pending Assessment List: the discharge date pickers, the warning dialog and the diagnosis autocomplete.
function FromDatePicker() { $('#txtFrmDischarge').datepicker({ dateFormat: 'dd/mm/yy', changeMonth: true, changeYear: true }); }

function ToDatePicker() { $('#txtToDischarge').datepicker({ dateFormat: 'dd/mm/yy', changeMonth: true, changeYear: true }); }

function ShowError(title, text) {
    $('<div/>').text(text).dialog({ title: title, modal: true, buttons: { OK: function () { $(this).dialog('close'); } } });
}

// Called by ASP.NET AJAX after every load, partial postbacks included (they replace the diagnosis box).
function pageLoad() {
    $('#txtDiagnosis').autocomplete({
        source: function (request, response) {
            $.ajax({
                type: 'POST', url: 'BillsForAssessment.aspx/GetDiagnosis', contentType: 'application/json; charset=utf-8',
                dataType: 'json', data: JSON.stringify({ prefixText: request.term }),
                success: function (data) { response($.map(data.d, function (d) { return { value: d[1], code: d[0] }; })); }
            });
        },
        select: function (event, ui) { $('#hidDiagCode').val(ui.item.code); }
    }).on('input', function () { if (this.value === '') $('#hidDiagCode').val(''); });
}
