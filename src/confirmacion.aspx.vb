Imports System.Configuration

Partial Class confirmacion
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' A non-numeric numcuestionario makes CShort throw here, outside the Try below, so that
        ' error is not logged or shown by this handler.
        Dim numcuestionario As Short = CShort(Request("numcuestionario"))
        Dim mensaje As String
        ' Questionnaires 35 through 37 use the EHL evaluator. For example, 36 goes to
        ' ObtenMensajeDeEvaluacion_EHL and 38 to ObtenMensajeDeEvaluacion.
        If numcuestionario >= 35 And numcuestionario <= 37 Then
            mensaje = Utilerias.ObtenMensajeDeEvaluacion_EHL(numcuestionario, Request("evaluacion"))
        Else
            mensaje = Utilerias.ObtenMensajeDeEvaluacion(numcuestionario, Request("evaluacion"))
        End If
        Try
            ' The mail is sent before the evaluation is shown. If sending fails, the error is
            ' logged and its text is shown instead.
            EnviaCorreo(mensaje)
            ' InnerHtml inserts the evaluation as markup, while the error path below uses
            ' InnerText, which encodes the text.
            Literal1.InnerHtml = mensaje
        Catch ex As Exception
            Dim log As New Logger(GetType(confirmacion).Name)
            log.errors(ex.Message)
            Literal1.InnerText = ex.Message
        End Try
    End Sub

    Sub EnviaCorreo(ByRef mensaje As String)
        Dim correo As New Correo
        ' An age that is empty or not a short is mailed as 0 rather than losing the mail.
        Dim edad As Short
        Short.TryParse(Request("txt_edad").Trim, edad)
        With correo
            ' Uses the "Name <address>" display form, which MailAddress parses in envia.
            .Remitente = Request("txt_nombre").Trim & " <" & Request("txt_from").Trim & "> "
            .Destinatario = ConfigurationManager.AppSettings("EMAILDESTINATARIO_VELMETRA")
            Try
                ' When the CC setting is missing, Trim throws. The empty Catch then leaves CC as
                ' Nothing, and envia adds no copies.
                .CC = ConfigurationManager.AppSettings("CC").Trim.Split(","c)
            Catch ex As Exception
            End Try
            .bodyHTML = True
            .Asunto = Request("subject").Trim
            ' Form fields are HTML-encoded before going into the HTML body. The evaluation text
            ' and the two style settings are passed as they are, and Asunto itself stays unencoded
            ' as the subject.
            .Mensaje = Utilerias.GeneraBodyMail(Server.HtmlEncode(.Asunto), Server.HtmlEncode(Request("txt_nombre").Trim), Server.HtmlEncode(Request("txt_from").Trim), edad, Server.HtmlEncode(Request("sexo").Trim) _
                                      , Server.HtmlEncode(Request("txt_telefono").Trim), mensaje, Server.HtmlEncode(Request("txt_message").Trim), ConfigurationManager.AppSettings("STYLE_TABLAS_ENCABEZADO") _
                                      , ConfigurationManager.AppSettings("STYLE_TABLAS_CONTENIDO"))
            ' Failures from envia propagate to the Catch in Page_Load.
            .envia()
        End With
    End Sub

End Class
