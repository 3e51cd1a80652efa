<%@ WebHandler Language="C#" CodeBehind="GetElectronicSignature.ashx.vb" Class="DalmeNex.GetElectronicSignature" %>
