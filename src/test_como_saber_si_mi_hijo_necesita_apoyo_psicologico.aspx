<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="test_como_saber_si_mi_hijo_necesita_apoyo_psicologico.aspx.vb" Inherits="testProduccion.TEST_test_como_saber_si_mi_hijo_necesita_apoyo_psicologico" %>
<html>
<head><meta charset="utf-8" /><title>Test como saber si mi hijo necesita apoyo psicologico</title></head>
<body>
<% Server.Execute("encabezado.aspx") %>
<form name="form1" id="form1" method="post">
<%= ElementosWeb.GeneraCuestionario2OpcionesMiHijoNecesitaApoyoPicologico("test_como_saber_si_mi_hijo_necesita_apoyo_psicologico", 18, "encabezado", "pregunta") %>
<%= ElementosWeb.GeneraTablaDatosUsuario("Test como saber si mi hijo necesita apoyo psicologico") %>
<p>Comentarios:<br /><textarea name="txt_message" rows="5" cols="60"></textarea></p>
<input type="button" id="cmd_envia" value="Enviar" onclick="validaForm(this.form)" />
<div id="generated"></div>
</form>
<% Server.Execute("pie.aspx") %>
</body>
</html>
