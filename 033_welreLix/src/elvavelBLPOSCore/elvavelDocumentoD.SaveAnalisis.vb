' Stores a large set of independent values as a plain property bag. Each property here reads and
' writes its own private backing field, with no validation, conversion or side effect, except
' HavePost, which is computed on every read. Each property also carries an Implements clause, so
' callers can reach it through the class or through an IDocumentoD reference. Several families
' share the same shape: Analisis21 to Analisis30, BAnalisis1 to BAnalisis30 and save_Analisis1 to
' save_Analisis30, plus Save_ values for product, quantities, prices, percentages, origin fields
' and Bodega. Because the setters only store what they are given, the order in which callers
' assign these properties does not matter, and each property reads back its last assigned value or
' its type default. Option Compare Text makes string comparisons written in this file ignore case.
Option Compare Text

Imports brimeMex.brimeMex

Namespace elvavelBLPOSCore
    Partial Public Class elvavelDocumentoD
        Implements brimeMex.brimeMex.IDocumentoD
#Region "Variables privadas"
        ''' <summary>
        ''' These backing fields start at their type defaults when an instance is created: False for
        ''' each Boolean, 0 for each Double and Nothing for each String. No initializer here assigns
        ''' them, so a property that was never set reads back that default; for example,
        ''' SaldoMontoAsignado returns 0 and Exento returns False.
        ''' </summary>
        Private pswValidaProd As Boolean
        Private pSaldoMontoAsignado As Double
        Private pExento As Boolean
        ''' <summary>
        ''' Dim at class level declares a Private field, so pVigente and pReceta have the same
        ''' visibility as the Private fields around them. Both start as Nothing, not as an empty
        ''' string, so calling a String method on Vigente or Receta before either is set raises a
        ''' null reference error.
        ''' </summary>
        Dim pVigente As String
        Dim pReceta As String

        ''' <summary>
        ''' Backing storage for Analisis21 through Analisis30, one field per property. Only the
        ''' matching number links each field to its property, so when one is added or renamed, the
        ''' Get and the Set of that property must both name the same field. Otherwise values are
        ''' written to one slot and read from another.
        ''' </summary>
        Private pAnalisis21 As String
        Private pAnalisis22 As String
        Private pAnalisis23 As String
        Private pAnalisis24 As String
        Private pAnalisis25 As String
        Private pAnalisis26 As String
        Private pAnalisis27 As String
        Private pAnalisis28 As String
        Private pAnalisis29 As String
        Private pAnalisis30 As String

        ''' <summary>
        ''' Thirty independent String slots, each read and written here by the BAnalisis property
        ''' with the same number. Nothing ties them to the pAnalisis or pSave_Analisis fields that
        ''' carry the same number, so setting BAnalisis5 leaves the Analisis and save_Analisis
        ''' values untouched.
        ''' </summary>
        Private pBAnalisis1 As String
        Private pBAnalisis2 As String
        Private pBAnalisis3 As String
        Private pBAnalisis4 As String
        Private pBAnalisis5 As String
        Private pBAnalisis6 As String
        Private pBAnalisis7 As String
        Private pBAnalisis8 As String
        Private pBAnalisis9 As String
        Private pBAnalisis10 As String
        Private pBAnalisis11 As String
        Private pBAnalisis12 As String
        Private pBAnalisis13 As String
        Private pBAnalisis14 As String
        Private pBAnalisis15 As String
        Private pBAnalisis16 As String
        Private pBAnalisis17 As String
        Private pBAnalisis18 As String
        Private pBAnalisis19 As String
        Private pBAnalisis20 As String
        Private pBAnalisis21 As String
        Private pBAnalisis22 As String
        Private pBAnalisis23 As String
        Private pBAnalisis24 As String
        Private pBAnalisis25 As String
        Private pBAnalisis26 As String
        Private pBAnalisis27 As String
        Private pBAnalisis28 As String
        Private pBAnalisis29 As String
        Private pBAnalisis30 As String

        ''' <summary>
        ''' The save_Analisis values are split into three blocks of ten fields: 1 to 10, 11 to 20
        ''' and 21 to 30. The blank lines between the blocks mean nothing to the compiler. Each
        ''' field is still an independent String that defaults to Nothing.
        ''' </summary>
        Private pSave_Analisis1 As String
        Private pSave_Analisis2 As String
        Private pSave_Analisis3 As String
        Private pSave_Analisis4 As String
        Private pSave_Analisis5 As String
        Private pSave_Analisis6 As String
        Private pSave_Analisis7 As String
        Private pSave_Analisis8 As String
        Private pSave_Analisis9 As String
        Private pSave_Analisis10 As String

        Private pSave_Analisis11 As String
        Private pSave_Analisis12 As String
        Private pSave_Analisis13 As String
        Private pSave_Analisis14 As String
        Private pSave_Analisis15 As String
        Private pSave_Analisis16 As String
        Private pSave_Analisis17 As String
        Private pSave_Analisis18 As String
        Private pSave_Analisis19 As String
        Private pSave_Analisis20 As String

        Private pSave_Analisis21 As String
        Private pSave_Analisis22 As String
        Private pSave_Analisis23 As String
        Private pSave_Analisis24 As String
        Private pSave_Analisis25 As String
        Private pSave_Analisis26 As String
        Private pSave_Analisis27 As String
        Private pSave_Analisis28 As String
        Private pSave_Analisis29 As String
        Private pSave_Analisis30 As String


        ''' <summary>
        ''' Declared As Object so that Factor can carry a value of any type. A value type such as a
        ''' Double is boxed when stored, so reading Factor yields an Object, and CDbl(Factor) turns
        ''' a stored 1.5 back into the Double 1.5. A reference type is stored as a reference to the
        ''' caller's instance.
        ''' </summary>
        Private pfactor As Object
        Private pMontoAsignado As Double
        ''' <summary>
        ''' Int64 and Long name the same 64-bit type, so these fields back the Long properties
        ''' Save_Secuencia and Save_Linea without conversion. The default is 0, so the class cannot
        ''' tell a value that was never assigned from an explicit 0.
        ''' </summary>
        Private pSave_Secuencia As Int64
        Private pSave_Linea As Int64
        Private pSave_Producto As String
        Private pSave_UnidadIngreso As String
        ''' <summary>
        ''' Quantities, prices, totals and percentages are held as Double, which is binary floating
        ''' point. Arithmetic on them can carry tiny errors: 0.1 + 0.2 is not equal to 0.3, so 0.1 +
        ''' 0.2 = 0.3 evaluates to False. Code that compares these values with = may need rounding
        ''' first. The setters store whatever is passed, including negative numbers, NaN and
        ''' infinity.
        ''' </summary>
        Private pSave_Cantidad As Double
        Private pSave_CantidadIngreso As Double
        Private pSave_PrecioIngreso As Double
        Private pSave_PorcentajeDR As Double
        Private pSave_PorcentajeDR1 As Double
        Private pSave_PorcentajeDR2 As Double
        Private pSave_PorcentajeDR3 As Double
        Private pSave_PorcentajeDR4 As Double
        Private pSave_PorcentajeDR5 As Double
        Private pSave_SubTotalIngreso As Double
        Private pSave_ImpuestoIngreso As Double
        Private pSave_NetoIngreso As Double
        Private pSave_TotalIngreso As Double
        Private pSave_Serie As String
        Private pSave_Lote As String
        Private pSave_Impuesto As Double
        Private pSave_TipoDoctoOrigen As String
        ''' <summary>
        ''' CorrelativoOrigen and SecuenciaOrigen are Doubles, unlike the Int64 Save_Secuencia and
        ''' Save_Linea. A Double holds whole numbers exactly only up to 2^53, which is
        ''' 9,007,199,254,740,992. Above that, neighbouring integers collapse: 9,007,199,254,740,993
        ''' stored here reads back as 9,007,199,254,740,992.
        ''' </summary>
        Private pSave_CorrelativoOrigen As Double
        Private pSave_SecuenciaOrigen As Double
        Private pSave_Bodega As String
        Private pSave_Comentario As String
        Private pSave_vigente As String
        ''' <summary>
        ''' pTicketCambio and pIsPrecioNeto are flags with no link to each other or to the numeric
        ''' fields. Setting isPrecioNeto to True does not recompute Save_PrecioIngreso or any total
        ''' held here.
        ''' </summary>
        Private pTicketCambio As Boolean
        Private pIsPrecioNeto As Boolean
#End Region


        ''' <summary>
        ''' Vigente and Save_vigente, declared further down, use separate fields, pVigente and
        ''' pSave_vigente. Writing one never changes the other, so code that needs both to match
        ''' must set both.
        ''' </summary>
        Public Property Vigente As String Implements brimeMex.brimeMex.IDocumentoD.Vigente
            Get
                Return pVigente
            End Get
            Set(value As String)
                pVigente = value
            End Set
        End Property
        ''' <summary>
        ''' The getter hands back the stored Object as it is. When Factor holds a mutable reference
        ''' type, a caller that changes that object also changes what this instance returns.
        ''' </summary>
        Public Property Factor As Object Implements brimeMex.brimeMex.IDocumentoD.Factor
            Get
                Return pfactor
            End Get
            Set(value As Object)
                pfactor = value
            End Set
        End Property
#Region "Propedades agregadas"
        ''' <summary>
        ''' Receta has no Implements clause, unlike the other properties here. Code that holds this
        ''' line only as IDocumentoD cannot read or write it. It has to work through elvavelDocumentoD
        ''' directly.
        ''' </summary>
        Public Property Receta As String Implements brimeMex.brimeMex.IDocumentoD.Receta
            Get
                ' Receta is bound to IDocumentoD.Receta through its Implements clause, so it can
                ' be read and written through an IDocumentoD reference as well as through
                ' elvavelDocumentoD.
                Return pReceta
            End Get
            Set(value As String)
                pReceta = value
            End Set
        End Property
#End Region
#Region "Variables Publicas"
        'Save_
        Public Property Save_Bodega As String Implements brimeMex.brimeMex.IDocumentoD.Save_Bodega
            Get
                Return pSave_Bodega
            End Get
            Set(value As String)
                pSave_Bodega = value
            End Set
        End Property
        ''' <summary>
        ''' Save_Cantidad and Save_CantidadIngreso are stored separately, and neither setter derives
        ''' one from the other. A caller that has both values must assign each one.
        ''' </summary>
        Public Property Save_Cantidad As Double Implements brimeMex.brimeMex.IDocumentoD.Save_Cantidad
            Get
                Return pSave_Cantidad
            End Get
            Set(value As Double)
                pSave_Cantidad = value
            End Set
        End Property
        Public Property Save_CantidadIngreso As Double Implements brimeMex.brimeMex.IDocumentoD.Save_CantidadIngreso
            Get
                Return pSave_CantidadIngreso
            End Get
            Set(value As Double)
                pSave_CantidadIngreso = value
            End Set
        End Property
        Public Property Save_Comentario As String Implements brimeMex.brimeMex.IDocumentoD.Save_Comentario
            Get
                Return pSave_Comentario
            End Get
            Set(value As String)
                pSave_Comentario = value
            End Set
        End Property
        Public Property Save_CorrelativoOrigen As Double Implements brimeMex.brimeMex.IDocumentoD.Save_CorrelativoOrigen
            Get
                Return pSave_CorrelativoOrigen
            End Get
            Set(value As Double)
                pSave_CorrelativoOrigen = value
            End Set
        End Property
        ''' <summary>
        ''' Save_Impuesto and Save_ImpuestoIngreso are separate Doubles. No property here adds
        ''' either of them into Save_TotalIngreso. For example, a Save_SubTotalIngreso of 100 and a
        ''' Save_ImpuestoIngreso of 16 leave Save_TotalIngreso at whatever was last assigned, which
        ''' is 0 if it was never set.
        ''' </summary>
        Public Property Save_Impuesto As Double Implements brimeMex.brimeMex.IDocumentoD.Save_Impuesto
            Get
                Return pSave_Impuesto
            End Get
            Set(value As Double)
                pSave_Impuesto = value
            End Set
        End Property
        Public Property Save_ImpuestoIngreso As Double Implements brimeMex.brimeMex.IDocumentoD.Save_ImpuestoIngreso
            Get
                Return pSave_ImpuestoIngreso
            End Get
            Set(value As Double)
                pSave_ImpuestoIngreso = value
            End Set
        End Property
        ''' <summary>
        ''' Save_Linea is declared Long on the property and Int64 on the field. Both are
        ''' System.Int64, so the getter and setter copy the value unchanged.
        ''' </summary>
        Public Property Save_Linea As Long Implements brimeMex.brimeMex.IDocumentoD.Save_Linea
            Get
                Return pSave_Linea
            End Get
            Set(value As Long)
                pSave_Linea = value
            End Set
        End Property
        Public Property Save_Lote As String Implements brimeMex.brimeMex.IDocumentoD.Save_Lote
            Get
                Return pSave_Lote
            End Get
            Set(value As String)
                pSave_Lote = value
            End Set
        End Property
        Public Property Save_NetoIngreso As Double Implements brimeMex.brimeMex.IDocumentoD.Save_NetoIngreso
            Get
                Return pSave_NetoIngreso
            End Get
            Set(value As Double)
                pSave_NetoIngreso = value
            End Set
        End Property
        ''' <summary>
        ''' Save_PorcentajeDR through Save_PorcentajeDR5 are six independent Doubles with no range
        ''' check. Values such as 150, -5 or 0.15 are stored as given, so whether callers write 15
        ''' or 0.15 for the same amount is not enforced here.
        ''' </summary>
        Public Property Save_PorcentajeDR As Double Implements brimeMex.brimeMex.IDocumentoD.Save_PorcentajeDR
            Get
                Return pSave_PorcentajeDR
            End Get
            Set(value As Double)
                pSave_PorcentajeDR = value
            End Set
        End Property
        Public Property Save_PorcentajeDR1 As Double Implements brimeMex.brimeMex.IDocumentoD.Save_PorcentajeDR1
            Get
                Return pSave_PorcentajeDR1
            End Get
            Set(value As Double)
                pSave_PorcentajeDR1 = value
            End Set
        End Property
        Public Property Save_PorcentajeDR2 As Double Implements brimeMex.brimeMex.IDocumentoD.Save_PorcentajeDR2
            Get
                Return pSave_PorcentajeDR2
            End Get
            Set(value As Double)
                pSave_PorcentajeDR2 = value
            End Set
        End Property
        Public Property Save_PorcentajeDR3 As Double Implements brimeMex.brimeMex.IDocumentoD.Save_PorcentajeDR3
            Get
                Return pSave_PorcentajeDR3
            End Get
            Set(value As Double)
                pSave_PorcentajeDR3 = value
            End Set
        End Property
        Public Property Save_PorcentajeDR4 As Double Implements brimeMex.brimeMex.IDocumentoD.Save_PorcentajeDR4
            Get
                Return pSave_PorcentajeDR4
            End Get
            Set(value As Double)
                pSave_PorcentajeDR4 = value
            End Set
        End Property
        Public Property Save_PorcentajeDR5 As Double Implements brimeMex.brimeMex.IDocumentoD.Save_PorcentajeDR5
            Get
                Return pSave_PorcentajeDR5
            End Get
            Set(value As Double)
                pSave_PorcentajeDR5 = value
            End Set
        End Property
        ''' <summary>
        ''' Save_PrecioIngreso keeps the assigned Double unchanged. It is not adjusted by
        ''' isPrecioNeto, Exento or any Save_PorcentajeDR value.
        ''' </summary>
        Public Property Save_PrecioIngreso As Double Implements brimeMex.brimeMex.IDocumentoD.Save_PrecioIngreso
            Get
                Return pSave_PrecioIngreso
            End Get
            Set(value As Double)
                pSave_PrecioIngreso = value
            End Set
        End Property
        Public Property Save_Producto As String Implements brimeMex.brimeMex.IDocumentoD.Save_Producto
            Get
                Return pSave_Producto
            End Get
            Set(value As String)
                pSave_Producto = value
            End Set
        End Property
        ''' <summary>
        ''' Save_Secuencia and Save_Linea are separate Long values. Nothing here checks that either
        ''' one is positive, unique across instances or consistent with the other.
        ''' </summary>
        Public Property Save_Secuencia As Long Implements brimeMex.brimeMex.IDocumentoD.Save_Secuencia
            Get
                Return pSave_Secuencia
            End Get
            Set(value As Long)
                pSave_Secuencia = value
            End Set
        End Property
        ''' <summary>
        ''' Save_SecuenciaOrigen is a Double while Save_Secuencia is a Long, so copying one into the
        ''' other needs a conversion. CLng uses banker's rounding, so 3.5 becomes 4 but 2.5 becomes
        ''' 2.
        ''' </summary>
        Public Property Save_SecuenciaOrigen As Double Implements brimeMex.brimeMex.IDocumentoD.Save_SecuenciaOrigen
            Get
                Return pSave_SecuenciaOrigen
            End Get
            Set(value As Double)
                pSave_SecuenciaOrigen = value
            End Set
        End Property
        Public Property Save_Serie As String Implements brimeMex.brimeMex.IDocumentoD.Save_Serie
            Get
                Return pSave_Serie
            End Get
            Set(value As String)
                pSave_Serie = value
            End Set
        End Property
        ''' <summary>
        ''' Save_SubTotalIngreso, Save_NetoIngreso and Save_TotalIngreso are set independently. None
        ''' of them is recomputed when a quantity, price or percentage changes, so after
        ''' Save_CantidadIngreso changes, a caller must reassign them to keep them consistent.
        ''' </summary>
        Public Property Save_SubTotalIngreso As Double Implements brimeMex.brimeMex.IDocumentoD.Save_SubTotalIngreso
            Get
                Return pSave_SubTotalIngreso
            End Get
            Set(value As Double)
                pSave_SubTotalIngreso = value
            End Set
        End Property
        Public Property Save_TipoDoctoOrigen As String Implements brimeMex.brimeMex.IDocumentoD.Save_TipoDoctoOrigen
            Get
                Return pSave_TipoDoctoOrigen
            End Get
            Set(value As String)
                pSave_TipoDoctoOrigen = value
            End Set
        End Property
        Public Property Save_TotalIngreso As Double Implements brimeMex.brimeMex.IDocumentoD.Save_TotalIngreso
            Get
                Return pSave_TotalIngreso
            End Get
            Set(value As Double)
                pSave_TotalIngreso = value
            End Set
        End Property
        ''' <summary>
        ''' Save_UnidadIngreso keeps the string exactly as given, with no trimming or case folding.
        ''' Two values that differ only in case stay distinct in storage, even though an =
        ''' comparison written in this file would treat them as equal under Option Compare Text.
        ''' </summary>
        Public Property Save_UnidadIngreso As String Implements brimeMex.brimeMex.IDocumentoD.Save_UnidadIngreso
            Get
                Return pSave_UnidadIngreso
            End Get
            Set(value As String)
                pSave_UnidadIngreso = value
            End Set
        End Property
        Public Property Save_vigente As String Implements brimeMex.brimeMex.IDocumentoD.Save_vigente
            Get
                Return pSave_vigente
            End Get
            Set(value As String)
                pSave_vigente = value
            End Set
        End Property

        ''' <summary>
        ''' isPrecioNeto only stores the flag for callers to read. No getter in this class changes
        ''' its result because of it.
        ''' </summary>
        Public Property isPrecioNeto As Boolean Implements brimeMex.brimeMex.IDocumentoD.isPrecioNeto
            Get
                Return pIsPrecioNeto
            End Get
            Set(value As Boolean)
                pIsPrecioNeto = value
            End Set
        End Property



        ''' <summary>
        ''' MontoAsignado and SaldoMontoAsignado are independent Doubles. Setting MontoAsignado to
        ''' 100 leaves SaldoMontoAsignado at its previous value, which is 0 on a new instance.
        ''' </summary>
        Public Property MontoAsignado As Double Implements brimeMex.brimeMex.IDocumentoD.MontoAsignado
            Get
                Return pMontoAsignado
            End Get
            Set(value As Double)
                pMontoAsignado = value
            End Set
        End Property
        ''' <summary>
        ''' swValidaProd is stored and returned unchanged. Assigning it does not run any check by
        ''' itself.
        ''' </summary>
        Public Property swValidaProd As Boolean Implements brimeMex.brimeMex.IDocumentoD.swValidaProd
            Get
                Return pswValidaProd
            End Get
            Set(value As Boolean)
                pswValidaProd = value
            End Set
        End Property

        ''' <summary>
        ''' Exento does not clear Save_Impuesto or Save_ImpuestoIngreso. A True value simply stays
        ''' in pExento until a caller reads it.
        ''' </summary>
        Public Property Exento As Boolean Implements brimeMex.brimeMex.IDocumentoD.Exento
            Get
                Return pExento
            End Get
            Set(value As Boolean)
                pExento = value
            End Set
        End Property

        Public Property SaldoMontoAsignado As Double Implements brimeMex.brimeMex.IDocumentoD.SaldoMontoAsignado
            Get
                Return pSaldoMontoAsignado
            End Get
            Set(value As Double)
                pSaldoMontoAsignado = value
            End Set
        End Property
        Public Property HavePost As Boolean Implements IDocumentoD.HavePost
            Get
                ' HavePost is computed on every read from CantidadAsignada. A CantidadAsignada of
                ' 0 gives False, while 2.5 or -1 give True, and so does a tiny non-zero leftover
                ' such as 0.000000001. The Set block stores nothing, so assigning True while
                ' CantidadAsignada is 0 still reads back False. To change the result, change
                ' CantidadAsignada.
                Return Me.CantidadAsignada <> 0
            End Get
            Set(value As Boolean)

            End Set
        End Property
        Public Property TicketCambio As Boolean Implements brimeMex.brimeMex.IDocumentoD.TicketCambio
            Get
                ' TicketCambio is a stored flag only. Reading it does not consult any other field
                ' of this class.
                Return pTicketCambio
            End Get
            Set(value As Boolean)
                pTicketCambio = value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Analisis21 through Analisis30 each map one to one onto pAnalisis21 through pAnalisis30
        ''' and onto the IDocumentoD member of the same name. Each getter returns Nothing until a
        ''' value has been assigned.
        ''' </summary>
        Public Property Analisis21 As String Implements IDocumentoD.Analisis21
            Get
                Return pAnalisis21
            End Get
            Set(value As String)
                pAnalisis21 = value
            End Set
        End Property
        Public Property Analisis22 As String Implements IDocumentoD.Analisis22
            Get
                Return pAnalisis22
            End Get
            Set(value As String)
                pAnalisis22 = value
            End Set
        End Property
        Public Property Analisis23 As String Implements IDocumentoD.Analisis23
            Get
                Return pAnalisis23
            End Get
            Set(value As String)
                pAnalisis23 = value
            End Set
        End Property
        Public Property Analisis24 As String Implements IDocumentoD.Analisis24
            Get
                Return pAnalisis24
            End Get
            Set(value As String)
                pAnalisis24 = value
            End Set
        End Property
        Public Property Analisis25 As String Implements IDocumentoD.Analisis25
            Get
                Return pAnalisis25
            End Get
            Set(value As String)
                pAnalisis25 = value
            End Set
        End Property
        Public Property Analisis26 As String Implements IDocumentoD.Analisis26
            Get
                Return pAnalisis26
            End Get
            Set(value As String)
                pAnalisis26 = value
            End Set
        End Property
        Public Property Analisis27 As String Implements IDocumentoD.Analisis27
            Get
                Return pAnalisis27
            End Get
            Set(value As String)
                pAnalisis27 = value
            End Set
        End Property
        Public Property Analisis28 As String Implements IDocumentoD.Analisis28
            Get
                Return pAnalisis28
            End Get
            Set(value As String)
                pAnalisis28 = value
            End Set
        End Property
        Public Property Analisis29 As String Implements IDocumentoD.Analisis29
            Get
                Return pAnalisis29
            End Get
            Set(value As String)
                pAnalisis29 = value
            End Set
        End Property
        ''' <summary>
        ''' Analisis30 is the last of this family. Adding an Analisis31 needs a new field, a new
        ''' property and a matching IDocumentoD member, because an Implements clause that names a
        ''' member the interface lacks does not compile.
        ''' </summary>
        Public Property Analisis30 As String Implements IDocumentoD.Analisis30
            Get
                Return pAnalisis30
            End Get
            Set(value As String)
                pAnalisis30 = value
            End Set
        End Property

        ''' <summary>
        ''' The save_Analisis properties start with a lower-case s, while the Save_ properties above
        ''' use an upper-case S. VB identifiers ignore case, so callers can write either spelling,
        ''' but save_Bodega and Save_Bodega would clash if both were declared.
        ''' </summary>
        Public Property save_Analisis1 As String Implements IDocumentoD.save_Analisis1
            Get
                Return pSave_Analisis1
            End Get
            Set(value As String)
                pSave_Analisis1 = value
            End Set
        End Property
        Public Property save_Analisis2 As String Implements IDocumentoD.save_Analisis2
            Get
                Return pSave_Analisis2
            End Get
            Set(value As String)
                pSave_Analisis2 = value
            End Set
        End Property
        Public Property save_Analisis3 As String Implements IDocumentoD.save_Analisis3
            Get
                Return pSave_Analisis3
            End Get
            Set(value As String)
                pSave_Analisis3 = value
            End Set
        End Property
        Public Property save_Analisis4 As String Implements IDocumentoD.save_Analisis4
            Get
                Return pSave_Analisis4
            End Get
            Set(value As String)
                pSave_Analisis4 = value
            End Set
        End Property
        Public Property save_Analisis5 As String Implements IDocumentoD.save_Analisis5
            Get
                Return pSave_Analisis5
            End Get
            Set(value As String)
                pSave_Analisis5 = value
            End Set
        End Property
        Public Property save_Analisis6 As String Implements IDocumentoD.save_Analisis6
            Get
                Return pSave_Analisis6
            End Get
            Set(value As String)
                pSave_Analisis6 = value
            End Set
        End Property
        Public Property save_Analisis7 As String Implements IDocumentoD.save_Analisis7
            Get
                Return pSave_Analisis7
            End Get
            Set(value As String)
                pSave_Analisis7 = value
            End Set
        End Property
        Public Property save_Analisis8 As String Implements IDocumentoD.save_Analisis8
            Get
                Return pSave_Analisis8
            End Get
            Set(value As String)
                pSave_Analisis8 = value
            End Set
        End Property
        Public Property save_Analisis9 As String Implements IDocumentoD.save_Analisis9
            Get
                Return pSave_Analisis9
            End Get
            Set(value As String)
                pSave_Analisis9 = value
            End Set
        End Property
        Public Property save_Analisis10 As String Implements IDocumentoD.save_Analisis10
            Get
                Return pSave_Analisis10
            End Get
            Set(value As String)
                pSave_Analisis10 = value
            End Set
        End Property

        ''' <summary>
        ''' Second block of ten save_Analisis properties. As in the first block, each property
        ''' writes only its own numbered field, so save_Analisis11 never touches pSave_Analisis1
        ''' even though the names share a prefix.
        ''' </summary>
        Public Property save_Analisis11 As String Implements IDocumentoD.save_Analisis11
            Get
                Return pSave_Analisis11
            End Get
            Set(value As String)
                pSave_Analisis11 = value
            End Set
        End Property
        Public Property save_Analisis12 As String Implements IDocumentoD.save_Analisis12
            Get
                Return pSave_Analisis12
            End Get
            Set(value As String)
                pSave_Analisis12 = value
            End Set
        End Property
        Public Property save_Analisis13 As String Implements IDocumentoD.save_Analisis13
            Get
                Return pSave_Analisis13
            End Get
            Set(value As String)
                pSave_Analisis13 = value
            End Set
        End Property
        Public Property save_Analisis14 As String Implements IDocumentoD.save_Analisis14
            Get
                Return pSave_Analisis14
            End Get
            Set(value As String)
                pSave_Analisis14 = value
            End Set
        End Property
        Public Property save_Analisis15 As String Implements IDocumentoD.save_Analisis15
            Get
                Return pSave_Analisis15
            End Get
            Set(value As String)
                pSave_Analisis15 = value
            End Set
        End Property
        Public Property save_Analisis16 As String Implements IDocumentoD.save_Analisis16
            Get
                Return pSave_Analisis16
            End Get
            Set(value As String)
                pSave_Analisis16 = value
            End Set
        End Property
        Public Property save_Analisis17 As String Implements IDocumentoD.save_Analisis17
            Get
                Return pSave_Analisis17
            End Get
            Set(value As String)
                pSave_Analisis17 = value
            End Set
        End Property
        Public Property save_Analisis18 As String Implements IDocumentoD.save_Analisis18
            Get
                Return pSave_Analisis18
            End Get
            Set(value As String)
                pSave_Analisis18 = value
            End Set
        End Property
        Public Property save_Analisis19 As String Implements IDocumentoD.save_Analisis19
            Get
                Return pSave_Analisis19
            End Get
            Set(value As String)
                pSave_Analisis19 = value
            End Set
        End Property
        Public Property save_Analisis20 As String Implements IDocumentoD.save_Analisis20
            Get
                Return pSave_Analisis20
            End Get
            Set(value As String)
                pSave_Analisis20 = value
            End Set
        End Property

        ''' <summary>
        ''' Third block, save_Analisis21 to save_Analisis30. These are separate from Analisis21 to
        ''' Analisis30 above, so copying values between the two families is left to callers.
        ''' </summary>
        Public Property save_Analisis21 As String Implements IDocumentoD.save_Analisis21
            Get
                Return pSave_Analisis21
            End Get
            Set(value As String)
                pSave_Analisis21 = value
            End Set
        End Property
        Public Property save_Analisis22 As String Implements IDocumentoD.save_Analisis22
            Get
                Return pSave_Analisis22
            End Get
            Set(value As String)
                pSave_Analisis22 = value
            End Set
        End Property
        Public Property save_Analisis23 As String Implements IDocumentoD.save_Analisis23
            Get
                Return pSave_Analisis23
            End Get
            Set(value As String)
                pSave_Analisis23 = value
            End Set
        End Property
        Public Property save_Analisis24 As String Implements IDocumentoD.save_Analisis24
            Get
                Return pSave_Analisis24
            End Get
            Set(value As String)
                pSave_Analisis24 = value
            End Set
        End Property
        Public Property save_Analisis25 As String Implements IDocumentoD.save_Analisis25
            Get
                Return pSave_Analisis25
            End Get
            Set(value As String)
                pSave_Analisis25 = value
            End Set
        End Property
        Public Property save_Analisis26 As String Implements IDocumentoD.save_Analisis26
            Get
                Return pSave_Analisis26
            End Get
            Set(value As String)
                pSave_Analisis26 = value
            End Set
        End Property
        Public Property save_Analisis27 As String Implements IDocumentoD.save_Analisis27
            Get
                Return pSave_Analisis27
            End Get
            Set(value As String)
                pSave_Analisis27 = value
            End Set
        End Property
        Public Property save_Analisis28 As String Implements IDocumentoD.save_Analisis28
            Get
                Return pSave_Analisis28
            End Get
            Set(value As String)
                pSave_Analisis28 = value
            End Set
        End Property
        Public Property save_Analisis29 As String Implements IDocumentoD.save_Analisis29
            Get
                Return pSave_Analisis29
            End Get
            Set(value As String)
                pSave_Analisis29 = value
            End Set
        End Property
        Public Property save_Analisis30 As String Implements IDocumentoD.save_Analisis30
            Get
                Return pSave_Analisis30
            End Get
            Set(value As String)
                pSave_Analisis30 = value
            End Set
        End Property
        ''' <summary>
        ''' BAnalisis1 to BAnalisis30 follow the same shape: each getter returns its numbered
        ''' pBAnalisis field, and each setter overwrites it. Nothing assigned here is stored as is,
        ''' not converted to an empty string.
        ''' </summary>
        Public Property BAnalisis1 As String Implements IDocumentoD.BAnalisis1
            Get
                Return pBAnalisis1
            End Get
            Set(value As String)
                pBAnalisis1 = value
            End Set
        End Property
        Public Property BAnalisis2 As String Implements IDocumentoD.BAnalisis2
            Get
                Return pBAnalisis2
            End Get
            Set(value As String)
                pBAnalisis2 = value
            End Set
        End Property
        Public Property BAnalisis3 As String Implements IDocumentoD.BAnalisis3
            Get
                Return pBAnalisis3
            End Get
            Set(value As String)
                pBAnalisis3 = value
            End Set
        End Property
        Public Property BAnalisis4 As String Implements IDocumentoD.BAnalisis4
            Get
                Return pBAnalisis4
            End Get
            Set(value As String)
                pBAnalisis4 = value
            End Set
        End Property
        Public Property BAnalisis5 As String Implements IDocumentoD.BAnalisis5
            Get
                Return pBAnalisis5
            End Get
            Set(value As String)
                pBAnalisis5 = value
            End Set
        End Property
        Public Property BAnalisis6 As String Implements IDocumentoD.BAnalisis6
            Get
                Return pBAnalisis6
            End Get
            Set(value As String)
                pBAnalisis6 = value
            End Set
        End Property
        Public Property BAnalisis7 As String Implements IDocumentoD.BAnalisis7
            Get
                Return pBAnalisis7
            End Get
            Set(value As String)
                pBAnalisis7 = value
            End Set
        End Property
        Public Property BAnalisis8 As String Implements IDocumentoD.BAnalisis8
            Get
                Return pBAnalisis8
            End Get
            Set(value As String)
                pBAnalisis8 = value
            End Set
        End Property
        Public Property BAnalisis9 As String Implements IDocumentoD.BAnalisis9
            Get
                Return pBAnalisis9
            End Get
            Set(value As String)
                pBAnalisis9 = value
            End Set
        End Property
        Public Property BAnalisis10 As String Implements IDocumentoD.BAnalisis10
            Get
                Return pBAnalisis10
            End Get
            Set(value As String)
                pBAnalisis10 = value
            End Set
        End Property

        ''' <summary>
        ''' Every field in these families is a String, so pairing a property with the wrong-numbered
        ''' field would still compile. The numbers in the Get, the Set and the Implements clause
        ''' must be checked by eye when editing.
        ''' </summary>
        Public Property BAnalisis11 As String Implements IDocumentoD.BAnalisis11
            Get
                Return pBAnalisis11
            End Get
            Set(value As String)
                pBAnalisis11 = value
            End Set
        End Property
        Public Property BAnalisis12 As String Implements IDocumentoD.BAnalisis12
            Get
                Return pBAnalisis12
            End Get
            Set(value As String)
                pBAnalisis12 = value
            End Set
        End Property
        Public Property BAnalisis13 As String Implements IDocumentoD.BAnalisis13
            Get
                Return pBAnalisis13
            End Get
            Set(value As String)
                pBAnalisis13 = value
            End Set
        End Property
        Public Property BAnalisis14 As String Implements IDocumentoD.BAnalisis14
            Get
                Return pBAnalisis14
            End Get
            Set(value As String)
                pBAnalisis14 = value
            End Set
        End Property
        Public Property BAnalisis15 As String Implements IDocumentoD.BAnalisis15
            Get
                Return pBAnalisis15
            End Get
            Set(value As String)
                pBAnalisis15 = value
            End Set
        End Property
        Public Property BAnalisis16 As String Implements IDocumentoD.BAnalisis16
            Get
                Return pBAnalisis16
            End Get
            Set(value As String)
                pBAnalisis16 = value
            End Set
        End Property
        Public Property BAnalisis17 As String Implements IDocumentoD.BAnalisis17
            Get
                Return pBAnalisis17
            End Get
            Set(value As String)
                pBAnalisis17 = value
            End Set
        End Property
        Public Property BAnalisis18 As String Implements IDocumentoD.BAnalisis18
            Get
                Return pBAnalisis18
            End Get
            Set(value As String)
                pBAnalisis18 = value
            End Set
        End Property
        Public Property BAnalisis19 As String Implements IDocumentoD.BAnalisis19
            Get
                Return pBAnalisis19
            End Get
            Set(value As String)
                pBAnalisis19 = value
            End Set
        End Property
        Public Property BAnalisis20 As String Implements IDocumentoD.BAnalisis20
            Get
                Return pBAnalisis20
            End Get
            Set(value As String)
                pBAnalisis20 = value
            End Set
        End Property

        ''' <summary>
        ''' The last ten BAnalisis properties keep the same pattern. Assigning one leaves every
        ''' other BAnalisis value, and every Analisis and save_Analisis value, unchanged.
        ''' </summary>
        Public Property BAnalisis21 As String Implements IDocumentoD.BAnalisis21
            Get
                Return pBAnalisis21
            End Get
            Set(value As String)
                pBAnalisis21 = value
            End Set
        End Property
        Public Property BAnalisis22 As String Implements IDocumentoD.BAnalisis22
            Get
                Return pBAnalisis22
            End Get
            Set(value As String)
                pBAnalisis22 = value
            End Set
        End Property
        Public Property BAnalisis23 As String Implements IDocumentoD.BAnalisis23
            Get
                Return pBAnalisis23
            End Get
            Set(value As String)
                pBAnalisis23 = value
            End Set
        End Property
        Public Property BAnalisis24 As String Implements IDocumentoD.BAnalisis24
            Get
                Return pBAnalisis24
            End Get
            Set(value As String)
                pBAnalisis24 = value
            End Set
        End Property
        Public Property BAnalisis25 As String Implements IDocumentoD.BAnalisis25
            Get
                Return pBAnalisis25
            End Get
            Set(value As String)
                pBAnalisis25 = value
            End Set
        End Property
        Public Property BAnalisis26 As String Implements IDocumentoD.BAnalisis26
            Get
                Return pBAnalisis26
            End Get
            Set(value As String)
                pBAnalisis26 = value
            End Set
        End Property
        Public Property BAnalisis27 As String Implements IDocumentoD.BAnalisis27
            Get
                Return pBAnalisis27
            End Get
            Set(value As String)
                pBAnalisis27 = value
            End Set
        End Property
        Public Property BAnalisis28 As String Implements IDocumentoD.BAnalisis28
            Get
                Return pBAnalisis28
            End Get
            Set(value As String)
                pBAnalisis28 = value
            End Set
        End Property
        Public Property BAnalisis29 As String Implements IDocumentoD.BAnalisis29
            Get
                Return pBAnalisis29
            End Get
            Set(value As String)
                pBAnalisis29 = value
            End Set
        End Property
        ''' <summary>
        ''' BAnalisis30 is the last member of the class body. A property added after it needs an
        ''' Implements clause naming an existing IDocumentoD member; otherwise it can be reached
        ''' only through elvavelDocumentoD.
        ''' </summary>
        Public Property BAnalisis30 As String Implements IDocumentoD.BAnalisis30
            Get
                Return pBAnalisis30
            End Get
            Set(value As String)
                pBAnalisis30 = value
            End Set
        End Property

    End Class
End Namespace
