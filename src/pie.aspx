<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="pie.aspx.vb" Inherits="testProduccion.pie" %>
<div id="pie"><p>Este cuestionario da un prediagnostico orientativo y no sustituye la consulta con un psicologo.</p></div>
