<%@ Application Codebehind="Global.asax.cs" Inherits="Presentacion.Global" Language="C#" %>
