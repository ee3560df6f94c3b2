<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="test_acepto_mi_destino.aspx.vb" Inherits="testProduccion.TEST_test_acepto_mi_destino" %>
<html>
<head><meta charset="utf-8" /><title>Test acepto mi destino</title></head>
<body>
<% Server.Execute("encabezado.aspx") %>
<form name="form1" id="form1" method="post">
<%= ElementosWeb.GeneraCuestionario2Opciones("test_acepto_mi_destino", 28, "encabezado", "pregunta") %>
<%= ElementosWeb.GeneraTablaDatosUsuario("Test acepto mi destino") %>
<p>Comentarios:<br /><textarea name="txt_message" rows="5" cols="60"></textarea></p>
<input type="button" id="cmd_envia" value="Enviar" onclick="validaForm(this.form)" />
<div id="generated"></div>
</form>
<% Server.Execute("pie.aspx") %>
</body>
</html>
