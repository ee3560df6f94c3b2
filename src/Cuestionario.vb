''' <summary>
''' Holds one questionnaire as filled in: the respondent's contact details, an array of Pregunta, a
''' score and a message. It computes nothing itself, so Puntuacion and Mensaje hold whatever the
''' caller assigns.
''' </summary>
Public Class Cuestionario
#Region "Atributos"
    Private _strTitulo As String
    Private _strNickUsuario As String
    Private _strSexo As String
    Private _strTelefono As String
    Private _strEmail As String
    ''' <summary>
    ''' The getter returns the stored array itself, so a caller that changes its elements changes
    ''' this questionnaire's questions.
    ''' </summary>
    Private _preguntas() As Pregunta
    ''' <summary>
    ''' Int16, so a score above 32767 cannot be stored.
    ''' </summary>
    Private _intPuntuacion As Int16
    Private _strMensaje As String
#End Region
#Region "Propiedades"
    Public Property Titulo() As String
        Get
            Return _strTitulo
        End Get
        Set(ByVal Value As String)
            _strTitulo = Value
        End Set
    End Property
    Public Property NickUsuario() As String
        Get
            Return _strNickUsuario
        End Get
        Set(ByVal Value As String)
            _strNickUsuario = Value
        End Set
    End Property
    Public Property Sexo() As String
        Get
            Return _strSexo
        End Get
        Set(ByVal Value As String)
            _strSexo = Value
        End Set
    End Property
    Public Property Telefono() As String
        Get
            Return _strTelefono
        End Get
        Set(ByVal Value As String)
            _strTelefono = Value
        End Set
    End Property
    Public Property Email() As String
        Get
            Return _strEmail
        End Get
        Set(ByVal Value As String)
            _strEmail = Value
        End Set
    End Property
    ''' <summary>
    ''' Nothing is a valid value here. Callers that loop over the questions must check for it.
    ''' </summary>
    Public Property Preguntas() As Pregunta()
        Get
            Return _preguntas
        End Get
        Set(ByVal Value As Pregunta())
            _preguntas = Value
        End Set
    End Property
    Public Property Puntuacion() As Int16
        Get
            Return _intPuntuacion
        End Get
        Set(ByVal Value As Int16)
            _intPuntuacion = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored text only. It is not derived from Puntuacion.
    ''' </summary>
    Public Property Mensaje() As String
        Get
            Return _strMensaje
        End Get
        Set(ByVal Value As String)
            _strMensaje = Value
        End Set
    End Property
#End Region


End Class
