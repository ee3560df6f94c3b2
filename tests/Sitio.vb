Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Text
Imports Xunit

' The site started by start.sh, as the tests reach it.
Public Module Sitio
    Public ReadOnly Cliente As New HttpClient With {.BaseAddress = New Uri("http://127.0.0.1:8080/"), .Timeout = TimeSpan.FromMinutes(3)}
    ' The repository's root; the test assembly is built into tests/bin/.
    Public ReadOnly Raiz As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", ".."))

    Public Function Lee(ByVal respuesta As HttpResponseMessage) As String
        Assert.Equal(HttpStatusCode.OK, respuesta.StatusCode)
        Return Encoding.UTF8.GetString(respuesta.Content.ReadAsByteArrayAsync().Result)
    End Function

    Public Function Pagina(ByVal url As String) As String
        Return Lee(Cliente.GetAsync(url).Result)
    End Function
End Module
