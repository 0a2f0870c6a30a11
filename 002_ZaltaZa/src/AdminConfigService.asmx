<%@ WebService Language="C#" CodeBehind="AdminConfigService.asmx.cs" Class="ZaltaZa.AdminConfigService" %>
