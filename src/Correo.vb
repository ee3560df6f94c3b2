Imports System.Configuration

''' <summary>
''' Holds the parts of one mail message and sends it over SMTP using host and credentials from app
''' settings. Every property used by envia must be set before it is called.
''' </summary>
Public Class Correo
#Region "atributos"
    Private _strAsunto As String
    Private _strRemitente As String
    Private _strDestinatario As String
    ''' <summary>
    ''' Optional list of copy addresses. Nothing means no copies are added, and each entry is
    ''' trimmed before it is added.
    ''' </summary>
    Private _collectionCC() As String
    Private _strMensaje As String
    Private _boolHTML As Boolean
#End Region
#Region "Propiedades"
    Public Property Asunto() As String
        Get
            Return _strAsunto
        End Get
        Set(ByVal value As String)
            _strAsunto = value
        End Set
    End Property
    Public Property Remitente() As String
        Get
            Return _strRemitente
        End Get
        Set(ByVal value As String)
            _strRemitente = value
        End Set
    End Property
    Public Property Destinatario() As String
        Get
            Return _strDestinatario
        End Get
        Set(ByVal value As String)
            _strDestinatario = value
        End Set
    End Property
    Public Property Mensaje() As String
        Get
            Return _strMensaje
        End Get
        Set(ByVal value As String)
            _strMensaje = value
        End Set
    End Property
    ''' <summary>
    ''' When True, Mensaje is sent as HTML rather than plain text.
    ''' </summary>
    Public Property bodyHTML() As Boolean
        Get
            Return _boolHTML
        End Get
        Set(ByVal value As Boolean)
            _boolHTML = value
        End Set
    End Property
    Public Property CC() As String()
        Get
            Return _collectionCC
        End Get
        Set(ByVal value As String())
            _collectionCC = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Builds a MailMessage from the properties and sends it. Remitente and Destinatario are parsed
    ''' into MailAddress objects here, before the Try, so a missing or malformed address throws to
    ''' the caller unwrapped.
    ''' </summary>
    Public Sub envia()
        Dim mensaje As New System.Net.Mail.MailMessage
        With mensaje
            .From = New System.Net.Mail.MailAddress(Me.Remitente)
            .To.Add(New System.Net.Mail.MailAddress(Me.Destinatario))
            If Not CC Is Nothing Then
                For Each _correo As String In CC
                    .CC.Add(_correo.Trim)
                Next
            End If
            .Subject = Me.Asunto
            .Body = Me.Mensaje
            .IsBodyHtml = Me.bodyHTML
            .Priority = System.Net.Mail.MailPriority.Normal
        End With

        Try
            Using servidor As New System.Net.Mail.SmtpClient
                servidor.Host = ConfigurationManager.AppSettings("STMPSERVER")
                ' The host, user and password come from the app setting keys exactly as they are
                ' spelled here.
                servidor.Credentials = New System.Net.NetworkCredential(ConfigurationManager.AppSettings("STMPUSR"), ConfigurationManager.AppSettings("STMPUSRPASS"))
                servidor.Send(mensaje)
            End Using
        Catch ex As Exception
            ' The new exception's text joins the outer message and the innermost cause on separate
            ' lines. The caught exception is not attached as its InnerException.
            Throw New Exception("ERROR EN EL ENVIO :" & vbCrLf & ex.Message & vbCrLf & "CAUSA: " & ex.GetBaseException.Message)
        Finally
            ' Runs whether Send succeeded or threw.
            mensaje.Dispose()
        End Try
    End Sub

End Class
