''' <summary>
''' Holds one answer option's text and its valor, both kept as the raw strings read from the XML,
''' with no parsing or checking.
''' </summary>
Public Class Respuesta

    Dim _texto As String
    Dim _valor As String

    Public Property Texto() As String
        Get
            Return _texto
        End Get
        Set(ByVal value As String)
            _texto = value
        End Set
    End Property

    Public Property Valor() As String
        Get
            Return _valor
        End Get
        Set(ByVal value As String)
            _valor = value
        End Set
    End Property

End Class
