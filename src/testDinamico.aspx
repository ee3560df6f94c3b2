<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="testDinamico.aspx.vb" Inherits="testProduccion.testDinamico" %>
<html>
<head id="Head1" runat="server"><meta charset="utf-8" /><title>Cuestionario</title></head>
<body>
<% Server.Execute("encabezado.aspx") %>
<form name="form1" id="form1" method="post">
<%= GetType(ElementosWeb).GetMethod("GeneraCuestionario" & Request("tipo")).Invoke(Nothing, New Object() {Request("xml"), CShort(Request("num")), "encabezado", "pregunta"}) %>
<%= ElementosWeb.GeneraTablaDatosUsuario(Server.HtmlEncode(Request("titulo"))) %>
<p>Comentarios:<br /><textarea name="txt_message" rows="5" cols="60"></textarea></p>
<input type="button" id="cmd_envia" value="Enviar" onclick="validaForm(this.form)" />
<div id="generated"></div>
</form>
<% Server.Execute("pie.aspx") %>
</body>
</html>
