''' <summary>
''' Holds one question's text and, when loaded with options, a Collection of Respuesta objects;
''' Respuestas stays Nothing unless a caller sets it.
''' </summary>
Public Class Pregunta

    Private _strTexto As String
    Private _respuestas As Collection

    Public Property Texto() As String
        Get
            Return _strTexto
        End Get
        Set(ByVal value As String)
            _strTexto = value
        End Set
    End Property

    Public Property Respuestas() As Collection
        Get
            Return _respuestas
        End Get
        Set(ByVal value As Collection)
            _respuestas = value
        End Set
    End Property
End Class
