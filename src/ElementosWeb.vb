' Builds HTML fragments as strings for questionnaire pages. One method writes the visitor's
' contact table with its browser-side check. Each other method writes an inline script and then a
' table of questions read from an XML file through PreguntaDAO, with one numbered radio group per
' question (rdbtn_resp_1, rdbtn_resp_2, and so on) and hidden numpregs, numcuestionario and
' evaluacion fields at the end. In the browser, validaForm from the contact table checks the
' contact fields and then calls the questionnaire's valida. valida checks that every group is
' answered, stores a score in evaluacion through muestra, asks for confirmation and posts the form
' to confirmacion.aspx. The questionnaire methods differ mainly in how valida turns the checked
' radios into that score, so a page needs the contact table and one questionnaire fragment inside
' a form named form1.
Imports Microsoft.VisualBasic
Imports System.Web
Imports System.Configuration
''' <summary>
''' Holds only Shared functions that return markup and keeps no fields, so each call builds its
''' string from nothing and calls cannot affect one another.
''' </summary>
Public Class ElementosWeb


#Region "TableDatosUsuarioHandler"

    ''' <summary>
    ''' Returns a script that defines validaForm, followed by a 463-pixel table with name, e-mail,
    ''' sex, phone and age inputs and a hidden subject field carrying strNombreCuestionario. The
    ''' table has no submit handling of its own: validaForm hands over to valida, and acceptNum and
    ''' validaMail are also defined only in the script that the questionnaire methods below write,
    ''' so this fragment works only beside one of them.
    ''' </summary>
    Public Shared Function GeneraTablaDatosUsuario(ByVal strNombreCuestionario As String) As String

        ' The whole fragment is built by repeated string concatenation into this one local and
        ' returned at the end; nothing is written to the response here.
        Dim tablaDatosUsuario As String

        ' validaForm expects the form object itself, such as the one passed from a button handler,
        ' because it reads each input through form.txt_nombre and similar properties.
        tablaDatosUsuario = "<script>"
        tablaDatosUsuario += "function validaForm(form) {"
        ' msg collects the text of the first failed check; the alert at the end of validaForm
        ' shows it only when a branch has set it.
        tablaDatosUsuario += "var msg = """";"
        ' The checks run in a fixed order and stop at the first failure: empty name, empty e-mail,
        ' empty age, bad e-mail format, then empty comments. With the name and age filled but the
        ' e-mail empty, only the e-mail message appears.
        tablaDatosUsuario += "if(!form.txt_nombre.value){"
        tablaDatosUsuario += "msg=""VELMETRA: Debe Proporcionar un Nombre o un Alias"";"
        tablaDatosUsuario += "}else if(!form.txt_from.value){"
        tablaDatosUsuario += "msg=""VELMETRA: Debe Proporcionar un correo electronico"";"
        tablaDatosUsuario += "}else if(!form.txt_edad.value){"
        tablaDatosUsuario += "msg=""VELMETRA: Debe Proporcionar la Edad"";"
        ' The format test comes after the emptiness test for the same field, so validaMail never
        ' receives an empty string and the visitor sees the more basic message first.
        tablaDatosUsuario += "}else if(!validaMail(form.txt_from.value)){"
        ' Single quotes delimit this JavaScript string so the backslash-escaped quotes can wrap
        ' the typed address inside the alert text.
        tablaDatosUsuario += "msg=('VELMETRA: El e-mail:   \''+ form.txt_from.value +'\'  no es válido');"
        ' txt_message is not one of the inputs this table writes, so the enclosing form must hold
        ' a field with that name for form.txt_message.value to be read.
        tablaDatosUsuario += "}else if(!form.txt_message.value){"
        tablaDatosUsuario += "msg=""VELMETRA: \tPara obtener una valoracion mas completa sobre tu caso favor de comentar brevemente""+"
        tablaDatosUsuario += """\n\ttu problematica en el espacio de \""comentarios\"" para que nuestros psicologos expertos""+"
        tablaDatosUsuario += """\n\tpuedan realizar una evaluacion mas completa"";"
        ' Only when every check passes does control go to valida. The return right after that call
        ' skips the alert, so a valid form never shows an empty message box.
        tablaDatosUsuario += "}else{"
        tablaDatosUsuario += "valida(form);"
        tablaDatosUsuario += "return;"
        tablaDatosUsuario += "}"
        tablaDatosUsuario += "alert(msg);"
        tablaDatosUsuario += "}"
        tablaDatosUsuario += "</script>"
        ' The table lays out three columns of 34%, 34% and 32%, which adds up to the full 463
        ' pixels; the first column holds shaded labels styled with Estilo6.
        tablaDatosUsuario += "<table width=""463"" align=""center"">"
        tablaDatosUsuario += "<tr>"
        tablaDatosUsuario += "<td width=""34%"" align=""right"" bgcolor=""F9F7F8"" class=""Estilo6"">Nombre o NickName :</td>"
        tablaDatosUsuario += "<td width=""34%"" align=""right""><input name=""txt_nombre"" size=""20"" /></td>"
        tablaDatosUsuario += "<td width=""32%"" align=""right"">&nbsp;</td>"
        tablaDatosUsuario += "</tr>"
        tablaDatosUsuario += "<tr>"
        tablaDatosUsuario += "<td align=""right"" bgcolor=""F9F7F8"" class=""Estilo6"">E-Mail :</td>"
        ' Lower-cases the address on every key release, so the posted value is lower case; the
        ' validaMail pattern has the i flag and would accept either case anyway.
        tablaDatosUsuario += "<td align=""right""><input onkeyup=""this.value=this.value.toLowerCase()"" name=""txt_from"" size=""20"" /></td>"
        tablaDatosUsuario += "<td align=""left"" bgcolor=""F9F7F8"" class=""Estilo6"">&nbsp;Sexo : &nbsp;F"
        ' Both radios share the name sexo, so only one value posts. Masculino starts checked, so
        ' the group always sends either Femenino or Masculino.
        tablaDatosUsuario += "<input type=""radio"" value=""Femenino"" name=""sexo"" /> M"
        tablaDatosUsuario += "<input type=""radio"" checked=""checked"" value=""Masculino"" name=""sexo"" />"
        tablaDatosUsuario += "</td>"
        tablaDatosUsuario += "</tr>"
        tablaDatosUsuario += "<tr>"
        tablaDatosUsuario += "<td align=""right"" bgcolor=""F9F7F8"" class=""Estilo6"">*Tel&eacute;fono:</td>"
        ' acceptNum returns false for non-digit keys, which cancels the keypress. The try/catch
        ' turns any error raised by that call into an alert with its message instead of an
        ' uncaught script error.
        tablaDatosUsuario += "<td align=""right""><input onkeypress=""try{return acceptNum(event)}catch(e){alert(e.message);}"" name=""txt_telefono"" size=""20""/></td>"
        ' Age takes the same digit-only filter, and maxlength 2 caps what can be typed at two
        ' digits, so a typed age runs from 0 to 99.
        tablaDatosUsuario += "<td align=""left"" bgcolor=""F9F7F8"" class=""Estilo6"">&nbsp;Edad :<input onkeypress=""try{return acceptNum(event)}catch(e){alert(e.message);}"" maxlength=""2"" size=""5"" name=""txt_edad"" /></td>"
        tablaDatosUsuario += "</tr>"
        tablaDatosUsuario += "<tr>"
        ' The hidden subject field posts the questionnaire name exactly as the caller passed it;
        ' it spans two columns so the row keeps three cells.
        tablaDatosUsuario += "<td colspan=""2"" align=""right""><input type=""hidden"" value=""" + strNombreCuestionario + """ name=""subject"" /></td>"
        tablaDatosUsuario += "<td align=""right"">&nbsp;</td>"
        tablaDatosUsuario += "</tr>"
        tablaDatosUsuario += "</table>"

        ' The returned string starts with the script block, so the caller can place it anywhere in
        ' the form before the submit button.
        Return tablaDatosUsuario

    End Function

#End Region

#Region "Cuestionario_3Opciones"

    ''' <summary>
    ''' Builds a questionnaire in which each question's answers sit in a row beneath its text, and
    ''' the score is the sum of the numeric values of the chosen answers. Questions come from
    ''' PreguntaDAO.GetPreguntasCon3OpcionesXML. The emitted script also defines muestra,
    ''' validaMail, acceptNum and waitmessage, which the contact table above relies on.
    ''' </summary>
    Public Shared Function GeneraCuestionario3Opciones(ByVal strRutaXML As String, ByVal intNumCuestionario As Int16, ByVal strEstiloEncabezado As String, ByVal strEstiloPreguntas As String) As String

        Dim cuestionario As String
        ' Filled by PreguntaDAO and enumerated as Pregunta items, each exposing Texto and a
        ' Respuestas collection of Respuesta items with Texto and Valor.
        Dim preguntas As Collection
        ' Numbers the questions from 1 and names each radio group. After the loop it equals the
        ' question count plus one, and that value goes into numpregs, which is exactly the bound
        ' the script's loop needs.
        Dim consecutivo As Integer = 1
        ' Drives alternating shading: question 1 gets an empty bgcolor, question 2 gets F9F7F8,
        ' question 3 empty again, and so on.
        Dim bgcolor As Boolean = False

        cuestionario = "<script>"
        ' nav4 is true where window.Event exists; acceptNum then reads evt.which instead of
        ' evt.keyCode to get the key code.
        cuestionario += "var nav4 = window.Event ? true : false;"
        cuestionario += "function valida(form) {"
        cuestionario += "   var elementos = null;"
        cuestionario += "   var j=1;"
        ' msg and sum are assigned without var, so they become page globals; each call to valida
        ' resets them before use.
        cuestionario += "   msg="""";"
        cuestionario += "   var todoOK = true;"
        ' resultado accumulates the score across all questions and starts at 0 on every call, so
        ' pressing the button twice does not double it.
        cuestionario += "   var resultado = 0;"
        cuestionario += "   var cont = 0;"
        cuestionario += "   sum = """";"
        ' numpregs holds the question count plus one, and j<numPreguntas converts that string to a
        ' number, so j runs from 1 to the count. For 5 questions numpregs is 6, and groups
        ' rdbtn_resp_1 through rdbtn_resp_5 are checked.
        cuestionario += "   var numPreguntas = document.getElementById(""numpregs"").value;"
        cuestionario += "   try{"
        cuestionario += "   for(var j=1;j<numPreguntas;j++){/*FOR1*/"
        cuestionario += "       elementos = document.getElementsByName(""rdbtn_resp_""+j);"
        ' Reads positions 0, 1 and 2 of each group, so every question must render three radios.
        ' The first unanswered group sets msg to its number and breaks out, leaving the later
        ' questions unchecked.
        cuestionario += "       if(elementos[0].checked == false && elementos[1].checked == false && elementos[2].checked == false){"
        cuestionario += "           msg=""VELMETRA: Debe responder a todas las preguntas, Pregunta (""+j+"")"";"
        cuestionario += "           todoOK = false;"
        cuestionario += "           break;"
        cuestionario += "       }else {"
        ' Adds the parsed value of whichever radio in the group is checked. With answer values 0,
        ' 1 and 2 and choices of 2, 0 and 1 on three questions, resultado ends at 3.
        cuestionario += "           for(var i=0;i<elementos.length;i++){/*FOR2*/"
        cuestionario += "               if(elementos[i].checked == true){"
        cuestionario += "                   resultado+=parseInt(elementos[i].value);"
        cuestionario += "               }"
        cuestionario += "           }/*END FOR2*/"
        cuestionario += "       }"
        cuestionario += "   }/*END FOR1*/"
        cuestionario += "   }catch(e){"
        ' The alert shows the exception's name and message, such as a TypeError when a group has
        ' fewer radios than the code indexes.
        cuestionario += "       alert(""Error:""+e.name+"" :""+e.message);"
        cuestionario += "   }"
        ' On success the score is stored before the confirm dialog, so evaluacion already holds it
        ' whether or not the visitor goes on. Only an accepted confirmation shows the wait message
        ' and posts the form.
        cuestionario += "   if (todoOK == true){"
        cuestionario += "       muestra(resultado);"
        cuestionario += "       if(confirm(""VELMETRA: Se enviara un correo electronico con sus datos a nuestro centro de ayuda\n\n¿Esta seguro que desea enviar el correo?"")){"
        cuestionario += "           waitmessage();"
        ' The action is set at run time, so the page's own form action does not matter once the
        ' visitor confirms.
        cuestionario += "           form.action=""confirmacion.aspx"";"
        cuestionario += "           form.submit();"
        cuestionario += "       }"
        cuestionario += "   return;"
        cuestionario += "   }"
        ' Reached only when a group was unanswered; the alert names the first missing question.
        cuestionario += "   alert(msg);"
        cuestionario += "   return;"
        cuestionario += "}/*End Function*/"
        cuestionario += "function muestra(resultado){"
        ' Requires the form to be named form1 and to contain the hidden evaluacion input this
        ' method writes after the questions; the value posts with the form.
        cuestionario += "   document.form1.evaluacion.value=resultado;"
        cuestionario += "}/*End Function*/"
        cuestionario += "function validaMail(mail) {"
        ' Accepts a local part that starts with a letter or digit followed by one or more word
        ' characters, hyphens or dots, then @, then a domain that starts with a letter or digit
        ' and has one or more runs ending in a letter or digit and a dot, then a final run of two
        ' to four letters; the i flag ignores case.
        cuestionario += "   var email=/^[A-Za-z0-9][\w-.]+@[A-Za-z0-9]([\w-.]+[A-Za-z0-9]\.)+([A-Za-z]){2,4}$/i;"
        cuestionario += "   return(email.test(mail));"
        cuestionario += "}/*End Function*/"
        ' The trailing vbTab only adds whitespace inside the script and has no effect on how it
        ' runs.
        cuestionario += "function acceptNum(evt){" & vbTab
        cuestionario += "   var key = nav4 ? evt.which : evt.keyCode;"
        ' Key codes up to 13 cover control keys such as backspace, tab and enter, and 48 to 57 are
        ' the digits 0 to 9. Any other key gets false, which cancels it when returned from
        ' onkeypress.
        cuestionario += "   return (key <= 13 || (key >= 48 && key <= 57));"
        cuestionario += "}/*End Function*/"
        cuestionario += "function waitmessage(){"
        ' Appends a wait message styled with strEstiloPreguntas to the element with id generated,
        ' then disables the element with id cmd_envia. The page must have both ids, or this throws
        ' before valida reaches the submit.
        cuestionario += "var block = document.getElementById(""generated"");"
        ' This line and the next form a single JavaScript string literal: the opening p tag is
        ' written here and the strong text and closing quote on the next line.
        cuestionario += "block.innerHTML +=" & vbTab & """<p class='" + strEstiloPreguntas + "'>"
        cuestionario += "<strong>Espere un momento por favor...</strong>"";"
        cuestionario += "block.innerHTML +=" & vbTab & """</p>"";"
        cuestionario += "document.getElementById(""cmd_envia"").disabled=true;"
        cuestionario += "return;"
        cuestionario += "}/*End Function*/"
        cuestionario += "</script>"
        ' The outer table is 581 pixels wide with no borders or spacing; the question rows are
        ' appended inside the Try below.
        cuestionario += "<table width=""581"" border=""0"" cellspacing=""0"" cellpadding=""0"">"

        Dim pregunta As Pregunta
        Dim respuesta As Respuesta

        Try
            ' The file path is the xmlPath setting, strRutaXML and .xml joined with nothing in
            ' between, so the setting must end with whatever separator the path needs. If the key
            ' is absent, AppSettings returns Nothing and & treats it as empty. A failure to load
            ' goes to the Catch.
            preguntas = New PreguntaDAO(ConfigurationManager.AppSettings("xmlPath") & strRutaXML & ".xml").GetPreguntasCon3OpcionesXML

            ' A blank row separates the script output from the first question.
            cuestionario += "<tr>"
            cuestionario += "<td>&nbsp;</td>"
            cuestionario += "</tr>"

            ' Each question becomes two rows with the same shading: one for its numbered text and
            ' one holding a nested full-width table of its answers.
            For Each pregunta In preguntas

                ' IIf returns an Object, so ToString turns the chosen colour, or the empty string,
                ' into text for the attribute.
                cuestionario += "<tr bgcolor=""" + IIf(bgcolor, "F9F7F8", "").ToString + """>"
                ' The number and text are written as markup, so any HTML inside Texto in the XML
                ' is rendered rather than shown literally. The two line breaks leave space above
                ' the answers.
                cuestionario += "<td height=""19"" align=""left"" class=""" + strEstiloPreguntas + """><p><strong>" & consecutivo & ".- " & pregunta.Texto & "<br /><br /></p></td>"
                cuestionario += "</tr>"

                cuestionario += "<tr bgcolor=""" + IIf(bgcolor, "F9F7F8", "").ToString + """>"
                cuestionario += "<td height=""19""><table width=""100%"" border=""0"" cellspacing=""0"" cellpadding=""0"">"
                cuestionario += "<tr>"

                ' One cell per answer, each 33% wide, so three answers fill the row evenly. All
                ' the radios of a question share the name rdbtn_resp_ plus its number, which makes
                ' them one exclusive group.
                For Each respuesta In pregunta.Respuestas

                    cuestionario += "<td align=""center"" class=""" + strEstiloPreguntas + """ width=""33%""><em>" & respuesta.Texto & "</em>"
                    ' The radio value is respuesta.Valor, which the script passes to parseInt, so
                    ' Valor should be numeric text for the sum to stay a number.
                    cuestionario += "<input name=""rdbtn_resp_" & consecutivo & """ type=""radio"" value=""" & respuesta.Valor & """ /></td>"

                Next

                cuestionario += "</tr>"
                cuestionario += "</table></td>"
                cuestionario += "</tr>"

                ' Flips the shading flag so consecutive questions alternate between no colour and
                ' F9F7F8.
                If (Not bgcolor) Then bgcolor = True Else bgcolor = False
                ' Incremented after both rows are written, so the radio names and the printed
                ' number for a question always match.
                consecutivo = consecutivo + 1

            Next

            cuestionario += "<tr>"
            ' numpregs carries an id as well as a name because the script finds it with
            ' getElementById. numcuestionario passes intNumCuestionario through to the post, and
            ' evaluacion starts at 0 until muestra overwrites it.
            cuestionario += "<td><input type=""hidden"" value=""" & consecutivo & """ name=""numpregs"" id=""numpregs"" />&nbsp;"
            cuestionario += "<input type=""hidden"" value=""" & intNumCuestionario & """ name=""numcuestionario"" />"
            cuestionario += "<input type=""hidden"" value=""0"" name=""evaluacion"" /></td>"
            cuestionario += "</tr>"

        Catch ex As Exception
            ' On any exception the table ends with an error banner, the exception message and its
            ' stack trace instead of the remaining questions. The hidden fields are written only
            ' on success.
            cuestionario += "<tr>"
            cuestionario += "<td align=""center"">==ERROR AL GENERAR EL CUESTIONARIO==</td>"
            cuestionario += "</tr>"
            cuestionario += "<tr>"
            cuestionario += "<td align=""center"">" & ex.Message & " DETALLE: " & ex.StackTrace & "</td>"
            cuestionario += "</tr>"
        End Try


        ' Closes the table in both outcomes, since the Try and the Catch only append rows.
        cuestionario += "</table>"

        Return cuestionario

    End Function

#End Region

#Region "Cuestionario_2Opciones"

    ''' <summary>
    ''' Builds a SI/NO questionnaire whose score is the sum of the numeric values of the answers
    ''' given in the first, SI, column. Each answer from GetPreguntasCon2OpcionesXML becomes a radio
    ''' in its own cell, so the SI and NO headers line up when a question has exactly two answers,
    ''' SI first.
    ''' </summary>
    Public Shared Function GeneraCuestionario2Opciones(ByVal strRutaXML As String, ByVal intNumCuestionario As Int16, ByVal strEstiloEncabezado As String, ByVal strEstiloPreguntas As String) As String

        Dim cuestionario As String
        Dim preguntas As Collection
        Dim consecutivo As Integer = 1
        ' Shading alternates per question as in the three-option builder, starting unshaded.
        Dim bgcolor As Boolean = False

        cuestionario = "<script>"
        cuestionario += "var nav4 = window.Event ? true : false;"
        cuestionario += "function valida(form) {"
        cuestionario += "   var elementos = null;"
        cuestionario += "   var j=1;"
        cuestionario += "   msg="""";"
        cuestionario += "   var todoOK = true;"
        ' cont is the running sum and starts at 0 on each validation.
        cuestionario += "   var cont = 0;"
        ' The bound again comes from numpregs, the question count plus one written at the end of
        ' the table.
        cuestionario += "   var numPreguntas = document.getElementById(""numpregs"").value;"
        cuestionario += "   for(var j=1;j<numPreguntas;j++){"
        cuestionario += "       elementos = document.getElementsByName(""rdbtn_resp_""+j);"
        ' Only elementos[0], the radio in the SI column, adds to the score, with its value parsed
        ' as an integer. For three questions whose SI values are 1, 1 and 2, answering SI, NO, SI
        ' gives cont 3.
        cuestionario += "       if(elementos[0].checked == true){"
        cuestionario += "           cont+=parseInt(elementos[0].value);"
        ' A checked NO falls through both tests and adds nothing. Only a group with neither radio
        ' checked stops the loop and reports its number.
        cuestionario += "       }else if(elementos[0].checked == false && elementos[1].checked == false){"
        cuestionario += "           msg=""VELMETRA: Debe responder a todas las preguntas, Pregunta (""+j+"")"";"
        cuestionario += "           todoOK = false;"
        cuestionario += "           break;"
        cuestionario += "       }"
        cuestionario += "   }/*End For*/"
        cuestionario += "   if (todoOK == true){"
        ' The sum is stored before the confirmation dialog, as in the three-option version.
        cuestionario += "       muestra(cont);"
        ' The confirmation text is two JavaScript string pieces joined by + across two VB lines;
        ' the \n\n gives a blank line between the notice and the question.
        cuestionario += "       if(confirm(""VELMETRA: Se enviara un correo electronico con sus datos a nuestro centro de ayuda""+"
        cuestionario += "           ""\n\n¿Esta seguro que desea enviar el correo?"")){"
        cuestionario += "           waitmessage();"
        cuestionario += "           form.action=""confirmacion.aspx"";"
        cuestionario += "           form.submit(); "
        cuestionario += "       }"
        cuestionario += "   return;"
        cuestionario += "   }"
        cuestionario += "   alert(msg);"
        cuestionario += "   return;"
        cuestionario += "}/*End Function*/"
        cuestionario += "function muestra(resultado){"
        ' evaluacion must exist in form1; this method writes it in the last row of its table.
        cuestionario += "   document.form1.evaluacion.value=resultado;"
        cuestionario += "}/*End Function*/"
        cuestionario += "function validaMail(mail) {"
        cuestionario += "   var email=/^[A-Za-z0-9][\w-.]+@[A-Za-z0-9]([\w-.]+[A-Za-z0-9]\.)+([A-Za-z]){2,4}$/i;"
        cuestionario += "   return(email.test(mail));"
        cuestionario += "}/*End Function*/"
        cuestionario += "function acceptNum(evt){" & vbTab
        cuestionario += "   var key = nav4 ? evt.which : evt.keyCode;"
        cuestionario += "   return (key <= 13 || (key >= 48 && key <= 57));"
        cuestionario += "}/*End Function*/"
        cuestionario += "function waitmessage(){"
        cuestionario += "var block = document.getElementById(""generated"");"
        ' The wait message uses the question style so it matches the questionnaire text.
        cuestionario += "block.innerHTML +=" & vbTab & """<p class='" + strEstiloPreguntas + "'>"
        cuestionario += "<strong>Espere un momento por favor...</strong>"";"
        cuestionario += "block.innerHTML +=" & vbTab & """</p>"";"
        ' Disabling cmd_envia after confirmation blocks a second click while the post is in
        ' progress.
        cuestionario += "document.getElementById(""cmd_envia"").disabled=true;"
        cuestionario += "return;"
        cuestionario += "}/*End Function*/"
        cuestionario += "</script>"
        cuestionario += "<table width=""581"" border=""0"" cellspacing=""0"" cellpadding=""0"">"

        Dim pregunta As Pregunta
        Dim respuesta As Respuesta

        Try
            ' The path is built the same way as in the three-option builder, but the questions
            ' come from GetPreguntasCon2OpcionesXML.
            preguntas = New PreguntaDAO(ConfigurationManager.AppSettings("xmlPath") & strRutaXML & ".xml").GetPreguntasCon2OpcionesXML()

            ' The header widths, 463 plus 58 plus 60, add up to the table's 581 pixels, leaving
            ' one wide text column and two narrow answer columns labelled SI and NO.
            cuestionario += "<tr>"
            cuestionario += "<td width=""463"">&nbsp;</td>"
            cuestionario += "<td width=""58"" bgcolor=""F9F7F8""><div align=""center""><strong><span class=""" + strEstiloEncabezado + """>SI</span></strong></div></td>"
            cuestionario += "<td width=""60"" bgcolor=""F9F7F8""><div align=""center""><strong><span class=""" + strEstiloEncabezado + """>NO</span></strong></div></td>"
            cuestionario += "</tr>"
            ' An empty three-cell row keeps a gap under the header and matches the column count.
            cuestionario += "<tr>"
            cuestionario += "<td>&nbsp;</td>"
            cuestionario += "<td>&nbsp;</td>"
            cuestionario += "<td>&nbsp;</td>"
            cuestionario += "</tr>"

            For Each pregunta In preguntas

                cuestionario += "<tr bgcolor=""" + IIf(bgcolor, "F9F7F8", "").ToString + """>"
                ' The number and text share the first cell, so the answer radios fall into the SI
                ' and NO columns that follow.
                cuestionario += "<td class=""" + strEstiloPreguntas + """><strong>" & consecutivo & ".- </strong>" & pregunta.Texto & "</td>"

                For Each respuesta In pregunta.Respuestas
                    ' Answer order in the XML decides the columns: the first answer goes under SI
                    ' and is the only one whose value the script reads.
                    cuestionario += "<td><div align=""center""><input type=""radio"" value=""" & respuesta.Valor & """ name=""rdbtn_resp_" & consecutivo & """ /></div></td>"
                Next

                cuestionario += "</tr>"

                If (Not bgcolor) Then bgcolor = True Else bgcolor = False
                consecutivo = consecutivo + 1

            Next

            cuestionario += "<tr>"
            ' The hidden fields are spread over three cells so the closing row has the same column
            ' count as the header.
            cuestionario += "<td><input type=""hidden"" value=""" & consecutivo & """ name=""numpregs"" id='numpregs'/>&nbsp;</td>"
            cuestionario += "<td><input type=""hidden"" value=""" & intNumCuestionario & """ name=""numcuestionario"" /></td>"
            cuestionario += "<td><input type=""hidden"" value=""0"" name=""evaluacion"" /></td>"
            cuestionario += "</tr>"
        Catch ex As Exception
            ' On failure the error rows hold one cell each inside the three-column table, and the
            ' hidden fields are not written.
            cuestionario += "<tr>"
            cuestionario += "<td align=""center"">==ERROR AL GENERAR EL CUESTIONARIO==</td>"
            cuestionario += "</tr>"
            cuestionario += "<tr>"
            cuestionario += "<td align=""center"">" & ex.Message & " DETALLE: " & ex.StackTrace & "</td>"
            cuestionario += "</tr>"
        End Try

        ' The table is closed after the Try, so it is always well formed.
        cuestionario += "</table>"

        Return cuestionario

    End Function

    ''' <summary>
    ''' Writes the same table, from the same GetPreguntasCon2OpcionesXML data, as
    ''' GeneraCuestionario2Opciones. The only difference is in the script: it joins the values of
    ''' the SI answers as text instead of adding them.
    ''' </summary>
    Public Shared Function GeneraCuestionario2Opciones_EHL(ByVal strRutaXML As String, ByVal intNumCuestionario As Int16, ByVal strEstiloEncabezado As String, ByVal strEstiloPreguntas As String) As String

        Dim cuestionario As String
        Dim preguntas As Collection
        Dim consecutivo As Integer = 1
        Dim bgcolor As Boolean = False

        cuestionario = "<script>"
        cuestionario += "var nav4 = window.Event ? true : false;"
        cuestionario += "function valida(form) {"
        cuestionario += "   var elementos = null;"
        cuestionario += "   var j=1;"
        cuestionario += "   msg="""";"
        cuestionario += "   var todoOK = true;"
        ' cont starts as an empty string, so += concatenates. With SI values 1 and 2 on questions
        ' 1 and 3 the result is 12, not 3, in question order; answering NO everywhere leaves it
        ' empty.
        cuestionario += "   var cont ='';"
        cuestionario += "   var numPreguntas = document.getElementById(""numpregs"").value;"
        cuestionario += "   for(var j=1;j<numPreguntas;j++){"
        cuestionario += "       elementos = document.getElementsByName(""rdbtn_resp_""+j);"
        cuestionario += "       if(elementos[0].checked == true){"
        ' The value is appended as text without parseInt, so Valor can be any string, and each SI
        ' answer adds its whole value to the end.
        cuestionario += "           cont+=elementos[0].value;"
        ' A checked NO adds nothing to the text; only a fully unanswered group stops the loop.
        cuestionario += "       }else if(elementos[0].checked == false && elementos[1].checked == false){"
        cuestionario += "           msg=""VELMETRA: Debe responder a todas las preguntas, Pregunta (""+j+"")"";"
        cuestionario += "           todoOK = false;"
        cuestionario += "           break;"
        cuestionario += "       }"
        cuestionario += "   }/*End For*/"
        cuestionario += "   if (todoOK == true){"
        ' muestra writes the joined string into evaluacion, so the posted score is text such as 12
        ' rather than a sum.
        cuestionario += "       muestra(cont);"
        cuestionario += "       if(confirm(""VELMETRA: Se enviara un correo electronico con sus datos a nuestro centro de ayuda""+"
        cuestionario += "           ""\n\n¿Esta seguro que desea enviar el correo?"")){"
        cuestionario += "           waitmessage();"
        ' Posts to the same confirmacion.aspx as the summing version, which then receives
        ' evaluacion as joined text.
        cuestionario += "           form.action=""confirmacion.aspx"";"
        cuestionario += "           form.submit(); "
        cuestionario += "       }"
        cuestionario += "   return;"
        cuestionario += "   }"
        cuestionario += "   alert(msg);"
        cuestionario += "   return;"
        cuestionario += "}/*End Function*/"
        cuestionario += "function muestra(resultado){"
        cuestionario += "   document.form1.evaluacion.value=resultado;"
        cuestionario += "}/*End Function*/"
        cuestionario += "function validaMail(mail) {"
        cuestionario += "   var email=/^[A-Za-z0-9][\w-.]+@[A-Za-z0-9]([\w-.]+[A-Za-z0-9]\.)+([A-Za-z]){2,4}$/i;"
        cuestionario += "   return(email.test(mail));"
        cuestionario += "}/*End Function*/"
        cuestionario += "function acceptNum(evt){" & vbTab
        cuestionario += "   var key = nav4 ? evt.which : evt.keyCode;"
        cuestionario += "   return (key <= 13 || (key >= 48 && key <= 57));"
        cuestionario += "}/*End Function*/"
        cuestionario += "function waitmessage(){"
        cuestionario += "var block = document.getElementById(""generated"");"
        ' The wait message is built the same way as in the other builders, using
        ' strEstiloPreguntas.
        cuestionario += "block.innerHTML +=" & vbTab & """<p class='" + strEstiloPreguntas + "'>"
        cuestionario += "<strong>Espere un momento por favor...</strong>"";"
        cuestionario += "block.innerHTML +=" & vbTab & """</p>"";"
        cuestionario += "document.getElementById(""cmd_envia"").disabled=true;"
        cuestionario += "return;"
        cuestionario += "}/*End Function*/"
        cuestionario += "</script>"
        cuestionario += "<table width=""581"" border=""0"" cellspacing=""0"" cellpadding=""0"">"

        Dim pregunta As Pregunta
        Dim respuesta As Respuesta

        Try
            ' Loads questions through GetPreguntasCon2OpcionesXML, the same source the summing
            ' two-option builder uses.
            preguntas = New PreguntaDAO(ConfigurationManager.AppSettings("xmlPath") & strRutaXML & ".xml").GetPreguntasCon2OpcionesXML()

            cuestionario += "<tr>"
            cuestionario += "<td width=""463"">&nbsp;</td>"
            ' SI comes before NO, matching the position the script reads as the SI answer.
            cuestionario += "<td width=""58"" bgcolor=""F9F7F8""><div align=""center""><strong><span class=""" + strEstiloEncabezado + """>SI</span></strong></div></td>"
            cuestionario += "<td width=""60"" bgcolor=""F9F7F8""><div align=""center""><strong><span class=""" + strEstiloEncabezado + """>NO</span></strong></div></td>"
            cuestionario += "</tr>"
            cuestionario += "<tr>"
            cuestionario += "<td>&nbsp;</td>"
            cuestionario += "<td>&nbsp;</td>"
            cuestionario += "<td>&nbsp;</td>"
            cuestionario += "</tr>"

            ' Each question is one row: a numbered text cell followed by one cell per answer.
            For Each pregunta In preguntas

                cuestionario += "<tr bgcolor=""" + IIf(bgcolor, "F9F7F8", "").ToString + """>"
                cuestionario += "<td class=""" + strEstiloPreguntas + """><strong>" & consecutivo & ".- </strong>" & pregunta.Texto & "</td>"

                For Each respuesta In pregunta.Respuestas
                    ' The value attribute carries Valor verbatim, and that is the text the script
                    ' appends.
                    cuestionario += "<td><div align=""center""><input type=""radio"" value=""" & respuesta.Valor & """ name=""rdbtn_resp_" & consecutivo & """ /></div></td>"
                Next

                cuestionario += "</tr>"

                ' Toggles the shading for the next question.
                If (Not bgcolor) Then bgcolor = True Else bgcolor = False
                consecutivo = consecutivo + 1

            Next

            cuestionario += "<tr>"
            ' numpregs again equals the question count plus one, which gives the script its loop
            ' bound.
            cuestionario += "<td><input type=""hidden"" value=""" & consecutivo & """ name=""numpregs"" id='numpregs'/>&nbsp;</td>"
            cuestionario += "<td><input type=""hidden"" value=""" & intNumCuestionario & """ name=""numcuestionario"" /></td>"
            cuestionario += "<td><input type=""hidden"" value=""0"" name=""evaluacion"" /></td>"
            cuestionario += "</tr>"
        Catch ex As Exception
            ' On failure the error banner and exception details replace the question rows, and the
            ' hidden fields are left out.
            cuestionario += "<tr>"
            cuestionario += "<td align=""center"">==ERROR AL GENERAR EL CUESTIONARIO==</td>"
            cuestionario += "</tr>"
            cuestionario += "<tr>"
            cuestionario += "<td align=""center"">" & ex.Message & " DETALLE: " & ex.StackTrace & "</td>"
            cuestionario += "</tr>"
        End Try

        ' The table closes whether or not loading succeeded.
        cuestionario += "</table>"

        Return cuestionario

    End Function

#End Region

#Region "Cuestionario_2Opciones_Eyaculacion_Precoz"

    ''' <summary>
    ''' Builds a SI/NO questionnaire scored as two counts of SI answers over fixed question numbers,
    ''' written side by side as one string. Questions come from GetPreguntasXML and only their text
    ''' is used. Every row gets exactly two radios with the same value, so the score depends only on
    ''' which position is checked.
    ''' </summary>
    Public Shared Function GeneraCuestionario2OpcionesEyaculacionPrecoz(ByVal strRutaXML As String, ByVal intNumCuestionario As Int16, ByVal strEstiloEncabezado As String, ByVal strEstiloPreguntas As String) As String

        Dim cuestionario As String
        Dim preguntas As Collection
        Dim consecutivo As Integer = 1
        Dim bgcolor As Boolean = False

        cuestionario = "<script>"
        cuestionario += "var nav4 = window.Event ? true : false;"
        cuestionario += "function valida(form) {"
        cuestionario += "   var elementos = null;"
        cuestionario += "   var j=1;"
        cuestionario += "   msg="""";"
        cuestionario += "   var todoOK = true;"
        ' cont is declared but the scoring below uses resultado1 and resultado2, each counting SI
        ' answers in its own group of questions.
        cuestionario += "   var cont = 0;"
        cuestionario += "   var resultado1 = 0;"
        cuestionario += "   var resultado2 = 0;"
        ' sum is a page global reset to empty text; it is filled only when every question is
        ' answered.
        cuestionario += "   sum = """";"
        cuestionario += "   var numPreguntas = document.getElementById(""numpregs"").value;"
        cuestionario += "   for(var j=1;j<numPreguntas;j++){"
        cuestionario += "       elementos = document.getElementsByName(""rdbtn_resp_""+j);"
        ' The unanswered test comes first in the chain, so a question is counted only after its
        ' group is known to have a choice.
        cuestionario += "       if(elementos[0].checked == false && elementos[1].checked == false){"
        cuestionario += "           msg=""VELMETRA: Debe responder a todas las preguntas, Pregunta (""+j+"")"";"
        cuestionario += "           todoOK = false;"
        cuestionario += "           break;"
        ' Question 1 counts toward both tallies when answered SI. Questions 10 and 11 feed only
        ' resultado1, and 2 through 9 only resultado2.
        cuestionario += "       }else if(j==1){"
        cuestionario += "           if(elementos[0].checked == true){"
        cuestionario += "           resultado1+=1;"
        cuestionario += "           resultado2+=1;"
        cuestionario += "           }"
        cuestionario += "       }else if(j==10 || j==11){"
        cuestionario += "           if(elementos[0].checked == true){"
        cuestionario += "               resultado1+=1;"
        cuestionario += "           }"
        ' A question numbered 12 or higher matches none of these branches, so it must still be
        ' answered but adds to neither tally.
        cuestionario += "       }else if(j==2 || j==3 || j==4 || j==5 || j==6 || j==7 || j==8 || j==9){"
        cuestionario += "           if(elementos[0].checked == true){"
        cuestionario += "               resultado2+=1;"
        cuestionario += "           }"
        cuestionario += "       }"
        cuestionario += "   }"
        cuestionario += "   if (todoOK == true){"
        ' The empty string in the middle makes this text concatenation, not addition: resultado1
        ' of 2 and resultado2 of 5 give 25. resultado1 can reach at most 3 (questions 1, 10, 11)
        ' and resultado2 at most 9 (questions 1 to 9), so each always takes exactly one digit.
        cuestionario += "       sum = resultado1 +""""+ resultado2;"
        ' The two-digit string goes into evaluacion, and the first digit is always resultado1.
        cuestionario += "       muestra(sum);"
        cuestionario += "       if(confirm(""VELMETRA: Se enviara un correo electronico con sus datos a nuestro centro de ayuda\n\n¿Esta seguro que desea enviar el correo?"")){"
        cuestionario += "           waitmessage();"
        ' The post target is the same confirmacion.aspx used by every questionnaire here.
        cuestionario += "           form.action=""confirmacion.aspx"";"
        cuestionario += "           form.submit();"
        cuestionario += "       }"
        cuestionario += "   return;"
        cuestionario += "   }"
        cuestionario += "   alert(msg);"
        cuestionario += "   return;"
        cuestionario += "}/*End Function*/"
        cuestionario += "function muestra(resultado){"
        cuestionario += "   document.form1.evaluacion.value=resultado;"
        cuestionario += "}/*End Function*/"
        cuestionario += "function validaMail(mail) {"
        cuestionario += "   var email=/^[A-Za-z0-9][\w-.]+@[A-Za-z0-9]([\w-.]+[A-Za-z0-9]\.)+([A-Za-z]){2,4}$/i;"
        cuestionario += "   return(email.test(mail));"
        cuestionario += "}/*End Function*/"
        cuestionario += "function acceptNum(evt){" & vbTab
        cuestionario += "   var key = nav4 ? evt.which : evt.keyCode;"
        cuestionario += "   return (key <= 13 || (key >= 48 && key <= 57));"
        cuestionario += "}/*End Function*/"
        cuestionario += "function waitmessage(){"
        cuestionario += "var block = document.getElementById(""generated"");"
        ' The wait message reuses the question style passed in by the caller.
        cuestionario += "block.innerHTML +=" & vbTab & """<p class='" + strEstiloPreguntas + "'>"
        cuestionario += "<strong>Espere un momento por favor...</strong>"";"
        cuestionario += "block.innerHTML +=" & vbTab & """</p>"";"
        cuestionario += "document.getElementById(""cmd_envia"").disabled=true;"
        cuestionario += "return;"
        cuestionario += "}/*End Function*/"
        cuestionario += "</script>"
        cuestionario += "<table width=""581"" border=""0"" cellspacing=""0"" cellpadding=""0"">"

        Dim pregunta As Pregunta

        Try
            ' GetPreguntasXML supplies the questions; their answers, if any, are not read here
            ' because the two radios are written directly.
            preguntas = New PreguntaDAO(ConfigurationManager.AppSettings("xmlPath") & strRutaXML & ".xml").GetPreguntasXML()
            cuestionario += "<tr>"
            cuestionario += "<td width=""463"">&nbsp;</td>"
            ' The first radio column is labelled SI, which is the position the script counts.
            cuestionario += "<td width=""58"" bgcolor=""F9F7F8""><div align=""center""><strong><span class=""" + strEstiloEncabezado + """>SI</span></strong></div></td>"
            cuestionario += "<td width=""60"" bgcolor=""F9F7F8""><div align=""center""><strong><span class=""" + strEstiloEncabezado + """>NO</span></strong></div></td>"
            cuestionario += "</tr>"
            cuestionario += "<tr>"
            cuestionario += "<td>&nbsp;</td>"
            cuestionario += "<td>&nbsp;</td>"
            cuestionario += "<td>&nbsp;</td>"
            cuestionario += "</tr>"

            ' Each question becomes one row: numbered text, then the SI radio, then the NO radio.
            For Each pregunta In preguntas

                cuestionario += "<tr bgcolor=""" + IIf(bgcolor, "F9F7F8", "").ToString + """>"
                cuestionario += "<td class=""" + strEstiloPreguntas + """><strong>" & consecutivo & ".- </strong>" & pregunta.Texto & "</td>"
                ' Both radios carry the value radiobutton, so the posted value cannot tell SI from
                ' NO; only the client-side tallies in evaluacion record the answers.
                cuestionario += "<td><div align=""center""><input type=""radio"" value=""radiobutton"" name=""rdbtn_resp_" & consecutivo & """ /></div></td>"
                cuestionario += "<td><div align=""center""><input type=""radio"" value=""radiobutton"" name=""rdbtn_resp_" & consecutivo & """ /></div></td>"
                cuestionario += "</tr>"

                ' Shading alternates per question, starting unshaded.
                If (Not bgcolor) Then bgcolor = True Else bgcolor = False
                consecutivo = consecutivo + 1

            Next

            cuestionario += "<tr>"
            ' numpregs, the count plus one, sets how many groups the script validates and tallies.
            cuestionario += "<td><input type=""hidden"" value=""" & consecutivo & """ name=""numpregs"" id='numpregs'/>&nbsp;</td>"
            cuestionario += "<td><input type=""hidden"" value=""" & intNumCuestionario & """ name=""numcuestionario"" /></td>"
            cuestionario += "<td><input type=""hidden"" value=""0"" name=""evaluacion"" /></td>"
            cuestionario += "</tr>"

        Catch ex As Exception
            ' The error rows replace the questions, and the hidden fields, including numpregs, are
            ' written only when loading succeeds.
            cuestionario += "<tr>"
            cuestionario += "<td align=""center"">==ERROR AL GENERAR EL CUESTIONARIO==</td>"
            cuestionario += "</tr>"
            cuestionario += "<tr>"
            cuestionario += "<td align=""center"">" & ex.Message & " DETALLE: " & ex.StackTrace & "</td>"
            cuestionario += "</tr>"
        End Try

        ' Always closes the table opened before the Try.
        cuestionario += "</table>"

        Return cuestionario

    End Function

#End Region

#Region "Cuestionario_2Opciones Trastorno Deseo Sexual"
    ''' <summary>
    ''' Builds a SI/NO questionnaire from GetPreguntasXML with two position-only radios per
    ''' question. The score is two SI counts written one after the other: resultado1 over questions
    ''' 1 to 9 and resultado2 over questions 10 to 12.
    ''' </summary>
    Public Shared Function GeneraCuestionario2OpcionesTrastornoDeseoSexual(ByVal strRutaXML As String, ByVal intNumCuestionario As Int16, ByVal strEstiloEncabezado As String, ByVal strEstiloPreguntas As String) As String

        Dim cuestionario As String
        Dim preguntas As Collection
        Dim consecutivo As Integer = 1
        Dim bgcolor As Boolean = False

        cuestionario = "<script>"
        cuestionario += "var nav4 = window.Event ? true : false;"
        cuestionario += "function valida(form) {"
        cuestionario += "   var elementos = null;"
        cuestionario += "   var j=1;"
        cuestionario += "   msg="""";"
        cuestionario += "   var todoOK = true;"
        ' cont is declared but unused; the two tallies hold the score.
        cuestionario += "   var cont = 0;"
        cuestionario += "   var resultado1 = 0;"
        cuestionario += "   var resultado2 = 0;"
        ' sum is reset to empty text at the start of each validation and assigned only on success.
        cuestionario += "   sum = """";"
        cuestionario += "   var numPreguntas = document.getElementById(""numpregs"").value;"
        cuestionario += "   for(var j=1;j<numPreguntas;j++){"
        cuestionario += "       elementos = document.getElementsByName(""rdbtn_resp_""+j);"
        ' Validation stops at the first question with neither radio checked and names it in the
        ' alert.
        cuestionario += "       if(elementos[0].checked == false && elementos[1].checked == false){"
        cuestionario += "           msg=""VELMETRA: Debe responder a todas las preguntas, Pregunta (""+j+"")"";"
        cuestionario += "           todoOK = false;"
        cuestionario += "           break;"
        ' Questions 1 through 9 each add one to resultado1 when SI is checked, so resultado1
        ' ranges from 0 to 9.
        cuestionario += "       }else if(j==1 || j==2 || j==3 || j==4 || j==5 || j==6 || j==7 || j==8 || j==9){"
        cuestionario += "           if(elementos[0].checked == true){"
        cuestionario += "               resultado1+=1;"
        cuestionario += "           }"
        ' Questions 10 through 12 feed resultado2, which ranges from 0 to 3. No question counts
        ' toward both here, and questions beyond 12 count toward neither.
        cuestionario += "       }else if(j==10 || j==11 || j==12){"
        cuestionario += "           if(elementos[0].checked == true){"
        cuestionario += "               resultado2+=1;"
        cuestionario += "           }"
        cuestionario += "       }"
        cuestionario += "   }"
        cuestionario += "   if (todoOK == true){"
        ' The counts are joined as text with resultado1 first: 7 and 2 give 72. Both stay single
        ' digits, so the result is always two characters.
        cuestionario += "       sum = resultado1 +""""+ resultado2;"
        ' evaluacion receives that two-character string before the confirmation dialog opens.
        cuestionario += "       muestra(sum);"
        cuestionario += "       if(confirm(""VELMETRA: Se enviara un correo electronico con sus datos a nuestro centro de ayuda\n\n¿Esta seguro que desea enviar el correo?"")){"
        cuestionario += "           waitmessage();"
        cuestionario += "           form.action=""confirmacion.aspx"";"
        cuestionario += "           form.submit();"
        cuestionario += "       }"
        cuestionario += "   return;"
        cuestionario += "   }"
        cuestionario += "   alert(msg);"
        cuestionario += "   return;"
        cuestionario += "}/*End Function*/"
        cuestionario += "function muestra(resultado){"
        cuestionario += "   document.form1.evaluacion.value=resultado;"
        cuestionario += "}/*End Function*/"
        cuestionario += "function validaMail(mail) {"
        cuestionario += "   var email=/^[A-Za-z0-9][\w-.]+@[A-Za-z0-9]([\w-.]+[A-Za-z0-9]\.)+([A-Za-z]){2,4}$/i;"
        cuestionario += "   return(email.test(mail));"
        cuestionario += "}/*End Function*/"
        cuestionario += "function acceptNum(evt){" & vbTab
        cuestionario += "   var key = nav4 ? evt.which : evt.keyCode;"
        cuestionario += "   return (key <= 13 || (key >= 48 && key <= 57));"
        cuestionario += "}/*End Function*/"
        cuestionario += "function waitmessage(){"
        cuestionario += "var block = document.getElementById(""generated"");"
        ' Same wait message and button lock as the other builders.
        cuestionario += "block.innerHTML +=" & vbTab & """<p class='" + strEstiloPreguntas + "'>"
        cuestionario += "<strong>Espere un momento por favor...</strong>"";"
        cuestionario += "block.innerHTML +=" & vbTab & """</p>"";"
        cuestionario += "document.getElementById(""cmd_envia"").disabled=true;"
        cuestionario += "return;"
        cuestionario += "}/*End Function*/"
        cuestionario += "</script>"
        cuestionario += "<table width=""581"" border=""0"" cellspacing=""0"" cellpadding=""0"">"

        Dim pregunta As Pregunta

        Try
            ' Loads question text only; the answer columns come from the two radios written below.
            preguntas = New PreguntaDAO(ConfigurationManager.AppSettings("xmlPath") & strRutaXML & ".xml").GetPreguntasXML()
            cuestionario += "<tr>"
            cuestionario += "<td width=""463"">&nbsp;</td>"
            ' SI and NO headers sit over the second and third columns, matching the radio order.
            cuestionario += "<td width=""58"" bgcolor=""F9F7F8""><div align=""center""><strong><span class=""" + strEstiloEncabezado + """>SI</span></strong></div></td>"
            cuestionario += "<td width=""60"" bgcolor=""F9F7F8""><div align=""center""><strong><span class=""" + strEstiloEncabezado + """>NO</span></strong></div></td>"
            cuestionario += "</tr>"
            cuestionario += "<tr>"
            cuestionario += "<td>&nbsp;</td>"
            cuestionario += "<td>&nbsp;</td>"
            cuestionario += "<td>&nbsp;</td>"
            cuestionario += "</tr>"

            ' One row per question, numbered from 1 so the names match the numbers the script
            ' tests.
            For Each pregunta In preguntas

                cuestionario += "<tr bgcolor=""" + IIf(bgcolor, "F9F7F8", "").ToString + """>"
                cuestionario += "<td class=""" + strEstiloPreguntas + """><strong>" & consecutivo & ".- </strong>" & pregunta.Texto & "</td>"
                ' Both radios share a name, which makes them exclusive, and the same value; the
                ' script tells them apart by position.
                cuestionario += "<td><div align=""center""><input type=""radio"" value=""radiobutton"" name=""rdbtn_resp_" & consecutivo & """ /></div></td>"
                cuestionario += "<td><div align=""center""><input type=""radio"" value=""radiobutton"" name=""rdbtn_resp_" & consecutivo & """ /></div></td>"
                cuestionario += "</tr>"

                ' Toggles the shading for the next row.
                If (Not bgcolor) Then bgcolor = True Else bgcolor = False
                consecutivo = consecutivo + 1

            Next

            cuestionario += "<tr>"
            ' The hidden count gives the script its loop bound of question count plus one.
            cuestionario += "<td><input type=""hidden"" value=""" & consecutivo & """ name=""numpregs"" id='numpregs'/>&nbsp;</td>"
            cuestionario += "<td><input type=""hidden"" value=""" & intNumCuestionario & """ name=""numcuestionario"" /></td>"
            cuestionario += "<td><input type=""hidden"" value=""0"" name=""evaluacion"" /></td>"
            cuestionario += "</tr>"

        Catch ex As Exception
            ' On failure the exception details are shown in place of the questions.
            cuestionario += "<tr>"
            cuestionario += "<td align=""center"">==ERROR AL GENERAR EL CUESTIONARIO==</td>"
            cuestionario += "</tr>"
            cuestionario += "<tr>"
            cuestionario += "<td align=""center"">" & ex.Message & " DETALLE: " & ex.StackTrace & "</td>"
            cuestionario += "</tr>"
        End Try

        ' Closes the table in every case.
        cuestionario += "</table>"

        Return cuestionario

    End Function

#End Region

#Region "Cuestionario_2Opciones Trastorno De Ereccion"

    ''' <summary>
    ''' Builds a SI/NO questionnaire from GetPreguntasXML with two position-only radios per
    ''' question. The score is two SI counts joined as text, with question 1 feeding both.
    ''' </summary>
    Public Shared Function GeneraCuestionario2OpcionesTrastornoDeEreccion(ByVal strRutaXML As String, ByVal intNumCuestionario As Int16, ByVal strEstiloEncabezado As String, ByVal strEstiloPreguntas As String) As String

        Dim cuestionario As String
        Dim preguntas As Collection
        Dim consecutivo As Integer = 1
        Dim bgcolor As Boolean = False

        cuestionario = "<script>"
        cuestionario += "var nav4 = window.Event ? true : false;"
        cuestionario += "function valida(form) {"
        cuestionario += "   var elementos = null;"
        cuestionario += "   var j=1;"
        cuestionario += "   msg="""";"
        cuestionario += "   var todoOK = true;"
        ' Only resultado1 and resultado2 carry the score; cont is left at 0.
        cuestionario += "   var cont = 0;"
        cuestionario += "   var resultado1 = 0;"
        cuestionario += "   var resultado2 = 0;"
        cuestionario += "   sum = """";"
        cuestionario += "   var numPreguntas = document.getElementById(""numpregs"").value;"
        cuestionario += "   for(var j=1;j<numPreguntas;j++){"
        cuestionario += "       elementos = document.getElementsByName(""rdbtn_resp_""+j);"
        ' The first question with no radio checked ends validation and produces the alert.
        cuestionario += "       if(elementos[0].checked == false && elementos[1].checked == false){"
        cuestionario += "           msg=""VELMETRA: Debe responder a todas las preguntas, Pregunta (""+j+"")"";"
        cuestionario += "           todoOK = false;"
        cuestionario += "           break;"
        ' Question 1 adds one to both tallies when answered SI.
        cuestionario += "       }else if(j==1){"
        cuestionario += "           if(elementos[0].checked == true){"
        cuestionario += "               resultado1+=1;"
        cuestionario += "               resultado2+=1;"
        cuestionario += "           }"
        ' Questions 2, 9, 10 and 11 feed resultado1, so with question 1 it ranges from 0 to 5.
        cuestionario += "       }else if(j==2 || j==9 || j==10 || j==11){"
        cuestionario += "           if(elementos[0].checked == true){"
        cuestionario += "               resultado1+=1;"
        cuestionario += "           }"
        ' Questions 3 through 8 feed resultado2, so with question 1 it ranges from 0 to 7.
        ' Questions numbered 12 or more add to neither.
        cuestionario += "       }else if(j==3 || j==4 || j==5 || j==6 || j==7 || j==8){"
        cuestionario += "           if(elementos[0].checked == true){"
        cuestionario += "              resultado2+=1;"
        cuestionario += "          }"
        cuestionario += "       }"
        cuestionario += "   }"
        cuestionario += "   if (todoOK == true){"
        ' Joined as text with resultado1 first: 4 and 6 give 46. Both counts stay single digits,
        ' so the string is always two characters.
        cuestionario += "       sum = resultado1 +""""+ resultado2;"
        ' Stored in evaluacion before the visitor confirms.
        cuestionario += "       muestra(sum);"
        cuestionario += "       if(confirm(""VELMETRA: Se enviara un correo electronico con sus datos a nuestro centro de ayuda\n\n¿Esta seguro que desea enviar el correo?"")){"
        cuestionario += "           waitmessage();"
        cuestionario += "           form.action=""confirmacion.aspx"";"
        cuestionario += "           form.submit();"
        cuestionario += "       }"
        cuestionario += "   return;"
        cuestionario += "   }"
        cuestionario += "   alert(msg);"
        cuestionario += "   return;"
        cuestionario += "}/*End Function*/"
        cuestionario += "function muestra(resultado){"
        cuestionario += "   document.form1.evaluacion.value=resultado;"
        cuestionario += "}/*End Function*/"
        cuestionario += "function validaMail(mail) {"
        cuestionario += "   var email=/^[A-Za-z0-9][\w-.]+@[A-Za-z0-9]([\w-.]+[A-Za-z0-9]\.)+([A-Za-z]){2,4}$/i;"
        cuestionario += "   return(email.test(mail));"
        cuestionario += "}/*End Function*/"
        cuestionario += "function acceptNum(evt){" & vbTab
        cuestionario += "   var key = nav4 ? evt.which : evt.keyCode;"
        cuestionario += "   return (key <= 13 || (key >= 48 && key <= 57));"
        cuestionario += "}/*End Function*/"
        cuestionario += "function waitmessage(){"
        cuestionario += "var block = document.getElementById(""generated"");"
        ' The wait paragraph takes the question style class.
        cuestionario += "block.innerHTML +=" & vbTab & """<p class='" + strEstiloPreguntas + "'>"
        cuestionario += "<strong>Espere un momento por favor...</strong>"";"
        cuestionario += "block.innerHTML +=" & vbTab & """</p>"";"
        cuestionario += "document.getElementById(""cmd_envia"").disabled=true;"
        cuestionario += "return;"
        cuestionario += "}/*End Function*/"
        cuestionario += "</script>"
        cuestionario += "<table width=""581"" border=""0"" cellspacing=""0"" cellpadding=""0"">"

        Dim pregunta As Pregunta

        Try
            ' Loads question text through GetPreguntasXML; the radios are written directly below.
            preguntas = New PreguntaDAO(ConfigurationManager.AppSettings("xmlPath") & strRutaXML & ".xml").GetPreguntasXML()
            cuestionario += "<tr>"
            cuestionario += "<td width=""463"">&nbsp;</td>"
            ' The SI column comes first, matching elementos[0] in the script.
            cuestionario += "<td width=""58"" bgcolor=""F9F7F8""><div align=""center""><strong><span class=""" + strEstiloEncabezado + """>SI</span></strong></div></td>"
            cuestionario += "<td width=""60"" bgcolor=""F9F7F8""><div align=""center""><strong><span class=""" + strEstiloEncabezado + """>NO</span></strong></div></td>"
            cuestionario += "</tr>"
            cuestionario += "<tr>"
            cuestionario += "<td>&nbsp;</td>"
            cuestionario += "<td>&nbsp;</td>"
            cuestionario += "<td>&nbsp;</td>"
            cuestionario += "</tr>"

            ' Each question gets a single row with its number, its text and two radios.
            For Each pregunta In preguntas

                cuestionario += "<tr bgcolor=""" + IIf(bgcolor, "F9F7F8", "").ToString + """>"
                cuestionario += "<td class=""" + strEstiloPreguntas + """><strong>" & consecutivo & ".- </strong>" & pregunta.Texto & "</td>"
                ' The radios have the identical value radiobutton, so only their position carries
                ' meaning to the script.
                cuestionario += "<td><div align=""center""><input type=""radio"" value=""radiobutton"" name=""rdbtn_resp_" & consecutivo & """ /></div></td>"
                cuestionario += "<td><div align=""center""><input type=""radio"" value=""radiobutton"" name=""rdbtn_resp_" & consecutivo & """ /></div></td>"
                cuestionario += "</tr>"

                ' Shading alternates per question.
                If (Not bgcolor) Then bgcolor = True Else bgcolor = False
                consecutivo = consecutivo + 1

            Next

            cuestionario += "<tr>"
            ' numpregs is one more than the question count, which is the loop bound the script
            ' needs.
            cuestionario += "<td><input type=""hidden"" value=""" & consecutivo & """ name=""numpregs"" id='numpregs'/>&nbsp;</td>"
            cuestionario += "<td><input type=""hidden"" value=""" & intNumCuestionario & """ name=""numcuestionario"" /></td>"
            cuestionario += "<td><input type=""hidden"" value=""0"" name=""evaluacion"" /></td>"
            cuestionario += "</tr>"

        Catch ex As Exception
            ' On failure the error text replaces the questions, and the hidden fields are not
            ' emitted.
            cuestionario += "<tr>"
            cuestionario += "<td align=""center"">==ERROR AL GENERAR EL CUESTIONARIO==</td>"
            cuestionario += "</tr>"
            cuestionario += "<tr>"
            cuestionario += "<td align=""center"">" & ex.Message & " DETALLE: " & ex.StackTrace & "</td>"
            cuestionario += "</tr>"
        End Try

        ' The table is closed after the Try in both outcomes.
        cuestionario += "</table>"

        Return cuestionario

    End Function

#End Region

#Region "Cuestionario_2Opciones_Trastorno_orgasmicos"
    ''' <summary>
    ''' Builds a SI/NO questionnaire from GetPreguntasXML with two position-only radios per
    ''' question. The score is two SI counts joined as text, with question 1 feeding both.
    ''' </summary>
    Public Shared Function GeneraCuestionario2OpcionesTrastornosOrgasmicos(ByVal strRutaXML As String, ByVal intNumCuestionario As Int16, ByVal strEstiloEncabezado As String, ByVal strEstiloPreguntas As String) As String

        Dim cuestionario As String
        Dim preguntas As Collection
        Dim consecutivo As Integer = 1
        Dim bgcolor As Boolean = False

        cuestionario = "<script>"
        cuestionario += "var nav4 = window.Event ? true : false;"
        cuestionario += "function valida(form) {"
        cuestionario += "   var elementos = null;"
        cuestionario += "   var j=1;"
        cuestionario += "   msg="""";"
        cuestionario += "   var todoOK = true;"
        ' cont is unused; the tallies below carry the score.
        cuestionario += "   var cont = 0;"
        cuestionario += "   var resultado1 = 0;"
        cuestionario += "   var resultado2 = 0;"
        cuestionario += "   sum = """";"
        cuestionario += "   var numPreguntas = document.getElementById(""numpregs"").value;"
        cuestionario += "   for(var j=1;j<numPreguntas;j++){"
        cuestionario += "       elementos = document.getElementsByName(""rdbtn_resp_""+j);"
        ' Any unanswered question stops the loop and reports its number.
        cuestionario += "       if(elementos[0].checked == false && elementos[1].checked == false){"
        cuestionario += "           msg=""VELMETRA: Debe responder a todas las preguntas, Pregunta (""+j+"")"";"
        cuestionario += "           todoOK = false;"
        cuestionario += "           break;"
        ' An SI on question 1 adds one to both tallies.
        cuestionario += "       }else if(j==1){"
        cuestionario += "           if(elementos[0].checked == true){"
        cuestionario += "               resultado1+=1;"
        cuestionario += "               resultado2+=1;"
        cuestionario += "           }"
        ' Questions 7 through 10 feed resultado1, which with question 1 ranges from 0 to 5.
        cuestionario += "       }else if(j==7 || j==8 || j==9 || j==10){"
        cuestionario += "           if(elementos[0].checked == true){"
        cuestionario += "               resultado1+=1;"
        cuestionario += "           }"
        ' Questions 2 through 6 feed resultado2, which with question 1 ranges from 0 to 6.
        ' Questions beyond 10 add to neither.
        cuestionario += "       }else if(j==2 || j==3 || j==4 || j==5 || j==6){"
        cuestionario += "           if(elementos[0].checked == true){"
        cuestionario += "              resultado2+=1;"
        cuestionario += "          }"
        cuestionario += "       }"
        cuestionario += "   }"
        cuestionario += "   if (todoOK == true){"
        ' Joined as text with resultado1 first: 3 and 5 give 35. Both stay single digits, so the
        ' string is always two characters long.
        cuestionario += "       sum = resultado1 +""""+ resultado2;"
        ' evaluacion holds the joined string before the confirmation dialog.
        cuestionario += "       muestra(sum);"
        cuestionario += "       if(confirm(""VELMETRA: Se enviara un correo electronico con sus datos a nuestro centro de ayuda\n\n¿Esta seguro que desea enviar el correo?"")){"
        cuestionario += "           waitmessage();"
        cuestionario += "           form.action=""confirmacion.aspx"";"
        cuestionario += "           form.submit();"
        cuestionario += "       }"
        cuestionario += "   return;"
        cuestionario += "   }"
        cuestionario += "   alert(msg);"
        cuestionario += "   return;"
        cuestionario += "}/*End Function*/"
        cuestionario += "function muestra(resultado){"
        cuestionario += "   document.form1.evaluacion.value=resultado;"
        cuestionario += "}/*End Function*/"
        cuestionario += "function validaMail(mail) {"
        cuestionario += "   var email=/^[A-Za-z0-9][\w-.]+@[A-Za-z0-9]([\w-.]+[A-Za-z0-9]\.)+([A-Za-z]){2,4}$/i;"
        cuestionario += "   return(email.test(mail));"
        cuestionario += "}/*End Function*/"
        cuestionario += "function acceptNum(evt){" & vbTab
        cuestionario += "   var key = nav4 ? evt.which : evt.keyCode;"
        cuestionario += "   return (key <= 13 || (key >= 48 && key <= 57));"
        cuestionario += "}/*End Function*/"
        cuestionario += "function waitmessage(){"
        cuestionario += "var block = document.getElementById(""generated"");"
        ' Wait message and button lock work the same way as in the other builders.
        cuestionario += "block.innerHTML +=" & vbTab & """<p class='" + strEstiloPreguntas + "'>"
        cuestionario += "<strong>Espere un momento por favor...</strong>"";"
        cuestionario += "block.innerHTML +=" & vbTab & """</p>"";"
        cuestionario += "document.getElementById(""cmd_envia"").disabled=true;"
        cuestionario += "return;"
        cuestionario += "}/*End Function*/"
        cuestionario += "</script>"
        cuestionario += "<table width=""581"" border=""0"" cellspacing=""0"" cellpadding=""0"">"

        Dim pregunta As Pregunta

        Try
            ' Loads question text from the XML path built from the setting and strRutaXML.
            preguntas = New PreguntaDAO(ConfigurationManager.AppSettings("xmlPath") & strRutaXML & ".xml").GetPreguntasXML()
            cuestionario += "<tr>"
            cuestionario += "<td width=""463"">&nbsp;</td>"
            ' SI heads the first radio column, which is the position the script counts.
            cuestionario += "<td width=""58"" bgcolor=""F9F7F8""><div align=""center""><strong><span class=""" + strEstiloEncabezado + """>SI</span></strong></div></td>"
            cuestionario += "<td width=""60"" bgcolor=""F9F7F8""><div align=""center""><strong><span class=""" + strEstiloEncabezado + """>NO</span></strong></div></td>"
            cuestionario += "</tr>"
            cuestionario += "<tr>"
            cuestionario += "<td>&nbsp;</td>"
            cuestionario += "<td>&nbsp;</td>"
            cuestionario += "<td>&nbsp;</td>"
            cuestionario += "</tr>"

            ' One row per question: its number, its text and two radios.
            For Each pregunta In preguntas

                cuestionario += "<tr bgcolor=""" + IIf(bgcolor, "F9F7F8", "").ToString + """>"
                cuestionario += "<td class=""" + strEstiloPreguntas + """><strong>" & consecutivo & ".- </strong>" & pregunta.Texto & "</td>"
                ' Identical radio values mean the answer is recorded only through the script's
                ' tallies in evaluacion.
                cuestionario += "<td><div align=""center""><input type=""radio"" value=""radiobutton"" name=""rdbtn_resp_" & consecutivo & """ /></div></td>"
                cuestionario += "<td><div align=""center""><input type=""radio"" value=""radiobutton"" name=""rdbtn_resp_" & consecutivo & """ /></div></td>"
                cuestionario += "</tr>"

                ' Shading alternates between questions.
                If (Not bgcolor) Then bgcolor = True Else bgcolor = False
                consecutivo = consecutivo + 1

            Next

            cuestionario += "<tr>"
            ' The hidden count is the question total plus one, which is the script's loop bound.
            cuestionario += "<td><input type=""hidden"" value=""" & consecutivo & """ name=""numpregs"" id='numpregs' />&nbsp;</td>"
            cuestionario += "<td><input type=""hidden"" value=""" & intNumCuestionario & """ name=""numcuestionario"" /></td>"
            cuestionario += "<td><input type=""hidden"" value=""0"" name=""evaluacion"" /></td>"
            cuestionario += "</tr>"

        Catch ex As Exception
            ' On an exception the questions are replaced by the error message and stack trace.
            cuestionario += "<tr>"
            cuestionario += "<td align=""center"">==ERROR AL GENERAR EL CUESTIONARIO==</td>"
            cuestionario += "</tr>"
            cuestionario += "<tr>"
            cuestionario += "<td align=""center"">" & ex.Message & " DETALLE: " & ex.StackTrace & "</td>"
            cuestionario += "</tr>"
        End Try

        ' Closes the table regardless of the outcome.
        cuestionario += "</table>"

        Return cuestionario

    End Function

#End Region

#Region "Cuestionario_2Opciones Trastorno de Dispareunia"
    ''' <summary>
    ''' Builds a SI/NO questionnaire from GetPreguntasXML with two position-only radios per
    ''' question. The score is two SI counts joined as text, with questions 1 and 2 feeding both.
    ''' </summary>
    Public Shared Function GeneraCuestionario2OpcionesTrastornoDeDispareunia(ByVal strRutaXML As String, ByVal intNumCuestionario As Int16, ByVal strEstiloEncabezado As String, ByVal strEstiloPreguntas As String) As String

        Dim cuestionario As String
        Dim preguntas As Collection
        Dim consecutivo As Integer = 1
        Dim bgcolor As Boolean = False

        cuestionario = "<script>"
        cuestionario += "var nav4 = window.Event ? true : false;"
        cuestionario += "function valida(form) {"
        cuestionario += "   var elementos = null;"
        cuestionario += "   var j=1;"
        cuestionario += "   msg="""";"
        cuestionario += "   var todoOK = true;"
        ' cont is unused; resultado1 and resultado2 hold the score.
        cuestionario += "   var cont = 0;"
        cuestionario += "   var resultado1 = 0;"
        cuestionario += "   var resultado2 = 0;"
        cuestionario += "   sum = """";"
        cuestionario += "   var numPreguntas = document.getElementById(""numpregs"").value;"
        cuestionario += "   for(var j=1;j<numPreguntas;j++){"
        cuestionario += "       elementos = document.getElementsByName(""rdbtn_resp_""+j);"
        ' The first unanswered question ends validation with an alert naming it.
        cuestionario += "       if(elementos[0].checked == false && elementos[1].checked == false){"
        cuestionario += "           msg=""VELMETRA: Debe responder a todas las preguntas, Pregunta (""+j+"")"";"
        cuestionario += "           todoOK = false;"
        cuestionario += "           break;"
        ' SI on question 1 or 2 adds one to both tallies.
        cuestionario += "       }else if(j==1 || j==2){"
        cuestionario += "           if(elementos[0].checked == true){"
        cuestionario += "               resultado1+=1;"
        cuestionario += "               resultado2+=1;"
        cuestionario += "           }"
        ' Questions 4, 7, 8 and 12 feed resultado1, which with questions 1 and 2 ranges from 0 to
        ' 6.
        cuestionario += "       }else if(j==4 || j==7 || j==8 || j==12){"
        cuestionario += "           if(elementos[0].checked == true){"
        cuestionario += "               resultado1+=1;"
        cuestionario += "           }"
        ' Questions 3, 5, 6, 9, 10 and 11 feed resultado2, which with questions 1 and 2 ranges
        ' from 0 to 8. Together the three branches cover questions 1 to 12, and any later question
        ' adds to neither.
        cuestionario += "       }else if(j==3 || j==5 || j==6 || j==9 || j==10 || j==11){"
        cuestionario += "           if(elementos[0].checked == true){"
        cuestionario += "              resultado2+=1;"
        cuestionario += "          }"
        cuestionario += "       }"
        cuestionario += "   }"
        cuestionario += "   if (todoOK == true){"
        ' Joined as text with resultado1 first: 6 and 8 give 68. Each stays a single digit, so the
        ' string is always two characters.
        cuestionario += "       sum = resultado1 +""""+ resultado2;"
        ' The two-character result goes into evaluacion before the confirmation dialog.
        cuestionario += "       muestra(sum);"
        cuestionario += "       if(confirm(""VELMETRA: Se enviara un correo electronico con sus datos a nuestro centro de ayuda\n\n¿Esta seguro que desea enviar el correo?"")){"
        cuestionario += "           waitmessage();"
        cuestionario += "           form.action=""confirmacion.aspx"";"
        cuestionario += "           form.submit();"
        cuestionario += "       }"
        cuestionario += "   return;"
        cuestionario += "   }"
        cuestionario += "   alert(msg);"
        cuestionario += "   return;"
        cuestionario += "}/*End Function*/"
        cuestionario += "function muestra(resultado){"
        cuestionario += "   document.form1.evaluacion.value=resultado;"
        cuestionario += "}/*End Function*/"
        cuestionario += "function validaMail(mail) {"
        cuestionario += "   var email=/^[A-Za-z0-9][\w-.]+@[A-Za-z0-9]([\w-.]+[A-Za-z0-9]\.)+([A-Za-z]){2,4}$/i;"
        cuestionario += "   return(email.test(mail));"
        cuestionario += "}/*End Function*/"
        cuestionario += "function acceptNum(evt){" & vbTab
        cuestionario += "   var key = nav4 ? evt.which : evt.keyCode;"
        cuestionario += "   return (key <= 13 || (key >= 48 && key <= 57));"
        cuestionario += "}/*End Function*/"
        cuestionario += "function waitmessage(){"
        cuestionario += "var block = document.getElementById(""generated"");"
        ' The wait paragraph uses the question style class.
        cuestionario += "block.innerHTML +=" & vbTab & """<p class='" + strEstiloPreguntas + "'>"
        cuestionario += "<strong>Espere un momento por favor...</strong>"";"
        cuestionario += "block.innerHTML +=" & vbTab & """</p>"";"
        cuestionario += "document.getElementById(""cmd_envia"").disabled=true;"
        cuestionario += "return;"
        cuestionario += "}/*End Function*/"
        cuestionario += "</script>"
        cuestionario += "<table width=""581"" border=""0"" cellspacing=""0"" cellpadding=""0"">"

        Dim pregunta As Pregunta

        Try
            ' Question text comes from GetPreguntasXML; answers are the two fixed radios below.
            preguntas = New PreguntaDAO(ConfigurationManager.AppSettings("xmlPath") & strRutaXML & ".xml").GetPreguntasXML()
            cuestionario += "<tr>"
            cuestionario += "<td width=""463"">&nbsp;</td>"
            ' SI over the first radio column, which matches elementos[0] in the script.
            cuestionario += "<td width=""58"" bgcolor=""F9F7F8""><div align=""center""><strong><span class=""" + strEstiloEncabezado + """>SI</span></strong></div></td>"
            cuestionario += "<td width=""60"" bgcolor=""F9F7F8""><div align=""center""><strong><span class=""" + strEstiloEncabezado + """>NO</span></strong></div></td>"
            cuestionario += "</tr>"
            cuestionario += "<tr>"
            cuestionario += "<td>&nbsp;</td>"
            cuestionario += "<td>&nbsp;</td>"
            cuestionario += "<td>&nbsp;</td>"
            cuestionario += "</tr>"

            ' Each question becomes one row: its numbered text, then the SI and NO radios.
            For Each pregunta In preguntas

                cuestionario += "<tr bgcolor=""" + IIf(bgcolor, "F9F7F8", "").ToString + """>"
                cuestionario += "<td class=""" + strEstiloPreguntas + """><strong>" & consecutivo & ".- </strong>" & pregunta.Texto & "</td>"
                ' Both radios post the same value, so the posted value cannot tell the answers
                ' apart.
                cuestionario += "<td><div align=""center""><input type=""radio"" value=""radiobutton"" name=""rdbtn_resp_" & consecutivo & """ /></div></td>"
                cuestionario += "<td><div align=""center""><input type=""radio"" value=""radiobutton"" name=""rdbtn_resp_" & consecutivo & """ /></div></td>"
                cuestionario += "</tr>"

                ' Toggles row shading.
                If (Not bgcolor) Then bgcolor = True Else bgcolor = False
                consecutivo = consecutivo + 1

            Next

            cuestionario += "<tr>"
            ' numpregs is the count plus one, so the script checks questions 1 through the last
            ' one.
            cuestionario += "<td><input type=""hidden"" value=""" & consecutivo & """ name=""numpregs"" id='numpregs'/>&nbsp;</td>"
            cuestionario += "<td><input type=""hidden"" value=""" & intNumCuestionario & """ name=""numcuestionario"" /></td>"
            cuestionario += "<td><input type=""hidden"" value=""0"" name=""evaluacion"" /></td>"
            cuestionario += "</tr>"

        Catch ex As Exception
            ' The error rows stand in for the questions when loading throws.
            cuestionario += "<tr>"
            cuestionario += "<td align=""center"">==ERROR AL GENERAR EL CUESTIONARIO==</td>"
            cuestionario += "</tr>"
            cuestionario += "<tr>"
            cuestionario += "<td align=""center"">" & ex.Message & " DETALLE: " & ex.StackTrace & "</td>"
            cuestionario += "</tr>"
        End Try

        ' The table is closed after the Try.
        cuestionario += "</table>"

        Return cuestionario

    End Function

#End Region

#Region "Cuestionario_2Opciones Trastorno de Vaginismo"
    ''' <summary>
    ''' Builds a SI/NO questionnaire from GetPreguntasXML with two position-only radios per
    ''' question. The score is two SI counts joined as text, with questions 1 and 2 feeding both.
    ''' </summary>
    Public Shared Function GeneraCuestionario2OpcionesTrastornoDeVaginismo(ByVal strRutaXML As String, ByVal intNumCuestionario As Int16, ByVal strEstiloEncabezado As String, ByVal strEstiloPreguntas As String) As String

        Dim cuestionario As String
        Dim preguntas As Collection
        Dim consecutivo As Integer = 1
        Dim bgcolor As Boolean = False

        cuestionario = "<script>"
        cuestionario += "var nav4 = window.Event ? true : false;"
        cuestionario += "function valida(form) {"
        cuestionario += "   var elementos = null;"
        cuestionario += "   var j=1;"
        cuestionario += "   msg="""";"
        cuestionario += "   var todoOK = true;"
        ' cont is declared but the score comes from the two tallies.
        cuestionario += "   var cont = 0;"
        cuestionario += "   var resultado1 = 0;"
        cuestionario += "   var resultado2 = 0;"
        cuestionario += "   sum = """";"
        cuestionario += "   var numPreguntas = document.getElementById(""numpregs"").value;"
        cuestionario += "   for(var j=1;j<numPreguntas;j++){"
        cuestionario += "       elementos = document.getElementsByName(""rdbtn_resp_""+j);"
        ' An unanswered question stops validation and is reported by its number.
        cuestionario += "       if(elementos[0].checked == false && elementos[1].checked == false){"
        cuestionario += "           msg=""VELMETRA: Debe responder a todas las preguntas, Pregunta (""+j+"")"";"
        cuestionario += "           todoOK = false;"
        cuestionario += "           break;"
        ' SI on question 1 or 2 adds one to both tallies.
        cuestionario += "       }else if(j==1 || j==2){"
        cuestionario += "           if(elementos[0].checked == true){"
        cuestionario += "               resultado1+=1;"
        cuestionario += "               resultado2+=1;"
        cuestionario += "           }"
        ' Questions 4, 8, 9 and 10 feed resultado1, which with questions 1 and 2 ranges from 0 to
        ' 6.
        cuestionario += "       }else if(j==4 || j==8 || j==9 || j==10){"
        cuestionario += "           if(elementos[0].checked == true){"
        cuestionario += "               resultado1+=1;"
        cuestionario += "           }"
        ' Questions 3, 5, 6 and 7 feed resultado2, which with questions 1 and 2 also ranges from 0
        ' to 6. Questions beyond 10 add to neither.
        cuestionario += "       }else if(j==3 || j==5 || j==6 || j==7){"
        cuestionario += "           if(elementos[0].checked == true){"
        cuestionario += "              resultado2+=1;"
        cuestionario += "          }"
        cuestionario += "       }"
        cuestionario += "   }"
        cuestionario += "   if (todoOK == true){"
        ' Joined as text with resultado1 first: 2 and 4 give 24. Both stay single digits, so the
        ' string is always two characters.
        cuestionario += "       sum = resultado1 +""""+ resultado2;"
        ' Stored in evaluacion ahead of the confirm dialog.
        cuestionario += "       muestra(sum);"
        cuestionario += "       if(confirm(""VELMETRA: Se enviara un correo electronico con sus datos a nuestro centro de ayuda\n\n¿Esta seguro que desea enviar el correo?"")){"
        cuestionario += "           waitmessage();"
        cuestionario += "           form.action=""confirmacion.aspx"";"
        cuestionario += "           form.submit();"
        cuestionario += "       }"
        cuestionario += "   return;"
        cuestionario += "   }"
        cuestionario += "   alert(msg);"
        cuestionario += "   return;"
        cuestionario += "}/*End Function*/"
        cuestionario += "function muestra(resultado){"
        cuestionario += "   document.form1.evaluacion.value=resultado;"
        cuestionario += "}/*End Function*/"
        cuestionario += "function validaMail(mail) {"
        cuestionario += "   var email=/^[A-Za-z0-9][\w-.]+@[A-Za-z0-9]([\w-.]+[A-Za-z0-9]\.)+([A-Za-z]){2,4}$/i;"
        cuestionario += "   return(email.test(mail));"
        cuestionario += "}/*End Function*/"
        cuestionario += "function acceptNum(evt){" & vbTab
        cuestionario += "   var key = nav4 ? evt.which : evt.keyCode;"
        cuestionario += "   return (key <= 13 || (key >= 48 && key <= 57));"
        cuestionario += "}/*End Function*/"
        cuestionario += "function waitmessage(){"
        cuestionario += "var block = document.getElementById(""generated"");"
        ' Same wait message construction as the other builders.
        cuestionario += "block.innerHTML +=" & vbTab & """<p class='" + strEstiloPreguntas + "'>"
        cuestionario += "<strong>Espere un momento por favor...</strong>"";"
        cuestionario += "block.innerHTML +=" & vbTab & """</p>"";"
        cuestionario += "document.getElementById(""cmd_envia"").disabled=true;"
        cuestionario += "return;"
        cuestionario += "}/*End Function*/"
        cuestionario += "</script>"
        cuestionario += "<table width=""581"" border=""0"" cellspacing=""0"" cellpadding=""0"">"

        Dim pregunta As Pregunta

        Try
            ' Loads question text through GetPreguntasXML.
            preguntas = New PreguntaDAO(ConfigurationManager.AppSettings("xmlPath") & strRutaXML & ".xml").GetPreguntasXML()
            cuestionario += "<tr>"
            cuestionario += "<td width=""463"">&nbsp;</td>"
            ' SI heads the first radio column, matching the position the script reads.
            cuestionario += "<td width=""58"" bgcolor=""F9F7F8""><div align=""center""><strong><span class=""" + strEstiloEncabezado + """>SI</span></strong></div></td>"
            cuestionario += "<td width=""60"" bgcolor=""F9F7F8""><div align=""center""><strong><span class=""" + strEstiloEncabezado + """>NO</span></strong></div></td>"
            cuestionario += "</tr>"
            cuestionario += "<tr>"
            cuestionario += "<td>&nbsp;</td>"
            cuestionario += "<td>&nbsp;</td>"
            cuestionario += "<td>&nbsp;</td>"
            cuestionario += "</tr>"

            ' One row per question with its number, its text and two radios.
            For Each pregunta In preguntas

                cuestionario += "<tr bgcolor=""" + IIf(bgcolor, "F9F7F8", "").ToString + """>"
                cuestionario += "<td class=""" + strEstiloPreguntas + """><strong>" & consecutivo & ".- </strong>" & pregunta.Texto & "</td>"
                ' Same-valued radios again leave the answer to be read from their position alone.
                cuestionario += "<td><div align=""center""><input type=""radio"" value=""radiobutton"" name=""rdbtn_resp_" & consecutivo & """ /></div></td>"
                cuestionario += "<td><div align=""center""><input type=""radio"" value=""radiobutton"" name=""rdbtn_resp_" & consecutivo & """ /></div></td>"
                cuestionario += "</tr>"

                ' Toggles the shading flag.
                If (Not bgcolor) Then bgcolor = True Else bgcolor = False
                consecutivo = consecutivo + 1

            Next

            cuestionario += "<tr>"
            ' The hidden count, one more than the number of questions, sets the script's loop
            ' bound.
            cuestionario += "<td><input type=""hidden"" value=""" & consecutivo & """ name=""numpregs"" id='numpregs'/>&nbsp;</td>"
            cuestionario += "<td><input type=""hidden"" value=""" & intNumCuestionario & """ name=""numcuestionario"" /></td>"
            cuestionario += "<td><input type=""hidden"" value=""0"" name=""evaluacion"" /></td>"
            cuestionario += "</tr>"

        Catch ex As Exception
            ' On failure the error details replace the question rows.
            cuestionario += "<tr>"
            cuestionario += "<td align=""center"">==ERROR AL GENERAR EL CUESTIONARIO==</td>"
            cuestionario += "</tr>"
            cuestionario += "<tr>"
            cuestionario += "<td align=""center"">" & ex.Message & " DETALLE: " & ex.StackTrace & "</td>"
            cuestionario += "</tr>"
        End Try

        ' The table closes whatever happened in the Try.
        cuestionario += "</table>"

        Return cuestionario

    End Function
#End Region

#Region "Cuestionario Mi Hijo Necesita Apoyo Picologico"

    ''' <summary>
    ''' Builds a SI/NO questionnaire from GetPreguntasCon2OpcionesXML, writing one radio per answer
    ''' with its Valor. The script still scores by position: it counts SI answers in two groups of
    ''' questions and joins the counts as text, second tally first.
    ''' </summary>
    Public Shared Function GeneraCuestionario2OpcionesMiHijoNecesitaApoyoPicologico(ByVal strRutaXML As String, ByVal intNumCuestionario As Int16, ByVal strEstiloEncabezado As String, ByVal strEstiloPreguntas As String) As String

        Dim cuestionario As String
        Dim preguntas As Collection
        Dim consecutivo As Integer = 1
        Dim bgcolor As Boolean = False

        cuestionario = "<script>"
        cuestionario += "var nav4 = window.Event ? true : false;"
        cuestionario += "function valida(form) {"
        cuestionario += "   var elementos = null;"
        cuestionario += "   var j=1;"
        cuestionario += "   msg="""";"
        cuestionario += "   var todoOK = true;"
        ' cont is unused; the two tallies form the score.
        cuestionario += "   var cont = 0;"
        cuestionario += "   var resultado1 = 0;"
        cuestionario += "   var resultado2 = 0;"
        ' Unlike most builders here, sum is not reset at the start; it is a page global assigned
        ' only on success.
        cuestionario += "   var numPreguntas = document.getElementById(""numpregs"").value;"
        cuestionario += "   for(var j=1;j<numPreguntas;j++){"
        cuestionario += "       elementos = document.getElementsByName(""rdbtn_resp_""+j);"
        ' Reads positions 0 and 1, so each question must render at least two answers; the first
        ' unanswered one stops the loop.
        cuestionario += "       if(elementos[0].checked == false && elementos[1].checked == false){"
        cuestionario += "           msg=""VELMETRA: Debe responder a todas las preguntas, Pregunta (""+j+"")"";"
        cuestionario += "           todoOK = false;"
        cuestionario += "           break;"
        ' Questions 1, 3, 6 and 19 feed resultado1, which ranges from 0 to 4.
        cuestionario += "       }else if(j==1 || j==3 || j==6 || j==19){"
        cuestionario += "           if(elementos[0].checked == true){"
        cuestionario += "               resultado1+=1;"
        cuestionario += "           }"
        ' Questions 2, 4, 5 and 7 through 18 feed resultado2, which ranges from 0 to 15. Questions
        ' beyond 19 add to neither.
        cuestionario += "       }else if(j==2 || j==4 || j==5 || j==7 || j==8 || j==9 || j==10 || j==11 || j==12 || j==13 || j==14 || j==15 || j==16 || j==17 || j==18){"
        cuestionario += "           if(elementos[0].checked == true){"
        cuestionario += "               resultado2+=1;"
        cuestionario += "           }"
        cuestionario += "       }"
        cuestionario += "   }/*End For*/"
        cuestionario += "   if (todoOK == true){"
        ' Joined as text with resultado2 first, the reverse of the other tallying builders.
        ' Because resultado2 can reach 15, the string can be two or three characters: 15 and 4
        ' give 154, while 9 and 4 give 94.
        cuestionario += "       sum = resultado2 +""""+ resultado1;"
        ' evaluacion receives that string before the visitor confirms.
        cuestionario += "       muestra(sum);"
        cuestionario += "       if(confirm(""VELMETRA: Se enviara un correo electronico con sus datos a nuestro centro de ayuda""+"
        cuestionario += "           ""\n\n¿Esta seguro que desea enviar el correo?"")){"
        cuestionario += "           waitmessage();"
        cuestionario += "           form.action=""confirmacion.aspx"";"
        cuestionario += "           form.submit(); "
        cuestionario += "       }"
        cuestionario += "   return;"
        cuestionario += "   }"
        cuestionario += "   alert(msg);"
        cuestionario += "   return;"
        cuestionario += "}/*End Function*/"
        cuestionario += "function muestra(resultado){"
        cuestionario += "   document.form1.evaluacion.value=resultado;"
        cuestionario += "}/*End Function*/"
        cuestionario += "function validaMail(mail) {"
        cuestionario += "   var email=/^[A-Za-z0-9][\w-.]+@[A-Za-z0-9]([\w-.]+[A-Za-z0-9]\.)+([A-Za-z]){2,4}$/i;"
        cuestionario += "   return(email.test(mail));"
        cuestionario += "}/*End Function*/"
        cuestionario += "function acceptNum(evt){" & vbTab
        cuestionario += "   var key = nav4 ? evt.which : evt.keyCode;"
        cuestionario += "   return (key <= 13 || (key >= 48 && key <= 57));"
        cuestionario += "}/*End Function*/"
        cuestionario += "function waitmessage(){"
        cuestionario += "var block = document.getElementById(""generated"");"
        ' Same wait message construction as the other builders.
        cuestionario += "block.innerHTML +=" & vbTab & """<p class='" + strEstiloPreguntas + "'>"
        cuestionario += "<strong>Espere un momento por favor...</strong>"";"
        cuestionario += "block.innerHTML +=" & vbTab & """</p>"";"
        cuestionario += "document.getElementById(""cmd_envia"").disabled=true;"
        cuestionario += "return;"
        cuestionario += "}/*End Function*/"
        cuestionario += "</script>"
        cuestionario += "<table width=""581"" border=""0"" cellspacing=""0"" cellpadding=""0"">"

        Dim pregunta As Pregunta
        Dim respuesta As Respuesta

        Try
            ' Answers come from the XML here, so their count and order decide which radio lands
            ' under SI.
            preguntas = New PreguntaDAO(ConfigurationManager.AppSettings("xmlPath") & strRutaXML & ".xml").GetPreguntasCon2OpcionesXML()

            cuestionario += "<tr>"
            cuestionario += "<td width=""463"">&nbsp;</td>"
            ' The first answer in each question sits under SI, which is the position the script
            ' counts.
            cuestionario += "<td width=""58"" bgcolor=""F9F7F8""><div align=""center""><strong><span class=""" + strEstiloEncabezado + """>SI</span></strong></div></td>"
            cuestionario += "<td width=""60"" bgcolor=""F9F7F8""><div align=""center""><strong><span class=""" + strEstiloEncabezado + """>NO</span></strong></div></td>"
            cuestionario += "</tr>"
            cuestionario += "<tr>"
            cuestionario += "<td>&nbsp;</td>"
            cuestionario += "<td>&nbsp;</td>"
            cuestionario += "<td>&nbsp;</td>"
            cuestionario += "</tr>"

            ' One row per question: its numbered text followed by one cell per answer.
            For Each pregunta In preguntas

                cuestionario += "<tr bgcolor=""" + IIf(bgcolor, "F9F7F8", "").ToString + """>"
                cuestionario += "<td class=""" + strEstiloPreguntas + """><strong>" & consecutivo & ".- </strong>" & pregunta.Texto & "</td>"

                For Each respuesta In pregunta.Respuestas
                    ' Each radio posts its Valor, but the score in evaluacion depends only on
                    ' which position is checked.
                    cuestionario += "<td><div align=""center""><input type=""radio"" value=""" & respuesta.Valor & """ name=""rdbtn_resp_" & consecutivo & """ /></div></td>"
                Next

                cuestionario += "</tr>"

                ' Shading alternates per question.
                If (Not bgcolor) Then bgcolor = True Else bgcolor = False
                consecutivo = consecutivo + 1

            Next

            cuestionario += "<tr>"
            ' numpregs again equals the question count plus one.
            cuestionario += "<td><input type=""hidden"" value=""" & consecutivo & """ name=""numpregs"" id='numpregs'/>&nbsp;</td>"
            cuestionario += "<td><input type=""hidden"" value=""" & intNumCuestionario & """ name=""numcuestionario"" /></td>"
            cuestionario += "<td><input type=""hidden"" value=""0"" name=""evaluacion"" /></td>"
            cuestionario += "</tr>"
        Catch ex As Exception
            ' The error banner and exception details replace the questions on failure.
            cuestionario += "<tr>"
            cuestionario += "<td align=""center"">==ERROR AL GENERAR EL CUESTIONARIO==</td>"
            cuestionario += "</tr>"
            cuestionario += "<tr>"
            cuestionario += "<td align=""center"">" & ex.Message & " DETALLE: " & ex.StackTrace & "</td>"
            cuestionario += "</tr>"
        End Try

        ' Always closes the table.
        cuestionario += "</table>"

        Return cuestionario

    End Function

#End Region

#Region "Cuestionario Ezquizofrenia"
    ''' <summary>
    ''' Builds a SI/NO questionnaire from GetPreguntasCon2OpcionesXML, writing one radio per answer
    ''' with its Valor. The script counts SI answers in two groups of questions and joins the counts
    ''' as text, second tally first.
    ''' </summary>
    Public Shared Function GeneraCuestionario2OpcionesEzquizofrenia(ByVal strRutaXML As String, ByVal intNumCuestionario As Int16, ByVal strEstiloEncabezado As String, ByVal strEstiloPreguntas As String) As String

        Dim cuestionario As String
        Dim preguntas As Collection
        Dim consecutivo As Integer = 1
        Dim bgcolor As Boolean = False

        cuestionario = "<script>"
        cuestionario += "var nav4 = window.Event ? true : false;"
        cuestionario += "function valida(form) {"
        cuestionario += "   var elementos = null;"
        cuestionario += "   var j=1;"
        cuestionario += "   msg="""";"
        cuestionario += "   var todoOK = true;"
        ' cont is unused; resultado1 and resultado2 hold the score.
        cuestionario += "   var cont = 0;"
        cuestionario += "   var resultado1 = 0;"
        cuestionario += "   var resultado2 = 0;"
        ' numPreguntas comes from the hidden count written after the questions.
        cuestionario += "   var numPreguntas = document.getElementById(""numpregs"").value;"
        cuestionario += "   for(var j=1;j<numPreguntas;j++){"
        cuestionario += "       elementos = document.getElementsByName(""rdbtn_resp_""+j);"
        ' Positions 0 and 1 are read, so each question needs at least two answers; the first
        ' unanswered one stops validation.
        cuestionario += "       if(elementos[0].checked == false && elementos[1].checked == false){"
        cuestionario += "           msg=""VELMETRA: Debe responder a todas las preguntas, Pregunta (""+j+"")"";"
        cuestionario += "           todoOK = false;"
        cuestionario += "           break;"
        ' Questions 1, 2, 3, 6 and 8 feed resultado1, which ranges from 0 to 5.
        cuestionario += "       }else if(j==1 || j==2 || j==3 || j==6 || j==8){"
        cuestionario += "           if(elementos[0].checked == true){"
        cuestionario += "               resultado1+=1;"
        cuestionario += "           }"
        ' Questions 4, 5, 7 and 9 feed resultado2, which ranges from 0 to 4. Questions beyond 9
        ' add to neither.
        cuestionario += "       }else if(j==4 || j==5 || j==7 || j==9){"
        cuestionario += "           if(elementos[0].checked == true){"
        cuestionario += "               resultado2+=1;"
        cuestionario += "           }"
        cuestionario += "       }"
        cuestionario += "   }/*End For*/"
        cuestionario += "   if (todoOK == true){"
        ' Joined as text with resultado2 first: resultado1 of 5 and resultado2 of 3 give 35. Both
        ' stay single digits, so the string is always two characters.
        cuestionario += "       sum = resultado2 +""""+ resultado1;"
        ' Stored in evaluacion before the confirmation dialog.
        cuestionario += "       muestra(sum);"
        cuestionario += "       if(confirm(""VELMETRA: Se enviara un correo electronico con sus datos a nuestro centro de ayuda""+"
        cuestionario += "           ""\n\n¿Esta seguro que desea enviar el correo?"")){"
        cuestionario += "           waitmessage();"
        cuestionario += "           form.action=""confirmacion.aspx"";"
        cuestionario += "           form.submit(); "
        cuestionario += "       }"
        cuestionario += "   return;"
        cuestionario += "   }"
        cuestionario += "   alert(msg);"
        cuestionario += "   return;"
        cuestionario += "}/*End Function*/"
        cuestionario += "function muestra(resultado){"
        cuestionario += "   document.form1.evaluacion.value=resultado;"
        cuestionario += "}/*End Function*/"
        cuestionario += "function validaMail(mail) {"
        cuestionario += "   var email=/^[A-Za-z0-9][\w-.]+@[A-Za-z0-9]([\w-.]+[A-Za-z0-9]\.)+([A-Za-z]){2,4}$/i;"
        cuestionario += "   return(email.test(mail));"
        cuestionario += "}/*End Function*/"
        cuestionario += "function acceptNum(evt){" & vbTab
        cuestionario += "   var key = nav4 ? evt.which : evt.keyCode;"
        cuestionario += "   return (key <= 13 || (key >= 48 && key <= 57));"
        cuestionario += "}/*End Function*/"
        cuestionario += "function waitmessage(){"
        cuestionario += "var block = document.getElementById(""generated"");"
        ' The wait paragraph uses the caller's question style.
        cuestionario += "block.innerHTML +=" & vbTab & """<p class='" + strEstiloPreguntas + "'>"
        cuestionario += "<strong>Espere un momento por favor...</strong>"";"
        cuestionario += "block.innerHTML +=" & vbTab & """</p>"";"
        cuestionario += "document.getElementById(""cmd_envia"").disabled=true;"
        cuestionario += "return;"
        cuestionario += "}/*End Function*/"
        cuestionario += "</script>"
        cuestionario += "<table width=""581"" border=""0"" cellspacing=""0"" cellpadding=""0"">"

        Dim pregunta As Pregunta
        Dim respuesta As Respuesta

        Try
            ' Loads questions and their answers through GetPreguntasCon2OpcionesXML.
            preguntas = New PreguntaDAO(ConfigurationManager.AppSettings("xmlPath") & strRutaXML & ".xml").GetPreguntasCon2OpcionesXML()

            cuestionario += "<tr>"
            cuestionario += "<td width=""463"">&nbsp;</td>"
            ' SI heads the first answer column, which is the position the script counts.
            cuestionario += "<td width=""58"" bgcolor=""F9F7F8""><div align=""center""><strong><span class=""" + strEstiloEncabezado + """>SI</span></strong></div></td>"
            cuestionario += "<td width=""60"" bgcolor=""F9F7F8""><div align=""center""><strong><span class=""" + strEstiloEncabezado + """>NO</span></strong></div></td>"
            cuestionario += "</tr>"
            cuestionario += "<tr>"
            cuestionario += "<td>&nbsp;</td>"
            cuestionario += "<td>&nbsp;</td>"
            cuestionario += "<td>&nbsp;</td>"
            cuestionario += "</tr>"

            ' One row per question with its numbered text and one cell per answer.
            For Each pregunta In preguntas

                cuestionario += "<tr bgcolor=""" + IIf(bgcolor, "F9F7F8", "").ToString + """>"
                cuestionario += "<td class=""" + strEstiloPreguntas + """><strong>" & consecutivo & ".- </strong>" & pregunta.Texto & "</td>"

                For Each respuesta In pregunta.Respuestas
                    ' Valor is posted with each radio, while the score is taken from position.
                    cuestionario += "<td><div align=""center""><input type=""radio"" value=""" & respuesta.Valor & """ name=""rdbtn_resp_" & consecutivo & """ /></div></td>"
                Next

                cuestionario += "</tr>"

                ' Toggles shading for the next question.
                If (Not bgcolor) Then bgcolor = True Else bgcolor = False
                consecutivo = consecutivo + 1

            Next

            cuestionario += "<tr>"
            ' The space after id= is allowed in HTML, so getElementById still finds numpregs.
            cuestionario += "<td><input type=""hidden"" value=""" & consecutivo & """ name=""numpregs"" id= 'numpregs'/>&nbsp;</td>"
            cuestionario += "<td><input type=""hidden"" value=""" & intNumCuestionario & """ name=""numcuestionario"" /></td>"
            cuestionario += "<td><input type=""hidden"" value=""0"" name=""evaluacion"" /></td>"
            cuestionario += "</tr>"
        Catch ex As Exception
            ' When loading throws, the exception details are shown instead of the questions, and
            ' the hidden fields are left out.
            cuestionario += "<tr>"
            cuestionario += "<td align=""center"">==ERROR AL GENERAR EL CUESTIONARIO==</td>"
            cuestionario += "</tr>"
            cuestionario += "<tr>"
            cuestionario += "<td align=""center"">" & ex.Message & " DETALLE: " & ex.StackTrace & "</td>"
            cuestionario += "</tr>"
        End Try

        ' The table is closed in both outcomes before the string is returned.
        cuestionario += "</table>"

        Return cuestionario

    End Function
#End Region

End Class
