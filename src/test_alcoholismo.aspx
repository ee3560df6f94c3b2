<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="test_alcoholismo.aspx.vb" Inherits="testProduccion.TEST_test_alcoholismo" %>
<html>
<head><meta charset="utf-8" /><title>Test de alcoholismo</title></head>
<body>
<% Server.Execute("encabezado.aspx") %>
<form name="form1" id="form1" method="post">
<%= ElementosWeb.GeneraCuestionario2Opciones("test_alcoholismo", 8, "encabezado", "pregunta") %>
<%= ElementosWeb.GeneraTablaDatosUsuario("Test de alcoholismo") %>
<p>Comentarios:<br /><textarea name="txt_message" rows="5" cols="60"></textarea></p>
<input type="button" id="cmd_envia" value="Enviar" onclick="validaForm(this.form)" />
<div id="generated"></div>
</form>
<% Server.Execute("pie.aspx") %>
</body>
</html>
