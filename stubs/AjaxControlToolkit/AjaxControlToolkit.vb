' Stand-in for the outside library AjaxControlToolkit (assembly AjaxControlToolkit, namespace
' AjaxControlToolkit), which no package registry serves. Only the types 004_DalmeNex uses, doing
' plain server-side work instead of the toolkit's client scripts:
'   ToolkitScriptManager - a ScriptManager.
'   ModalPopupExtender   - shows/hides the PopupControlID control: hidden unless Show() was called
'                          (or the client opened it and posted back), then drawn over a plain overlay.
'                          TargetControlID opens it, CancelControlID/OkControlID close it, client-side.
'   CalendarExtender     - renders nothing; the target text box stays a plain text box.
'   MaskedEditExtender   - renders nothing; the target text box stays a plain text box.
'   AsyncFileUpload      - a plain file input (a FileUpload); on a postback that carries a file it
'                          raises UploadedComplete before the postback events.
' Attributes in markup that no property here takes are kept (IAttributeAccessor) and ignored.
Imports System.ComponentModel
Imports System.IO

Namespace AjaxControlToolkit

    ''' <summary>The toolkit's script manager: a ScriptManager.</summary>
    Public Class ToolkitScriptManager
        Inherits ScriptManager

        Public Property CombineScripts As Boolean
    End Class

    ''' <summary>Common part of the extenders: the extended control and an on/off switch.</summary>
    Public MustInherit Class ExtenderControlBase
        Inherits Control
        Implements IAttributeAccessor

        Private ReadOnly objAttributes As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        <IDReferenceProperty>
        Public Property TargetControlID As String = ""
        Public Property BehaviorID As String = ""

        Public Property Enabled As Boolean
            Get
                Dim o As Object = ViewState("Enabled")
                Return If(o Is Nothing, True, CBool(o))
            End Get
            Set(value As Boolean)
                ViewState("Enabled") = value
            End Set
        End Property

        Public Function GetAttribute(key As String) As String Implements IAttributeAccessor.GetAttribute
            Dim strValue As String = Nothing
            objAttributes.TryGetValue(key, strValue)
            Return strValue
        End Function

        Public Sub SetAttribute(key As String, value As String) Implements IAttributeAccessor.SetAttribute
            objAttributes(key) = value
        End Sub

        ''' <summary>Finds a control named in markup, looking out through the naming containers.</summary>
        Protected Function FindNamedControl(strId As String) As Control
            If String.IsNullOrEmpty(strId) Then Return Nothing
            Dim objContainer As Control = Me.NamingContainer
            While objContainer IsNot Nothing
                Dim objFound As Control = objContainer.FindControl(strId)
                If objFound IsNot Nothing Then Return objFound
                objContainer = objContainer.NamingContainer
            End While
            If Page IsNot Nothing Then Return Page.FindControl(strId)
            Return Nothing
        End Function
    End Class

    ''' <summary>Date picker: renders nothing, the target text box is typed into as plain text.</summary>
    Public Class CalendarExtender
        Inherits ExtenderControlBase

        Public Property Format As String = "d"
        Public Property PopupButtonID As String = ""
        Public Property CssClass As String = ""
        Public Property SelectedDate As Nullable(Of DateTime)
    End Class

    ''' <summary>Input mask: renders nothing, the target text box is typed into as plain text.</summary>
    Public Class MaskedEditExtender
        Inherits ExtenderControlBase

        Public Property Mask As String = ""
        Public Property MaskType As String = ""
    End Class

    ''' <summary>
    ''' Modal popup. The popup control is rendered hidden, and visible over a plain overlay after
    ''' Show(). The shown/hidden state travels in a hidden field, so a postback from inside an open
    ''' popup keeps it open, as the toolkit does.
    ''' </summary>
    Public Class ModalPopupExtender
        Inherits ExtenderControlBase

        <IDReferenceProperty>
        Public Property PopupControlID As String = ""
        <IDReferenceProperty>
        Public Property CancelControlID As String = ""
        <IDReferenceProperty>
        Public Property OkControlID As String = ""
        Public Property BackgroundCssClass As String = ""
        Public Property OnOkScript As String = ""
        Public Property OnCancelScript As String = ""
        Public Property DropShadow As Boolean

        ' Show()/Hide() in this request win over the state the client posted back.
        Private objShown As Nullable(Of Boolean)

        Public Sub Show()
            objShown = True
        End Sub

        Public Sub Hide()
            objShown = False
        End Sub

        Private ReadOnly Property IsShown As Boolean
            Get
                If objShown.HasValue Then Return objShown.Value AndAlso Enabled
                Return Page IsNot Nothing AndAlso Page.IsPostBack AndAlso Page.Request.Form(StateFieldName) = "true" AndAlso Enabled
            End Get
        End Property

        Private ReadOnly Property StateFieldName As String
            Get
                Return UniqueID & "$ClientState"
            End Get
        End Property

        Private ReadOnly Property BackgroundId As String
            Get
                Return ClientID & "_backgroundElement"
            End Get
        End Property

        ''' <summary>Self-contained client script that shows (or hides) the popup and its overlay.</summary>
        Private Function ToggleScript(bOn As Boolean) As String
            Dim objPopup As Control = FindNamedControl(PopupControlID)
            Dim strPopupId As String = If(objPopup Is Nothing, "", objPopup.ClientID)
            Return "(function(on){var b=document.getElementById('" & BackgroundId & "'),s=document.getElementById('" & ClientID & "_ClientState'),p=document.getElementById('" & strPopupId & "');" &
                "if(b){b.style.display=on?'block':'none';}if(s){s.value=on?'true':'false';}" &
                "if(p){p.style.display=on?'block':'none';if(on){p.style.position='fixed';p.style.zIndex='10001';p.style.left='50%';p.style.top='15%';p.style.transform='translateX(-50%)';}}})(" &
                If(bOn, "true", "false") & ");"
        End Function

        Protected Overrides Sub OnPreRender(e As EventArgs)
            MyBase.OnPreRender(e)
            Dim objPopup As Control = FindNamedControl(PopupControlID)
            Dim bVisible As Boolean = IsShown
            If TypeOf objPopup Is WebControl Then
                Dim objStyle As CssStyleCollection = CType(objPopup, WebControl).Style
                If bVisible Then
                    objStyle("display") = "block"
                    objStyle("position") = "fixed"
                    objStyle("z-index") = "10001"
                    objStyle("left") = "50%"
                    objStyle("top") = "15%"
                    objStyle("transform") = "translateX(-50%)"
                Else
                    objStyle("display") = "none"
                End If
            ElseIf TypeOf objPopup Is System.Web.UI.HtmlControls.HtmlControl Then
                Dim objStyle As CssStyleCollection = CType(objPopup, System.Web.UI.HtmlControls.HtmlControl).Style
                objStyle("display") = If(bVisible, "block", "none")
                If bVisible Then
                    objStyle("position") = "fixed"
                    objStyle("z-index") = "10001"
                    objStyle("left") = "50%"
                    objStyle("top") = "15%"
                    objStyle("transform") = "translateX(-50%)"
                End If
            End If
            If Enabled Then
                AddClick(FindNamedControl(TargetControlID), ToggleScript(True) & "return false;")
                AddClick(FindNamedControl(CancelControlID), ToggleScript(False) & OnCancelScript & ";return false;")
                AddClick(FindNamedControl(OkControlID), ToggleScript(False) & OnOkScript & ";return false;")
                If Not String.IsNullOrEmpty(BehaviorID) Then
                    ScriptManager.RegisterStartupScript(Me, GetType(ModalPopupExtender), ClientID,
                        "window['" & BehaviorID & "']={show:function(){" & ToggleScript(True) & "},hide:function(){" & ToggleScript(False) & "}};", True)
                End If
            End If
        End Sub

        Private Shared Sub AddClick(objControl As Control, strScript As String)
            If objControl Is Nothing Then Return
            If TypeOf objControl Is IAttributeAccessor AndAlso Not TypeOf objControl Is ExtenderControlBase Then
                Dim objAccessor As IAttributeAccessor = CType(objControl, IAttributeAccessor)
                objAccessor.SetAttribute("onclick", strScript & objAccessor.GetAttribute("onclick"))
            End If
        End Sub

        Protected Overrides Sub Render(writer As HtmlTextWriter)
            Dim bVisible As Boolean = IsShown
            writer.Write("<input type=""hidden"" id=""" & ClientID & "_ClientState"" name=""" & StateFieldName &
                         """ value=""" & If(bVisible, "true", "false") & """ />")
            writer.Write("<div id=""" & BackgroundId & """ class=""" & HttpUtility.HtmlAttributeEncode(BackgroundCssClass) &
                         """ style=""display:" & If(bVisible, "block", "none") &
                         ";position:fixed;left:0;top:0;width:100%;height:100%;z-index:10000;background-color:rgba(0,0,0,0.4);""></div>")
        End Sub
    End Class

    ''' <summary>State of a finished upload.</summary>
    Public Enum AsyncFileUploadState
        Unknown = 0
        Success = 1
        Failed = 2
    End Enum

    ''' <summary>What UploadedComplete tells about the uploaded file.</summary>
    Public Class AsyncFileUploadEventArgs
        Inherits EventArgs

        Public Sub New(state As AsyncFileUploadState, statusMessage As String, fileName As String, fileSize As String)
            Me.State = state
            Me.StatusMessage = statusMessage
            Me.FileName = fileName
            Me.FileSize = fileSize
        End Sub

        Public ReadOnly Property State As AsyncFileUploadState
        Public ReadOnly Property StatusMessage As String
        Public ReadOnly Property FileName As String
        Public ReadOnly Property FileSize As String
    End Class

    ''' <summary>
    ''' A plain file input. When a postback carries a file for it, UploadedComplete is raised in the
    ''' postback-data phase (after Page_Load, before the click events). The page's form has to post
    ''' as a full postback (not from an UpdatePanel) for the file to arrive.
    ''' </summary>
    Public Class AsyncFileUpload
        Inherits FileUpload
        Implements IPostBackDataHandler

        Public Event UploadedComplete As EventHandler(Of AsyncFileUploadEventArgs)

        Private bRaised As Boolean

        Public ReadOnly Property ContentType As String
            Get
                Return If(PostedFile Is Nothing, "", PostedFile.ContentType)
            End Get
        End Property

        Protected Overrides Sub OnInit(e As EventArgs)
            MyBase.OnInit(e)
            If Page IsNot Nothing Then Page.RegisterRequiresPostBack(Me)
        End Sub

        Protected Overrides Sub OnPreRender(e As EventArgs)
            MyBase.OnPreRender(e)
            If Page IsNot Nothing Then
                Page.RegisterRequiresPostBack(Me)
                If Page.Form IsNot Nothing Then Page.Form.Enctype = "multipart/form-data"
            End If
        End Sub

        Public Function LoadPostData(postDataKey As String, postCollection As Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            Return HasFile AndAlso Not bRaised
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
            If bRaised Then Return
            bRaised = True
            OnUploadedComplete(New AsyncFileUploadEventArgs(AsyncFileUploadState.Success, "", FileName,
                                                            PostedFile.ContentLength.ToString()))
        End Sub

        Protected Overridable Sub OnUploadedComplete(e As AsyncFileUploadEventArgs)
            RaiseEvent UploadedComplete(Me, e)
        End Sub
    End Class

End Namespace
