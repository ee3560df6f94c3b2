<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="confirmacion.aspx.vb" Inherits="testProduccion.confirmacion" %>
<html>
<head id="Head1" runat="server"><meta charset="utf-8" /><title>Prediagnostico</title></head>
<body>
<% Server.Execute("encabezado.aspx") %>
<div id="Literal1" runat="server"></div>
<% Server.Execute("pie.aspx") %>
</body>
</html>
