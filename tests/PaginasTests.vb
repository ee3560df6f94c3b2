Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml
Imports Xunit

''' <summary>
''' Each page is fetched from the running site and checked against the XML file it is built from.
''' </summary>
Public Class PaginasTests

    ' The page shows every question of its XML file, its questionnaire number, the header and the
    ' footer, and its script posts to a page that the site serves.
    Private Shared Sub Comprueba(ByVal url As String, ByVal xml As String, ByVal num As Integer)
        Dim html As String = Pagina(url)
        Dim doc As New XmlDocument()
        doc.Load(Path.Combine(Raiz, "src", "xml", xml & ".xml"))
        ' Only texto nodes under the preguntas root are counted, so a file with another root fails
        ' the check below instead of passing with nothing compared.
        Dim textos As XmlNodeList = doc.SelectNodes("/preguntas/pregunta/texto")
        Assert.NotEqual(0, textos.Count)
        For Each texto As XmlNode In textos
            ' The raw InnerText is searched for, so text that the page HTML-encodes differently
            ' would not be found.
            Assert.Contains(texto.InnerText, html)
        Next
        Assert.Contains("value=""" & num & """ name=""numcuestionario""", html)
        Assert.Contains("<div id=""encabezado"">", html)
        Assert.Contains("<div id=""pie"">", html)
        ' An empty result, when the script has no form.action, fails the next assertion.
        Dim accion As String = Regex.Match(html, "form\.action=""([^""]+)""").Groups(1).Value
        Assert.Equal("confirmacion.aspx", accion)
        ' A GET to the target must also return 200, not only the POST.
        Pagina(accion)
    End Sub

    <Fact>
    Public Sub PaginaDeTresOpciones()
        Comprueba("test_agorafobia.aspx", "test_agorafobia", 1)
    End Sub

    <Fact>
    Public Sub PaginaSiNo()
        Comprueba("test_depresion.aspx", "test_depresion", 16)
    End Sub

    <Fact>
    Public Sub PaginaDePosicionesFijas()
        Comprueba("test_anorgasmia.aspx", "test_anorgasmia", 23)
    End Sub

    <Fact>
    Public Sub TestDinamicoConDosTipos()
        ' testDinamico takes its type, XML, number and title from the query string, so the same
        ' XML file can serve a different questionnaire number, as test_depresion does here with
        ' 22.
        Comprueba("testDinamico.aspx?tipo=2OpcionesTrastornoDeEreccion&xml=test_depresion&num=22&titulo=Ereccion", "test_depresion", 22)
        ' Both calls go through the same testDinamico page, and each is checked against the
        ' question file and number named in its own query string.
        Comprueba("testDinamico.aspx?tipo=2Opciones_EHL&xml=test_bulimia&num=35&titulo=Panico", "test_bulimia", 35)
    End Sub

End Class
