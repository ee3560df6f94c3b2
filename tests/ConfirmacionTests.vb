Imports System.Configuration
Imports System.IO
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' Each test drives the site that Cliente points at and then checks its side effects in
''' run/mail.log or in the dated log file, so the site must be running before these tests start.
''' </summary>
Public Class ConfirmacionTests

    ' Posts what a questionnaire page posts and returns the text that confirmacion.aspx shows.
    Private Shared Function Envia(ByVal nombre As String, ByVal correo As String, ByVal num As String, ByVal evaluacion As String, Optional ByVal edad As String = "34") As String
        ' The keys are the form field names that confirmacion.aspx reads; edad defaults to "34",
        ' so a test has to pass "" explicitly to check a blank age.
        Dim campos As New Dictionary(Of String, String) From {
            {"txt_nombre", nombre}, {"txt_from", correo}, {"txt_edad", edad}, {"sexo", "Femenino"},
            {"txt_telefono", "5551234"}, {"txt_message", "Duermo mal desde hace meses"},
            {"subject", "Test de depresion"}, {"numcuestionario", num}, {"evaluacion", evaluacion}}
        ' .Result blocks until the response arrives, and Lee fails the test unless the status is
        ' 200.
        Dim html As String = Lee(Cliente.PostAsync("confirmacion.aspx", New FormUrlEncodedContent(campos)).Result)
        ' The header and footer are checked before the result is extracted, so every outcome,
        ' including an error message, must still render the full page layout.
        Assert.Contains("<div id=""encabezado"">", html)
        Assert.Contains("<div id=""pie"">", html)
        ' Singleline lets the lazy group span line breaks, and it stops at the first closing div;
        ' when nothing matches, Groups(1).Value is "", not Nothing.
        Return Regex.Match(html, "<div id=""Literal1"">(.*?)</div>", RegexOptions.Singleline).Groups(1).Value
    End Function

    ' The message that the mail server received for this visitor, or Nothing.
    Private Shared Function Correo(ByVal nombre As String) As String
        ' The log is cut at each dashed END MESSAGE separator and the first piece that mentions
        ' the name is returned, which is why every test uses a GUID-based name.
        For Each mensaje As String In Regex.Split(File.ReadAllText(Path.Combine(Raiz, "run", "mail.log")), "-+ END MESSAGE -+")
            If mensaje.Contains(nombre) Then Return mensaje
        Next
        ' Nothing means the server never mailed this visitor, which is what the invalid-sender
        ' test requires.
        Return Nothing
    End Function

    <Fact>
    Public Sub EnviaYMuestraElPrediagnostico()
        ' The "N" format gives 32 hex digits without hyphens, so messages from earlier runs in the
        ' same mail.log cannot match.
        Dim nombre As String = "Visitante " & Guid.NewGuid().ToString("N")
        Dim mensaje As String = ConfigurationManager.AppSettings("msj_depresion_2")
        ' Questionnaire 16 with score 6 sits exactly on the threshold in
        ' UmbralSeparaPrimerYSegundoMensaje, so the page must show msj_depresion_2.
        Assert.Equal(mensaje, Envia(nombre, "visitante@example.com", "16", "6"))
        Dim mail As String = Correo(nombre)
        Assert.NotNull(mail)
        Assert.Contains("To: " & ConfigurationManager.AppSettings("EMAILDESTINATARIO_VELMETRA"), mail)
        ' CC holds a comma-separated list of exactly two addresses, and each is trimmed because
        ' spaces after the commas are allowed.
        Dim copias As String() = ConfigurationManager.AppSettings("CC").Split(","c)
        Assert.Equal(2, copias.Length)
        For Each copia As String In copias
            Assert.Contains(copia.Trim(), mail)
        Next
        Assert.Contains("Subject: Test de depresion", mail)
        Assert.Contains(mensaje, mail)
    End Sub

    <Fact>
    Public Sub SinEdadTambienSeEnvia()
        Dim nombre As String = "Visitante " & Guid.NewGuid().ToString("N")
        Assert.Equal(ConfigurationManager.AppSettings("msj_depresion_2"), Envia(nombre, "visitante@example.com", "16", "6", ""))
        Assert.NotNull(Correo(nombre))
    End Sub

    <Fact>
    Public Sub ElNumeroEligeLaRegla()
        ' For an unknown number, the page shows the error text from ObtenMensajeDeEvaluacion in
        ' place of a message.
        Assert.Contains("Numero de cuestionario no valido", Envia("Visitante", "visitante@example.com", "99", "3"))
        ' Number 35 has to reach the pattern evaluator; "111_18" yields _2 there, while the
        ' numeric evaluator rejects 35 as invalid.
        Assert.Equal(ConfigurationManager.AppSettings("msj_ataques_de_panico_2"), Envia("Visitante", "visitante@example.com", "35", "111_18"))
    End Sub

    <Fact>
    Public Sub RemitenteInvalidoSeRegistraEnElLog()
        ' The file name joins day, month and year without padding or separators, so the 5th of
        ' month 3 gives a name that starts with "53".
        Dim log As String = Path.Combine(Raiz, "src", ConfigurationManager.AppSettings("logPath"), Now.Day & Now.Month & Now.Year & ".log")
        Dim previa As String = "linea previa " & Guid.NewGuid().ToString("N")
        ' A unique marker line is written before the request, so the search below starts after it.
        File.AppendAllText(log, previa & Environment.NewLine)
        Dim nombre As String = "Visitante " & Guid.NewGuid().ToString("N")

        Dim errorMostrado As String = Envia(nombre, "no es un correo", "16", "2")

        Assert.NotEqual("", errorMostrado)
        Assert.Null(Correo(nombre))
        ' Other tests may log at the same time, so the line is looked for after the earlier one.
        Dim lineas As String() = File.ReadAllLines(log)
        Dim i As Integer = Array.IndexOf(lineas, previa)
        Assert.True(i >= 0)
        ' The logged line must end with exactly the text the page showed, so the page logs and
        ' displays the same string.
        Assert.Contains(lineas.Skip(i + 1), Function(l) l.EndsWith("[confirmacion] [ERROR] ==>" & errorMostrado))
    End Sub

    <Fact>
    Public Sub UnLoggerGuardadoFechaCadaLineaAlEscribirla()
        Dim carpeta As String = ConfigurationManager.AppSettings("logPath")
        ' Here logPath resolves against the working directory, not against Raiz/src, and the
        ' folder must exist before the Logger writes to it.
        Directory.CreateDirectory(carpeta)
        Dim log As New Logger(NameOf(ConfirmacionTests))
        ' The 1.1-second pause means a timestamp taken when the Logger was built would fall before
        ' antes and fail the check.
        Threading.Thread.Sleep(1100)
        Dim ahora As Date = Now
        ' antes is ahora cut to the whole second, because the line's timestamp may carry no
        ' fractions; for example, 10:00:05.700 becomes 10:00:05.000.
        Dim antes As Date = ahora.AddTicks(-(ahora.Ticks Mod TimeSpan.TicksPerSecond))
        Dim marca As String = Guid.NewGuid().ToString("N")
        log.errors(marca)
        ' carpeta is joined directly to the file name, so logPath must end with a path separator
        ' for the file to land inside the folder.
        Dim linea As String = File.ReadAllLines(carpeta & Now.Day & Now.Month & Now.Year & ".log").Last(Function(l) l.EndsWith(marca))
        ' The timestamp is the text before the first " [", parsed with Date.Parse in the current
        ' culture.
        Assert.True(Date.Parse(linea.Substring(0, linea.IndexOf(" ["))) >= antes, linea)
    End Sub

End Class
