<%@ Control Language="C#" AutoEventWireup="false" CodeBehind="FormTagB.ascx.vb" Inherits="DalmeNex.FormTagB" %>
</div>
</div>
