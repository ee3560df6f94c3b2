Imports System.IO
Imports System.Reflection
Imports Xunit

''' <summary>
''' Both the generated HTML and PreguntaDAO are tested here directly, without going through the
''' site.
''' </summary>
Public Class ElementosWebTests

    ' Every ElementosWeb.GeneraCuestionario... method, called as the site calls it, from src/.
    Private Shared Function Genera(ByVal xml As String) As List(Of String)
        ' The current directory belongs to the whole process, and it is set to src so that
        ' relative XML paths resolve the same way they do on the site.
        Environment.CurrentDirectory = Path.Combine(Raiz, "src")
        Dim html As New List(Of String)
        For Each metodo As MethodInfo In GetType(ElementosWeb).GetMethods()
            If metodo.Name.StartsWith("GeneraCuestionario") Then
                ' Each method is shared (its target is Nothing) and takes the XML name, a Short,
                ' and two strings.
                html.Add(CStr(metodo.Invoke(Nothing, New Object() {xml, 18S, "encabezado", "pregunta"})))
            End If
        Next
        ' Adding, removing or renaming a public method that starts with GeneraCuestionario breaks
        ' this count of 11.
        Assert.Equal(11, html.Count)
        Return html
    End Function

    Private Shared Function Archivo(ByVal contenido As String) As String
        ' GetTempFileName creates an empty file, which is then overwritten; the file is never
        ' deleted.
        Dim ruta As String = Path.GetTempFileName()
        File.WriteAllText(ruta, contenido)
        Return ruta
    End Function

    <Fact>
    Public Sub NumPregsEsElNumeroDePreguntasMasUno()
        For Each html As String In Genera("test_como_saber_si_mi_hijo_necesita_apoyo_psicologico")
            ' numpregs is one more than the highest radio index, so its 20 pairs with
            ' rdbtn_resp_19 as the last group.
            Assert.Contains("value=""20"" name=""numpregs""", html)
            Assert.Contains("name=""rdbtn_resp_19""", html)
            Assert.DoesNotContain("name=""rdbtn_resp_20""", html)
        Next
    End Sub

    <Fact>
    Public Sub SinArchivoXmlDaFilasDeErrorYNingunCampoOculto()
        For Each html As String In Genera("no_existe")
            Assert.Contains("==ERROR AL GENERAR EL CUESTIONARIO==", html)
            ' With no hidden fields, a page built from a missing file posts neither numpregs nor
            ' the questionnaire number.
            Assert.DoesNotContain("type=""hidden""", html)
        Next
    End Sub

    <Fact>
    Public Sub PreguntaSinTextoEsUnError()
        Dim dao As New PreguntaDAO(Archivo("<preguntas><pregunta><respuesta><texto>SI</texto><valor>1</valor></respuesta></pregunta></preguntas>"))
        ' A question without texto makes every reader throw a plain Exception whose message starts
        ' with "ERROR: ".
        Assert.StartsWith("ERROR: ", Assert.Throws(Of Exception)(Function() dao.GetPreguntasXML()).Message)
        Assert.StartsWith("ERROR: ", Assert.Throws(Of Exception)(Function() dao.GetPreguntasCon2OpcionesXML()).Message)
        Assert.StartsWith("ERROR: ", Assert.Throws(Of Exception)(Function() dao.GetPreguntasCon3OpcionesXML()).Message)
    End Sub

    <Fact>
    Public Sub OtraRaizNoDaPreguntas()
        Dim dao As New PreguntaDAO(Archivo("<cuestionario><pregunta><texto>Hola</texto></pregunta></cuestionario>"))
        ' A root other than preguntas is not an error; it simply yields empty lists.
        Assert.Equal(0, dao.GetPreguntasXML().Count)
        Assert.Equal(0, dao.GetPreguntasCon2OpcionesXML().Count)
        Assert.Equal(0, dao.GetPreguntasCon3OpcionesXML().Count)
    End Sub

End Class
