<%@ Control Language="C#" AutoEventWireup="false" CodeBehind="FormTagD.ascx.vb" Inherits="DalmeNex.FormTagD" %>
</div>
</div>
