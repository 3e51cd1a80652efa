// Site script: the functions every page's code may register (the timesheet pages add Scripts/timesheet.js).

// Wraps each grid table in a scrolling box so that wide grids fit small screens.
function setupResponsiveTables() {
    var run = function () {
        var tables = document.getElementsByTagName('table');
        for (var i = 0; i < tables.length; i++) {
            var t = tables[i];
            if (t.parentNode && t.parentNode.className !== 'tablewrap' && t.rows.length > 0 && t.rows[0].getElementsByTagName('th').length > 0) {
                var wrap = document.createElement('div');
                wrap.className = 'tablewrap';
                t.parentNode.insertBefore(wrap, t);
                wrap.appendChild(t);
            }
        }
    };
    if (document.readyState === 'loading') { document.addEventListener('DOMContentLoaded', run); } else { run(); }
}

// ForgetPasswords: shows the "password sent" box.
function showDialogue() {
    var d = document.getElementById('dialogue');
    if (d) { d.style.display = 'block'; }
}

// Moves the caret to the end of a text box.
function SetCursorToTextEnd(id) {
    var box = document.getElementById(id);
    if (box && box.setSelectionRange) { var n = box.value.length; box.setSelectionRange(n, n); }
}
