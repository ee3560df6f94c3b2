Imports System.Configuration
Imports Xunit

''' <summary>
''' ObtenMensajeDeEvaluacion takes the score as text, while ObtenMensajeDeEvaluacion_EHL takes an
''' underscore-separated pattern; both return a Web.config message.
''' </summary>
Public Class UtileriasTests

    ' The message that Web.config holds under the key; none may be missing.
    Private Shared Function Msj(ByVal clave As String) As String
        Dim texto As String = ConfigurationManager.AppSettings(clave)
        ' Checking here turns a missing key into a failure that names the key, rather than a
        ' comparison against Nothing.
        Assert.False(String.IsNullOrEmpty(texto), "Web.config lacks " & clave)
        Return texto
    End Function

    ' Each score maps to the key of the same position.
    Private Shared Sub Espera(ByVal num As Short, ByVal puntos As Integer(), ByVal claves As String())
        For i As Integer = 0 To puntos.Length - 1
            ' Scores are passed as strings because the method parses the text itself, as
            ' CalificacionQueNoEsNumero shows.
            Assert.Equal(Msj(claves(i)), Utilerias.ObtenMensajeDeEvaluacion(num, puntos(i).ToString()))
        Next
    End Sub

    Private Shared Sub EsperaEHL(ByVal num As Short, ByVal clave As String, ParamArray calificaciones As String())
        For Each calificacion As String In calificaciones
            ' Every pattern in the list must give the same message.
            Assert.Equal(Msj(clave), Utilerias.ObtenMensajeDeEvaluacion_EHL(num, calificacion))
        Next
    End Sub

    <Fact>
    Public Sub BandasIncluyenAmbosExtremos()
        ' For questionnaire 1, 0–16 gives _1, 17–30 gives _2 and 31–46 gives _3, with both ends of
        ' each band included; -1 and 47 fall outside and get the key with no suffix.
        Espera(1, {-1, 0, 16, 17, 30, 31, 46, 47}, {"msj_agorafobia", "msj_agorafobia_1", "msj_agorafobia_1", "msj_agorafobia_2", "msj_agorafobia_2", "msj_agorafobia_3", "msj_agorafobia_3", "msj_agorafobia"})
        ' For questionnaire 2, 15 gives _1, 16–20 gives _2 and 21–34 gives _3, while -1 and 35 get
        ' the bare key.
        Espera(2, {-1, 15, 16, 20, 21, 34, 35}, {"msj_muerte_ser_querido", "msj_muerte_ser_querido_1", "msj_muerte_ser_querido_2", "msj_muerte_ser_querido_2", "msj_muerte_ser_querido_3", "msj_muerte_ser_querido_3", "msj_muerte_ser_querido"})
        ' For questionnaire 3, the four bands are 4–10, 11–21, 22–31 and 32–42, while 3 and 43 get
        ' the bare key.
        Espera(3, {3, 4, 10, 11, 21, 22, 31, 32, 42, 43}, {"msj_manejo_estres", "msj_manejo_estres_1", "msj_manejo_estres_1", "msj_manejo_estres_2", "msj_manejo_estres_2", "msj_manejo_estres_3", "msj_manejo_estres_3", "msj_manejo_estres_4", "msj_manejo_estres_4", "msj_manejo_estres"})
        ' Questionnaire 4 shares the first two bands with 3, but its _3 band runs from 22 all the
        ' way to 42.
        Espera(4, {3, 4, 10, 11, 21, 22, 42, 43}, {"msj_trastorno_bipolar", "msj_trastorno_bipolar_1", "msj_trastorno_bipolar_1", "msj_trastorno_bipolar_2", "msj_trastorno_bipolar_2", "msj_trastorno_bipolar_3", "msj_trastorno_bipolar_3", "msj_trastorno_bipolar"})
        For Each caso In {(7S, "msj_relacion_familia"), (31S, "msj_relacionpareja")}
            ' For questionnaires 7 and 31, -5 still gives _1, so no lower limit is checked; only
            ' 55 falls outside.
            Espera(caso.Item1, {-5, 29, 30, 42, 43, 54, 55}, {caso.Item2 & "_1", caso.Item2 & "_1", caso.Item2 & "_2", caso.Item2 & "_2", caso.Item2 & "_3", caso.Item2 & "_3", caso.Item2})
        Next
    End Sub

    <Fact>
    Public Sub UmbralSeparaPrimerYSegundoMensaje()
        ' The lowest score that gives _2; one less gives _1.
        For Each caso In {(6S, "msj_consumo_sustancias", 1), (8S, "msj_alcoholismo", 3), (9S, "msj_bulimia", 3),
                          (10S, "msj_coodependencia", 3), (11S, "msj_anorexia", 4), (12S, "msj_trastorno_ansiedad", 5),
                          (13S, "msj_trastorno_personalidad_histrionica", 6), (14S, "msj_trastorno_personalidad_narcisista", 6),
                          (15S, "msj_trastorno_personalidad_antisocial", 6), (16S, "msj_depresion", 6), (17S, "msj_autoestima", 3),
                          (19S, "msj_violenciapareja", 2), (20S, "msj_violenciaseresqueridos", 2), (28S, "msj_aceptomidestino", 4),
                          (29S, "msj_relacionconmihijoadolescente", 3), (30S, "msj_riesgosuicida", 1), (32S, "msj_vejez", 3)}
            ' Only the threshold and the score one below it are checked; for 16, a score of 5
            ' gives msj_depresion_1 and 6 gives _2.
            Espera(caso.Item1, {caso.Item3 - 1, caso.Item3}, {caso.Item2 & "_1", caso.Item2 & "_2"})
        Next
    End Sub

    <Fact>
    Public Sub ConjuntosDeDigitos()
        ' Questionnaire 18 maps scattered values rather than bands: 1 and 4 give _1 while 0 and 5
        ' get the bare key, and 150 gives _2 while 160 gets the bare key.
        Espera(18, {0, 1, 4, 5, 10, 150, 11, 43, 154, 45, 155, 160}, {"msj_infancia_apoyo_psicologico", "msj_infancia_apoyo_psicologico_1", "msj_infancia_apoyo_psicologico_1", "msj_infancia_apoyo_psicologico", "msj_infancia_apoyo_psicologico_2", "msj_infancia_apoyo_psicologico_2", "msj_infancia_apoyo_psicologico_3", "msj_infancia_apoyo_psicologico_3", "msj_infancia_apoyo_psicologico_3", "msj_infancia_apoyo_psicologico", "msj_infancia_apoyo_psicologico", "msj_infancia_apoyo_psicologico"})
        ' Questionnaire 21 maps single values: 3 gives _1, 90 gives _2, and 22 and 93 give _3,
        ' while their neighbours 4, 100, 24 and 95 get the bare key.
        Espera(21, {3, 4, 90, 100, 22, 24, 93, 95}, {"msj_trastornodeldeseosexual_1", "msj_trastornodeldeseosexual", "msj_trastornodeldeseosexual_2", "msj_trastornodeldeseosexual", "msj_trastornodeldeseosexual_3", "msj_trastornodeldeseosexual", "msj_trastornodeldeseosexual_3", "msj_trastornodeldeseosexual"})
        Espera(22, {20, 51, 13, 17, 11, 25, 57, 1, 10, 18, 28}, {"msj_trastornodeldeereccion_1", "msj_trastornodeldeereccion_1", "msj_trastornodeldeereccion_2", "msj_trastornodeldeereccion_2", "msj_trastornodeldeereccion_3", "msj_trastornodeldeereccion_3", "msj_trastornodeldeereccion_3", "msj_trastornodeldeereccion", "msj_trastornodeldeereccion", "msj_trastornodeldeereccion", "msj_trastornodeldeereccion"})
        Espera(23, {20, 16, 46, 11, 7, 17}, {"msj_trastornoorgasmico_1", "msj_trastornoorgasmico_2", "msj_trastornoorgasmico_3", "msj_trastornoorgasmico_3", "msj_trastornoorgasmico", "msj_trastornoorgasmico"})
        Espera(24, {31, 19, 9, 11, 39, 10, 40}, {"msj_trastorno_eyaculacion_precoz_1", "msj_trastorno_eyaculacion_precoz_2", "msj_trastorno_eyaculacion_precoz_2", "msj_trastorno_eyaculacion_precoz_3", "msj_trastorno_eyaculacion_precoz_3", "msj_trastorno_eyaculacion_precoz", "msj_trastorno_eyaculacion_precoz"})
        Espera(25, {60, 61, 8, 62, 68, 9, 69}, {"msj_trastornodispareunia_1", "msj_trastornodispareunia_1", "msj_trastornodispareunia_2", "msj_trastornodispareunia_3", "msj_trastornodispareunia_3", "msj_trastornodispareunia", "msj_trastornodispareunia"})
        Espera(26, {20, 61, 14, 62, 40, 7}, {"msj_trastornovaginismo_1", "msj_trastornovaginismo_1", "msj_trastornovaginismo_2", "msj_trastornovaginismo_3", "msj_trastornovaginismo", "msj_trastornovaginismo"})
        Espera(33, {10, 50, 1, 4, 11, 54, 0, 5, 15, 60}, {"msj_ezquisofrenia_1", "msj_ezquisofrenia_1", "msj_ezquisofrenia_2", "msj_ezquisofrenia_2", "msj_ezquisofrenia_3", "msj_ezquisofrenia_3", "msj_ezquisofrenia", "msj_ezquisofrenia", "msj_ezquisofrenia", "msj_ezquisofrenia"})
        ' For questionnaire 34, 3, 8, 1002 and 1008 get the bare key, yet their outer neighbours
        ' 2, 9, 1001 and 1009 give _3.
        Espera(34, {3, 8, 1002, 1008, 60, 1200, 2, 9, 1001, 1009}, {"msj_confilctos_en_la_pareja", "msj_confilctos_en_la_pareja", "msj_confilctos_en_la_pareja", "msj_confilctos_en_la_pareja", "msj_confilctos_en_la_pareja_1", "msj_confilctos_en_la_pareja_2", "msj_confilctos_en_la_pareja_3", "msj_confilctos_en_la_pareja_3", "msj_confilctos_en_la_pareja_3", "msj_confilctos_en_la_pareja_3"})
    End Sub

    <Fact>
    Public Sub AtaquesDePanicoPorPatron()
        ' Patterns are compared as text: "111_15_18" gives _2 while "111_15" gives the bare key.
        EsperaEHL(35, "msj_ataques_de_panico_2", "1110_15_18", "111_15_18", "111_18_14")
        EsperaEHL(35, "msj_ataques_de_panico_1", "111_14", "111_20_19")
        EsperaEHL(35, "msj_ataques_de_panico", "111_15", "1111_22")
        ' A leading zero changes the result, since "111_015" gives _3 where "111_15" does not, and
        ' a prefix of 110 also gives _3.
        EsperaEHL(35, "msj_ataques_de_panico_3", "111", "111_015", "110_18")
    End Sub

    <Fact>
    Public Sub EstresPostraumaticoPorPatron()
        ' For questionnaire 36, a single part after the 11 prefix separates 14 and 16 (bare key)
        ' from 17 (_2) and from 13 and 15 (_3).
        EsperaEHL(36, "msj_estres_postraumatico", "11_14", "11_16")
        ' Adding a third part after 13 moves the result to _1.
        EsperaEHL(36, "msj_estres_postraumatico_1", "11_13_15", "11_13_16")
        EsperaEHL(36, "msj_estres_postraumatico_2", "11_17")
        ' The 10 prefix gives _3 even with the 14 that gives the bare key after 11.
        EsperaEHL(36, "msj_estres_postraumatico_3", "11_13", "11_15", "10_14")
    End Sub

    <Fact>
    Public Sub AnsiedadPorSeparacionPorPatron()
        ' For questionnaire 37, the bare key comes from either 110_15 or a lone 111.
        EsperaEHL(37, "msj_ansiedad_por_separacion_en_menores", "110_15", "111")
        EsperaEHL(37, "msj_ansiedad_por_separacion_en_menores_1", "111_9_15", "111_11_13")
        EsperaEHL(37, "msj_ansiedad_por_separacion_en_menores_2", "111_10_16")
        EsperaEHL(37, "msj_ansiedad_por_separacion_en_menores_3", "111_13")
        ' Three patterns reach _4: 110 with extra parts, 110 alone, or a 10 prefix.
        EsperaEHL(37, "msj_ansiedad_por_separacion_en_menores_4", "110_15_9", "110", "10_15")
    End Sub

    <Fact>
    Public Sub CuestionarioDesconocido()
        ' 35 counts as invalid for the numeric evaluator, and the error comes back as text rather
        ' than being thrown.
        For Each num As Short In {0, 5, 27, 35, 38}
            Assert.Equal("Ocurrio un error: Numero de cuestionario no valido", Utilerias.ObtenMensajeDeEvaluacion(num, "3"))
        Next
        ' The pattern evaluator returns "" for a number it does not handle, not the error text.
        Assert.Equal("", Utilerias.ObtenMensajeDeEvaluacion_EHL(16, "111_18"))
    End Sub

    <Fact>
    Public Sub CalificacionQueNoEsNumero()
        ' "12a" and "" fail parsing, while 40000 fits an Integer but overflows; since 1200 and -5
        ' pass elsewhere, the score is read into a 16-bit signed value with a range of -32768 to
        ' 32767.
        Assert.Throws(Of FormatException)(Function() Utilerias.ObtenMensajeDeEvaluacion(16, "12a"))
        Assert.Throws(Of FormatException)(Function() Utilerias.ObtenMensajeDeEvaluacion(16, ""))
        Assert.Throws(Of OverflowException)(Function() Utilerias.ObtenMensajeDeEvaluacion(16, "40000"))
    End Sub

End Class
