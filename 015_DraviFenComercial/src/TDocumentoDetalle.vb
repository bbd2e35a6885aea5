Option Strict Off
Option Explicit On

Imports DraviFen.AccesoDatos

Partial Public Class TDocumentoDetalle

#Region " Declaraciones "

	''' <summary>
	''' One document line held as plain fields. Option Strict Off lets the text amounts be mixed
	''' with numbers without explicit casts, so a conversion failure shows up only at run time as an
	''' InvalidCastException.
	''' </summary>
	Private gEmpresa As String
	''' <summary>
	''' Long in Visual Basic is 64-bit, so these line and sequence numbers range far beyond Integer.
	''' gNivel is declared Integer, which is why the Nivel property has to narrow its value on
	''' write.
	''' </summary>
	Private gLinea as Long                      
	Private gSecuencia as Long                  
	''' <summary>
	''' gTipoDocto, like gEmpresa above and gCorrelativo below, has no gSave_ counterpart in the
	''' saved block further down. A comparison of current against saved values built only from that
	''' block leaves these three out.
	''' </summary>
	Private gTipoDocto As String            
	Private gCorrelativo As Long               
	''' <summary>
	''' A String field starts as Nothing, not as an empty string. gSave_Producto is also a String,
	''' so the pair compares as text. The Visual Basic = operator treats Nothing and "" as equal, so
	''' an unset product matches an empty saved one, whereas String.Equals reports the two as
	''' different.
	''' </summary>
	Private gProducto As String             
	''' <summary>
	''' Quantities, prices and amounts are kept as text, while their saved copies further down are
	''' Double. Comparing a value with its saved copy needs a conversion. Under Option Strict Off
	''' that conversion happens implicitly and follows the current culture, so "1,5" and "1.5" can
	''' parse to different numbers depending on the machine.
	''' </summary>
	Private gCantidad as String                
	''' <summary>
	''' gPrecio, gSubTotal, gImpuesto, gNeto and gTotal are independent text fields. Nothing in this
	''' block recomputes a subtotal or total when a price changes, so whatever fills them must keep
	''' them consistent.
	''' </summary>
	Private gPrecio as String                  
	''' <summary>
	''' gPorcentajeDR is the first of five percentage slots. The other four are gPorcentajeDr2 to
	''' gPorcentajeDr5 further down, so no field carries the number 1. Its saved copy
	''' gSave_PorcentajeDR is a Double.
	''' </summary>
	Private gPorcentajeDR As String 
	Private gSubTotal as String                
	Private gImpuesto as String                
	Private gNeto as String                    
	''' <summary>
	''' gDRGlobal is separate from the numbered gDRGlobal1 to gDRGlobal5 further down. Nothing in
	''' this block sums those into it or splits it among them.
	''' </summary>
	Private gDRGlobal As String     
	Private gCosto as String                   
	Private gTotal as String                   
	''' <summary>
	''' gPrecioAjustado is kept beside gPrecio, but the two are independent and no code here derives
	''' one from the other. Its saved copy is a Double.
	''' </summary>
	Private gPrecioAjustado as String          
	''' <summary>
	''' gUnidadIngreso is the one field of the Ingreso group whose saved copy, gSave_UnidadIngreso,
	''' is a String. It is therefore compared as text with no numeric conversion, unlike
	''' gCantidadIngreso through gTotalIngreso.
	''' </summary>
	Private gUnidadIngreso As String       
	''' <summary>
	''' gCantidadIngreso to gTotalIngreso repeat the base amounts gCantidad to gTotal as a second
	''' set of text fields. Nothing in this block converts between the two sets, so a change to a
	''' base amount leaves the matching Ingreso amount as it was.
	''' </summary>
	Private gCantidadIngreso as String         
	Private gPrecioIngreso as String           
	Private gSubTotalIngreso as String         
	Private gImpuestoIngreso As String 
	Private gNetoIngreso as String             
	Private gDRGlobalIngreso As String 
	Private gTotalIngreso as String            
	''' <summary>
	''' gSerie and gLote are text in both the current and the saved copy, so leading zeros survive:
	''' "007" and "7" are different values here, whereas an amount field converted to a number would
	''' read both as 7.
	''' </summary>
	Private gSerie As String                
	Private gLote As String                 
	''' <summary>
	''' A Date field that was never set holds Date.MinValue, not Nothing. Assigning Nothing to a
	''' Date property stores that same value. "No date" must therefore be tested against
	''' Date.MinValue. This holds for gFechaVcto, gFechaEntrega, gFecha, gFechaModif and
	''' gFechaVigenciaLp alike.
	''' </summary>
	Private gFechaVcto As Date             
	''' <summary>
	''' The origin reference is three fields: the type as text, and the correlative and sequence as
	''' Long. The two Long parts default to 0, so a line with no origin looks like one pointing at
	''' correlative 0, sequence 0.
	''' </summary>
	Private gTipoDoctoOrigen As String      
	Private gCorrelativoOrigen as Long         
	Private gSecuenciaOrigen as Long           
	''' <summary>
	''' gBodega, gCentroCosto and gProceso are free text with String saved copies. Nothing here
	''' checks them against any list of valid codes.
	''' </summary>
	Private gBodega As String               
	Private gCentroCosto As String         
	Private gProceso As String               
	''' <summary>
	''' gFactorInventario and gFactorInvProyectado hold whole numbers only. Under Option Strict Off,
	''' a Double assigned to either is rounded to the nearest integer, with halves going to the even
	''' neighbour, so 2.5 becomes 2 and 3.5 becomes 4.
	''' </summary>
	Private gFactorInventario as Long          
	Private gFactorInvProyectado as Long       
	Private gFechaEntrega As Date          
	''' <summary>
	''' gCantidadAsignada is text, like gCantidad, and its saved copy is a Double. The
	''' CantidadAsignada property below exposes the text without converting it.
	''' </summary>
	Private gCantidadAsignada As String   
	''' <summary>
	''' A Date value carries a time of day as well as the date. Two values on the same day but at
	''' different times therefore compare as unequal.
	''' </summary>
	Private gFecha As Date                 
	''' <summary>
	''' gNivel starts at 0. Its saved copy gSave_Nivel is also an Integer, so the narrowing done by
	''' the Nivel setter keeps both in the same range.
	''' </summary>
	Private gNivel As Integer                  
	''' <summary>
	''' gSecciaProceso is a Long, matching gSave_SecciaProceso, so comparing the two involves no
	''' conversion.
	''' </summary>
	Private gSecciaProceso as Long            
	Private gComentario As String          
	Private gVigente As String              
	Private gFechaModif As Date            
	''' <summary>
	''' The twenty gAux_valor fields and the twenty gValor fields below are all text, and so are
	''' their saved copies. Numbering starts at 1, so AUX_VALOR1 maps to gAux_valor1 and VALOR20 to
	''' gValor20, and there is no slot 0.
	''' </summary>
	Private gAux_valor1 As String           
	Private gAux_valor2 As String           
	Private gAux_valor3 As String           
	Private gAux_valor4 As String           
	Private gAux_valor5 As String           
	Private gAux_valor6 As String           
	Private gAux_valor7 As String           
	Private gAux_valor8 As String           
	Private gAux_valor9 As String           
	Private gAux_valor10 As String          
	Private gAux_valor11 As String          
	Private gAux_valor12 As String          
	Private gAux_valor13 As String          
	Private gAux_valor14 As String          
	Private gAux_valor15 As String          
	Private gAux_valor16 As String          
	Private gAux_valor17 As String          
	Private gAux_valor18 As String          
	Private gAux_valor19 As String          
	Private gAux_valor20 As String          
	Private gValor1 As String               
	Private gValor2 As String               
	Private gValor3 As String               
	Private gValor4 As String               
	Private gValor5 As String               
	Private gValor6 As String               
	Private gValor7 As String               
	Private gValor8 As String               
	Private gValor9 As String               
	Private gValor10 As String              
	Private gValor11 As String              
	Private gValor12 As String              
	Private gValor13 As String              
	Private gValor14 As String              
	Private gValor15 As String              
	Private gValor16 As String              
	Private gValor17 As String              
	Private gValor18 As String              
	Private gValor19 As String              
	Private gValor20 As String              
	Private gCUP As String                   
	''' <summary>
	''' gUbicacion and gUbicacion2 are two independent text slots with String saved copies. Setting
	''' one never copies into the other.
	''' </summary>
	Private gUbicacion  As String           
	Private gUbicacion2 As String           
	Private gCuenta As String               
	''' <summary>
	''' gRFGrupo1 to gRFGrupo3 are stored and saved independently. No code in this block checks one
	''' against another.
	''' </summary>
	Private gRFGrupo1 As String             
	Private gRFGrupo2 As String             
	Private gRFGrupo3 As String             
	Private gEstado_Prod As String 
	Private gPlaca As String 
	Private gTransportista As String        
	Private gTipoPallet As String           
	Private gTipoCaja As String             
	''' <summary>
	''' gFactorImpto starts at 0.0. Its saved copy gSave_FactorImpto is also a Double, so unlike the
	''' text tax amounts it needs no conversion to be compared.
	''' </summary>
	Private gFactorImpto As Double             
	Private gSeriePrint As String           
	''' <summary>
	''' gPrecioBimoneda to gTotalBimoneda form a third set of amounts beside the base and Ingreso
	''' sets. All are text here and Double in the saved block, and no code in this block converts
	''' between sets.
	''' </summary>
	Private gPrecioBimoneda as String          
	Private gSubtotalBimoneda as String        
	Private gImpuestoBimoneda As String     
	Private gNetoBimoneda as String            
	Private gDrGlobalBimoneda As String 
	Private gTotalBimoneda as String           
	''' <summary>
	''' gPrecioListaP is text with a Double saved copy. It is separate from gPrecio and
	''' gPrecioAjustado, and none of the three is derived from another here.
	''' </summary>
	Private gPrecioListaP as String
	''' <summary>
	''' gAnalisis1 to gAnalisis30 start as Nothing. Unlike the amount fields, their saved copies are
	''' also text, so they compare without any numeric conversion.
	''' </summary>
	Private gAnalisis1 As String            
	Private gAnalisis2 As String            
	Private gAnalisis3 As String            
	Private gAnalisis4 As String            
	Private gAnalisis5 As String            
	Private gAnalisis6 As String            
	Private gAnalisis7 As String            
	Private gAnalisis8 As String            
	Private gAnalisis9 As String            
	Private gAnalisis10 As String           
	Private gAnalisis11 As String           
	Private gAnalisis12 As String           
	Private gAnalisis13 As String           
	Private gAnalisis14 As String           
	Private gAnalisis15 As String           
	Private gAnalisis16 As String           
	Private gAnalisis17 As String           
	Private gAnalisis18 As String           
	Private gAnalisis19 As String           
	Private gAnalisis20 As String           
	Private gAnalisis21 As String           
	Private gAnalisis22 As String           
	Private gAnalisis23 As String           
	Private gAnalisis24 As String           
	Private gAnalisis25 As String           
	Private gAnalisis26 As String           
	Private gAnalisis27 As String           
	Private gAnalisis28 As String           
	Private gAnalisis29 As String           
	Private gAnalisis30 As String   
	''' <summary>
	''' The lowercase date keyword names the same Date type used elsewhere, since Visual Basic
	''' keywords are not case-sensitive.
	''' </summary>
	Private gFechaVigenciaLp As date
    ''' <summary>
    ''' gLoteDestino and gSerieDestino are separate from gLote and gSerie. Setting a destination lot
    ''' or series leaves the source values untouched.
    ''' </summary>
    Private gLoteDestino As String
	Private gSerieDestino As String
	Private gUniMedDynamic As String        
	Private gProdAlias As String            
    ''' <summary>
    ''' gDoctoOrigenVal is a single text field apart from the three-part origin reference above.
    ''' Nothing here keeps it consistent with gTipoDoctoOrigen, gCorrelativoOrigen or
    ''' gSecuenciaOrigen.
    ''' </summary>
    Private gDoctoOrigenVal As String
	''' <summary>
	''' Fifteen numbered gDRGlobal fields follow, five for each of the base, Ingreso and Bimoneda
	''' sets. Slot n in one set matches slot n in the others only by name; each is stored on its
	''' own.
	''' </summary>
	Private gDRGlobal1 As String
	Private gDRGlobal2 As String
	Private gDRGlobal3 As String
	Private gDRGlobal4 As String
	Private gDRGlobal5 As String
	Private gDRGlobal1Ingreso As String
	Private gDRGlobal2Ingreso As String
	Private gDRGlobal3Ingreso As String
	Private gDRGlobal4Ingreso As String
	Private gDRGlobal5Ingreso As String
	Private gDRGlobal1Bimoneda As String
	Private gDRGlobal2Bimoneda As String
	Private gDRGlobal3Bimoneda As String
	Private gDRGlobal4Bimoneda As String
	Private gDRGlobal5Bimoneda As String
	''' <summary>
	''' gPorcentajeDr2 to gPorcentajeDr5 continue gPorcentajeDR above. These percentage slots exist
	''' for the base set only, while the gValPorcentajeDr fields below come in base, Ingreso and
	''' Bimoneda variants.
	''' </summary>
	Private gPorcentajeDr2  As String
	Private gPorcentajeDr3  As String
	Private gPorcentajeDr4  As String
	Private gPorcentajeDr5  As String
	''' <summary>
	''' The numbering here starts at 1, while the percentage slot it lines up with, gPorcentajeDR,
	''' has no number.
	''' </summary>
	Private gValPorcentajeDr1 As String
	Private gValPorcentajeDr2 As String
	Private gValPorcentajeDr3 As String
	Private gValPorcentajeDr4 As String
	Private gValPorcentajeDr5 As String
	Private gValPorcentajeDr1Ingreso As String
	Private gValPorcentajeDr2Ingreso As String
	Private gValPorcentajeDr3Ingreso As String
	Private gValPorcentajeDr4Ingreso As String
	Private gValPorcentajeDr5Ingreso As String
	Private gValPorcentajeDr1Bimoneda As String
	Private gValPorcentajeDr2Bimoneda As String
	Private gValPorcentajeDr3Bimoneda As String
	Private gValPorcentajeDr4Bimoneda As String
	Private gValPorcentajeDr5Bimoneda As String
	''' <summary>
	''' gCostoBimoneda and gCupBimoneda are text with Double saved copies. No matching Ingreso
	''' fields for them are declared in this block.
	''' </summary>
	Private gCostoBimoneda As String
	Private gCupBimoneda As String
	''' <summary>
	''' gMontoAsignado and gMontoAsignadoIngreso below are text with Double saved copies. No
	''' Bimoneda counterpart is declared among these fields.
	''' </summary>
	Private gMontoAsignado As String
	Private gReceta As String
	''' <summary>
	''' gCuotaContrato and gSecuenciaKit are Long and start at 0, the same value as an explicit 0.
	''' </summary>
	Private gCuotaContrato As Long
	Private gSecuenciaKit As Long
	''' <summary>
	''' gidDoctoDet and gidDocto are Long, so they can hold values up to 9,223,372,036,854,775,807.
	''' Both start at 0, so a 0 id cannot be told apart from a line that has not yet been given ids.
	''' </summary>
	Private gidDoctoDet As Long
	Private gidDocto As Long
	Private gMontoAsignadoIngreso As String
	''' <summary>
	''' gOrigenIngreso and gOrigenCodigo are two separate text fields with String saved copies,
	''' exposed unchanged by the OrigenIngreso and OrigenCodigo properties.
	''' </summary>
	Private gOrigenIngreso As String
	Private gOrigenCodigo As String
	''' <summary>
	''' gTag has no saved copy in the block below, so nothing built from that block can notice a
	''' change to it.
	''' </summary>
	Private gTag As String
	'Registrar los valores Save_...
	Private gSave_Linea as Long                      
	''' <summary>
	''' The saved block, starting with gSave_Linea, mirrors the fields above. Amount fields change
	''' from String to Double, while codes, texts, Long keys and dates keep their types. Because
	''' these are separate fields, a later write to a current field leaves its saved copy as it was.
	''' </summary>
	Private gSave_Secuencia as Long                  
	''' <summary>
	''' A saved amount starts at 0.0 and its current text at Nothing. Under Option Strict Off,
	''' converting Nothing to Double yields 0, so an untouched pair compares equal. If the text is
	''' "" instead, the conversion throws InvalidCastException.
	''' </summary>
	Private gSave_Cantidad As Double                 
	Private gSave_Precio As Double                   
	Private gSave_PorcentajeDR as Double 
	Private gSave_SubTotal As Double                 
	Private gSave_Impuesto As Double                 
	Private gSave_Neto as Double                     
	Private gSave_DRGlobal as Double             
	Private gSave_Costo as Double                    
	Private gSave_Total as Double                    
	Private gSave_PrecioAjustado as Double           
	Private gSave_UnidadIngreso As String           
	Private gSave_CantidadIngreso as Double          
	Private gSave_PrecioIngreso As Double            
	Private gSave_SubTotalIngreso as Double          
	Private gSave_ImpuestoIngreso As Double          
	Private gSave_NetoIngreso as Double              
	Private gSave_DRGlobalIngreso as Double
	Private gSave_TotalIngreso as Double             
	Private gSave_Serie As String                   
	Private gSave_Lote As String                    
	''' <summary>
	''' gSave_FechaVcto and the other saved dates start at Date.MinValue, like their current fields.
	''' An unset date and its unset saved copy therefore compare equal.
	''' </summary>
	Private gSave_FechaVcto As Date                 
	Private gSave_TipoDoctoOrigen As String         
	Private gSave_CorrelativoOrigen As Long              
	Private gSave_SecuenciaOrigen As Long                
	Private gSave_Bodega As String                  
	Private gSave_CentroCosto As String             
	Private gSave_Proceso As String                 
	Private gSave_FactorInventario as Long           
	Private gSave_FactorInvProyectado as Long        
	Private gSave_FechaEntrega As Date           
	Private gSave_CantidadAsignada as Double         
	Private gSave_Fecha As Date                      
	Private gSave_Nivel As Integer                   
	Private gSave_SecciaProceso as Long              
	Private gSave_Comentario As String              
	Private gSave_Vigente As String                 
	Private gSave_FechaModif As Date                
	Private gSave_Aux_valor1 As String              
	Private gSave_Aux_valor2 As String              
	Private gSave_Aux_valor3 As String              
	Private gSave_Aux_valor4 As String              
	Private gSave_Aux_valor5 As String              
	Private gSave_Aux_valor6 As String              
	Private gSave_Aux_valor7 As String              
	Private gSave_Aux_valor8 As String              
	Private gSave_Aux_valor9 As String              
	Private gSave_Aux_valor10 As String             
	Private gSave_Aux_valor11 As String             
	Private gSave_Aux_valor12 As String             
	Private gSave_Aux_valor13 As String             
	Private gSave_Aux_valor14 As String             
	Private gSave_Aux_valor15 As String             
	Private gSave_Aux_valor16 As String             
	Private gSave_Aux_valor17 As String             
	Private gSave_Aux_valor18 As String             
	Private gSave_Aux_valor19 As String             
	Private gSave_Aux_valor20 As String             
	Private gSave_Valor1 As String                  
	Private gSave_Valor2 As String                  
	Private gSave_Valor3 As String                  
	Private gSave_Valor4 As String                  
	Private gSave_Valor5 As String                  
	Private gSave_Valor6 As String                  
	Private gSave_Valor7 As String                  
	Private gSave_Valor8 As String                  
	Private gSave_Valor9 As String                  
	Private gSave_Valor10 As String                 
	Private gSave_Valor11 As String                 
	Private gSave_Valor12 As String                 
	Private gSave_Valor13 As String                 
	Private gSave_Valor14 As String                 
	Private gSave_Valor15 As String                 
	Private gSave_Valor16 As String                 
	Private gSave_Valor17 As String                 
	Private gSave_Valor18 As String                 
	Private gSave_Valor19 As String                 
	Private gSave_Valor20 As String                 
	Private gSave_CUP As Double                     
	Private gSave_Ubicacion As String               
	Private gSave_Ubicacion2 As String               
	Private gSave_Cuenta As String                  
	Private gSave_RFGrupo1 As String                
	Private gSave_RFGrupo2 As String                
	Private gSave_RFGrupo3 As String                
	Private gSave_Estado_Prod As String 
	Private gSave_Placa As String 
	Private gSave_Transportista As String           
	Private gSave_TipoPallet As String              
	Private gSave_TipoCaja As String                
	Private gSave_FactorImpto as Double             
	Private gSave_SeriePrint As String              
	Private gSave_PrecioBimoneda as Double          
	Private gSave_SubtotalBimoneda  as Double       
	Private gSave_ImpuestoBimoneda As Double        
	Private gSave_NetoBimoneda as Double            
	Private gSave_DrGlobalBimoneda As double 
	Private gSave_TotalBimoneda as Double           
	Private gSave_PrecioListaP as Double
    ''' <summary>
    ''' All thirty Analisis fields have text saved copies here, including Analisis21 to Analisis30,
    ''' which in this block are reachable only through TextValue.
    ''' </summary>
    Private gSave_Analisis1 As String               
    Private gSave_Analisis2 As String               
	Private gSave_Analisis3 As String               
	Private gSave_Analisis4 As String               
	Private gSave_Analisis5 As String               
	Private gSave_Analisis6 As String               
	Private gSave_Analisis7 As String               
	Private gSave_Analisis8 As String               
	Private gSave_Analisis9 As String               
	Private gSave_Analisis10 As String              
	Private gSave_Analisis11 As String              
	Private gSave_Analisis12 As String              
	Private gSave_Analisis13 As String              
	Private gSave_Analisis14 As String              
	Private gSave_Analisis15 As String              
	Private gSave_Analisis16 As String              
	Private gSave_Analisis17 As String              
	Private gSave_Analisis18 As String              
	Private gSave_Analisis19 As String              
	Private gSave_Analisis20 As String              
	Private gSave_Analisis21 As String              
	Private gSave_Analisis22 As String              
	Private gSave_Analisis23 As String              
	Private gSave_Analisis24 As String              
	Private gSave_Analisis25 As String              
	Private gSave_Analisis26 As String              
	Private gSave_Analisis27 As String              
	Private gSave_Analisis28 As String              
	Private gSave_Analisis29 As String              
	Private gSave_Analisis30 As String     
    Private gSave_FechaVigenciaLp As Date
	Private gSave_LoteDestino As String
	Private gSave_SerieDestino As String
	''' <summary>
	''' gSave_UniMedDynamic is a Double while gUniMedDynamic is text. Converting text such as "abc"
	''' to Double throws InvalidCastException, so only numeric text can be compared with this copy.
	''' </summary>
	Private gSave_UniMedDynamic as Double           
	Private gSave_ProdAlias As String  
	Private gSave_DoctoOrigenVal As String
	Private gSave_DRGlobal1 as Double
	Private gSave_DRGlobal2 as Double
	Private gSave_DRGlobal3 as Double
	Private gSave_DRGlobal4 as Double
	Private gSave_DRGlobal5 as Double
	Private gSave_DRGlobal1Ingreso as Double
	Private gSave_DRGlobal2Ingreso as Double
	Private gSave_DRGlobal3Ingreso as Double
	Private gSave_DRGlobal4Ingreso as Double
	Private gSave_DRGlobal5Ingreso as Double
	Private gSave_DRGlobal1Bimoneda as Double
	Private gSave_DRGlobal2Bimoneda as Double
	Private gSave_DRGlobal3Bimoneda as Double
	Private gSave_DRGlobal4Bimoneda as Double
	Private gSave_DRGlobal5Bimoneda as Double
	Private gSave_PorcentajeDr2 as Double
	Private gSave_PorcentajeDr3 as Double
	Private gSave_PorcentajeDr4 as Double
	Private gSave_PorcentajeDr5 as Double
	Private gSave_ValPorcentajeDr1 as Double
	Private gSave_ValPorcentajeDr2 as Double
	Private gSave_ValPorcentajeDr3 as Double
	Private gSave_ValPorcentajeDr4 as Double
	Private gSave_ValPorcentajeDr5 as Double
	Private gSave_ValPorcentajeDr1Ingreso as Double
	Private gSave_ValPorcentajeDr2Ingreso as Double
	Private gSave_ValPorcentajeDr3Ingreso as Double
	Private gSave_ValPorcentajeDr4Ingreso as Double
	Private gSave_ValPorcentajeDr5Ingreso as Double
	Private gSave_ValPorcentajeDr1Bimoneda as Double
	Private gSave_ValPorcentajeDr2Bimoneda as Double
	Private gSave_ValPorcentajeDr3Bimoneda as Double
	Private gSave_ValPorcentajeDr4Bimoneda as Double
	Private gSave_ValPorcentajeDr5Bimoneda as Double
	Private gSave_CostoBimoneda As Double
	Private gSave_CupBimoneda As Double
	Private gSave_MontoAsignado As Double
	Private gSave_Producto As String
	Private gSave_Receta As String
	''' <summary>
	''' Visual Basic treats the lowercase gsave_ prefix on the next few fields as the same spelling
	''' as gSave_, so declaring gSave_CuotaContrato as well would be a duplicate name.
	''' </summary>
	Private gsave_CuotaContrato As Long
	Private gsave_SecuenciaKit As Long
	Private gsave_idDoctoDet As Long
	Private gsave_idDocto As Long
	''' <summary>
	''' gsave_MontoAsignadoIngreso is a Double, like gSave_MontoAsignado, although both current
	''' fields are text.
	''' </summary>
	Private gsave_MontoAsignadoIngreso As Double
	Private gSave_OrigenIngreso As String
	''' <summary>
	''' gSave_OrigenCodigo is a String, like gOrigenCodigo, so the pair needs no conversion.
	''' </summary>
	Private gSave_OrigenCodigo As String
	' Local copy

#End Region
	''' <summary>
	''' Default indexed property, so line(Cols.Analisis7) reads and writes the same field as the
	''' Analisis7 property. Only the thirty Analisis columns are mapped here; every other column
	''' falls to the Case Else branches below.
	''' </summary>
	Default Public Property TextValue(ByVal Column As Cols) As String
		Get
			' Each Case compares Column with one Cols member, and the first match wins. Assigning
			' to TextValue sets the value the getter returns when End Get is reached.
			Select Case Column
				Case Cols.Analisis1
					' If gAnalisis1 was never set, this branch returns Nothing, not "0". Only
					' columns outside the thirty reach the "0" branch, so Nothing here means an
					' unset analysis field.
					TextValue = gAnalisis1
				Case Cols.Analisis2
					TextValue = gAnalisis2
				Case Cols.Analisis3
					TextValue = gAnalisis3
				Case Cols.Analisis4
					TextValue = gAnalisis4
				Case Cols.Analisis5
					TextValue = gAnalisis5
				Case Cols.Analisis6
					TextValue = gAnalisis6
				Case Cols.Analisis7
					TextValue = gAnalisis7
				Case Cols.Analisis8
					TextValue = gAnalisis8
				Case Cols.Analisis9
					TextValue = gAnalisis9
				Case Cols.Analisis10
					TextValue = gAnalisis10
				Case Cols.Analisis11
					TextValue = gAnalisis11
				Case Cols.Analisis12
					TextValue = gAnalisis12
				Case Cols.Analisis13
					TextValue = gAnalisis13
				Case Cols.Analisis14
					TextValue = gAnalisis14
				Case Cols.Analisis15
					TextValue = gAnalisis15
				Case Cols.Analisis16
					TextValue = gAnalisis16
				Case Cols.Analisis17
					TextValue = gAnalisis17
				Case Cols.Analisis18
					TextValue = gAnalisis18
				Case Cols.Analisis19
					TextValue = gAnalisis19
				Case Cols.Analisis20
					TextValue = gAnalisis20
				Case Cols.Analisis21
					TextValue = gAnalisis21
				Case Cols.Analisis22
					TextValue = gAnalisis22
				Case Cols.Analisis23
					TextValue = gAnalisis23
				Case Cols.Analisis24
					TextValue = gAnalisis24
				Case Cols.Analisis25
					TextValue = gAnalisis25
				Case Cols.Analisis26
					TextValue = gAnalisis26
				Case Cols.Analisis27
					TextValue = gAnalisis27
				Case Cols.Analisis28
					TextValue = gAnalisis28
				Case Cols.Analisis29
					TextValue = gAnalisis29
				Case Cols.Analisis30
					TextValue = gAnalisis30
				' CStr(0) builds the text "0" from the Integer 0. The result does not depend on
				' culture, because zero has no separators.
				Case Else
					' Any column outside Analisis1 to Analisis30 reads back as the text "0", not
					' as an empty string or Nothing. A caller therefore cannot tell an unmapped
					' column from an analysis field that really holds "0".
					TextValue = CStr(0)
			End Select
		End Get
		Set ( ByVal Value As String )
			' A write to a column outside Analisis1 to Analisis30 is dropped without an error. A
			' later read of that same column still returns "0", so the write looks lost.
			Select Case Column
				' The setter lists the same thirty cases as the getter, so any column readable
				' here is also writable, and a value written reads back unchanged.
				Case Cols.Analisis1
					gAnalisis1 = Value
				Case Cols.Analisis2
					gAnalisis2 = Value
				Case Cols.Analisis3
					gAnalisis3 = Value
				Case Cols.Analisis4
					gAnalisis4 = Value
				Case Cols.Analisis5
					gAnalisis5 = Value
				Case Cols.Analisis6
					gAnalisis6 = Value
				Case Cols.Analisis7
					gAnalisis7 = Value
				Case Cols.Analisis8
					gAnalisis8 = Value
				Case Cols.Analisis9
					gAnalisis9 = Value
				Case Cols.Analisis10
					gAnalisis10 = Value
				Case Cols.Analisis11
					gAnalisis11 = Value
				Case Cols.Analisis12
					gAnalisis12 = Value
				Case Cols.Analisis13
					gAnalisis13 = Value
				Case Cols.Analisis14
					gAnalisis14 = Value
				Case Cols.Analisis15
					gAnalisis15 = Value
				Case Cols.Analisis16
					gAnalisis16 = Value
				Case Cols.Analisis17
					gAnalisis17 = Value
				Case Cols.Analisis18
					gAnalisis18 = Value
				Case Cols.Analisis19
					gAnalisis19 = Value
				Case Cols.Analisis20
					gAnalisis20 = Value
				Case Cols.Analisis21
					gAnalisis21 = Value
				Case Cols.Analisis22
					gAnalisis22 = Value
				Case Cols.Analisis23
					gAnalisis23 = Value
				Case Cols.Analisis24
					gAnalisis24 = Value
				Case Cols.Analisis25
					gAnalisis25 = Value
				Case Cols.Analisis26
					gAnalisis26 = Value
				Case Cols.Analisis27
					gAnalisis27 = Value
				Case Cols.Analisis28
					gAnalisis28 = Value
				Case Cols.Analisis29
					gAnalisis29 = Value
				Case Cols.Analisis30
					gAnalisis30 = Value
			End Select
		End Set
	End Property
    ''' <summary>
    ''' The setters in this file store the value exactly as given. They do no trimming and no length
    ''' or format check, and Nothing stays Nothing. Any empty-versus-Nothing rule has to be applied
    ''' by the caller.
    ''' </summary>
    Public Property Producto() As String
        Get
            ' Setting Producto does not change ProdAlias or any amount. Each field is set only by
            ' its own property, or, for the analysis columns, also through TextValue.
            Producto = gProducto
        End Get
		Set ( ByVal Value As String )
			gProducto = Value
		End Set
    End Property
	''' <summary>
	''' OrigenIngreso and OrigenCodigo below are set independently, and neither setter checks or
	''' clears the other.
	''' </summary>
	Public Property OrigenIngreso() As String
		Get
			OrigenIngreso = gOrigenIngreso
		End Get
		Set ( ByVal Value As String )
			gOrigenIngreso = Value
		End Set
	End Property
	Public Property OrigenCodigo() As String
		Get
			OrigenCodigo = gOrigenCodigo
		End Get
		Set ( ByVal Value As String )
			gOrigenCodigo = Value
		End Set
	End Property
	''' <summary>
	''' DRGlobal, DRGlobalIngreso and DrGlobalBimoneda are independent fields, and setting one never
	''' recalculates or clears the others. The same holds for DRGlobal1 to DRGlobal5 in each of the
	''' three sets. A caller that changes one set must update the matching fields of the others
	''' itself.
	''' </summary>
	Public Property DRGlobal() As String
		Get
			' The getter returns the text as stored. A caller that needs the number must convert
			' it, and an empty string fails that conversion.
			DRGlobal = gDRGlobal
		End Get
		Set ( ByVal Value As String )
			gDRGlobal = Value
		End Set
	End Property
	''' <summary>
	''' DRGlobalIngreso belongs to the Ingreso set. Its numbered parts, DRGlobal1Ingreso to
	''' DRGlobal5Ingreso further down, are independent of it as well.
	''' </summary>
	Public Property DRGlobalIngreso() As String
		Get
			DRGlobalIngreso = gDRGlobalIngreso
		End Get
		Set ( ByVal Value As String )
			gDRGlobalIngreso = Value
		End Set
	End Property
	''' <summary>
	''' FechaVcto accepts any Date, including one earlier than gFecha or gFechaEntrega. No ordering
	''' between the dates is enforced here.
	''' </summary>
	Public Property FechaVcto() As Date
		Get
			FechaVcto = gFechaVcto
		End Get
		Set ( ByVal Value As Date )
			gFechaVcto = Value
		End Set
	End Property
	''' <summary>
	''' ImpuestoIngreso is not recomputed from the base tax gImpuesto or from FactorImpto when
	''' either changes.
	''' </summary>
	Public Property ImpuestoIngreso() As String
		Get
			ImpuestoIngreso = gImpuestoIngreso
		End Get
		Set ( ByVal Value As String )
			gImpuestoIngreso = Value
		End Set
	End Property
	''' <summary>
	''' Lote stores the source lot only. LoteDestino is a separate property, and this setter does
	''' not touch gSave_Lote.
	''' </summary>
	Public Property Lote() As String
		Get
			Lote = gLote
		End Get
		Set ( ByVal Value As String )
			gLote = Value
		End Set
	End Property
	''' <summary>
	''' TipoDoctoOrigen is text, while CorrelativoOrigen and SecuenciaOrigen are Long. Clearing the
	''' origin therefore means setting this to Nothing or "" and the other two to 0.
	''' </summary>
	Public Property TipoDoctoOrigen() As String
		Get
			TipoDoctoOrigen = gTipoDoctoOrigen
		End Get
		Set ( ByVal Value As String )
			gTipoDoctoOrigen = Value
		End Set
	End Property
	''' <summary>
	''' TipoDoctoOrigen, CorrelativoOrigen and SecuenciaOrigen are set separately, with no
	''' cross-check between them. Changing only one leaves the line pointing at a mix of two
	''' origins, so all three should be changed together.
	''' </summary>
	Public Property CorrelativoOrigen() As Long
		Get
			CorrelativoOrigen = gCorrelativoOrigen
		End Get
		Set ( ByVal Value As Long )
			gCorrelativoOrigen = Value
		End Set
	End Property
	Public Property SecuenciaOrigen() As Long
		Get
			' A Long has no lower bound of 0, so a negative sequence such as -1 is stored here
			' without complaint.
			SecuenciaOrigen = gSecuenciaOrigen
		End Get
		Set ( ByVal Value As Long )
			gSecuenciaOrigen = Value
		End Set
	End Property
	Public Property CentroCosto() As String
		Get
			CentroCosto = gCentroCosto
		End Get
		Set ( ByVal Value As String )
			gCentroCosto = Value
		End Set
	End Property
	''' <summary>
	''' The getter returns the text as stored, so "5" and "5.0" are different strings here even
	''' though both convert to the number 5.
	''' </summary>
	Public Property CantidadAsignada() As String
		Get
			CantidadAsignada = gCantidadAsignada
		End Get
		Set ( ByVal Value As String )
			gCantidadAsignada = Value
		End Set
	End Property
	''' <summary>
	''' FactorInvProyectado is set independently of gFactorInventario. Changing one never adjusts
	''' the other.
	''' </summary>
	Public Property FactorInvProyectado() As Long
		Get
			FactorInvProyectado = gFactorInvProyectado
		End Get
		Set ( ByVal Value As Long )
			gFactorInvProyectado = Value
		End Set
	End Property
	Public Property Nivel() As Long
		Get
			' Reading Nivel widens the Integer to Long, which always succeeds, so only the setter
			' can fail.
			Nivel = gNivel
		End Get
		Set ( ByVal Value As Long )
			' The public type is Long but gNivel is Integer. CInt throws OverflowException for any
			' value outside -2,147,483,648 to 2,147,483,647, for example 3,000,000,000, and gNivel
			' then keeps its previous value.
			gNivel = CInt(Value)
		End Set
	End Property
	''' <summary>
	''' SecciaProceso passes the whole Long range through, unlike Nivel, so 3,000,000,000 is stored
	''' here without error.
	''' </summary>
	Public Property SecciaProceso() As Long
		Get
			SecciaProceso = gSecciaProceso
		End Get
		Set ( ByVal Value As Long )
			gSecciaProceso = Value
		End Set
	End Property
	''' <summary>
	''' FechaModif is not stamped automatically. It keeps whatever the caller last assigned, or
	''' Date.MinValue if nothing was assigned.
	''' </summary>
	Public Property FechaModif() As Date
		Get
			FechaModif = gFechaModif
		End Get
		Set ( ByVal Value As Date )
			gFechaModif = Value
		End Set
	End Property
	''' <summary>
	''' TextValue does not reach the AUX_VALOR or VALOR fields. They are read and written only
	''' through these named properties.
	''' </summary>
	Public Property AUX_VALOR1() As String
		Get
			' The property names are in capitals and the fields in mixed case. Visual Basic
			' identifiers are not case-sensitive, so the difference has no effect.
			AUX_VALOR1 = gAux_valor1
		End Get
		Set ( ByVal Value As String )
			gAux_valor1 = Value
		End Set
	End Property
	Public Property AUX_VALOR2() As String
		Get
			AUX_VALOR2 = gAux_valor2
		End Get
		Set ( ByVal Value As String )
			gAux_valor2 = Value
		End Set
	End Property
	Public Property AUX_VALOR3() As String
		Get
			AUX_VALOR3 = gAux_valor3
		End Get
		Set ( ByVal Value As String )
			gAux_valor3 = Value
		End Set
	End Property
	Public Property AUX_VALOR4() As String
		Get
			AUX_VALOR4 = gAux_valor4
		End Get
		Set ( ByVal Value As String )
			gAux_valor4 = Value
		End Set
	End Property
	Public Property AUX_VALOR5() As String
		Get
			AUX_VALOR5 = gAux_valor5
		End Get
		Set ( ByVal Value As String )
			gAux_valor5 = Value
		End Set
	End Property
	Public Property AUX_VALOR6() As String
		Get
			AUX_VALOR6 = gAux_valor6
		End Get
		Set ( ByVal Value As String )
			gAux_valor6 = Value
		End Set
	End Property
	Public Property AUX_VALOR7() As String
		Get
			AUX_VALOR7 = gAux_valor7
		End Get
		Set ( ByVal Value As String )
			gAux_valor7 = Value
		End Set
	End Property
	Public Property AUX_VALOR8() As String
		Get
			AUX_VALOR8 = gAux_valor8
		End Get
		Set ( ByVal Value As String )
			gAux_valor8 = Value
		End Set
	End Property
	Public Property AUX_VALOR9() As String
		Get
			AUX_VALOR9 = gAux_valor9
		End Get
		Set ( ByVal Value As String )
			gAux_valor9 = Value
		End Set
	End Property
	Public Property AUX_VALOR10() As String
		Get
			AUX_VALOR10 = gAux_valor10
		End Get
		Set ( ByVal Value As String )
			gAux_valor10 = Value
		End Set
	End Property
	Public Property AUX_VALOR11() As String
		Get
			AUX_VALOR11 = gAux_valor11
		End Get
		Set ( ByVal Value As String )
			gAux_valor11 = Value
		End Set
	End Property
	Public Property AUX_VALOR12() As String
		Get
			AUX_VALOR12 = gAux_valor12
		End Get
		Set ( ByVal Value As String )
			gAux_valor12 = Value
		End Set
	End Property
	Public Property AUX_VALOR13() As String
		Get
			AUX_VALOR13 = gAux_valor13
		End Get
		Set ( ByVal Value As String )
			gAux_valor13 = Value
		End Set
	End Property
	Public Property AUX_VALOR14() As String
		Get
			AUX_VALOR14 = gAux_valor14
		End Get
		Set ( ByVal Value As String )
			gAux_valor14 = Value
		End Set
	End Property
	Public Property AUX_VALOR15() As String
		Get
			AUX_VALOR15 = gAux_valor15
		End Get
		Set ( ByVal Value As String )
			gAux_valor15 = Value
		End Set
	End Property
	Public Property AUX_VALOR16() As String
		Get
			AUX_VALOR16 = gAux_valor16
		End Get
		Set ( ByVal Value As String )
			gAux_valor16 = Value
		End Set
	End Property
	Public Property AUX_VALOR17() As String
		Get
			AUX_VALOR17 = gAux_valor17
		End Get
		Set ( ByVal Value As String )
			gAux_valor17 = Value
		End Set
	End Property
	Public Property AUX_VALOR18() As String
		Get
			AUX_VALOR18 = gAux_valor18
		End Get
		Set ( ByVal Value As String )
			gAux_valor18 = Value
		End Set
	End Property
	Public Property AUX_VALOR19() As String
		Get
			AUX_VALOR19 = gAux_valor19
		End Get
		Set ( ByVal Value As String )
			gAux_valor19 = Value
		End Set
	End Property
	Public Property AUX_VALOR20() As String
		Get
			AUX_VALOR20 = gAux_valor20
		End Get
		Set ( ByVal Value As String )
			gAux_valor20 = Value
		End Set
	End Property

	''' <summary>
	''' VALOR1 to VALOR20 are a set apart from AUX_VALOR1 to AUX_VALOR20. Writing VALOR1 does not
	''' touch gAux_valor1, even though they share a number.
	''' </summary>
	Public Property VALOR1() As String
		Get
			VALOR1 = gValor1
		End Get
		Set ( ByVal Value As String )
			gValor1 = Value
		End Set
	End Property
	Public Property VALOR2() As String
		Get
			VALOR2 = gValor2
		End Get
		Set ( ByVal Value As String )
			gValor2 = Value
		End Set
	End Property
	Public Property VALOR3() As String
		Get
			VALOR3 = gValor3
		End Get
		Set ( ByVal Value As String )
			gValor3 = Value
		End Set
	End Property
	Public Property VALOR4() As String
		Get
			VALOR4 = gValor4
		End Get
		Set ( ByVal Value As String )
			gValor4 = Value
		End Set
	End Property
	Public Property VALOR5() As String
		Get
			VALOR5 = gValor5
		End Get
		Set ( ByVal Value As String )
			gValor5 = Value
		End Set
	End Property
	Public Property VALOR6() As String
		Get
			VALOR6 = gValor6
		End Get
		Set ( ByVal Value As String )
			gValor6 = Value
		End Set
	End Property
	Public Property VALOR7() As String
		Get
			VALOR7 = gValor7
		End Get
		Set ( ByVal Value As String )
			gValor7 = Value
		End Set
	End Property
	Public Property VALOR8() As String
		Get
			VALOR8 = gValor8
		End Get
		Set ( ByVal Value As String )
			gValor8 = Value
		End Set
	End Property
	Public Property VALOR9() As String
		Get
			VALOR9 = gValor9
		End Get
		Set ( ByVal Value As String )
			gValor9 = Value
		End Set
	End Property
	Public Property VALOR10() As String
		Get
			VALOR10 = gValor10
		End Get
		Set ( ByVal Value As String )
			gValor10 = Value
		End Set
	End Property
	Public Property VALOR11() As String
		Get
			VALOR11 = gValor11
		End Get
		Set ( ByVal Value As String )
			gValor11 = Value
		End Set
	End Property
	Public Property VALOR12() As String
		Get
			VALOR12 = gValor12
		End Get
		Set ( ByVal Value As String )
			gValor12 = Value
		End Set
	End Property
	Public Property VALOR13() As String
		Get
			VALOR13 = gValor13
		End Get
		Set ( ByVal Value As String )
			gValor13 = Value
		End Set
	End Property
	Public Property VALOR14() As String
		Get
			VALOR14 = gValor14
		End Get
		Set ( ByVal Value As String )
			gValor14 = Value
		End Set
	End Property
	Public Property VALOR15() As String
		Get
			VALOR15 = gValor15
		End Get
		Set ( ByVal Value As String )
			gValor15 = Value
		End Set
	End Property
	Public Property VALOR16() As String
		Get
			VALOR16 = gValor16
		End Get
		Set ( ByVal Value As String )
			gValor16 = Value
		End Set
	End Property
	Public Property VALOR17() As String
		Get
			VALOR17 = gValor17
		End Get
		Set ( ByVal Value As String )
			gValor17 = Value
		End Set
	End Property
	Public Property VALOR18() As String
		Get
			VALOR18 = gValor18
		End Get
		Set ( ByVal Value As String )
			gValor18 = Value
		End Set
	End Property
	Public Property VALOR19() As String
		Get
			VALOR19 = gValor19
		End Get
		Set ( ByVal Value As String )
			gValor19 = Value
		End Set
	End Property
	Public Property VALOR20() As String
		Get
			VALOR20 = gValor20
		End Get
		Set ( ByVal Value As String )
			gValor20 = Value
		End Set
	End Property
	''' <summary>
	''' Cuenta stores the text as given, and its saved copy gSave_Cuenta is also a String, so no
	''' conversion is involved.
	''' </summary>
	Public Property Cuenta() As String
		Get
			Cuenta = gCuenta
		End Get
		Set ( ByVal Value As String )
			gCuenta = Value
		End Set
	End Property
	''' <summary>
	''' CUP is kept as text, while gSave_CUP and gSave_CupBimoneda are Double. A comparison with the
	''' saved value goes through the culture-dependent conversion described for the amount fields.
	''' </summary>
	Public Property CUP() As String
		Get
			CUP = gCUP
		End Get
		Set ( ByVal Value As String )
			gCUP = Value
		End Set
	End Property
	Public Property RFGrupo1() As String
		Get
			RFGrupo1 = gRFGrupo1
		End Get
		Set ( ByVal Value As String )
			gRFGrupo1 = Value
		End Set
	End Property
	Public Property RFGrupo2() As String
		Get
			RFGrupo2 = gRFGrupo2
		End Get
		Set ( ByVal Value As String )
			gRFGrupo2 = Value
		End Set
	End Property
	Public Property RFGrupo3() As String
		Get
			RFGrupo3 = gRFGrupo3
		End Get
		Set ( ByVal Value As String )
			gRFGrupo3 = Value
		End Set
	End Property
	Public Property Estado_Prod() As String
		Get
			Estado_Prod = gEstado_Prod
		End Get
		Set ( ByVal Value As String )
			gEstado_Prod = Value
		End Set
	End Property
	Public Property Placa() As String
		Get
			Placa = gPlaca
		End Get
		Set ( ByVal Value As String )
			gPlaca = Value
		End Set
	End Property
	Public Property Transportista() As String
		Get
			Transportista = gTransportista
		End Get
		Set ( ByVal Value As String )
			gTransportista = Value
		End Set
	End Property
	Public Property TipoPallet() As String
		Get
			TipoPallet = gTipoPallet
		End Get
		Set ( ByVal Value As String )
			gTipoPallet = Value
		End Set
	End Property
	Public Property TipoCaja() As String
		Get
			TipoCaja = gTipoCaja
		End Get
		Set ( ByVal Value As String )
			gTipoCaja = Value
		End Set
	End Property
	''' <summary>
	''' Unlike the tax amounts beside it, FactorImpto is a Double. It needs no parsing, but it is
	''' subject to binary floating-point rounding: 0.1 + 0.2 gives 0.30000000000000004, so compare
	''' it with a tolerance rather than with equality.
	''' </summary>
	Public Property FactorImpto() As Double
		Get
			' FactorImpto returns 0.0 until it is set, because a Double field starts at zero.
			FactorImpto = gFactorImpto
		End Get
		Set ( ByVal Value As Double )
			gFactorImpto = Value
		End Set
	End Property
	Public Property SeriePrint() As String
		Get
			SeriePrint = gSeriePrint
		End Get
		Set ( ByVal Value As String )
			gSeriePrint = Value
		End Set
	End Property
	''' <summary>
	''' ImpuestoBimoneda is separate from ImpuestoIngreso and the base tax field, and none of them
	''' is recalculated when this one changes.
	''' </summary>
	Public Property ImpuestoBimoneda() As String
		Get
			ImpuestoBimoneda = gImpuestoBimoneda
		End Get
		Set ( ByVal Value As String )
			gImpuestoBimoneda = Value
		End Set
	End Property
	''' <summary>
	''' The property is spelled DrGlobalBimoneda, with a lowercase r. Callers writing
	''' DRGlobalBimoneda still reach this same property because names are case-insensitive.
	''' </summary>
	Public Property DrGlobalBimoneda() As String
		Get
			DrGlobalBimoneda = gDrGlobalBimoneda
		End Get
		Set ( ByVal Value As String )
			gDrGlobalBimoneda = Value
		End Set
	End Property
	''' <summary>
	''' Same field as TextValue(Cols.Analisis1), so a write through either path is visible through
	''' the other. The same pairing holds for Analisis2 to Analisis20 below.
	''' </summary>
	Public Property Analisis1() As String
		Get
			Analisis1 = gAnalisis1
		End Get
		Set ( ByVal Value As String )
			gAnalisis1 = Value
		End Set
	End Property
	Public Property Analisis2() As String
		Get
			Analisis2 = gAnalisis2
		End Get
		Set ( ByVal Value As String )
			gAnalisis2 = Value
		End Set
	End Property
	Public Property Analisis3() As String
		Get
			Analisis3 = gAnalisis3
		End Get
		Set ( ByVal Value As String )
			gAnalisis3 = Value
		End Set
	End Property
	Public Property Analisis4() As String
		Get
			Analisis4 = gAnalisis4
		End Get
		Set ( ByVal Value As String )
			gAnalisis4 = Value
		End Set
	End Property
	Public Property Analisis5() As String
		Get
			Analisis5 = gAnalisis5
		End Get
		Set ( ByVal Value As String )
			gAnalisis5 = Value
		End Set
	End Property
	Public Property Analisis6() As String
		Get
			Analisis6 = gAnalisis6
		End Get
		Set ( ByVal Value As String )
			gAnalisis6 = Value
		End Set
	End Property
	Public Property Analisis7() As String
		Get
			Analisis7 = gAnalisis7
		End Get
		Set ( ByVal Value As String )
			gAnalisis7 = Value
		End Set
	End Property
	Public Property Analisis8() As String
		Get
			Analisis8 = gAnalisis8
		End Get
		Set ( ByVal Value As String )
			gAnalisis8 = Value
		End Set
	End Property
	Public Property Analisis9() As String
		Get
			Analisis9 = gAnalisis9
		End Get
		Set ( ByVal Value As String )
			gAnalisis9 = Value
		End Set
	End Property
	Public Property Analisis10() As String
		Get
			Analisis10 = gAnalisis10
		End Get
		Set ( ByVal Value As String )
			gAnalisis10 = Value
		End Set
	End Property
	Public Property Analisis11() As String
		Get
			Analisis11 = gAnalisis11
		End Get
		Set ( ByVal Value As String )
			gAnalisis11 = Value
		End Set
	End Property
	Public Property Analisis12() As String
		Get
			Analisis12 = gAnalisis12
		End Get
		Set ( ByVal Value As String )
			gAnalisis12 = Value
		End Set
	End Property
	Public Property Analisis13() As String
		Get
			Analisis13 = gAnalisis13
		End Get
		Set ( ByVal Value As String )
			gAnalisis13 = Value
		End Set
	End Property
	Public Property Analisis14() As String
		Get
			Analisis14 = gAnalisis14
		End Get
		Set ( ByVal Value As String )
			gAnalisis14 = Value
		End Set
	End Property
	Public Property Analisis15() As String
		Get
			Analisis15 = gAnalisis15
		End Get
		Set ( ByVal Value As String )
			gAnalisis15 = Value
		End Set
	End Property
	Public Property Analisis16() As String
		Get
			Analisis16 = gAnalisis16
		End Get
		Set ( ByVal Value As String )
			gAnalisis16 = Value
		End Set
	End Property
	Public Property Analisis17() As String
		Get
			Analisis17 = gAnalisis17
		End Get
		Set ( ByVal Value As String )
			gAnalisis17 = Value
		End Set
	End Property
	Public Property Analisis18() As String
		Get
			Analisis18 = gAnalisis18
		End Get
		Set ( ByVal Value As String )
			gAnalisis18 = Value
		End Set
	End Property
	Public Property Analisis19() As String
		Get
			Analisis19 = gAnalisis19
		End Get
		Set ( ByVal Value As String )
			gAnalisis19 = Value
		End Set
	End Property
	''' <summary>
	''' Analisis20 is the last Analisis field with a named property in this block. Analisis21 to
	''' Analisis30 are read and written here only through TextValue.
	''' </summary>
	Public Property Analisis20() As String
		Get
			Analisis20 = gAnalisis20
		End Get
		Set ( ByVal Value As String )
			gAnalisis20 = Value
		End Set
	End Property
	''' <summary>
	''' Typed as Object although the field is a String, so every value passed in is converted on
	''' write, and the getter hands back that String boxed as Object. The saved copy
	''' gSave_UniMedDynamic is declared as Double, unlike this field.
	''' </summary>
	Public Property UniMedDynamic() As Object
		Get
			' The getter hands back the stored String as Object, and Nothing comes back as
			' Nothing. A caller that needs a number must convert it.
			UniMedDynamic = gUniMedDynamic
		End Get
		Set(ByVal Value As Object)
			' CStr turns Nothing into Nothing and a number into its text. A DBNull.Value taken
			' straight from a data row makes CStr throw InvalidCastException, so DBNull has to be
			' mapped before it is assigned here.
			gUniMedDynamic = CStr(Value)
		End Set
	End Property
	Public Property ProdAlias() As String
		Get
			ProdAlias = gProdAlias
		End Get
		Set ( ByVal Value As String )
			gProdAlias = Value
		End Set
	End Property
	Public Property LoteDestino() As String
		Get
			LoteDestino = gLoteDestino
		End Get
		Set ( ByVal Value As String )
			gLoteDestino = Value
		End Set
	End Property
	Public Property SerieDestino() As String
		Get
			SerieDestino = gSerieDestino
		End Get
		Set ( ByVal Value As String )
			gSerieDestino = Value
		End Set
	End Property
	Public Property DoctoOrigenVal() As String
		Get
			DoctoOrigenVal = gDoctoOrigenVal
		End Get
		Set (ByVal Value As String)
			gDoctoOrigenVal = Value
		End Set
	End Property
	Public Property DRGlobal1() As String
		Get
			DRGlobal1 = gDRGlobal1
		End Get
		Set (ByVal Value As String)
			gDRGlobal1 = Value
		End Set
	End Property
	Public Property DRGlobal2() As String
		Get
			DRGlobal2 = gDRGlobal2
		End Get
		Set (ByVal Value As String)
			gDRGlobal2 = Value
		End Set
	End Property
	Public Property DRGlobal3() As String
		Get
			DRGlobal3 = gDRGlobal3
		End Get
		Set (ByVal Value As String)
			gDRGlobal3 = Value
		End Set
	End Property
	Public Property DRGlobal4() As String
		Get
			DRGlobal4 = gDRGlobal4
		End Get
		Set (ByVal Value As String)
			gDRGlobal4 = Value
		End Set
	End Property
	Public Property DRGlobal5() As String
		Get
			DRGlobal5 = gDRGlobal5
		End Get
		Set (ByVal Value As String)
			gDRGlobal5 = Value
		End Set
	End Property
	Public Property DRGlobal1Ingreso() As String
		Get
			DRGlobal1Ingreso = gDRGlobal1Ingreso
		End Get
		Set (ByVal Value As String)
			gDRGlobal1Ingreso = Value
		End Set
	End Property
	Public Property DRGlobal2Ingreso() As String
		Get
			DRGlobal2Ingreso = gDRGlobal2Ingreso
		End Get
		Set (ByVal Value As String)
			gDRGlobal2Ingreso = Value
		End Set
	End Property
	Public Property DRGlobal3Ingreso() As String
		Get
			DRGlobal3Ingreso = gDRGlobal3Ingreso
		End Get
		Set (ByVal Value As String)
			gDRGlobal3Ingreso = Value
		End Set
	End Property
	Public Property DRGlobal4Ingreso() As String
		Get
			DRGlobal4Ingreso = gDRGlobal4Ingreso
		End Get
		Set (ByVal Value As String)
			gDRGlobal4Ingreso = Value
		End Set
	End Property
	Public Property DRGlobal5Ingreso() As String
		Get
			DRGlobal5Ingreso = gDRGlobal5Ingreso
		End Get
		Set (ByVal Value As String)
			gDRGlobal5Ingreso = Value
		End Set
	End Property
	Public Property DRGlobal1Bimoneda() As String
		Get
			DRGlobal1Bimoneda = gDRGlobal1Bimoneda
		End Get
		Set (ByVal Value As String)
			gDRGlobal1Bimoneda = Value
		End Set
	End Property
	Public Property DRGlobal2Bimoneda() As String
		Get
			DRGlobal2Bimoneda = gDRGlobal2Bimoneda
		End Get
		Set (ByVal Value As String)
			gDRGlobal2Bimoneda = Value
		End Set
	End Property
	Public Property DRGlobal3Bimoneda() As String
		Get
			DRGlobal3Bimoneda = gDRGlobal3Bimoneda
		End Get
		Set (ByVal Value As String)
			gDRGlobal3Bimoneda = Value
		End Set
	End Property
	Public Property DRGlobal4Bimoneda() As String
		Get
			DRGlobal4Bimoneda = gDRGlobal4Bimoneda
		End Get
		Set (ByVal Value As String)
			gDRGlobal4Bimoneda = Value
		End Set
	End Property
	Public Property DRGlobal5Bimoneda() As String
		Get
			DRGlobal5Bimoneda = gDRGlobal5Bimoneda
		End Get
		Set (ByVal Value As String)
			gDRGlobal5Bimoneda = Value
		End Set
	End Property
	''' <summary>
	''' ValPorcentajeDr1 to ValPorcentajeDr5 are text like PorcentajeDR, but their saved copies are
	''' Double. The Ingreso and Bimoneda variants are separate fields and are not updated from
	''' these.
	''' </summary>
	Public Property ValPorcentajeDr1() As String
		Get
			' ValPorcentajeDr1 does not touch gPorcentajeDR. A percentage and its value are stored
			' apart, so changing one leaves the other as it was.
			ValPorcentajeDr1 = gValPorcentajeDr1
		End Get
		Set (ByVal Value As String)
			gValPorcentajeDr1 = Value
		End Set
	End Property
	Public Property ValPorcentajeDr2() As String
		Get
			ValPorcentajeDr2 = gValPorcentajeDr2
		End Get
		Set (ByVal Value As String)
			gValPorcentajeDr2 = Value
		End Set
	End Property
	Public Property ValPorcentajeDr3() As String
		Get
			ValPorcentajeDr3 = gValPorcentajeDr3
		End Get
		Set (ByVal Value As String)
			gValPorcentajeDr3 = Value
		End Set
    End Property
	Public Property ValPorcentajeDr4() As String
		Get
			ValPorcentajeDr4 = gValPorcentajeDr4
		End Get
		Set (ByVal Value As String)
			gValPorcentajeDr4 = Value
		End Set
	End Property
	''' <summary>
	''' ValPorcentajeDr5 is the last numbered value slot. A sixth value would need its own field,
	''' property and saved copy in each set.
	''' </summary>
	Public Property ValPorcentajeDr5() As String
		Get
			ValPorcentajeDr5 = gValPorcentajeDr5
		End Get
		Set (ByVal Value As String)
			gValPorcentajeDr5 = Value
		End Set
	End Property
End Class
