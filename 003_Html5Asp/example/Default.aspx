<%@ Page %>
<%@ Register Assembly="Html5Asp" Namespace="Html5Asp" TagPrefix="h5" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>Html5Asp example</title>
    <style>
        body { font-family: sans-serif; }
        label { display: inline-block; width: 9em; }
        canvas { border: 1px solid #888; }
    </style>
</head>
<body>
    <h1>Html5Asp controls</h1>
    <form id="form1" runat="server">
        <p><label>DateInput</label><h5:DateInput runat="server" ID="DateInput1" Text="2024-05-05" /></p>
        <p><label>MonthInput</label><h5:MonthInput runat="server" ID="MonthInput1" Text="2024-05" /></p>
        <p><label>WeekInput</label><h5:WeekInput runat="server" ID="WeekInput1" Text="2024-W19" /></p>
        <p><label>TimeInput</label><h5:TimeInput runat="server" ID="TimeInput1" Text="10:30" /></p>
        <p><label>DateTimeLocal</label><h5:DateTimeLocal runat="server" ID="DateTimeLocal1" Text="2024-05-05T10:30" /></p>
        <p><label>DateTimeInput</label><h5:DateTimeInput runat="server" ID="DateTimeInput1" Text="2024-05-05T10:30Z" /></p>
        <p><label>CheckboxInput</label><h5:CheckboxInput runat="server" ID="CheckboxInput1" Text="yes" Checked="true" /></p>
        <p><label>RadioInput</label><h5:RadioInput runat="server" ID="RadioInput1" Text="a" Checked="true" /></p>
        <p><label>Html5Select</label><h5:Html5Select runat="server" ID="Html5Select1" EmptyText="Pick a car" Required="true">
            <asp:ListItem Value="volvo">Volvo</asp:ListItem>
            <asp:ListItem Value="saab">Saab</asp:ListItem>
        </h5:Html5Select></p>
        <p><label>Audio</label><h5:Audio runat="server" ID="Audio1" Source="song.mp3" ControlsOn="true" /></p>
        <p><label>Video</label><h5:Video runat="server" ID="Video1" Width="240" Height="120" ControlsOn="true" Poster="bg.svg">
            <Source><h5:MediaSource runat="server" Src="movie.mp4" /></Source>
        </h5:Video></p>
        <p><label>Canvas</label><h5:Canvas runat="server" ID="Canvas1" Width="120" Height="60" BgImgPath="bg.svg" BgImgX="10" BgImgY="5" /></p>
        <p><label>EmailLink</label><h5:EmailLink runat="server" ID="EmailLink1" MailTo="someone@example.com" Subject="Hello" Text="Write a mail" /></p>
        <p><label>PhoneLink</label><h5:PhoneLink runat="server" ID="PhoneLink1" Tel="+15550100" Text="Call +1 555 0100" /></p>
        <p><label>MapLink</label><h5:MapLink runat="server" ID="MapLink1" Start="Paris" Finish="Lyon" Text="Paris to Lyon" /></p>
        <p><h5:ButtonInput runat="server" ID="ButtonInput1" Text="Button" />
           <h5:Submit runat="server" ID="Submit1" Text="Submit" />
           <h5:Reset runat="server" ID="Reset1" Text="Reset" Form="form1" /></p>
    </form>
</body>
</html>
