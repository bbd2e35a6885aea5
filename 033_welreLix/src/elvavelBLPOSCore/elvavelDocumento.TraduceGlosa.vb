' Turns the document type's parametric gloss template into text for this document. The template in
' CurTipoDocto.GlosaDocto is split on "+" into tokens. A first pass checks every token with
' ValidaSentencia against the list LlenaSentencias fills, and stops at the first failure. Only if
' all tokens pass does a second pass join quoted literals and the values of recognised "&" fields.
' Option Compare Text makes the Select Case matching case-insensitive, so "&numero" selects the
' "&Numero" branch.
Option Compare Text

Namespace elvavelBLPOSCore
Partial Public Class elvavelDocumento
    Implements brimeMex.brimeMex.Idocumento, brimeMex.brimeMex.IVigencia


#Region " Vriables miembro del Documento"

#End Region

#Region "Tipo de Documento"
    ''' <summary>
    ''' With an empty template, or after the syntax error message, the function ends without a
    ''' Return and yields Nothing, so callers must allow for a missing result. For example, the
    ''' template "Fact " + &amp;Numero gives "Fact 123" once the document is issued.
    ''' </summary>
    Public Function TraduceGlosa() As String
        Dim texto As String
        Dim Ok As Boolean
        Dim I As Integer
        Dim Sents As Object
        Dim gloaDoctoSplit
        Dim s As String


        s = CurTipoDocto.GlosaDocto

        ' Split of a non-empty string always returns at least one element, so UBound in both loops
        ' is never negative.
        If Len(s) > 0 Then
            gloaDoctoSplit = Split(s, "+", , vbTextCompare)
        Else
            Exit Function
        End If

        ' Sents is filled once here and reused for every token in the validation pass.
        LlenaSentencias(Sents)
        Ok = True

        'Primer recorrido por el string de glosa para validez de sintaxis
        For I = 0 To UBound(gloaDoctoSplit)

            'Elimina espacios de la cadena para su validacion
            gloaDoctoSplit(I) = RTrim(LTrim(gloaDoctoSplit(I)))
            ' Ok is cleared before each check, so leaving the loop through Exit For keeps it
            ' False. It stays True only when every token passed.
            Ok = False


            ' The trimmed token was stored back into the array, so the second pass also sees it
            ' without surrounding spaces. Without that, the quote test and the exact Select Case
            ' labels would fail on " &Zona ".
            If ValidaSentencia(gloaDoctoSplit(I), Sents) Then
                Ok = True
            Else
                Exit For
            End If
        Next


        If Ok = False Then

            MsgBox("Error en sintaxis de glosa paramétrica, revise definición del Documento.", MsgBoxStyle.Exclamation)

        Else

            'Segunda recorrida para armar texto
            For I = 0 To UBound(gloaDoctoSplit)
                'Trata fijo
                If Left(gloaDoctoSplit(I), 1) = """" And _
                       Right(gloaDoctoSplit(I), 1) = """" Then
                    ' Every double quote is removed, not only the outer pair, so "Doc" becomes
                    ' Doc. The token still goes on to the Select Case, but its quotes keep it from
                    ' matching any field label.
                    texto = texto & Replace(gloaDoctoSplit(I), """", "")
                End If


                ' Valid tokens that match no label add nothing. Several fields (&C/Interno,
                ' &Ref_Externa, &Bodega2, &Comprador, &Proveedor, &ProveedorDescr) are matched on
                ' purpose but append an empty string.
                Select Case gloaDoctoSplit(I)
                    Case "&Numero"
                        ' When the type is issued through Emision and the document is not yet
                        ' Emitido, the placeholder text "&Numero" itself is written. Otherwise the
                        ' number is written. IIf evaluates both branches whatever the condition.
                        texto = texto & (IIf(CurTipoDocto.Emision, IIf(Emitido, Numero, "&Numero"), Numero))
                    Case "&TipoDocto"
                        texto = texto & TipoDocto
                    Case "&Periodo"
                        texto = texto & Trim(PeriodoLibro)
                    Case "&FechaDocto"
                        texto = texto & Trim(Fecha)
                    Case "&C/Interno"
                        texto = texto & ""
                    Case "&Ref_Externa"
                        texto = texto & ""
                    Case "&RefTipoDocto"
                        texto = texto & RefTipoDocto
                    Case "&RefCorrelativo"
                        texto = texto & GetNumeroRef(Me)
                    Case "&Moneda"
                        texto = texto & Moneda
                    Case "&Paridad"
                        texto = texto & Trim(Paridad)
                    Case "&Bodega"
                        texto = texto & Bodega
                    Case "&Bodega2"
                        texto = texto & ""
                    Case "&Centro Costo"
                        texto = texto & CentroCosto
                    Case "&Cliente"
                        texto = texto & IdCtacte
                    Case "&ClienteDescr"
                        texto = texto & FCtacte.RazonSocial
                    Case "&Comprador"
                        texto = texto & ""
                    Case "&Fecha Vencimiento"
                        texto = texto & FechaVcto
                    Case "&Lista Precio"
                        texto = texto & ListaPrecio
                    Case "&Local"
                        texto = texto & CodLocal
                    Case "&Proveedor"
                        texto = texto & ""
                    Case "&ProveedorDescr"
                        texto = texto & ""
                    Case "&Vendedor"
                        texto = texto & Vendedor
                    Case "&Zona"
                        texto = texto & Zona
                    ' These labels are built at run time from the configured analysis titles.
                    ' Select Case tries the cases in order, so a title equal to an earlier fixed
                    ' label such as "Zona" is shadowed by it. If two titles are equal, only the
                    ' lower-numbered Analisis field is used.
                    Case "&" & ParamG.Tabcod.Item("AnalisisE1").titulo
                        texto = texto & Analisis1
                    Case "&" & ParamG.Tabcod.Item("AnalisisE2").titulo
                        texto = texto & Analisis2
                    Case "&" & ParamG.Tabcod.Item("AnalisisE3").titulo
                        texto = texto & Analisis3
                    Case "&" & ParamG.Tabcod.Item("AnalisisE4").titulo
                        texto = texto & Analisis4
                    Case "&" & ParamG.Tabcod.Item("AnalisisE5").titulo
                        texto = texto & Analisis5
                    Case "&" & ParamG.Tabcod.Item("AnalisisE6").titulo
                        texto = texto & Analisis6
                    Case "&" & ParamG.Tabcod.Item("AnalisisE7").titulo
                        texto = texto & Analisis7
                    Case "&" & ParamG.Tabcod.Item("AnalisisE8").titulo
                        texto = texto & Analisis8
                    Case "&" & ParamG.Tabcod.Item("AnalisisE9").titulo
                        texto = texto & Analisis9
                    Case "&" & ParamG.Tabcod.Item("AnalisisE10").titulo
                        texto = texto & Analisis10
                    Case "&" & ParamG.Tabcod.Item("AnalisisE11").titulo
                        texto = texto & Analisis11
                    Case "&" & ParamG.Tabcod.Item("AnalisisE12").titulo
                        texto = texto & Analisis12
                    Case "&" & ParamG.Tabcod.Item("AnalisisE13").titulo
                        texto = texto & Analisis13
                    Case "&" & ParamG.Tabcod.Item("AnalisisE14").titulo
                        texto = texto & Analisis14
                    Case "&" & ParamG.Tabcod.Item("AnalisisE15").titulo
                        texto = texto & Analisis15
                    Case "&" & ParamG.Tabcod.Item("AnalisisE16").titulo
                        texto = texto & Analisis16
                    Case "&" & ParamG.Tabcod.Item("AnalisisE17").titulo
                        texto = texto & Analisis17
                    Case "&" & ParamG.Tabcod.Item("AnalisisE18").titulo
                        texto = texto & Analisis18
                    Case "&" & ParamG.Tabcod.Item("AnalisisE19").titulo
                        texto = texto & Analisis19
                    Case "&" & ParamG.Tabcod.Item("AnalisisE20").titulo
                        texto = texto & Analisis20
                    Case "&" & ParamG.Tabcod.Item("AnalisisE21").titulo
                        texto = texto & Analisis21
                    Case "&" & ParamG.Tabcod.Item("AnalisisE22").titulo
                        texto = texto & Analisis22
                    Case "&" & ParamG.Tabcod.Item("AnalisisE23").titulo
                        texto = texto & Analisis23
                    Case "&" & ParamG.Tabcod.Item("AnalisisE24").titulo
                        texto = texto & Analisis24
                    Case "&" & ParamG.Tabcod.Item("AnalisisE25").titulo
                        texto = texto & Analisis25

                    Case "&" & ParamG.Tabcod.Item("AnalisisE26").titulo
                        texto = texto & Analisis26

                    Case "&" & ParamG.Tabcod.Item("AnalisisE27").titulo
                        texto = texto & Analisis27

                    Case "&" & ParamG.Tabcod.Item("AnalisisE28").titulo
                        texto = texto & Analisis28

                    Case "&" & ParamG.Tabcod.Item("AnalisisE29").titulo
                        texto = texto & Analisis29

                    Case "&" & ParamG.Tabcod.Item("AnalisisE30").titulo
                        texto = texto & Analisis30

                    ' Because this label comes after the thirty analysis cases, an analysis whose
                    ' title is "CodigoLegal" would take this token.
                    Case "&CodigoLegal"
                        texto = texto & FCtacte.CodLegal

                End Select
            Next



            ' The marker is replaced only after all tokens are joined. So the word VBCRLF turns
            ' into a line break whether it came from a literal or from a field value.
            texto = Replace(texto, "VBCRLF", vbCrLf)

            Return texto

        End If


    End Function

#End Region



End Class
End Namespace
