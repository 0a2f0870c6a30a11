<%@ WebHandler Language="C#" CodeBehind="FileUploadHandler.ashx.cs" Class="ZaltaZa.FileUploadHandler" %>
