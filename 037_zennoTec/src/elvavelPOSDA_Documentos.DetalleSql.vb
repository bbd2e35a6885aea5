' Fills a SQL template for one document detail line by replacing $Name$ placeholders with values
' taken from the line, from its DefProd product definition and from the current document header,
' each passed through FuncGeneral.Vb2Sql. Option Compare Text makes the string equality tests in
' this file case-insensitive, which matches the CompareMethod.Text used by every Replace.
' Program_Write_Detail2Sql reads Documento and Curtipodocto from the enclosing partial class, so
' both must be set before it is called. Some analysis slots first copy a stored blob through
' CopiaBlobPrecedenteDocumentoD, and a failed copy makes the function return Nothing instead of
' SQL text.
Option Compare Text

Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Data.Common
Imports elvavelGeneral
Imports elvavelCommonDataAccess

Partial Public Class elvavelPOSDA_Documentos


#Region "graba documento"

#Region "grabaDetalleEnSQL"


   ''' <summary>
   ''' Returns Sqltext with each recognised $Name$ token replaced by a value from DBDetail, or
   ''' Nothing when a blob copy for an analysis slot fails. Every occurrence of a token is replaced,
   ''' so a template may use the same token more than once. Tokens missing from the template cost
   ''' nothing. Tokens this method does not handle stay in the returned text unchanged. RecetaV is
   ''' False by default and only changes how $FactorInventario$ is filled.
   ''' </summary>
   Private Function Program_Write_Detail2Sql(ByVal Sqltext As String, ByVal DBDetail As brimeMex.brimeMex.IDocumentoD, Optional ByVal RecetaV As Boolean = False) As String
       Dim newSqlText As String
       ' Sqltext is passed ByVal and each Replace returns a new string, so the caller's template
       ' is left as it was. Each step below feeds its output into the next one.
       newSqlText = Sqltext
       ' Every leading-dot member below reads from DBDetail. Documento and Curtipodocto are
       ' members of this class, not of the line.
       With DBDetail
           ' With start 1 and count -1, Replace searches from the first character and replaces all
           ' matches. The second Vb2Sql argument differs from field to field. When adding a token,
           ' reuse the code already used for an existing property of the same type so that both
           ' are rendered alike.
           newSqlText = Replace(newSqlText, "$Secuencia$", FuncGeneral.Vb2Sql(.Secuencia, 20), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$Linea$", FuncGeneral.Vb2Sql(.Linea, 20), 1, -1, CompareMethod.Text)
           ' Producto uses the same Vb2Sql code as Serie, Lote, Bodega and the other identifier
           ' fields below, while the quantity and money fields use a different code.
           newSqlText = Replace(newSqlText, "$Producto$", FuncGeneral.Vb2Sql(.producto, 8), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$Cantidad$", FuncGeneral.Vb2Sql(.Cantidad, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$Precio$", FuncGeneral.Vb2Sql(.precio, 5), 1, -1, CompareMethod.Text)

           ' The unnumbered $PorcentajeDR$ takes PorcentajeDR1, while slots 2 to 5 keep their
           ' digit. Every token ends with $, so "$PorcentajeDR$" never matches inside
           ' "$PorcentajeDR2$", and the order of these lines does not affect the result.
           newSqlText = Replace(newSqlText, "$PorcentajeDR$", FuncGeneral.Vb2Sql(.PorcentajeDR1, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$PorcentajeDR2$", FuncGeneral.Vb2Sql(.PorcentajeDR2, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$PorcentajeDR3$", FuncGeneral.Vb2Sql(.PorcentajeDR3, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$PorcentajeDR4$", FuncGeneral.Vb2Sql(.PorcentajeDR4, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$PorcentajeDR5$", FuncGeneral.Vb2Sql(.PorcentajeDR5, 5), 1, -1, CompareMethod.Text)

           ' The ValPorcentajeDR group and the Ingreso and Bimoneda groups that follow reuse the
           ' same five-slot numbering, and each slot reads the property with the matching name and
           ' number.
           newSqlText = Replace(newSqlText, "$ValPorcentajeDR1$", FuncGeneral.Vb2Sql(.ValPorcentajeDR1, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$ValPorcentajeDR2$", FuncGeneral.Vb2Sql(.ValPorcentajeDR2, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$ValPorcentajeDR3$", FuncGeneral.Vb2Sql(.ValPorcentajeDR3, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$ValPorcentajeDR4$", FuncGeneral.Vb2Sql(.ValPorcentajeDR4, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$ValPorcentajeDR5$", FuncGeneral.Vb2Sql(.ValPorcentajeDR5, 5), 1, -1, CompareMethod.Text)

           newSqlText = Replace(newSqlText, "$ValPorcentajeDR1Ingreso$", FuncGeneral.Vb2Sql(.ValPorcentajeDR1Ingreso, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$ValPorcentajeDR2Ingreso$", FuncGeneral.Vb2Sql(.ValPorcentajeDR2Ingreso, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$ValPorcentajeDR3Ingreso$", FuncGeneral.Vb2Sql(.ValPorcentajeDR3Ingreso, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$ValPorcentajeDR4Ingreso$", FuncGeneral.Vb2Sql(.ValPorcentajeDR4Ingreso, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$ValPorcentajeDR5Ingreso$", FuncGeneral.Vb2Sql(.ValPorcentajeDR5Ingreso, 5), 1, -1, CompareMethod.Text)

           ' Here each slot carries the Bimoneda suffix before the closing $. A template can
           ' therefore mix plain, Ingreso and Bimoneda values without any token matching inside
           ' another.
           newSqlText = Replace(newSqlText, "$ValPorcentajeDR1Bimoneda$", FuncGeneral.Vb2Sql(.ValPorcentajeDR1Bimoneda, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$ValPorcentajeDR2Bimoneda$", FuncGeneral.Vb2Sql(.ValPorcentajeDR2Bimoneda, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$ValPorcentajeDR3Bimoneda$", FuncGeneral.Vb2Sql(.ValPorcentajeDR3Bimoneda, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$ValPorcentajeDR4Bimoneda$", FuncGeneral.Vb2Sql(.ValPorcentajeDR4Bimoneda, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$ValPorcentajeDR5Bimoneda$", FuncGeneral.Vb2Sql(.ValPorcentajeDR5Bimoneda, 5), 1, -1, CompareMethod.Text)

           ' $DRGlobal$ and $DRGlobal1$ to $DRGlobal5$ are separate tokens for the same closing-$
           ' reason as the PorcentajeDR set. A template can use the unnumbered value alongside the
           ' five numbered ones.
           newSqlText = Replace(newSqlText, "$SubTotal$", FuncGeneral.Vb2Sql(.Subtotal, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$Impuesto$", FuncGeneral.Vb2Sql(.Impuesto, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$Neto$", FuncGeneral.Vb2Sql(.Neto, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$DRGlobal$", FuncGeneral.Vb2Sql(.DRGlobal, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$DRGlobal1$", FuncGeneral.Vb2Sql(.DRGlobal1, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$DRGlobal2$", FuncGeneral.Vb2Sql(.DRGlobal2, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$DRGlobal3$", FuncGeneral.Vb2Sql(.DRGlobal3, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$DRGlobal4$", FuncGeneral.Vb2Sql(.DRGlobal4, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$DRGlobal5$", FuncGeneral.Vb2Sql(.DRGlobal5, 5), 1, -1, CompareMethod.Text)

           ' Total and PrecioAjustado use the same Vb2Sql code as the other amounts. Only their
           ' token names tell them apart from the Ingreso and Bimoneda variants.
           newSqlText = Replace(newSqlText, "$Total$", FuncGeneral.Vb2Sql(.total, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$PrecioAjustado$", FuncGeneral.Vb2Sql(.PrecioAjustado, 5), 1, -1, CompareMethod.Text)

           newSqlText = Replace(newSqlText, "$Costo$", FuncGeneral.Vb2Sql(.Costo, 5), 1, -1, CompareMethod.Text)

           ' The Ingreso group repeats quantity, price and totals under a second set of tokens.
           ' UnidadIngreso uses the same Vb2Sql code as Producto, and the other fields in the
           ' group use the same code as Cantidad.
           newSqlText = Replace(newSqlText, "$UnidadIngreso$", FuncGeneral.Vb2Sql(.UnidadIngreso, 8), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$CantidadIngreso$", FuncGeneral.Vb2Sql(.CantidadIngreso, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$PrecioIngreso$", FuncGeneral.Vb2Sql(.PrecioIngreso, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$SubTotalIngreso$", FuncGeneral.Vb2Sql(.SubTotalIngreso, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$ImpuestoIngreso$", FuncGeneral.Vb2Sql(.ImpuestoIngreso, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$NetoIngreso$", FuncGeneral.Vb2Sql(.NetoIngreso, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$DRGlobalIngreso$", FuncGeneral.Vb2Sql(.DRGlobalIngreso, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$DRGlobal1Ingreso$", FuncGeneral.Vb2Sql(.DRGlobal1Ingreso, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$DRGlobal2Ingreso$", FuncGeneral.Vb2Sql(.DRGlobal2Ingreso, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$DRGlobal3Ingreso$", FuncGeneral.Vb2Sql(.DRGlobal3Ingreso, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$DRGlobal4Ingreso$", FuncGeneral.Vb2Sql(.DRGlobal4Ingreso, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$DRGlobal5Ingreso$", FuncGeneral.Vb2Sql(.DRGlobal5Ingreso, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$TotalIngreso$", FuncGeneral.Vb2Sql(.TotalIngreso, 5), 1, -1, CompareMethod.Text)


           ' Serie and Lote are written as stored on the line. Nothing here checks them against
           ' the product definition.
           newSqlText = Replace(newSqlText, "$Serie$", FuncGeneral.Vb2Sql(.Serie, 8), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$Lote$", FuncGeneral.Vb2Sql(.Lote, 8), 1, -1, CompareMethod.Text)
           ' FechaVcto and FechaEntrega use the same Vb2Sql code as $Fecha$ and $FechaVigencia$
           ' further down.
           newSqlText = Replace(newSqlText, "$FechaVcto$", FuncGeneral.Vb2Sql(.FechaVcto, 7), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$FechaEntrega$", FuncGeneral.Vb2Sql(.FechaEntrega, 7), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$CentroCosto$", FuncGeneral.Vb2Sql(.CentroCosto, 8), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$TipoDoctoOrigen$", FuncGeneral.Vb2Sql(.TipodoctoOrigen, 8), 1, -1, CompareMethod.Text)
           ' TipodoctoOrigen and CorrelativoOrigen, written here, are the same values later passed
           ' to CopiaBlobPrecedenteDocumentoD. That call also uses LineaOrigen, which has no token
           ' of its own in this method.
           newSqlText = Replace(newSqlText, "$CorrelativoOrigen$", FuncGeneral.Vb2Sql(.CorrelativoOrigen, 5), 1, -1, CompareMethod.Text)
           ' SecuenciaOrigen shares its Vb2Sql code with Secuencia and Linea at the top of the
           ' method.
           newSqlText = Replace(newSqlText, "$SecuenciaOrigen$", FuncGeneral.Vb2Sql(.SecuenciaOrigen, 20), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$Bodega$", FuncGeneral.Vb2Sql(.Bodega, 8), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$CantidadAsignada$", FuncGeneral.Vb2Sql(.CantidadAsignada, 5), 1, -1, CompareMethod.Text)
           ' The token is spelled $Montoasignado$, but matching ignores case, so a template that
           ' writes $MontoAsignado$ is filled as well.
           newSqlText = Replace(newSqlText, "$Montoasignado$", FuncGeneral.Vb2Sql(.MontoAsignado, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$Comentario$", FuncGeneral.Vb2Sql(.Comentario, 8), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$UniMedDynamic$", FuncGeneral.Vb2Sql(.UniMedDynamic, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$ProdAlias$", FuncGeneral.Vb2Sql(.ProdAlias, 8), 1, -1, CompareMethod.Text)


           ' $FechaVigencia$ and $DoctoOrigenVal$ read through .DefProd, the product definition
           ' attached to the line, rather than from the line itself. DoctoOrigenVal is the only
           ' field in the method formatted with code 11.
           newSqlText = Replace(newSqlText, "$FechaVigencia$", FuncGeneral.Vb2Sql(.DefProd.Prod_FechaVigenciaLp, 7), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$DoctoOrigenVal$", FuncGeneral.Vb2Sql(.DefProd.Prod_DoctoOrigenVal, 11), 1, -1, CompareMethod.Text)


           ' When RecetaV is True, the line's own FactorInventario is always written and the
           ' KVirtual rule below is skipped.
           If RecetaV Then
               newSqlText = Replace(newSqlText, "$FactorInventario$", FuncGeneral.Vb2Sql(.FactorInventario, 20), 1, -1, CompareMethod.Text)
           Else
               ' IIf is an ordinary function, so Vb2Sql runs even when 0 is chosen. With And, both
               ' operands are always evaluated. If both Prod_KVirtual and Curtipodocto.KVirtual
               ' are True, the token becomes 0, which Replace receives as the text "0". For
               ' example, Prod_KVirtual True and KVirtual False make the condition False, so the
               ' formatted FactorInventario is written.
               newSqlText = Replace(newSqlText, "$FactorInventario$", IIf(.DefProd.Prod_KVirtual And Curtipodocto.KVirtual, 0, FuncGeneral.Vb2Sql(.FactorInventario, 20)), 1, -1, CompareMethod.Text)
           End If

           ' FactorInvProyectado is not subject to the KVirtual rule; it always takes the line's
           ' value, whatever RecetaV is.
           newSqlText = Replace(newSqlText, "$FactorInvProyectado$", FuncGeneral.Vb2Sql(.FactorInvProyectado, 20), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$Fecha$", FuncGeneral.Vb2Sql(.Fecha, 7), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$Vigente$", FuncGeneral.Vb2Sql(.Vigente, 8), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$Cuenta$", FuncGeneral.Vb2Sql(.Cuenta, 8), 1, -1, CompareMethod.Text)
           ' A line whose Ubicacion is empty is written with the location PRINCIPAL, so this path
           ' never sends an empty location to the template.
           newSqlText = Replace(newSqlText, "$Ubicacion$", FuncGeneral.Vb2Sql(IIf(.Ubicacion = "", "PRINCIPAL", .Ubicacion), 8), 1, -1, CompareMethod.Text)
           ' FactorImpto comes from Documento.TasaAcum on the document header. Every line written
           ' for the same document therefore gets the same value, whatever its own tax fields
           ' hold.
           newSqlText = Replace(newSqlText, "$FactorImpto$", FuncGeneral.Vb2Sql(Documento.TasaAcum, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$SeriePrint$", FuncGeneral.Vb2Sql(.SeriePrint, 8), 1, -1, CompareMethod.Text)
           ' PrecioListaP is the third value taken from DefProd rather than from the line.
           newSqlText = Replace(newSqlText, "$PrecioListaP$", FuncGeneral.Vb2Sql(.DefProd.Prod_PrecioListaP, 5), 1, -1, CompareMethod.Text)
           ' The Bimoneda money fields mirror the base fields token for token. $DrGlobalBimoneda$
           ' differs in case from the DRGlobal tokens, which is harmless because matching ignores
           ' case.
           newSqlText = Replace(newSqlText, "$PrecioBimoneda$", FuncGeneral.Vb2Sql(.PrecioBimoneda, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$SubtotalBimoneda$", FuncGeneral.Vb2Sql(.SubTotalBimoneda, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$ImpuestoBimoneda$", FuncGeneral.Vb2Sql(.ImpuestoBimoneda, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$NetoBimoneda$", FuncGeneral.Vb2Sql(.NetoBimoneda, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$DrGlobalBimoneda$", FuncGeneral.Vb2Sql(.DRGlobalBimoneda, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$DRGlobal1Bimoneda$", FuncGeneral.Vb2Sql(.DRGlobal1Bimoneda, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$DRGlobal2Bimoneda$", FuncGeneral.Vb2Sql(.DRGlobal2Bimoneda, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$DRGlobal3Bimoneda$", FuncGeneral.Vb2Sql(.DRGlobal3Bimoneda, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$DRGlobal4Bimoneda$", FuncGeneral.Vb2Sql(.DRGlobal4Bimoneda, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$DRGlobal5Bimoneda$", FuncGeneral.Vb2Sql(.DRGlobal5Bimoneda, 5), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$TotalBimoneda$", FuncGeneral.Vb2Sql(.TotalBimoneda, 5), 1, -1, CompareMethod.Text)

           ' Holds the failure result of the most recent blob copy. It is overwritten in every
           ' copying slot and read only right after the call, so it carries nothing from one slot
           ' to the next.
           Dim v_CopiaGeneraError As Boolean
           ' This is the first of thirty analysis slots. The copy path is taken only when the
           ' Archivo element read from BAnalisis1 equals Analisis1 and its Tipo element equals DP,
           ' both compared case-insensitively. And does not short-circuit, so both GetTextElement
           ' calls run even when the first test fails. Any other combination writes Analisis1
           ' unchanged.
           If GetTextElement(.BAnalisis1, "Archivo") = .Analisis1 And GetTextElement(.BAnalisis1, "Tipo") = "DP" Then
               ' The copy receives the document header (Empresa, TipoDocto, Correlativo), the
               ' origin line (TipodoctoOrigen, CorrelativoOrigen, LineaOrigen), the current Linea
               ' and product, the Analisis element read from BAnalisis1, and the slot value. A
               ' False return from the copy becomes True in v_CopiaGeneraError through Not.
               v_CopiaGeneraError = Not CopiaBlobPrecedenteDocumentoD("", Documento.Empresa, Documento.TipoDocto, .TipodoctoOrigen, Documento.Correlativo, .CorrelativoOrigen, .Linea, .LineaOrigen, .producto, GetTextElement(.BAnalisis1, "Analisis"), .Analisis1)
               ' On failure, control jumps past the result assignment, so the function returns
               ' Nothing and the remaining tokens are left unprocessed. Copies already made for
               ' lower-numbered slots are not undone by this method.
               If v_CopiaGeneraError Then
                   GoTo ErrorCopiaBlob
               Else
                   ' After a successful copy, the token receives Vb2Sql of an empty string instead
                   ' of Analisis1, so the slot value itself is not placed in this statement.
                   newSqlText = Replace(newSqlText, "$Analisis1$", FuncGeneral.Vb2Sql("", 8), 1, -1, CompareMethod.Text)
               End If
           Else
               ' Slots that are not marked DP, or whose Archivo does not match the slot value, are
               ' written with the slot value as it stands.
               newSqlText = Replace(newSqlText, "$Analisis1$", FuncGeneral.Vb2Sql(.Analisis1, 8), 1, -1, CompareMethod.Text)
           End If

           ' Slot 2 repeats slot 1 using BAnalisis2 and Analisis2. Every slot up to 30 follows the
           ' same pattern with its own number, so any change to the rule has to be repeated in all
           ' thirty blocks.
           If GetTextElement(.BAnalisis2, "Archivo") = .Analisis2 And GetTextElement(.BAnalisis2, "Tipo") = "DP" Then
               v_CopiaGeneraError = Not CopiaBlobPrecedenteDocumentoD("", Documento.Empresa, Documento.TipoDocto, .TipodoctoOrigen, Documento.Correlativo, .CorrelativoOrigen, .Linea, .LineaOrigen, .producto, GetTextElement(.BAnalisis2, "Analisis"), .Analisis2)
               If v_CopiaGeneraError Then
                   GoTo ErrorCopiaBlob
               Else
                   newSqlText = Replace(newSqlText, "$Analisis2$", FuncGeneral.Vb2Sql("", 8), 1, -1, CompareMethod.Text)
               End If
           Else
               newSqlText = Replace(newSqlText, "$Analisis2$", FuncGeneral.Vb2Sql(.Analisis2, 8), 1, -1, CompareMethod.Text)
           End If

           If GetTextElement(.BAnalisis3, "Archivo") = .Analisis3 And GetTextElement(.BAnalisis3, "Tipo") = "DP" Then
               v_CopiaGeneraError = Not CopiaBlobPrecedenteDocumentoD("", Documento.Empresa, Documento.TipoDocto, .TipodoctoOrigen, Documento.Correlativo, .CorrelativoOrigen, .Linea, .LineaOrigen, .producto, GetTextElement(.BAnalisis3, "Analisis"), .Analisis3)
               If v_CopiaGeneraError Then
                   GoTo ErrorCopiaBlob
               Else
                   newSqlText = Replace(newSqlText, "$Analisis3$", FuncGeneral.Vb2Sql("", 8), 1, -1, CompareMethod.Text)
               End If
           Else
               newSqlText = Replace(newSqlText, "$Analisis3$", FuncGeneral.Vb2Sql(.Analisis3, 8), 1, -1, CompareMethod.Text)
           End If

           If GetTextElement(.BAnalisis4, "Archivo") = .Analisis4 And GetTextElement(.BAnalisis4, "Tipo") = "DP" Then
               v_CopiaGeneraError = Not CopiaBlobPrecedenteDocumentoD("", Documento.Empresa, Documento.TipoDocto, .TipodoctoOrigen, Documento.Correlativo, .CorrelativoOrigen, .Linea, .LineaOrigen, .producto, GetTextElement(.BAnalisis4, "Analisis"), .Analisis4)
               If v_CopiaGeneraError Then
                   GoTo ErrorCopiaBlob
               Else
                   newSqlText = Replace(newSqlText, "$Analisis4$", FuncGeneral.Vb2Sql("", 8), 1, -1, CompareMethod.Text)
               End If
           Else
               newSqlText = Replace(newSqlText, "$Analisis4$", FuncGeneral.Vb2Sql(.Analisis4, 8), 1, -1, CompareMethod.Text)
           End If

           If GetTextElement(.BAnalisis5, "Archivo") = .Analisis5 And GetTextElement(.BAnalisis5, "Tipo") = "DP" Then
               v_CopiaGeneraError = Not CopiaBlobPrecedenteDocumentoD("", Documento.Empresa, Documento.TipoDocto, .TipodoctoOrigen, Documento.Correlativo, .CorrelativoOrigen, .Linea, .LineaOrigen, .producto, GetTextElement(.BAnalisis5, "Analisis"), .Analisis5)
               If v_CopiaGeneraError Then
                   GoTo ErrorCopiaBlob
               Else
                   newSqlText = Replace(newSqlText, "$Analisis5$", FuncGeneral.Vb2Sql("", 8), 1, -1, CompareMethod.Text)
               End If
           Else
               newSqlText = Replace(newSqlText, "$Analisis5$", FuncGeneral.Vb2Sql(.Analisis5, 8), 1, -1, CompareMethod.Text)
           End If


           If GetTextElement(.BAnalisis6, "Archivo") = .Analisis6 And GetTextElement(.BAnalisis6, "Tipo") = "DP" Then
               v_CopiaGeneraError = Not CopiaBlobPrecedenteDocumentoD("", Documento.Empresa, Documento.TipoDocto, .TipodoctoOrigen, Documento.Correlativo, .CorrelativoOrigen, .Linea, .LineaOrigen, .producto, GetTextElement(.BAnalisis6, "Analisis"), .Analisis6)
               If v_CopiaGeneraError Then
                   GoTo ErrorCopiaBlob
               Else
                   newSqlText = Replace(newSqlText, "$Analisis6$", FuncGeneral.Vb2Sql("", 8), 1, -1, CompareMethod.Text)
               End If
           Else
               newSqlText = Replace(newSqlText, "$Analisis6$", FuncGeneral.Vb2Sql(.Analisis6, 8), 1, -1, CompareMethod.Text)
           End If

           If GetTextElement(.BAnalisis7, "Archivo") = .Analisis7 And GetTextElement(.BAnalisis7, "Tipo") = "DP" Then
               v_CopiaGeneraError = Not CopiaBlobPrecedenteDocumentoD("", Documento.Empresa, Documento.TipoDocto, .TipodoctoOrigen, Documento.Correlativo, .CorrelativoOrigen, .Linea, .LineaOrigen, .producto, GetTextElement(.BAnalisis7, "Analisis"), .Analisis7)
               If v_CopiaGeneraError Then
                   GoTo ErrorCopiaBlob
               Else
                   newSqlText = Replace(newSqlText, "$Analisis7$", FuncGeneral.Vb2Sql("", 8), 1, -1, CompareMethod.Text)
               End If
           Else
               newSqlText = Replace(newSqlText, "$Analisis7$", FuncGeneral.Vb2Sql(.Analisis7, 8), 1, -1, CompareMethod.Text)
           End If


           If GetTextElement(.BAnalisis8, "Archivo") = .Analisis8 And GetTextElement(.BAnalisis8, "Tipo") = "DP" Then
               v_CopiaGeneraError = Not CopiaBlobPrecedenteDocumentoD("", Documento.Empresa, Documento.TipoDocto, .TipodoctoOrigen, Documento.Correlativo, .CorrelativoOrigen, .Linea, .LineaOrigen, .producto, GetTextElement(.BAnalisis8, "Analisis"), .Analisis8)
               If v_CopiaGeneraError Then
                   GoTo ErrorCopiaBlob
               Else
                   newSqlText = Replace(newSqlText, "$Analisis8$", FuncGeneral.Vb2Sql("", 8), 1, -1, CompareMethod.Text)
               End If
           Else
               newSqlText = Replace(newSqlText, "$Analisis8$", FuncGeneral.Vb2Sql(.Analisis8, 8), 1, -1, CompareMethod.Text)
           End If


           If GetTextElement(.BAnalisis9, "Archivo") = .Analisis9 And GetTextElement(.BAnalisis9, "Tipo") = "DP" Then
               v_CopiaGeneraError = Not CopiaBlobPrecedenteDocumentoD("", Documento.Empresa, Documento.TipoDocto, .TipodoctoOrigen, Documento.Correlativo, .CorrelativoOrigen, .Linea, .LineaOrigen, .producto, GetTextElement(.BAnalisis9, "Analisis"), .Analisis9)
               If v_CopiaGeneraError Then
                   GoTo ErrorCopiaBlob
               Else
                   newSqlText = Replace(newSqlText, "$Analisis9$", FuncGeneral.Vb2Sql("", 8), 1, -1, CompareMethod.Text)
               End If
           Else
               newSqlText = Replace(newSqlText, "$Analisis9$", FuncGeneral.Vb2Sql(.Analisis9, 8), 1, -1, CompareMethod.Text)
           End If

           If GetTextElement(.BAnalisis10, "Archivo") = .Analisis10 And GetTextElement(.BAnalisis10, "Tipo") = "DP" Then
               v_CopiaGeneraError = Not CopiaBlobPrecedenteDocumentoD("", Documento.Empresa, Documento.TipoDocto, .TipodoctoOrigen, Documento.Correlativo, .CorrelativoOrigen, .Linea, .LineaOrigen, .producto, GetTextElement(.BAnalisis10, "Analisis"), .Analisis10)
               If v_CopiaGeneraError Then
                   GoTo ErrorCopiaBlob
               Else
                   newSqlText = Replace(newSqlText, "$Analisis10$", FuncGeneral.Vb2Sql("", 8), 1, -1, CompareMethod.Text)
               End If
           Else
               newSqlText = Replace(newSqlText, "$Analisis10$", FuncGeneral.Vb2Sql(.Analisis10, 8), 1, -1, CompareMethod.Text)
           End If

           If GetTextElement(.BAnalisis11, "Archivo") = .Analisis11 And GetTextElement(.BAnalisis11, "Tipo") = "DP" Then
               v_CopiaGeneraError = Not CopiaBlobPrecedenteDocumentoD("", Documento.Empresa, Documento.TipoDocto, .TipodoctoOrigen, Documento.Correlativo, .CorrelativoOrigen, .Linea, .LineaOrigen, .producto, GetTextElement(.BAnalisis11, "Analisis"), .Analisis11)
               If v_CopiaGeneraError Then
                   GoTo ErrorCopiaBlob
               Else
                   newSqlText = Replace(newSqlText, "$Analisis11$", FuncGeneral.Vb2Sql("", 8), 1, -1, CompareMethod.Text)
               End If
           Else
               newSqlText = Replace(newSqlText, "$Analisis11$", FuncGeneral.Vb2Sql(.Analisis11, 8), 1, -1, CompareMethod.Text)
           End If

           If GetTextElement(.BAnalisis12, "Archivo") = .Analisis12 And GetTextElement(.BAnalisis12, "Tipo") = "DP" Then
               v_CopiaGeneraError = Not CopiaBlobPrecedenteDocumentoD("", Documento.Empresa, Documento.TipoDocto, .TipodoctoOrigen, Documento.Correlativo, .CorrelativoOrigen, .Linea, .LineaOrigen, .producto, GetTextElement(.BAnalisis12, "Analisis"), .Analisis12)
               If v_CopiaGeneraError Then
                   GoTo ErrorCopiaBlob
               Else
                   newSqlText = Replace(newSqlText, "$Analisis12$", FuncGeneral.Vb2Sql("", 8), 1, -1, CompareMethod.Text)
               End If
           Else
               newSqlText = Replace(newSqlText, "$Analisis12$", FuncGeneral.Vb2Sql(.Analisis12, 8), 1, -1, CompareMethod.Text)
           End If

           If GetTextElement(.BAnalisis13, "Archivo") = .Analisis13 And GetTextElement(.BAnalisis13, "Tipo") = "DP" Then
               v_CopiaGeneraError = Not CopiaBlobPrecedenteDocumentoD("", Documento.Empresa, Documento.TipoDocto, .TipodoctoOrigen, Documento.Correlativo, .CorrelativoOrigen, .Linea, .LineaOrigen, .producto, GetTextElement(.BAnalisis13, "Analisis"), .Analisis13)
               If v_CopiaGeneraError Then
                   GoTo ErrorCopiaBlob
               Else
                   newSqlText = Replace(newSqlText, "$Analisis13$", FuncGeneral.Vb2Sql("", 8), 1, -1, CompareMethod.Text)
               End If
           Else
               newSqlText = Replace(newSqlText, "$Analisis13$", FuncGeneral.Vb2Sql(.Analisis13, 8), 1, -1, CompareMethod.Text)
           End If

           If GetTextElement(.BAnalisis14, "Archivo") = .Analisis14 And GetTextElement(.BAnalisis14, "Tipo") = "DP" Then
               v_CopiaGeneraError = Not CopiaBlobPrecedenteDocumentoD("", Documento.Empresa, Documento.TipoDocto, .TipodoctoOrigen, Documento.Correlativo, .CorrelativoOrigen, .Linea, .LineaOrigen, .producto, GetTextElement(.BAnalisis14, "Analisis"), .Analisis14)
               If v_CopiaGeneraError Then
                   GoTo ErrorCopiaBlob
               Else
                   newSqlText = Replace(newSqlText, "$Analisis14$", FuncGeneral.Vb2Sql("", 8), 1, -1, CompareMethod.Text)
               End If
           Else
               newSqlText = Replace(newSqlText, "$Analisis14$", FuncGeneral.Vb2Sql(.Analisis14, 8), 1, -1, CompareMethod.Text)
           End If


           ' A copy failure in a late slot such as this one still returns Nothing, even though the
           ' copies for slots 1 to 14 may already have run.
           If GetTextElement(.BAnalisis15, "Archivo") = .Analisis15 And GetTextElement(.BAnalisis15, "Tipo") = "DP" Then
               v_CopiaGeneraError = Not CopiaBlobPrecedenteDocumentoD("", Documento.Empresa, Documento.TipoDocto, .TipodoctoOrigen, Documento.Correlativo, .CorrelativoOrigen, .Linea, .LineaOrigen, .producto, GetTextElement(.BAnalisis15, "Analisis"), .Analisis15)
               If v_CopiaGeneraError Then
                   GoTo ErrorCopiaBlob
               Else
                   newSqlText = Replace(newSqlText, "$Analisis15$", FuncGeneral.Vb2Sql("", 8), 1, -1, CompareMethod.Text)
               End If
           Else
               newSqlText = Replace(newSqlText, "$Analisis15$", FuncGeneral.Vb2Sql(.Analisis15, 8), 1, -1, CompareMethod.Text)
           End If


           If GetTextElement(.BAnalisis16, "Archivo") = .Analisis16 And GetTextElement(.BAnalisis16, "Tipo") = "DP" Then
               v_CopiaGeneraError = Not CopiaBlobPrecedenteDocumentoD("", Documento.Empresa, Documento.TipoDocto, .TipodoctoOrigen, Documento.Correlativo, .CorrelativoOrigen, .Linea, .LineaOrigen, .producto, GetTextElement(.BAnalisis16, "Analisis"), .Analisis16)
               If v_CopiaGeneraError Then
                   GoTo ErrorCopiaBlob
               Else
                   newSqlText = Replace(newSqlText, "$Analisis16$", FuncGeneral.Vb2Sql("", 8), 1, -1, CompareMethod.Text)
               End If
           Else
               newSqlText = Replace(newSqlText, "$Analisis16$", FuncGeneral.Vb2Sql(.Analisis16, 8), 1, -1, CompareMethod.Text)
           End If


           If GetTextElement(.BAnalisis17, "Archivo") = .Analisis17 And GetTextElement(.BAnalisis17, "Tipo") = "DP" Then
               v_CopiaGeneraError = Not CopiaBlobPrecedenteDocumentoD("", Documento.Empresa, Documento.TipoDocto, .TipodoctoOrigen, Documento.Correlativo, .CorrelativoOrigen, .Linea, .LineaOrigen, .producto, GetTextElement(.BAnalisis17, "Analisis"), .Analisis17)
               If v_CopiaGeneraError Then
                   GoTo ErrorCopiaBlob
               Else
                   newSqlText = Replace(newSqlText, "$Analisis17$", FuncGeneral.Vb2Sql("", 8), 1, -1, CompareMethod.Text)
               End If
           Else
               newSqlText = Replace(newSqlText, "$Analisis17$", FuncGeneral.Vb2Sql(.Analisis17, 8), 1, -1, CompareMethod.Text)
           End If


           If GetTextElement(.BAnalisis18, "Archivo") = .Analisis18 And GetTextElement(.BAnalisis18, "Tipo") = "DP" Then
               v_CopiaGeneraError = Not CopiaBlobPrecedenteDocumentoD("", Documento.Empresa, Documento.TipoDocto, .TipodoctoOrigen, Documento.Correlativo, .CorrelativoOrigen, .Linea, .LineaOrigen, .producto, GetTextElement(.BAnalisis18, "Analisis"), .Analisis18)
               If v_CopiaGeneraError Then
                   GoTo ErrorCopiaBlob
               Else
                   newSqlText = Replace(newSqlText, "$Analisis18$", FuncGeneral.Vb2Sql("", 8), 1, -1, CompareMethod.Text)
               End If
           Else
               newSqlText = Replace(newSqlText, "$Analisis18$", FuncGeneral.Vb2Sql(.Analisis18, 8), 1, -1, CompareMethod.Text)
           End If


           If GetTextElement(.BAnalisis19, "Archivo") = .Analisis19 And GetTextElement(.BAnalisis19, "Tipo") = "DP" Then
               v_CopiaGeneraError = Not CopiaBlobPrecedenteDocumentoD("", Documento.Empresa, Documento.TipoDocto, .TipodoctoOrigen, Documento.Correlativo, .CorrelativoOrigen, .Linea, .LineaOrigen, .producto, GetTextElement(.BAnalisis19, "Analisis"), .Analisis19)
               If v_CopiaGeneraError Then
                   GoTo ErrorCopiaBlob
               Else
                   newSqlText = Replace(newSqlText, "$Analisis19$", FuncGeneral.Vb2Sql("", 8), 1, -1, CompareMethod.Text)
               End If
           Else
               newSqlText = Replace(newSqlText, "$Analisis19$", FuncGeneral.Vb2Sql(.Analisis19, 8), 1, -1, CompareMethod.Text)
           End If


           If GetTextElement(.BAnalisis20, "Archivo") = .Analisis20 And GetTextElement(.BAnalisis20, "Tipo") = "DP" Then
               v_CopiaGeneraError = Not CopiaBlobPrecedenteDocumentoD("", Documento.Empresa, Documento.TipoDocto, .TipodoctoOrigen, Documento.Correlativo, .CorrelativoOrigen, .Linea, .LineaOrigen, .producto, GetTextElement(.BAnalisis20, "Analisis"), .Analisis20)
               If v_CopiaGeneraError Then
                   GoTo ErrorCopiaBlob
               Else
                   newSqlText = Replace(newSqlText, "$Analisis20$", FuncGeneral.Vb2Sql("", 8), 1, -1, CompareMethod.Text)
               End If
           Else
               newSqlText = Replace(newSqlText, "$Analisis20$", FuncGeneral.Vb2Sql(.Analisis20, 8), 1, -1, CompareMethod.Text)
           End If


           If GetTextElement(.BAnalisis21, "Archivo") = .Analisis21 And GetTextElement(.BAnalisis21, "Tipo") = "DP" Then
               v_CopiaGeneraError = Not CopiaBlobPrecedenteDocumentoD("", Documento.Empresa, Documento.TipoDocto, .TipodoctoOrigen, Documento.Correlativo, .CorrelativoOrigen, .Linea, .LineaOrigen, .producto, GetTextElement(.BAnalisis21, "Analisis"), .Analisis21)
               If v_CopiaGeneraError Then
                   GoTo ErrorCopiaBlob
               Else
                   newSqlText = Replace(newSqlText, "$Analisis21$", FuncGeneral.Vb2Sql("", 8), 1, -1, CompareMethod.Text)
               End If
           Else
               newSqlText = Replace(newSqlText, "$Analisis21$", FuncGeneral.Vb2Sql(.Analisis21, 8), 1, -1, CompareMethod.Text)
           End If


           If GetTextElement(.BAnalisis22, "Archivo") = .Analisis22 And GetTextElement(.BAnalisis22, "Tipo") = "DP" Then
               v_CopiaGeneraError = Not CopiaBlobPrecedenteDocumentoD("", Documento.Empresa, Documento.TipoDocto, .TipodoctoOrigen, Documento.Correlativo, .CorrelativoOrigen, .Linea, .LineaOrigen, .producto, GetTextElement(.BAnalisis22, "Analisis"), .Analisis22)
               If v_CopiaGeneraError Then
                   GoTo ErrorCopiaBlob
               Else
                   newSqlText = Replace(newSqlText, "$Analisis22$", FuncGeneral.Vb2Sql("", 8), 1, -1, CompareMethod.Text)
               End If
           Else
               newSqlText = Replace(newSqlText, "$Analisis22$", FuncGeneral.Vb2Sql(.Analisis22, 8), 1, -1, CompareMethod.Text)
           End If

           If GetTextElement(.BAnalisis23, "Archivo") = .Analisis23 And GetTextElement(.BAnalisis23, "Tipo") = "DP" Then
               v_CopiaGeneraError = Not CopiaBlobPrecedenteDocumentoD("", Documento.Empresa, Documento.TipoDocto, .TipodoctoOrigen, Documento.Correlativo, .CorrelativoOrigen, .Linea, .LineaOrigen, .producto, GetTextElement(.BAnalisis23, "Analisis"), .Analisis23)
               If v_CopiaGeneraError Then
                   GoTo ErrorCopiaBlob
               Else
                   newSqlText = Replace(newSqlText, "$Analisis23$", FuncGeneral.Vb2Sql("", 8), 1, -1, CompareMethod.Text)
               End If
           Else
               newSqlText = Replace(newSqlText, "$Analisis23$", FuncGeneral.Vb2Sql(.Analisis23, 8), 1, -1, CompareMethod.Text)
           End If

           If GetTextElement(.BAnalisis24, "Archivo") = .Analisis24 And GetTextElement(.BAnalisis24, "Tipo") = "DP" Then
               v_CopiaGeneraError = Not CopiaBlobPrecedenteDocumentoD("", Documento.Empresa, Documento.TipoDocto, .TipodoctoOrigen, Documento.Correlativo, .CorrelativoOrigen, .Linea, .LineaOrigen, .producto, GetTextElement(.BAnalisis24, "Analisis"), .Analisis24)
               If v_CopiaGeneraError Then
                   GoTo ErrorCopiaBlob
               Else
                   newSqlText = Replace(newSqlText, "$Analisis24$", FuncGeneral.Vb2Sql("", 8), 1, -1, CompareMethod.Text)
               End If
           Else
               newSqlText = Replace(newSqlText, "$Analisis24$", FuncGeneral.Vb2Sql(.Analisis24, 8), 1, -1, CompareMethod.Text)
           End If

           If GetTextElement(.BAnalisis25, "Archivo") = .Analisis25 And GetTextElement(.BAnalisis25, "Tipo") = "DP" Then
               v_CopiaGeneraError = Not CopiaBlobPrecedenteDocumentoD("", Documento.Empresa, Documento.TipoDocto, .TipodoctoOrigen, Documento.Correlativo, .CorrelativoOrigen, .Linea, .LineaOrigen, .producto, GetTextElement(.BAnalisis25, "Analisis"), .Analisis25)
               If v_CopiaGeneraError Then
                   GoTo ErrorCopiaBlob
               Else
                   newSqlText = Replace(newSqlText, "$Analisis25$", FuncGeneral.Vb2Sql("", 8), 1, -1, CompareMethod.Text)
               End If
           Else
               newSqlText = Replace(newSqlText, "$Analisis25$", FuncGeneral.Vb2Sql(.Analisis25, 8), 1, -1, CompareMethod.Text)
           End If

           If GetTextElement(.BAnalisis26, "Archivo") = .Analisis26 And GetTextElement(.BAnalisis26, "Tipo") = "DP" Then
               v_CopiaGeneraError = Not CopiaBlobPrecedenteDocumentoD("", Documento.Empresa, Documento.TipoDocto, .TipodoctoOrigen, Documento.Correlativo, .CorrelativoOrigen, .Linea, .LineaOrigen, .producto, GetTextElement(.BAnalisis26, "Analisis"), .Analisis26)
               If v_CopiaGeneraError Then
                   GoTo ErrorCopiaBlob
               Else
                   newSqlText = Replace(newSqlText, "$Analisis26$", FuncGeneral.Vb2Sql("", 8), 1, -1, CompareMethod.Text)
               End If
           Else
               newSqlText = Replace(newSqlText, "$Analisis26$", FuncGeneral.Vb2Sql(.Analisis26, 8), 1, -1, CompareMethod.Text)
           End If

           If GetTextElement(.BAnalisis27, "Archivo") = .Analisis27 And GetTextElement(.BAnalisis27, "Tipo") = "DP" Then
               v_CopiaGeneraError = Not CopiaBlobPrecedenteDocumentoD("", Documento.Empresa, Documento.TipoDocto, .TipodoctoOrigen, Documento.Correlativo, .CorrelativoOrigen, .Linea, .LineaOrigen, .producto, GetTextElement(.BAnalisis27, "Analisis"), .Analisis27)
               If v_CopiaGeneraError Then
                   GoTo ErrorCopiaBlob
               Else
                   newSqlText = Replace(newSqlText, "$Analisis27$", FuncGeneral.Vb2Sql("", 8), 1, -1, CompareMethod.Text)
               End If
           Else
               newSqlText = Replace(newSqlText, "$Analisis27$", FuncGeneral.Vb2Sql(.Analisis27, 8), 1, -1, CompareMethod.Text)
           End If

           If GetTextElement(.BAnalisis28, "Archivo") = .Analisis28 And GetTextElement(.BAnalisis28, "Tipo") = "DP" Then
               v_CopiaGeneraError = Not CopiaBlobPrecedenteDocumentoD("", Documento.Empresa, Documento.TipoDocto, .TipodoctoOrigen, Documento.Correlativo, .CorrelativoOrigen, .Linea, .LineaOrigen, .producto, GetTextElement(.BAnalisis28, "Analisis"), .Analisis28)
               If v_CopiaGeneraError Then
                   GoTo ErrorCopiaBlob
               Else
                   newSqlText = Replace(newSqlText, "$Analisis28$", FuncGeneral.Vb2Sql("", 8), 1, -1, CompareMethod.Text)
               End If
           Else
               newSqlText = Replace(newSqlText, "$Analisis28$", FuncGeneral.Vb2Sql(.Analisis28, 8), 1, -1, CompareMethod.Text)
           End If

           If GetTextElement(.BAnalisis29, "Archivo") = .Analisis29 And GetTextElement(.BAnalisis29, "Tipo") = "DP" Then
               v_CopiaGeneraError = Not CopiaBlobPrecedenteDocumentoD("", Documento.Empresa, Documento.TipoDocto, .TipodoctoOrigen, Documento.Correlativo, .CorrelativoOrigen, .Linea, .LineaOrigen, .producto, GetTextElement(.BAnalisis29, "Analisis"), .Analisis29)
               If v_CopiaGeneraError Then
                   GoTo ErrorCopiaBlob
               Else
                   newSqlText = Replace(newSqlText, "$Analisis29$", FuncGeneral.Vb2Sql("", 8), 1, -1, CompareMethod.Text)
               End If
           Else
               newSqlText = Replace(newSqlText, "$Analisis29$", FuncGeneral.Vb2Sql(.Analisis29, 8), 1, -1, CompareMethod.Text)
           End If

           ' Slot 30 is the last block that can jump to ErrorCopiaBlob. Once it passes, the rest
           ' of the method only performs replacements.
           If GetTextElement(.BAnalisis30, "Archivo") = .Analisis30 And GetTextElement(.BAnalisis30, "Tipo") = "DP" Then
               v_CopiaGeneraError = Not CopiaBlobPrecedenteDocumentoD("", Documento.Empresa, Documento.TipoDocto, .TipodoctoOrigen, Documento.Correlativo, .CorrelativoOrigen, .Linea, .LineaOrigen, .producto, GetTextElement(.BAnalisis30, "Analisis"), .Analisis30)
               If v_CopiaGeneraError Then
                   GoTo ErrorCopiaBlob
               Else
                   newSqlText = Replace(newSqlText, "$Analisis30$", FuncGeneral.Vb2Sql("", 8), 1, -1, CompareMethod.Text)
               End If
           Else
               newSqlText = Replace(newSqlText, "$Analisis30$", FuncGeneral.Vb2Sql(.Analisis30, 8), 1, -1, CompareMethod.Text)
           End If

           ' Receta and SecuenciaKit are filled whether or not RecetaV is set, since RecetaV only
           ' affects $FactorInventario$.
           newSqlText = Replace(newSqlText, "$Receta$", FuncGeneral.Vb2Sql(.Receta, 8), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$SecuenciaKit$", FuncGeneral.Vb2Sql(.SecuenciaKit, 8), 1, -1, CompareMethod.Text)

           ' Auxiliary tokens are processed only when Curtipodocto.IsAuxContab is True. Otherwise
           ' every $Aux_ValorN$ and $ValorN$ token stays in the text exactly as written.
           If Curtipodocto.IsAuxContab Then
               ' The loop covers slots 1 to 20. Each slot is gated by two independent flags from
               ' Curtipodocto, so a slot can fill one token, both or neither. A token in an
               ' unflagged slot is left unreplaced.
               For v_cAux As Integer = 1 To 20
                   ' Trim(v_cAux) turns the counter into text with no spaces, so v_cAux = 3 builds
                   ' "$Aux_Valor3$". Because of the closing $, "$Aux_Valor1$" does not match
                   ' inside "$Aux_Valor10$".
                   If Curtipodocto.ProdAux(v_cAux) Then newSqlText = Replace(newSqlText, "$Aux_Valor" & Trim(v_cAux) & "$", FuncGeneral.Vb2Sql(.Aux_Valor(v_cAux), 8), 1, -1, CompareMethod.Text)
                   ' "$Valor3$" is not found inside "$Aux_Valor3$", because there the character
                   ' before Valor is an underscore, not $. The two statements on the same counter
                   ' therefore never fill each other's tokens.
                   If Curtipodocto.ProdValor(v_cAux) Then newSqlText = Replace(newSqlText, "$Valor" & Trim(v_cAux) & "$", FuncGeneral.Vb2Sql(.Valor(v_cAux), 8), 1, -1, CompareMethod.Text)
               Next
           End If

           ' $ORIGENINGRESO$ and $ORIGENCODIGO$ are filled for every line after the auxiliary
           ' loop. Their upper-case spelling still matches templates written in any case.
           newSqlText = Replace(newSqlText, "$ORIGENINGRESO$", FuncGeneral.Vb2Sql(.OrigenIngreso, 8), 1, -1, CompareMethod.Text)
           newSqlText = Replace(newSqlText, "$ORIGENCODIGO$", FuncGeneral.Vb2Sql(.OrigenCodigo, 8), 1, -1, CompareMethod.Text)

       End With
       ' The result is assigned only here, after every slot and token has been processed; a failed
       ' blob copy skips this line.
       Program_Write_Detail2Sql = newSqlText
' This label is reached either by falling through after the assignment or by a jump from a failed
' copy. In the second case the return value was never set, so a Nothing result means a blob copy
' failed for this line.
ErrorCopiaBlob:


   End Function

#End Region
#End Region

   End Class
