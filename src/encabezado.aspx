<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="encabezado.aspx.vb" Inherits="testProduccion.encabezado" %>
<div id="encabezado"><h2>Centro de ayuda psicologica</h2><p>Cuestionarios de orientacion</p></div>
