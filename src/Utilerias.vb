' Maps questionnaire results to feedback text kept in application settings, and builds an HTML
' email body around such text. ObtenMensajeDeEvaluacion reads a whole-number score and picks a
' settings key from ranges set per questionnaire. ObtenMensajeDeEvaluacion_EHL handles
' questionnaires 35 to 37, whose result is an underscore-separated string: a leading code followed
' by item numbers. Both functions only read configuration and keep no state, so calls need no
' particular order. GeneraBodyMail takes a message as a parameter and places it, unencoded, under
' its Prediagnostico heading next to HTML-encoded personal data.
Imports Microsoft.VisualBasic
Imports System.Configuration
Imports System.Web

''' <summary>
''' Every member is Shared and the class declares no fields, so its functions are called without
''' creating an instance.
''' </summary>
Public Class Utilerias

#Region "Generacion de Evaluaciones"

    ''' <summary>
    ''' Picks a settings key for questionnaires 35, 36 and 37 from a result shaped like
    ''' code_item_item. Element 0 is a code whose leading characters gate the detailed rules, and
    ''' each later element is an item number compared as text. A null calificacion throws at Split
    ''' for these three questionnaires. An empty one yields a single empty element, so the code test
    ''' fails and each case returns its default key.
    ''' </summary>
    Public Shared Function ObtenMensajeDeEvaluacion_EHL(ByVal numcuestionario As Short, ByVal calificacion As String) As String
        ' Stays empty for any questionnaire number without a case below, because this Select has
        ' no Case Else.
        Dim strMensaje As String = ""
        Select Case numcuestionario
            ' Three loops run in turn and each later match overwrites the earlier one. The
            ' priority is item 18 first, then any of 14, 16, 17 or 19, then any of 15, 20, 21 or
            ' 22. Example: 111_20_14 ends on the _1 key, and 111_15_18 ends on the _2 key.
            Case 35 '"Ataques de panico"

                ' Kept when the code does not start with 111 or when no listed item appears, for
                ' example 110_18 or 111_5.
                strMensaje = ConfigurationManager.AppSettings("msj_ataques_de_panico_3")

                ' Items are compared as exact strings, so a padded value such as 015, or one with
                ' spaces, matches nothing.
                Dim arrResp() As String = calificacion.Split("_"c)
                ' Only this prefix enables the item rules; a code of just 11 fails it.
                If arrResp(0).StartsWith("111") = True Then
                    ' Exit For leaves only this loop, so the next two loops still run and can
                    ' replace the key set here.
                    For i As Integer = 1 To arrResp.Count - 1 Step 1
                        If arrResp(i) = "15" Or arrResp(i) = "20" Or arrResp(i) = "21" Or arrResp(i) = "22" Then
                            strMensaje = ConfigurationManager.AppSettings("msj_ataques_de_panico")
                            Exit For
                        End If
                    Next
                    ' Runs even if the first loop matched, and overrides its key when any of these
                    ' items is present.
                    For i As Integer = 1 To arrResp.Count - 1 Step 1
                        If arrResp(i) = "14" Or arrResp(i) = "16" Or arrResp(i) = "17" Or arrResp(i) = "19" Then
                            strMensaje = ConfigurationManager.AppSettings("msj_ataques_de_panico_1")
                            Exit For
                        End If
                    Next
                    ' This is the last check, so item 18 decides the result whatever else the list
                    ' holds.
                    For i As Integer = 1 To arrResp.Count - 1 Step 1
                        If arrResp(i) = "18" Then
                            strMensaje = ConfigurationManager.AppSettings("msj_ataques_de_panico_2")
                            Exit For
                        End If
                    Next
                End If

            ' Gated by a code starting with 11, which a 111 code also satisfies. Presence flags
            ' for items 13 to 17 then choose among the keys, and other item values are ignored.
            Case 36 '"Estrés postraumático"

                ' Kept when the gate fails or when the flags match no branch, for example 11_13
                ' with no item from 14 to 17.
                strMensaje = ConfigurationManager.AppSettings("msj_estres_postraumatico_3")

                Dim arrResp() As String = calificacion.Split("_"c)
                If arrResp(0).StartsWith("11") = True Then
                    'si la primer respuesta es "A" o dos letras "A"
                    Dim bandera13 As Boolean = False
                    Dim bandera14 As Boolean = False
                    Dim bandera15 As Boolean = False
                    Dim bandera16 As Boolean = False
                    Dim bandera17 As Boolean = False
                    ' Each element sets at most one flag, and a repeated item just sets it again,
                    ' so only presence matters, not count or order.
                    For i As Integer = 1 To arrResp.Count - 1 Step 1
                        If arrResp(i) = "13" Then
                            bandera13 = True 'si encontro al menos un 13
                        ElseIf arrResp(i) = "14" Then
                            bandera14 = True 'si encontro al menos un 14 
                        ElseIf arrResp(i) = "15" Then
                            bandera15 = True 'si encontro al menos un 15
                        ElseIf arrResp(i) = "16" Then
                            bandera16 = True 'si encontro al menos un 16
                        ElseIf arrResp(i) = "17" Then
                            bandera17 = True 'si encontro al menos un 17
                        End If
                    Next
                    ' Branches are tested in order. Without 13, item 14 or 16 gives the base key
                    ' (11_16). With 13 plus any of 14 to 17, the result is _1 (11_13_15). The last
                    ' branch only sees lists without 13 that hold 17 but neither 14 nor 16, such
                    ' as 11_17, which gives _2.
                    If (bandera13 = False) And (bandera14 = True Or bandera16 = True) Then
                        strMensaje = ConfigurationManager.AppSettings("msj_estres_postraumatico")
                    ElseIf bandera13 = True And (bandera14 = True Or bandera15 = True Or bandera16 = True Or bandera17 = True) Then
                        'siempre esta el 13 y cualquiera de 14,15,16,17
                        strMensaje = ConfigurationManager.AppSettings("msj_estres_postraumatico_1")
                    ElseIf bandera16 = True Or bandera17 = True Then
                        strMensaje = ConfigurationManager.AppSettings("msj_estres_postraumatico_2")
                    End If
                End If

            ' Unlike the other two cases, flags for items 9 to 16 are gathered before any code
            ' test, and the code decides afterwards whether they are used.
            Case 37 '"Ansiedad por separación en menores"

                ' Result whenever the code does not start with 111 and the 11-plus-15 rule below
                ' does not apply, for example 11_9 or 2_15.
                strMensaje = ConfigurationManager.AppSettings("msj_ansiedad_por_separacion_en_menores_4")

                Dim arrResp() As String = calificacion.Split("_"c)
                Dim bandera9 As Boolean = False
                Dim bandera10 As Boolean = False
                Dim bandera11 As Boolean = False
                Dim bandera12 As Boolean = False
                Dim bandera13 As Boolean = False
                Dim bandera14 As Boolean = False
                Dim bandera15 As Boolean = False
                Dim bandera16 As Boolean = False
                ' Starts at index 1, so the code in element 0 is never counted as an item, even
                ' when it equals 9 to 16 as text.
                For i As Integer = 1 To arrResp.Count - 1 Step 1
                    If arrResp(i) = "9" Then
                        bandera9 = True 'si encontro al menos el  9
                    ElseIf arrResp(i) = "10" Then
                        bandera10 = True 'si encontro al menos un  10 
                    ElseIf arrResp(i) = "11" Then
                        bandera11 = True 'si encontro al menos un  11
                    ElseIf arrResp(i) = "12" Then
                        bandera12 = True 'si encontro al menos un  12
                    ElseIf arrResp(i) = "13" Then
                        bandera13 = True 'si encontro al menos un  13
                    ElseIf arrResp(i) = "14" Then
                        bandera14 = True 'si encontro al menos un  14
                    ElseIf arrResp(i) = "15" Then
                        bandera15 = True 'si encontro al menos un  15
                    ElseIf arrResp(i) = "16" Then
                        bandera16 = True 'si encontro al menos un  16
                    End If
                Next
                ' The first = assigns and the rest compare, and comparison binds tighter than And.
                ' The value is therefore true when none of items 9 to 14 or 16 occurs. Item 15 is
                ' not part of this test, so a list holding only 15 still counts as true.
                Dim bandera91011121314 As Boolean _
                = bandera9 = False _
                And bandera10 = False _
                And bandera11 = False _
                And bandera12 = False _
                And bandera13 = False _
                And bandera14 = False _
                And bandera16 = False

                ' A code starting with 11 (so 110 as well as 111), with item 15 and no other
                ' tracked item, gives the base key, for example 11_15.
                If arrResp(0).StartsWith("11") = True _
                    And bandera15 = True _
                    And bandera91011121314 = True Then
                    strMensaje = ConfigurationManager.AppSettings("msj_ansiedad_por_separacion_en_menores")
                Else
                    ' Otherwise only a 111 code reaches the detailed rules; an 11 or 110 code that
                    ' failed the rule above keeps the _4 default.
                    If arrResp(0).StartsWith("111") = True Then
                        ' Tested in order, so the first group present wins. 111 alone or 111_15
                        ' gives the base key, and 111_9_11 gives _1 because 11 is checked before
                        ' 9. 111_10 gives _2, and 111_14 gives _3.
                        If bandera91011121314 = True Then
                            strMensaje = ConfigurationManager.AppSettings("msj_ansiedad_por_separacion_en_menores")
                        ElseIf bandera11 = True Or bandera15 = True Then
                            strMensaje = ConfigurationManager.AppSettings("msj_ansiedad_por_separacion_en_menores_1")
                        ElseIf bandera9 = True Or bandera10 = True Or bandera12 = True Then
                            strMensaje = ConfigurationManager.AppSettings("msj_ansiedad_por_separacion_en_menores_2")
                        ElseIf bandera13 = True Or bandera14 = True Or bandera16 = True Then
                            strMensaje = ConfigurationManager.AppSettings("msj_ansiedad_por_separacion_en_menores_3")
                        End If
                    End If
                End If

        End Select
        ' Returns Nothing rather than an empty string if the chosen key is missing from
        ' appSettings, because the settings lookup yields Nothing for absent keys.
        Return strMensaje
    End Function

    ''' <summary>
    ''' Picks a settings key from a numeric score using bands defined per questionnaire number. Each
    ''' case either compares against thresholds or matches exact sets of values, and scores outside
    ''' every band fall to a fallback key. Questionnaires 35 to 37 have no case here and, like any
    ''' other unlisted number, get a fixed error text instead of a key.
    ''' </summary>
    Public Shared Function ObtenMensajeDeEvaluacion(ByVal numcuestionario As Short, ByVal calificacion As String) As String
        Dim strMensaje As String = ""
        ' The score is parsed before the questionnaire number is examined, so the outcome holds
        ' even for an unlisted questionnaire. A non-numeric or empty string throws
        ' FormatException, and a value outside the Int16 range throws OverflowException. A null
        ' string converts to 0.
        Dim intCalificacion As Integer = Convert.ToInt16(calificacion)

        Select Case numcuestionario

            ' Bands are inclusive and contiguous from 0 to 46. A negative score, or one above 46,
            ' falls through to the key without a suffix. Example: 30 gives _2 and 31 gives _3.
            Case 1
                If intCalificacion >= 0 And intCalificacion <= 16 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_agorafobia_1")
                ElseIf intCalificacion >= 17 And intCalificacion <= 30 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_agorafobia_2")
                ElseIf intCalificacion >= 31 And intCalificacion <= 46 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_agorafobia_3")
                Else
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_agorafobia")
                End If
            ' Same three-band shape as questionnaire 1, with band edges at 15, 20 and 34.
            Case 2
                If intCalificacion >= 0 And intCalificacion <= 15 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_muerte_ser_querido_1")
                ElseIf intCalificacion >= 16 And intCalificacion <= 20 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_muerte_ser_querido_2")
                ElseIf intCalificacion >= 21 And intCalificacion <= 34 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_muerte_ser_querido_3")
                Else
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_muerte_ser_querido")
                End If
            ' The lowest band starts at 4, so scores 0 to 3 share the unsuffixed fallback with
            ' scores above 42.
            Case 3
                If intCalificacion >= 4 And intCalificacion <= 10 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_manejo_estres_1")
                ElseIf intCalificacion >= 11 And intCalificacion <= 21 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_manejo_estres_2")
                ElseIf intCalificacion >= 22 And intCalificacion <= 31 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_manejo_estres_3")
                ElseIf intCalificacion >= 32 And intCalificacion <= 42 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_manejo_estres_4")
                Else
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_manejo_estres")
                End If
            ' Same lower bound as questionnaire 3, but with only three bands, the last spanning 22
            ' to 42.
            Case 4
                If intCalificacion >= 4 And intCalificacion <= 10 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_trastorno_bipolar_1")
                ElseIf intCalificacion >= 11 And intCalificacion <= 21 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_trastorno_bipolar_2")
                ElseIf intCalificacion >= 22 And intCalificacion <= 42 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_trastorno_bipolar_3")
                Else
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_trastorno_bipolar")
                End If
            ' Any positive score selects _2; zero and negative scores select _1.
            Case 6
                If intCalificacion >= 1 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_consumo_sustancias_2")
                Else
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_consumo_sustancias_1")
                End If

            ' The first band has no lower bound, so negative scores land in _1, and only scores
            ' above 54 reach the unsuffixed key.
            Case 7
                If intCalificacion <= 29 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_relacion_familia_1")
                ElseIf intCalificacion >= 30 And intCalificacion <= 42 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_relacion_familia_2")
                ElseIf intCalificacion >= 43 And intCalificacion <= 54 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_relacion_familia_3")
                Else
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_relacion_familia")
                End If
            ' A score of 3 or more picks _2, and anything lower, including negatives, picks _1.
            ' Cases 9 and 10 follow the same rule.
            Case 8
                If intCalificacion >= 3 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_alcoholismo_2")
                Else
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_alcoholismo_1")
                End If


            Case 9
                If intCalificacion >= 3 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_bulimia_2")
                Else
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_bulimia_1")
                End If
            Case 10
                If intCalificacion >= 3 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_coodependencia_2")
                Else
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_coodependencia_1")
                End If
            ' The comparison is strict here, so a score of exactly 3 still gives _1; case 12
            ' likewise needs more than 4.
            Case 11
                If intCalificacion > 3 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_anorexia_2")
                Else
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_anorexia_1")
                End If
            Case 12
                If intCalificacion > 4 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_trastorno_ansiedad_2")
                Else
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_trastorno_ansiedad_1")
                End If
            ' Cases 13 to 15 share an inclusive threshold of 6.
            Case 13
                If intCalificacion >= 6 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_trastorno_personalidad_histrionica_2")
                Else
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_trastorno_personalidad_histrionica_1")
                End If
            Case 14
                If intCalificacion >= 6 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_trastorno_personalidad_narcisista_2")
                Else
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_trastorno_personalidad_narcisista_1")
                End If
            Case 15
                If intCalificacion >= 6 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_trastorno_personalidad_antisocial_2")
                Else
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_trastorno_personalidad_antisocial_1")
                End If


            ' Strictly greater than 5, so 5 gives _1 and 6 gives _2.
            Case 16
                If intCalificacion > 5 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_depresion_2")
                Else
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_depresion_1")
                End If

            Case 17
                If intCalificacion > 2 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_autoestima_2")
                Else
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_autoestima_1")
                End If
            ' Uses exact sets of values rather than ranges. 1 to 4 give _1, and the multiples of
            ' ten from 10 to 150 give _2. A multiple of ten from 10 to 150 plus 1 to 4 gives _3.
            ' Everything else, such as 0, 5, 25 or 155, gets the unsuffixed key. Example: 20 gives
            ' _2 and 23 gives _3.
            Case 18
                If intCalificacion = 1 Or intCalificacion = 2 Or intCalificacion = 3 Or intCalificacion = 4 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_infancia_apoyo_psicologico_1")

                ElseIf intCalificacion = 10 Or intCalificacion = 20 Or intCalificacion = 30 Or intCalificacion = 40 Or _
                    intCalificacion = 50 Or intCalificacion = 60 Or intCalificacion = 70 Or intCalificacion = 80 Or _
                    intCalificacion = 90 Or intCalificacion = 100 Or intCalificacion = 110 Or intCalificacion = 120 Or _
                    intCalificacion = 130 Or intCalificacion = 140 Or intCalificacion = 150 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_infancia_apoyo_psicologico_2")

                ElseIf intCalificacion >= 11 And intCalificacion <= 14 _
                Or intCalificacion >= 21 And intCalificacion <= 24 _
                Or intCalificacion >= 31 And intCalificacion <= 34 _
                Or intCalificacion >= 41 And intCalificacion <= 44 _
                Or intCalificacion >= 51 And intCalificacion <= 54 _
                Or intCalificacion >= 61 And intCalificacion <= 64 _
                Or intCalificacion >= 71 And intCalificacion <= 74 _
                Or intCalificacion >= 81 And intCalificacion <= 84 _
                Or intCalificacion >= 91 And intCalificacion <= 94 _
                Or intCalificacion >= 101 And intCalificacion <= 104 _
                Or intCalificacion >= 111 And intCalificacion <= 114 _
                Or intCalificacion >= 121 And intCalificacion <= 124 _
                Or intCalificacion >= 131 And intCalificacion <= 134 _
                Or intCalificacion >= 141 And intCalificacion <= 144 _
                Or intCalificacion >= 151 And intCalificacion <= 154 Then

                    strMensaje = ConfigurationManager.AppSettings.Item("msj_infancia_apoyo_psicologico_3")
                Else
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_infancia_apoyo_psicologico")
                End If

            ' Cases 19 and 20 switch to _2 at a score of 2.
            Case 19
                If intCalificacion >= 2 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_violenciapareja_2")
                Else
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_violenciapareja_1")
                End If
            Case 20
                If intCalificacion >= 2 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_violenciaseresqueridos_2")
                Else
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_violenciaseresqueridos_1")
                End If


            ' Same pattern as questionnaire 18 on a smaller grid. 1 to 3 give _1, multiples of ten
            ' from 10 to 90 give _2, and a multiple of ten up to 90 plus 1 to 3 gives _3. Values
            ' such as 0, 4, 14 or 100 give the unsuffixed key.
            Case 21
                If intCalificacion = 1 Or intCalificacion = 2 Or intCalificacion = 3 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_trastornodeldeseosexual_1")

                ElseIf intCalificacion = 10 Or intCalificacion = 20 Or intCalificacion = 30 Or intCalificacion = 40 Or _
                    intCalificacion = 50 Or intCalificacion = 60 Or intCalificacion = 70 Or intCalificacion = 80 Or _
                    intCalificacion = 90 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_trastornodeldeseosexual_2")

                ElseIf intCalificacion >= 11 And intCalificacion <= 13 _
                Or intCalificacion >= 21 And intCalificacion <= 23 _
                Or intCalificacion >= 31 And intCalificacion <= 33 _
                Or intCalificacion >= 41 And intCalificacion <= 43 _
                Or intCalificacion >= 51 And intCalificacion <= 53 _
                Or intCalificacion >= 61 And intCalificacion <= 63 _
                Or intCalificacion >= 71 And intCalificacion <= 73 _
                Or intCalificacion >= 81 And intCalificacion <= 83 _
                Or intCalificacion >= 91 And intCalificacion <= 93 Then

                    strMensaje = ConfigurationManager.AppSettings.Item("msj_trastornodeldeseosexual_3")
                Else
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_trastornodeldeseosexual")
                End If


            ' The exact set is tested first, so 21, 31, 41 and 51 give _1 even though they sit
            ' next to the _3 ranges. Scores 2 to 7 and 12 to 17 give _2. 11, and the ranges 22 to
            ' 27 through 52 to 57, give _3. Gaps such as 0, 1, 8 to 10, 18 and 19 give the
            ' unsuffixed key.
            Case 22
                If intCalificacion = 20 Or intCalificacion = 21 Or _
                    intCalificacion = 30 Or intCalificacion = 31 Or _
                    intCalificacion = 40 Or intCalificacion = 41 Or _
                    intCalificacion = 50 Or intCalificacion = 51 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_trastornodeldeereccion_1")

                ElseIf intCalificacion >= 2 And intCalificacion <= 7 _
                Or intCalificacion >= 12 And intCalificacion <= 17 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_trastornodeldeereccion_2")

                ElseIf intCalificacion >= 22 And intCalificacion <= 27 _
                Or intCalificacion >= 32 And intCalificacion <= 37 _
                Or intCalificacion >= 42 And intCalificacion <= 47 _
                Or intCalificacion >= 52 And intCalificacion <= 57 _
                Or intCalificacion = 11 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_trastornodeldeereccion_3")
                Else
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_trastornodeldeereccion")
                End If

            ' Same layout as questionnaire 22, but the _2 and _3 ranges stop at a final digit of 6
            ' instead of 7, so 17 or 27 fall to the unsuffixed key.
            Case 23
                If intCalificacion = 20 Or intCalificacion = 21 Or _
                    intCalificacion = 30 Or intCalificacion = 31 Or _
                    intCalificacion = 40 Or intCalificacion = 41 Or _
                    intCalificacion = 50 Or intCalificacion = 51 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_trastornoorgasmico_1")

                ElseIf intCalificacion >= 2 And intCalificacion <= 6 _
                Or intCalificacion >= 12 And intCalificacion <= 16 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_trastornoorgasmico_2")

                ElseIf intCalificacion >= 22 And intCalificacion <= 26 _
                Or intCalificacion >= 32 And intCalificacion <= 36 _
                Or intCalificacion >= 42 And intCalificacion <= 46 _
                Or intCalificacion >= 52 And intCalificacion <= 56 _
                Or intCalificacion = 11 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_trastornoorgasmico_3")
                Else
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_trastornoorgasmico")
                End If
            ' Same layout, but only the 20s and 30s are in the exact set, and the ranges run to a
            ' final digit of 9. So 9 and 19 give _2, while 40 gives the unsuffixed key.
            Case 24
                If intCalificacion = 20 Or intCalificacion = 21 Or _
                    intCalificacion = 30 Or intCalificacion = 31 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_trastorno_eyaculacion_precoz_1")

                ElseIf intCalificacion >= 2 And intCalificacion <= 9 _
                Or intCalificacion >= 12 And intCalificacion <= 19 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_trastorno_eyaculacion_precoz_2")

                ElseIf intCalificacion >= 22 And intCalificacion <= 29 _
                Or intCalificacion >= 32 And intCalificacion <= 39 _
                Or intCalificacion = 11 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_trastorno_eyaculacion_precoz_3")
                Else
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_trastorno_eyaculacion_precoz")
                End If

            ' Same layout extended to the 60s, with ranges ending at a final digit of 8.
            Case 25
                If intCalificacion = 20 Or intCalificacion = 21 Or _
                    intCalificacion = 30 Or intCalificacion = 31 Or _
                    intCalificacion = 40 Or intCalificacion = 41 Or _
                    intCalificacion = 50 Or intCalificacion = 51 Or _
                    intCalificacion = 60 Or intCalificacion = 61 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_trastornodispareunia_1")
                ElseIf intCalificacion >= 2 And intCalificacion <= 8 _
                Or intCalificacion >= 12 And intCalificacion <= 18 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_trastornodispareunia_2")

                ElseIf intCalificacion >= 22 And intCalificacion <= 28 _
                Or intCalificacion >= 32 And intCalificacion <= 38 _
                Or intCalificacion >= 42 And intCalificacion <= 48 _
                Or intCalificacion >= 52 And intCalificacion <= 58 _
                Or intCalificacion >= 62 And intCalificacion <= 68 _
                Or intCalificacion = 11 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_trastornodispareunia_3")
                Else
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_trastornodispareunia")
                End If
            ' The exact set here holds 20, 21, 30, 31 and 61, because the range test on its third
            ' line admits only 61. So 40, 41, 50, 51 and 60 fall to the unsuffixed key, while 42
            ' to 46 and the other listed ranges give _3.
            Case 26
                If intCalificacion = 20 Or intCalificacion = 21 Or _
                    intCalificacion = 30 Or intCalificacion = 31 Or _
                    intCalificacion >= 61 And intCalificacion <= 61 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_trastornovaginismo_1")
                ElseIf intCalificacion >= 2 And intCalificacion <= 6 _
                Or intCalificacion >= 12 And intCalificacion <= 16 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_trastornovaginismo_2")

                ElseIf intCalificacion >= 22 And intCalificacion <= 26 _
                Or intCalificacion >= 32 And intCalificacion <= 36 _
                Or intCalificacion >= 42 And intCalificacion <= 46 _
                Or intCalificacion >= 52 And intCalificacion <= 56 _
                Or intCalificacion >= 62 And intCalificacion <= 66 _
                Or intCalificacion = 11 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_trastornovaginismo_3")
                Else
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_trastornovaginismo")
                End If

                'Cuestionarios de Salud Psicológica
            Case 28
                If intCalificacion > 3 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_aceptomidestino_2")
                Else
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_aceptomidestino_1")
                End If

                'Cuestionario de las relación con mi hijo adolescente
            Case 29
                ' Inclusive threshold of 3, unlike the strict test for questionnaire 28 above.
                If intCalificacion >= 3 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_relacionconmihijoadolescente_2")
                Else
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_relacionconmihijoadolescente_1")
                End If

            ' Any positive score gives _2; only zero or a negative score gives _1.
            Case 30
                If intCalificacion >= 1 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_riesgosuicida_2")
                Else
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_riesgosuicida_1")
                End If

            ' Same bands as questionnaire 7 with a different key prefix; the blank assignment
            ' below is replaced on every path.
            Case 31
                strMensaje = ""
                If intCalificacion <= 29 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_relacionpareja_1")
                ElseIf intCalificacion >= 30 And intCalificacion <= 42 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_relacionpareja_2")
                ElseIf intCalificacion >= 43 And intCalificacion <= 54 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_relacionpareja_3")
                Else
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_relacionpareja")
                End If
            Case 32
                If intCalificacion > 2 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_vejez_2")
                Else
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_vejez_1")
                End If
            ' The multiples of ten are checked before the units range. 10 to 50 give _1, 1 to 4
            ' give _2, and a multiple of ten up to 50 plus 1 to 4 gives _3 (for example 32).
            ' Anything else, such as 0 or 5, gets the unsuffixed key.
            Case 33
                If intCalificacion = 10 Or intCalificacion = 20 Or _
                intCalificacion = 30 Or intCalificacion = 40 Or _
                intCalificacion = 50 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_ezquisofrenia_1")
                ElseIf intCalificacion >= 1 And intCalificacion <= 4 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_ezquisofrenia_2")
                ElseIf intCalificacion >= 11 And intCalificacion <= 14 Or _
                intCalificacion >= 21 And intCalificacion <= 24 Or _
                intCalificacion >= 31 And intCalificacion <= 34 Or _
                intCalificacion >= 41 And intCalificacion <= 44 Or _
                intCalificacion >= 51 And intCalificacion <= 54 Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_ezquisofrenia_3")
                Else
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_ezquisofrenia")
                End If

            ' Here the unsuffixed key is a matched band and _3 is the fallback, the reverse of the
            ' layout in the other cases.
            Case 34
                ' Both comparisons are strict, so the bands are 3 to 8 and 1002 to 1008. Values 2,
                ' 9, 1001 and 1009 fall through to the later tests or to _3.
                If (intCalificacion > 2 And intCalificacion < 9) Or _
                    (intCalificacion > 1001 And intCalificacion < 1009) Then
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_confilctos_en_la_pareja")
                ElseIf intCalificacion = 30 Or intCalificacion = 40 Or _
                        intCalificacion = 50 Or intCalificacion = 60 Or _
                        intCalificacion = 70 Or intCalificacion = 80 Or _
                        intCalificacion = 90 Or intCalificacion = 100 Or _
                        intCalificacion = 110 Or intCalificacion = 120 Or _
                        intCalificacion = 130 Then
                    ' Only multiples of ten from 30 to 130; 10 and 20 are not in the set and end
                    ' up with _3.
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_confilctos_en_la_pareja_1")
                ElseIf intCalificacion = 200 Or intCalificacion = 300 Or _
                    intCalificacion = 400 Or intCalificacion = 1100 Or _
                    intCalificacion = 1200 Or intCalificacion = 1300 Or _
                    intCalificacion = 1400 Then
                    ' Exact values only, so for example 500 or 1500 give _3.
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_confilctos_en_la_pareja_2")
                Else
                    strMensaje = ConfigurationManager.AppSettings.Item("msj_confilctos_en_la_pareja_3")
                End If
            ' Numbers without a case, including 5, 27 and 35 to 37, return this literal text
            ' instead of a settings value. Callers get a non-empty string rather than an
            ' exception.
            Case Else
                strMensaje = "Ocurrio un error: Numero de cuestionario no valido"
        End Select

        ' As in the other lookup, a key missing from appSettings makes this Nothing.
        Return strMensaje
    End Function
#End Region

    ''' <summary>
    ''' Builds one HTML table, returned as a string, with four sections: the questionnaire title,
    ''' personal data, the prediagnosis message and the user's comments. Each heading spans both
    ''' columns, and blank rows separate the sections. No html or body wrapper is added around the
    ''' table.
    ''' </summary>
    Public Shared Function GeneraBodyMail(ByVal _strTituloCuestionario As String, _
                        ByVal _strNombre As String, ByVal _strEmail As String, _
                        ByVal _intEdad As Short, ByVal _strSexo As String, _
                        ByVal _strTelefono As String, ByVal _strMensaje As String, _
                        ByVal _strComentarios As String, ByVal _strStyleEncabezado As String, _
                        ByVal _strStyleContenido As String) As String
        Dim strBodyMail As String = ""

        ' Width is a percentage of whatever element holds the table. Borders are off, so the two
        ' row background colors are what set headings apart from content.
        strBodyMail = "<table width='60%' border='0' cellpadding='1' cellspacing='1'>"
        ' The two style parameters are written verbatim into single-quoted style attributes, so
        ' their values must not contain a single quote. Heading rows use the Encabezado style and
        ' content rows use the Contenido style.
        strBodyMail = strBodyMail & "<tr bgcolor='#dee8dc' style='" & _strStyleEncabezado & "'>"
        ' The title is inserted without HTML encoding, so any markup in it is rendered, unlike the
        ' encoded personal fields below.
        strBodyMail = strBodyMail & "<td colspan='2' align='center'>" & _strTituloCuestionario & "</td>"
        strBodyMail = strBodyMail & "</tr>"
        ' Spacer row: two cells of &nbsp; keep the two-column grid and add vertical space. The
        ' same block recurs between every section.
        strBodyMail = strBodyMail & "<tr bgcolor='#f6f6f5'>"
        strBodyMail = strBodyMail & "<td>&nbsp;</td>"
        strBodyMail = strBodyMail & "<td>&nbsp;</td>"
        strBodyMail = strBodyMail & "</tr>"

        strBodyMail = strBodyMail & "<tr bgcolor='#dee8dc' style='" & _strStyleEncabezado & "'>"
        strBodyMail = strBodyMail & "<td colspan='2' align='left'>Datos Personales </td>"
        strBodyMail = strBodyMail & "</tr>"
        strBodyMail = strBodyMail & "<tr bgcolor='#f6f6f5'>"
        strBodyMail = strBodyMail & "<td>&nbsp;</td>"
        strBodyMail = strBodyMail & "<td>&nbsp;</td>"
        strBodyMail = strBodyMail & "</tr>"
        ' Each data row is a label cell and a value cell. Free-text values pass through
        ' HttpUtility.HtmlEncode, so characters such as < and & display literally instead of being
        ' read as markup.
        strBodyMail = strBodyMail & "<tr bgcolor='#f6f6f5' style='" & _strStyleContenido & "'>"
        strBodyMail = strBodyMail & "<td>Nombre:</td>"
        strBodyMail = strBodyMail & "<td>" & HttpUtility.HtmlEncode(_strNombre) & "</td>"
        strBodyMail = strBodyMail & "</tr>"
        strBodyMail = strBodyMail & "<tr bgcolor='#f6f6f5' style='" & _strStyleContenido & "'>"
        strBodyMail = strBodyMail & "<td>Email:</td>"
        strBodyMail = strBodyMail & "<td>" & HttpUtility.HtmlEncode(_strEmail) & "</td>"
        strBodyMail = strBodyMail & "</tr>"
        strBodyMail = strBodyMail & "<tr bgcolor='#f6f6f5' style='" & _strStyleContenido & "'>"
        strBodyMail = strBodyMail & "<td>Edad:</td>"
        ' The age is a Short, so concatenation turns it into its decimal digits, and no encoding
        ' is applied.
        strBodyMail = strBodyMail & "<td>" & _intEdad & "</td>"
        strBodyMail = strBodyMail & "</tr>"
        strBodyMail = strBodyMail & "<tr bgcolor='#f6f6f5' style='" & _strStyleContenido & "'>"
        strBodyMail = strBodyMail & "<td>Sexo:</td>"
        strBodyMail = strBodyMail & "<td>" & HttpUtility.HtmlEncode(_strSexo) & "</td>"
        strBodyMail = strBodyMail & "</tr>"
        strBodyMail = strBodyMail & "<tr bgcolor='#f6f6f5' style='" & _strStyleContenido & "'>"
        strBodyMail = strBodyMail & "<td>Telefono:</td>"
        strBodyMail = strBodyMail & "<td>" & HttpUtility.HtmlEncode(_strTelefono) & "</td>"
        strBodyMail = strBodyMail & "</tr>"


        strBodyMail = strBodyMail & "<tr bgcolor='#f6f6f5'>"
        strBodyMail = strBodyMail & "<td>&nbsp;</td>"
        strBodyMail = strBodyMail & "<td>&nbsp;</td>"
        strBodyMail = strBodyMail & "</tr>"
        strBodyMail = strBodyMail & "<tr bgcolor='#dee8dc' style='" & _strStyleEncabezado & "'>"
        strBodyMail = strBodyMail & "<td colspan='2' align='left'>Prediagnostico</td>"
        strBodyMail = strBodyMail & "</tr>"

        strBodyMail = strBodyMail & "<tr bgcolor='#f6f6f5'>"
        strBodyMail = strBodyMail & "<td>&nbsp;</td>"
        strBodyMail = strBodyMail & "<td>&nbsp;</td>"
        strBodyMail = strBodyMail & "</tr>"

        strBodyMail = strBodyMail & "<tr bgcolor='#f6f6f5' style='" & _strStyleContenido & "'>"
        ' The message goes in without encoding, so HTML inside the configured text is rendered as
        ' markup. A Nothing message, which the lookups return for a missing key, yields an empty
        ' paragraph because & treats Nothing as an empty string.
        strBodyMail = strBodyMail & "<td colspan='2' align='left'><p>" & _strMensaje & "</p></td>"
        strBodyMail = strBodyMail & "</tr>"

        strBodyMail = strBodyMail & "<tr bgcolor='#f6f6f5'>"
        strBodyMail = strBodyMail & "<td>&nbsp;</td>"
        strBodyMail = strBodyMail & "<td>&nbsp;</td>"
        strBodyMail = strBodyMail & "</tr>"
        strBodyMail = strBodyMail & "<tr bgcolor='#dee8dc' style='" & _strStyleEncabezado & "'>"
        strBodyMail = strBodyMail & "<td colspan='2' align='left'>Comentarios del usuario</td>"
        strBodyMail = strBodyMail & "</tr>"

        strBodyMail = strBodyMail & "<tr bgcolor='#f6f6f5'>"
        strBodyMail = strBodyMail & "<td>&nbsp;</td>"
        strBodyMail = strBodyMail & "<td>&nbsp;</td>"
        strBodyMail = strBodyMail & "</tr>"
        strBodyMail = strBodyMail & "<tr bgcolor='#f6f6f5' style='" & _strStyleContenido & "'>"
        ' Comments are encoded, so their characters show as typed rather than as markup. Line
        ' breaks are not converted to br tags, so they collapse when the HTML is rendered.
        strBodyMail = strBodyMail & "<td colspan='2'>" & HttpUtility.HtmlEncode(_strComentarios) & "</td>"
        strBodyMail = strBodyMail & "</tr>"

        strBodyMail = strBodyMail & "<tr bgcolor='#f6f6f5'>"
        strBodyMail = strBodyMail & "<td>&nbsp;</td>"
        strBodyMail = strBodyMail & "<td>&nbsp;</td>"
        strBodyMail = strBodyMail & "</tr>"
        ' Closes the table; nothing outside it is emitted.
        strBodyMail = strBodyMail & "</table>"

        Return strBodyMail
    End Function
End Class
