' Reads questions from an XML file whose path is fixed at construction and returns them as a
' Collection of Pregunta. Each Get call reloads the file and builds one Pregunta per pregunta
' element in document order; the two option-loading calls also gather each respuesta child as a
' Respuesta. The working fields are shared and overwritten by every call.
Imports System.Xml

Public Class PreguntaDAO

    ''' <summary>
    ''' Set only by the second constructor; after the parameterless one it stays Nothing, so
    ''' doc.Load gets no path.
    ''' </summary>
    Private _strXMLPath As String = Nothing
    Dim m_nodelist As XmlNodeList = Nothing
    Dim m_node As XmlNode = Nothing
    ''' <summary>
    ''' A new Collection is made on each call, so collections returned earlier are not altered by
    ''' later calls.
    ''' </summary>
    Dim preguntas As Collection = Nothing
    Dim doc As XmlDocument = Nothing
    Dim pregunta As Pregunta

    Public Sub New()

    End Sub

    Public Sub New(ByVal strRuta As String)
        _strXMLPath = strRuta
    End Sub

    Public Function GetPreguntasXML() As Collection
        Try
            doc = New XmlDocument()
            ' With no resolver, external DTDs or entities that the file refers to are not fetched.
            doc.XmlResolver = Nothing
            doc.Load(_strXMLPath)
            ' This is an absolute path, so a root not named preguntas yields an empty node list
            ' and an empty Collection.
            m_nodelist = doc.SelectNodes("/preguntas/pregunta")
            preguntas = New Collection
            For Each m_node In m_nodelist
                pregunta = New Pregunta()
                ' A pregunta without a texto child makes SelectSingleNode return Nothing, and
                ' reading InnerText then throws, which the general handler rewraps.
                pregunta.Texto = m_node.SelectSingleNode("texto").InnerText
                preguntas.Add(pregunta)
            Next
        Catch ex As XmlException
            ' Both handlers throw a plain Exception, so callers lose the original type; only the
            ' second one adds the stack trace.
            Throw New Exception("ERROR: " + ex.Message)
        Catch ex As Exception
            Throw New Exception("ERROR: " + ex.Message + " : " + ex.StackTrace)
        End Try

        Return preguntas
    End Function

    ''' <summary>
    ''' Takes every respuesta child whatever their number; no count is checked.
    ''' </summary>
    Public Function GetPreguntasCon3OpcionesXML() As Collection

        Try
            doc = New XmlDocument()
            doc.XmlResolver = Nothing
            doc.Load(_strXMLPath)
            m_nodelist = doc.SelectNodes("/preguntas/pregunta")
            preguntas = New Collection
            For Each m_node In m_nodelist
                pregunta = New Pregunta()
                With pregunta
                    .Texto = m_node.SelectSingleNode("texto").InnerText
                    ' This is a relative path, so it takes direct respuesta children only, kept in
                    ' document order in the 1-based Collection.
                    Dim m_nodelistRespuestas As XmlNodeList = m_node.SelectNodes("respuesta")
                    Dim respuestas As New Collection()
                    Dim respuesta As Respuesta
                    For Each nodoRespuesta As XmlNode In m_nodelistRespuestas
                        respuesta = New Respuesta()
                        respuesta.Texto = nodoRespuesta.SelectSingleNode("texto").InnerText
                        respuesta.Valor = nodoRespuesta.SelectSingleNode("valor").InnerText
                        respuestas.Add(respuesta)
                    Next
                    .Respuestas = respuestas
                End With

                preguntas.Add(pregunta)
            Next
        Catch ex As XmlException
            Throw New Exception("ERROR: " + ex.Message)
        Catch ex As Exception
            Throw New Exception("ERROR: " + ex.Message + " : " + ex.StackTrace)
        End Try

        Return preguntas
    End Function

    ''' <summary>
    ''' Same steps as GetPreguntasCon3OpcionesXML; no option count is checked here either.
    ''' </summary>
    Public Function GetPreguntasCon2OpcionesXML() As Collection
        Try
            doc = New XmlDocument()
            doc.XmlResolver = Nothing
            doc.Load(_strXMLPath)
            m_nodelist = doc.SelectNodes("/preguntas/pregunta")
            preguntas = New Collection
            For Each m_node In m_nodelist
                pregunta = New Pregunta()
                With pregunta
                    .Texto = m_node.SelectSingleNode("texto").InnerText
                    Dim m_nodelistRespuestas As XmlNodeList = m_node.SelectNodes("respuesta")
                    Dim respuestas As New Collection()
                    Dim respuesta As Respuesta
                    For Each nodoRespuesta As XmlNode In m_nodelistRespuestas
                        respuesta = New Respuesta()
                        respuesta.Texto = nodoRespuesta.SelectSingleNode("texto").InnerText
                        respuesta.Valor = nodoRespuesta.SelectSingleNode("valor").InnerText
                        respuestas.Add(respuesta)
                    Next
                    .Respuestas = respuestas
                End With

                preguntas.Add(pregunta)
            Next
        Catch ex As XmlException
            Throw New Exception("ERROR: " + ex.Message)
        Catch ex As Exception
            Throw New Exception("ERROR: " + ex.Message + " : " + ex.StackTrace)
        End Try

        Return preguntas
    End Function

End Class
