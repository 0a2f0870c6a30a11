<%@ WebService Language="C#" CodeBehind="DataServices.asmx.cs" Class="ZaltaZas.DataService" %>
