<%@ WebService Language="C#" CodeBehind="DocumentManagementService1.asmx.cs" Class="ZaltaZa.DocumentManagementService1" %>
