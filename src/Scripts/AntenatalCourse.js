// Client helpers that the Antenatal Course page calls: date pickers, messages and key filters.

// Shows the page's warnings and messages to the user
function ShowError(type, message) {
    alert(type + ': ' + message);
}

// Date pickers on the entry row's course date and return-visit date; picking a course date asks for the gestational age
function setDatePicker() {
    $(function () {
        $("input[id$='txtfooterdate']").datepicker({ dateFormat: 'dd/mm/yy', onSelect: getGestAge });
        $("input.datepick").datepicker({ dateFormat: 'dd/mm/yy' });
    });
}

// Puts the page method's answer ("32W 4D") into G.A. (U), or warns when the date is out of the pregnancy
function getGestAge(courseDate) {
    var ptNo = (/[?&]pt_no=([^&]*)/i.exec(location.search) || [])[1] || '';
    $.ajax({
        type: 'POST', url: 'Antenatalcourse.aspx/GetGestAge', contentType: 'application/json; charset=utf-8', dataType: 'json',
        data: JSON.stringify({ PatientNo: decodeURIComponent(ptNo), Coursedate: courseDate }),
        success: function (result) {
            if (result.d === 'EXLIMIT') ShowError('Warning', 'Gestational age is beyond 40 weeks');
            else if (result.d === 'LESSLMP') ShowError('Warning', 'Course date is before the last menstrual period');
            else if (result.d) $("input[id$='txtfootergestageU']").val(result.d);
        }
    });
}

// Lets only digits (and control keys) through
function numOnly(e) {
    var key = e.which || e.keyCode;
    return key < 32 || (key >= 48 && key <= 57);
}

// Lets digits and a dot through
function numDotOnly(e) {
    var key = e.which || e.keyCode;
    return key === 46 || numOnly(e);
}
