<%@ Application Codebehind="Global.asax.cs" Inherits="ZaltaZa.Global" Language="C#" %>
