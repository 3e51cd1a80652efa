/*
 * Stand-in for the client-side Gantt chart library the Gantt pages call
 * (Gantt.aspx, EmployeeGantt.aspx): new Gantt(element), AddTaskDetail(new Task(from, to,
 * name, assignees, percent)), Draw(). Plain script: draws the tasks as a table, one row per
 * task, with a bar placed on the common date range and filled to the task's percent done.
 */
function Task(from, to, task, resource, progress) {
    this.From = from;
    this.To = to;
    this.Task = task;
    this.Resource = resource;
    this.Progress = progress;
}

function Gantt(gDiv) {
    this.GanttDiv = gDiv;
    this.Tasks = [];
}

Gantt.prototype.AddTaskDetail = function (value) {
    this.Tasks.push(value);
};

Gantt.prototype.Draw = function () {
    var div = this.GanttDiv;
    if (!div) { return; }
    var tasks = this.Tasks, i, min = null, max = null, day = 86400000;
    for (i = 0; i < tasks.length; i++) {
        var f = new Date(tasks[i].From), t = new Date(tasks[i].To);
        if (isNaN(f.getTime())) { f = t; }
        if (isNaN(t.getTime()) || t < f) { t = f; }
        tasks[i].start = f; tasks[i].end = t;
        if (!isNaN(f.getTime()) && (min === null || f < min)) { min = f; }
        if (!isNaN(t.getTime()) && (max === null || t > max)) { max = t; }
    }
    var span = (min === null) ? 1 : Math.max(1, (max - min) / day + 1);
    var esc = function (s) {
        return String(s === undefined || s === null ? "" : s).replace(/&/g, "&amp;").replace(/</g, "&lt;").replace(/>/g, "&gt;");
    };
    var html = ["<table class='gantt' border='1' cellspacing='0' cellpadding='3' style='border-collapse:collapse;width:100%'>",
        "<tr><th>Task</th><th>Assigned to</th><th>Start</th><th>Due</th><th>%</th><th style='width:50%'>",
        min === null ? "" : esc(min.toLocaleDateString()) + " &ndash; " + esc(max.toLocaleDateString()), "</th></tr>"];
    if (tasks.length === 0) {
        html.push("<tr><td colspan='6'>No tasks</td></tr>");
    }
    for (i = 0; i < tasks.length; i++) {
        var tk = tasks[i], left = 0, width = 100;
        if (!isNaN(tk.start.getTime()) && min !== null) {
            left = (tk.start - min) / day / span * 100;
            width = Math.max(0.5, ((tk.end - tk.start) / day + 1) / span * 100);
        }
        var pct = Math.max(0, Math.min(100, parseFloat(tk.Progress) || 0));
        html.push("<tr><td>", esc(tk.Task), "</td><td>", esc(tk.Resource), "</td><td>", esc(tk.From), "</td><td>", esc(tk.To),
            "</td><td>", pct, "</td><td><div style='position:relative;height:14px'>",
            "<div class='gantt-bar' title='", esc(tk.Task), "' style='position:absolute;top:0;height:14px;background:#9bc;left:", left.toFixed(2), "%;width:", width.toFixed(2), "%'>",
            "<div style='height:14px;background:#369;width:", pct, "%'></div></div></div></td></tr>");
    }
    html.push("</table>");
    div.innerHTML = html.join("");
};
