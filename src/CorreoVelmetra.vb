''' <summary>
''' Extends Correo with the details of a questionnaire respondent and the evaluation they received.
''' It adds stored properties only, so sending still happens through the inherited envia.
''' </summary>
Public Class CorreoVelmetra
    Inherits Correo

#Region "atributos"
    Private _strNombre As String
    ''' <summary>
    ''' Int16, so values are limited to -32768 through 32767.
    ''' </summary>
    Private _intEdad As Int16
    Private _strComentarios As String
    Private _strSexo As String
    Private _strTelefono As String
    ''' <summary>
    ''' This is a separate field from the base class's private _strMensaje. It backs
    ''' MensajeDeEvaluacion, not the inherited Mensaje that envia sends as the body.
    ''' </summary>
    Private _strMensaje As String
    Private _strEvaluacion As String
    Private _intNumeroCuestionario As Int16

#End Region

#Region "Propiedades"
    Public Property Nombre() As String
        Get
            Return _strNombre
        End Get
        Set(ByVal Value As String)
            _strNombre = Value
        End Set
    End Property

    Public Property Edad() As Int16
        Get
            Return _intEdad
        End Get
        Set(ByVal Value As Int16)
            _intEdad = Value
        End Set
    End Property
    Public Property Comentarios() As String
        Get
            Return _strComentarios
        End Get
        Set(ByVal value As String)
            _strComentarios = value
        End Set
    End Property
    Public Property Sexo() As String
        Get
            Return _strSexo
        End Get
        Set(ByVal value As String)
            _strSexo = value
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
    ''' <summary>
    ''' Setting this does not change the mail body. To send the evaluation, the caller must place it
    ''' into Mensaje.
    ''' </summary>
    Public Property MensajeDeEvaluacion() As String
        Get
            Return _strMensaje
        End Get
        Set(ByVal Value As String)
            _strMensaje = Value
        End Set
    End Property
    Public Property Evaluacion() As String
        Get
            Return _strEvaluacion
        End Get
        Set(ByVal Value As String)
            _strEvaluacion = Value
        End Set
    End Property
    ''' <summary>
    ''' Int16, like Edad, so the range is -32768 through 32767.
    ''' </summary>
    Public Property NumeroCuestionario() As Int16
        Get
            Return _intNumeroCuestionario
        End Get
        Set(ByVal Value As Int16)
            _intNumeroCuestionario = Value
        End Set
    End Property
#End Region


End Class
