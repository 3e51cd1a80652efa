<%@ Page Language="C#" AutoEventWireup="false" CodeBehind="MapView.aspx.vb" Inherits="DalmeNex.MapView" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Map View</title></head>
<body>
<%-- Plain stand-in for the online map: shows the point a time entry was made at (query "cord" = lat$lng[$place]) as text. --%>
<form id="form1" runat="server">
<div id="mapPoint" class="map-point"></div>
<script type="text/javascript">
(function () {
    var m = /[?&]cord=([^&]*)/.exec(window.location.search), v = m ? m[1].replace(/\+/g, " ") : "";
    for (var i = 0; i < 2 && /%[0-9A-Fa-f]{2}/.test(v); i++) { try { v = decodeURIComponent(v); } catch (e) { break; } }
    var p = v.split("$"), el = document.getElementById("mapPoint");
    if (p.length < 2 || p[0] === "" || p[1] === "") { el.appendChild(document.createTextNode("No location recorded.")); return; }
    var t = document.createElement("table");
    var rows = [["Latitude", p[0]], ["Longitude", p[1]]];
    if (p.length > 2 && p[2] !== "") { rows.push(["Place", p.slice(2).join("$")]); }
    for (var r = 0; r < rows.length; r++) {
        var tr = t.insertRow(-1);
        tr.insertCell(-1).appendChild(document.createTextNode(rows[r][0]));
        tr.insertCell(-1).appendChild(document.createTextNode(rows[r][1]));
    }
    el.appendChild(t);
})();
</script>
</form>
</body>
</html>
