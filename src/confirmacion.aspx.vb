Imports System.Configuration
Imports System.Web.Mail

Partial Class confirmacion
    Inherits System.Web.UI.Page

    Sub EnviaCorreo(ByRef mensaje As String)
        Dim correo As New Correo
        With correo
            .Remitente = Request("txt_nombre").ToString.Trim & " <" & Request("txt_from").ToString.Trim & "> "
            .Destinatario = ConfigurationManager.AppSettings("EMAILDESTINATARIO_VELMETRA")
            Try
                .CC = ConfigurationManager.AppSettings("CC").Trim.Split(","c)
            Catch ex As Exception
            End Try
            .bodyHTML = True
            .Asunto = Request("subject").ToString.Trim
            .Mensaje = Utilerias.GeneraBodyMail(Server.HtmlEncode(.Asunto), Server.HtmlEncode(Request("txt_nombre").ToString.Trim), Server.HtmlEncode(Request("txt_from").ToString.Trim), CShort(Request("txt_edad").ToString.Trim), Server.HtmlEncode(Request("sexo").ToString.Trim) _
                                      , Server.HtmlEncode(Request("txt_telefono").ToString.Trim), mensaje, Server.HtmlEncode(Request("txt_message").ToString.Trim), ConfigurationManager.AppSettings("STYLE_TABLAS_ENCABEZADO") _
                                      , ConfigurationManager.AppSettings("STYLE_TABLAS_CONTENIDO"))
            .envia()
        End With
    End Sub

End Class
