<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="test_como_es_la_relacion_con_mi_hijo_adolescente.aspx.vb" Inherits="testProduccion.TEST_test_como_es_la_relacion_con_mi_hijo_adolescente" %>
<html>
<head><meta charset="utf-8" /><title>Test como es la relacion con mi hijo adolescente</title></head>
<body>
<% Server.Execute("encabezado.aspx") %>
<form name="form1" id="form1" method="post">
<%= ElementosWeb.GeneraCuestionario2Opciones("test_como_es_la_relacion_con_mi_hijo_adolescente", 29, "encabezado", "pregunta") %>
<%= ElementosWeb.GeneraTablaDatosUsuario("Test como es la relacion con mi hijo adolescente") %>
<p>Comentarios:<br /><textarea name="txt_message" rows="5" cols="60"></textarea></p>
<input type="button" id="cmd_envia" value="Enviar" onclick="validaForm(this.form)" />
<div id="generated"></div>
</form>
<% Server.Execute("pie.aspx") %>
</body>
</html>
