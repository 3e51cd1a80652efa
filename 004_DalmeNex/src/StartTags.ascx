<%@ Control Language="C#" AutoEventWireup="false" CodeBehind="StartTags.ascx.vb" Inherits="DalmeNex.StartTags" %>
