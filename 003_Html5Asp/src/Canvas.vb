' Server control that writes an HTML5 canvas tag. When a background image path is set, it also
' writes an inline script that draws that image onto the canvas once the image loads. All
' properties are kept in view state, so they survive postbacks. Render builds the whole markup in
' a StringBuilder and writes it in one call. CssClass and Style read back as Nothing when unset,
' and Render uses that to decide whether to emit those attributes.
Imports System
Imports System.Text
Imports System.ComponentModel
Imports System.Drawing
Imports System.Web
Imports System.Web.UI

<DefaultProperty("ID")> _
<ParseChildren(true, "Text")> _
<ToolboxBitmap(GetType(System.Web.UI.WebControls.Panel))> _
<ToolboxData("<{0}:Canvas runat=""server"" ID=""Canvas1"" Width=""100"" Height=""100"" />")> _
<AspNetHostingPermission(System.Security.Permissions.SecurityAction.Demand, Level:=System.Web.AspNetHostingPermissionLevel.Minimal)> _
<AspNetHostingPermission(System.Security.Permissions.SecurityAction.InheritanceDemand, Level:=System.Web.AspNetHostingPermissionLevel.Minimal)> _
Public Class Canvas
    Inherits System.Web.UI.Control

    <PersistenceMode(System.Web.UI.PersistenceMode.InnerDefaultProperty), _
     Description("The text displayed."), _
     Localizable(True), _
     Bindable(True), _
     Category("Appearance"), _
     DefaultValue("")> _
    Public Property [Text](  ) As String
        Get
            ' CType of a missing entry yields Nothing, so unset Text reads as Nothing despite the
            ' "" start; a failed conversion is swallowed and leaves "".
            Dim s As String = ""
            Try
                s = CType(ViewState("Text"), String)
            Catch
            End Try
            Return s
        End Get
        Set(ByVal Value As String)
            ViewState("Text") = Value
        End Set
    End Property

    <Bindable(True), _
    Category("Appearance"), _
    Description("The width of the element in pixels."), _
   DefaultValue("100")> _
    Public Property Width() As Integer
        Get
            ' A missing entry converts to 0, so Width is 0 until set. DefaultValue("100") only
            ' informs the designer; the toolbox markup is what supplies 100.
            Return CType(ViewState("Width"), Integer)
        End Get
        Set(ByVal Value As Integer)
            ViewState("Width") = value
        End Set
    End Property

    <Bindable(True), _
    Category("Appearance"), _
   Description("The height of the element in pixels."), _
   DefaultValue("100")> _
    Public Property Height() As Integer
        Get
            ' Same rule as Width: unset reads 0.
            Return CType(ViewState("Height"), Integer)
        End Get
        Set(ByVal Value As Integer)
            ViewState("Height") = value
        End Set
    End Property

    <Bindable(True), _
    Category("Appearance"), _
    Description("X coordinate for drawing base in pixels."), _
   DefaultValue("0")> _
    Public Property BgImgX() As Integer
        Get
            ' Unset coordinates read 0, which draws the image at the canvas's top-left corner.
            Return CType(ViewState("BgImgX"), Integer)
        End Get
        Set(ByVal Value As Integer)
            ViewState("BgImgX") = value
        End Set
    End Property

    <Bindable(True), _
    Category("Appearance"), _
   Description("Y coordinate for drawing base in pixels."), _
   DefaultValue("0")> _
    Public Property BgImgY() As Integer
        Get
            Return CType(ViewState("BgImgY"), Integer)
        End Get
        Set(ByVal Value As Integer)
            ViewState("BgImgY") = value
        End Set
    End Property

    <Category("Appearance"), Bindable(True), CssClassProperty(), DefaultValue(""), _
        Description("CSS class to apply.")> _
Public Overridable Property CssClass() As String
        Get
            Dim s As String = ""
            Try
                s = CType(ViewState("CssClass"), String)
            Catch
            End Try
            Return s
        End Get
        Set(ByVal Value As String)
            ViewState("CssClass") = Value
        End Set
    End Property
   'Define the draw property
	<DefaultValue( "" ), _
	 Description("Relative path to a default image to draw"), _
	 Category( "Appearance" ), Bindable(True), _
	 UrlProperty( "*.jpg, *.jpeg, *.gif, *.bmp")> _
	Public Overridable Property BgImgPath() As String 
		Get
            Dim s As String = ""
            Try
                s = CType(ViewState("BgImgPath"), String)
				' The stored path is resolved for the browser on every read. If resolving throws,
				' for example when the control has no Page, the Catch falls through and the
				' unresolved stored value is returned.
				return Page.ResolveClientUrl( s )
			Catch
			End Try 
			Return s
		End Get
		Set 
			' Set the property value
			ViewState("BgImgPath") = Value 
		End Set
	End Property

    <Category("Appearance") > _
	Public Overridable Property Style () As String 
		Get
            Dim s As String = ""
            Try
                s = CType(ViewState("Style"), String)
			Catch
			End Try 
			Return s
		End Get
		Set 
			' Set the property value
			ViewState("Style") = Value 
		End Set
	End Property


    ''' <summary>
    ''' Writes the markup as text instead of using the writer's tag methods, so attributes come out
    ''' in a fixed order: id, name, height, width, class, style.
    ''' </summary>
    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
        Dim csb As StringBuilder
        ' The id uses ClientID and the name UniqueID, and the script below looks the element up by
        ' ClientID. Changing the id without the script breaks the background drawing.
        csb = New StringBuilder("<canvas id=""" & ClientID & """ name=""" & UniqueID & """")
        ' Render cols
        csb.Append(" height=""" & Height & """")
        ' Height and width are written as plain integers that size the drawing surface in pixels,
        ' e.g. Width 300 renders width="300".
        csb.Append(" width=""" & Width & """")

        ' Only Nothing skips the attribute; an empty string still renders class="". The value is
        ' trimmed and attribute-encoded first.
        If Not CssClass Is Nothing Then
            csb.Append(" class=""" & System.Web.HttpUtility.HtmlAttributeEncode(CssClass.Trim()) & """")
        End If
        ' Style is trimmed and written without encoding, so it must already be valid attribute
        ' text.
        If Not Style Is Nothing Then
            csb.Append(" style=""" & Style.Trim() & """")
        End If
        csb.Append("></canvas>")

        'If its set then draw the drawing base image
        If Not BgImgPath Is Nothing Then
            ' The script sits in an immediately invoked function so its variables stay out of the
            ' page's global scope. It follows the canvas tag, so getElementById finds an element
            ' that is already parsed.
            csb.Append(vbCrLf & "<script>" & vbCrLf & "(function() {" & vbCrLf)
            csb.Append("var myCanvas = document.getElementById(""" & ClientID & """);" & vbCrLf)
            csb.Append("var myContext = myCanvas.getContext(""2d"");" & vbCrLf)
            csb.Append("var myImg = new Image();" & vbCrLf)
            csb.Append("myImg.src = """ & BgImgPath & """;" & vbCrLf)
            ' Drawing waits for onload because drawImage on an image that has not loaded draws
            ' nothing; e.g. BgImgX=10 and BgImgY=20 place the image's top-left corner at (10, 20).
            csb.Append("myImg.onload = function() {myContext.drawImage(myImg, " & BgImgX & ", " & BgImgY & ");};" & vbCrLf)
            csb.Append("})();" & vbCrLf & "</script>")
        End If

        ' A single write of the buffered markup keeps the canvas tag and its script together in
        ' the output.
        writer.Write(csb.ToString())
    End Sub
End Class
