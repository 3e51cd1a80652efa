/*
 * Client functions the timesheet pages call from code-behind (Attributes.Add / RegisterStartupScript):
 * CalculateTotaltime, GrandTotal, AdditionCol, TimeComparison, SetCursorToTextEnd,
 * AssigningGeoCoordinates, and the stopwatch of TimesheetStartTimer.aspx (StartTimerFunction,
 * PauseTimerFunction, EndTimerFunction). Times are "hh:mm" strings as the pages use them.
 */

function tsToMinutes(value) {
    var m = /^\s*(\d{1,3}):(\d{1,2})/.exec(value || "");
    if (!m) { return NaN; }
    return parseInt(m[1], 10) * 60 + parseInt(m[2], 10);
}

function tsFormat(minutes) {
    var hh = Math.floor(minutes / 60), mm = minutes % 60;
    return (hh < 10 ? "0" + hh : "" + hh) + ":" + (mm < 10 ? "0" + mm : "" + mm);
}

function tsEndsWith(s, suffix) {
    return s.length >= suffix.length && s.substring(s.length - suffix.length) === suffix;
}

function tsById(suffix) {
    var el = document.getElementById(suffix), all, i;
    if (el) { return el; }
    all = document.getElementsByTagName("input");
    for (i = 0; i < all.length; i++) {
        if (all[i].id && tsEndsWith(all[i].id, "_" + suffix)) { return all[i]; }
    }
    return null;
}

/* Sums the total row's day boxes (txtDay{n}Hours of the last grid row) into txtTotalHours. */
function CalculateTotaltime() {
    var grid = tsById("Grd") || document.getElementById("Grd"), rows, last, inputs, i, total = 0, v, box;
    if (!grid || !grid.rows || grid.rows.length === 0) { return; }
    rows = grid.rows;
    last = rows[rows.length - 1];
    inputs = last.getElementsByTagName("input");
    for (i = 0; i < inputs.length; i++) {
        if (/txtDay\d+Hours$/.test(inputs[i].id)) {
            v = tsToMinutes(inputs[i].value);
            if (!isNaN(v)) { total += v; }
        }
    }
    box = tsById("txtTotalHours");
    if (box) { box.value = tsFormat(total); }
}

/* Called after each day total is written; keeps the overall total box (if the page has one) in step. */
function GrandTotal() {
    CalculateTotaltime();
}

/* Sets the hours box to out - in (both "hh:mm"), then fires its onchange so the day total follows. */
function AdditionCol(inId, outId, hoursId) {
    var tin = document.getElementById(inId), tout = document.getElementById(outId), th = document.getElementById(hoursId), a, b;
    if (!tin || !tout || !th) { return; }
    a = tsToMinutes(tin.value);
    b = tsToMinutes(tout.value);
    if (isNaN(a) || isNaN(b)) { return; }
    if (b < a) { b += 24 * 60; }
    th.value = tsFormat(b - a);
    if (typeof th.onchange === "function") { th.onchange(); }
}

/* Returns false (and says why) when the out time is before the in time. */
function TimeComparison(inId, outId) {
    var tin = document.getElementById(inId), tout = document.getElementById(outId), a, b;
    if (!tin || !tout) { return true; }
    a = tsToMinutes(tin.value);
    b = tsToMinutes(tout.value);
    if (!isNaN(a) && !isNaN(b) && b < a) {
        alert("Out time must be later than in time.");
        return false;
    }
    return true;
}

function SetCursorToTextEnd(id) {
    var el = typeof id === "string" ? document.getElementById(id) : id, n;
    if (!el) { return; }
    n = (el.value || "").length;
    if (el.setSelectionRange) { el.setSelectionRange(n, n); }
    else if (el.createTextRange) { var r = el.createTextRange(); r.collapse(false); r.select(); }
}

/* Fills every geo hidden field (HF{n}, HF1, HFAttendance) that is still empty with "lat$lng$". */
function AssigningGeoCoordinates() {
    if (!navigator.geolocation) { return; }
    navigator.geolocation.getCurrentPosition(function (pos) {
        var inputs = document.getElementsByTagName("input"), i, id, value = pos.coords.latitude + "$" + pos.coords.longitude + "$";
        for (i = 0; i < inputs.length; i++) {
            id = inputs[i].id || "";
            if (inputs[i].type === "hidden" && /(^|_)(HF\d+|HFAttendance)$/.test(id) && inputs[i].value === "") {
                inputs[i].value = value;
            }
        }
    }, function () { }, { timeout: 10000 });
}

/* Stopwatch of TimesheetStartTimer.aspx: DateTimer shows the elapsed hh:mm:ss, Hidden keeps the
   seconds counted so far, HiddenForInterval says whether the watch is running. */
var tsTimerHandle = null;

function tsTimerTick() {
    var hidden = tsById("Hidden"), shown = tsById("DateTimer"), s = parseInt(hidden.value, 10) || 0, h, m, x;
    s += 1;
    hidden.value = s;
    h = Math.floor(s / 3600); m = Math.floor((s % 3600) / 60); x = s % 60;
    shown.value = (h < 10 ? "0" + h : h) + ":" + (m < 10 ? "0" + m : m) + ":" + (x < 10 ? "0" + x : x);
}

function tsTimerRun() {
    if (tsTimerHandle === null) { tsTimerHandle = window.setInterval(tsTimerTick, 1000); }
    var flag = tsById("HiddenForInterval"); if (flag) { flag.value = "running"; }
}

function StartTimerFunction() {
    var start = tsById("txtStartTime"), d = new Date(), pause = document.getElementById("btnPausingTheTimer") || tsById("btnPausingTheTimer"),
        end = tsById("btnEndTimer"), begin = tsById("btnStartTimer"), hidden = tsById("Hidden"), shown = tsById("DateTimer");
    var p = function (n) { return n < 10 ? "0" + n : "" + n; };
    if (start && start.value === "") { start.value = p(d.getHours()) + ":" + p(d.getMinutes()) + ":" + p(d.getSeconds()); }
    if (hidden && hidden.value === "") { hidden.value = "0"; }
    if (shown && shown.value === "") { shown.value = "00:00:00"; }
    tsTimerRun();
    if (pause) { pause.disabled = false; pause.value = "Pause"; }
    if (end) { end.disabled = false; }
    if (begin) { begin.disabled = true; }
    return false;
}

function PauseTimerFunction() {
    var pause = document.getElementById("btnPausingTheTimer") || tsById("btnPausingTheTimer"), flag = tsById("HiddenForInterval");
    if (tsTimerHandle !== null) {
        window.clearInterval(tsTimerHandle);
        tsTimerHandle = null;
        if (flag) { flag.value = "paused"; }
        if (pause) { pause.value = "Resume"; }
    } else {
        tsTimerRun();
        if (pause) { pause.value = "Pause"; }
    }
}

function EndTimerFunction() {
    var flag = tsById("HiddenForInterval");
    if (tsTimerHandle !== null) { window.clearInterval(tsTimerHandle); tsTimerHandle = null; }
    if (flag) { flag.value = "ended"; }
}

/* The pages disable txtTotalHours (read-only for the user); the total the script put there is posted with the form. */
window.addEventListener("load", function () {
    var form = document.forms[0];
    if (form) { form.addEventListener("submit", function () { var box = tsById("txtTotalHours"); if (box) { box.disabled = false; } }); }
});
