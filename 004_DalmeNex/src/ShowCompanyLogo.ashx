<%@ WebHandler Language="C#" CodeBehind="ShowCompanyLogo.ashx.vb" Class="DalmeNex.ShowCompanyLogo" %>
