<%@ WebService Language="C#" CodeBehind="ErrorLogService.asmx.cs" Class="ZaltaZa.ErrorLogService" %>
