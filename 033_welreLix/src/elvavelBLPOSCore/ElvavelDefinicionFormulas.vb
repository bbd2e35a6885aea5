' Holds one formula line of a document type, pairing its definition (name, account, expression,
' validation, dates, order, display and edit flags) with its current values (amount, entered
' amount, adjustments, percentage, text). It implements brimeMex's ITipoDocumentoFormula, so code
' typed against that interface reads and writes these members. Entered amounts are rounded in a
' way that depends on whether Moneda equals MonedaBase and on decMB. The text-facing properties
' parse user input, store it, and then ask Documento.calc to recalculate. The Save_ properties
' keep a snapshot that SysFormulasModif compares against to report unsaved changes.
Namespace elvavelBLPOSCore
Public Class ElvavelDefinicionFormulas
    Implements brimeMex.brimeMex.ITipoDocumentoFormula
    ''' <summary>
    ''' Document whose calc object the text setters call after a change, so it must be assigned
    ''' before TextValue or TextPValue is set.
    ''' </summary>
    Public Documento As elvavelDocumento
    Public Paramg As ElvavelParamGenerales
    ''' <summary>
    ''' When Moneda equals MonedaBase, the amount setters round the raw input to decMB decimals;
    ''' otherwise they first keep 8 decimals.
    ''' </summary>
    Public Moneda, MonedaBase As String
    ''' <summary>
    ''' Number of decimals used as the final rounding step for MontoIngreso and Value, and as the
    ''' parse precision in TextValue.
    ''' </summary>
    Public decMB As Long
    ''' <summary>
    ''' Format pattern passed to Format when TextValue shows MontoIngreso.
    ''' </summary>
    Public FormatdecMB As String

#Region " Propiedades de Campos de la tabla "
    Private pStrConeccion As String
    Private pEmpresa As String

    Private pTipoDocto As String
    Private pCorrelativo As Long
    Private pNombre As String
    Private pcuenta As String
    Private pPorcentajeFormula As Double
    Private pExpresion As String
    Private pTitulo As String
    Private pFechaInicio As Date
    Private pFechaFin As Date
    Private pFactor As Long
    Private pValidacion As String
    Private pValidacionMsg As String
    Private pOrden As Long
    Private pVisible As Long
    Private pProrrateo As Long

    Private pTipo As String
    Private pDistrib As Integer
    Private pPorcentaje As Double
    Private pMonto As Double
    Private pMontoIngreso As Double
    Private pMontoBimoneda As Double
    Private pAjuste As Double
    Private pAjusteIngreso As Double
    Private pTexto As String
    Private pIdxForm As Integer
    Private pEditable As Boolean
    Private pPorcentajeEditable As Boolean
    ''' <summary>
    ''' Set by callers and cleared by ClearValue(True); it alone makes SysFormulasModif report a
    ''' change even when every value matches its snapshot.
    ''' </summary>
    Private pDataChanged As Boolean

    Private pEditableP As Boolean
    Private pPorcentajeEditableP As Boolean

    Private pCompile_Expresion As Object
    Private pCompile_Validacion As Object

    Private pObservaciones As String

    ''' <summary>
    ''' Snapshot of the current values; SysFormulasModif compares each of these with its live field.
    ''' </summary>
    Private pSave_Porcentaje As Double
    Private pSave_Monto As Double
    Private pSave_MontoIngreso As Double
    Private pSave_MontoBimoneda As Double
    Private pSave_Ajuste As Double
    Private pSave_AjusteIngreso As Double
    Private pSave_Texto As String

    ''' <summary>
    ''' Starts False for every instance and changes only through the BNuevo property.
    ''' </summary>
    Private pBNuevo As Boolean = False

#End Region

    ''' <summary>
    ''' Rounds by turning the value into text with a pattern of digit placeholders, a leading "0",
    ''' and Dec fixed decimals, then converting the text back to Double. For example, 3.14159 with
    ''' Dec = 2 gives the pattern ending in "0.00", the text "3.14" and the result 3.14. With Dec =
    ''' 0 no decimal part is added, so the result is whole.
    ''' </summary>
    Public Function RoundB(ByVal pValue As Double, Optional ByVal Dec As Integer = 2) As Double
        Dim FormatB As String

        FormatB = StrDup(Len(Int(Math.Round(pValue))), "#") & "0"
        If Dec > 0 Then
            FormatB &= "." & StrDup(Dec, "0")
        End If

        ' The value is first rounded to 10 decimals. The string returned by Format is converted
        ' implicitly to the Double result.
        RoundB = Format(Math.Round(pValue, 10), FormatB)
    End Function

    ''' <summary>
    ''' Resets the computed values so the formula can be evaluated again. IsErase decides whether
    ''' the change flag is also cleared.
    ''' </summary>
    Public Sub ClearValue(ByVal IsErase As Boolean)
        Monto = 0
        ' Written through the field rather than the MontoIngreso property, because that setter
        ' would round the 0 and add the AjusteIngreso that is still in place.
        pMontoIngreso = 0
        Ajuste = 0
        AjusteIngreso = 0
        Texto = ""
        ' Porcentaje returns to the definition's default rather than to zero. MontoBimoneda is not
        ' reset here.
        Porcentaje = PorcentajeFormula
        ' With IsErase False, a pending DataChanged survives the reset, so SysFormulasModif can
        ' still report the row as modified.
        If IsErase Then
            DataChanged = False
        End If
    End Sub

#Region " Implementacion Indicaciones Stock "
    ''' <summary>
    ''' True when any current value differs from its Save_ snapshot, or when DataChanged is set.
    ''' Assigning to the property has no effect.
    ''' </summary>
    Property SysFormulasModif() As Boolean
        Get
            ' Or evaluates every comparison. In VB string comparison, a Nothing snapshot text
            ' equals an empty pTexto, so a never-saved empty text does not count as a change.
            SysFormulasModif = (pSave_Monto <> pMonto) Or (pSave_MontoIngreso <> pMontoIngreso) Or (pSave_Porcentaje <> pPorcentaje) Or (pSave_Texto <> pTexto) Or (pSave_Ajuste <> pAjuste) Or (pSave_AjusteIngreso <> pAjusteIngreso) Or (pSave_MontoBimoneda <> pMontoBimoneda) Or pDataChanged
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property
#End Region

#Region "brimeMex.ITipoDocumentoFormula"
    Public Property Correlativo() As Long Implements brimeMex.brimeMex.ITipoDocumentoFormula.Correlativo
        Get
            Return pCorrelativo
        End Get
        Set(ByVal value As Long)
            pCorrelativo = value
        End Set
    End Property
    Public Property Nombre() As String Implements brimeMex.brimeMex.ITipoDocumentoFormula.Nombre
        Get
            Return pNombre
        End Get
        Set(ByVal value As String)
            pNombre = value
        End Set
    End Property
    Public Property Cuenta() As String Implements brimeMex.brimeMex.ITipoDocumentoFormula.Cuenta
        Get
            Return pcuenta
        End Get
        Set(ByVal value As String)
            pcuenta = value
        End Set
    End Property
    ''' <summary>
    ''' Default percentage of the formula; ClearValue copies it back into Porcentaje.
    ''' </summary>
    Public Property PorcentajeFormula() As Double Implements brimeMex.brimeMex.ITipoDocumentoFormula.PorcentajeFormula
        Get
            Return pPorcentajeFormula
        End Get
        Set(ByVal value As Double)
            pPorcentajeFormula = value
        End Set
    End Property
    Public Property Expresion() As String Implements brimeMex.brimeMex.ITipoDocumentoFormula.Expresion
        Get
            Return pExpresion
        End Get
        Set(ByVal value As String)
            pExpresion = value
        End Set
    End Property
    Public Property Titulo() As String Implements brimeMex.brimeMex.ITipoDocumentoFormula.Titulo
        Get
            Return pTitulo
        End Get
        Set(ByVal value As String)
            pTitulo = value
        End Set
    End Property
    Public Property FechaInicio() As Date Implements brimeMex.brimeMex.ITipoDocumentoFormula.FechaInicio
        Get
            Return pFechaInicio
        End Get
        Set(ByVal value As Date)
            pFechaInicio = value
        End Set
    End Property
    Public Property FechaFin() As Date Implements brimeMex.brimeMex.ITipoDocumentoFormula.FechaFin
        Get
            Return pFechaFin
        End Get
        Set(ByVal value As Date)
            pFechaFin = value
        End Set
    End Property
    Public Property Factor() As Long Implements brimeMex.brimeMex.ITipoDocumentoFormula.Factor
        Get
            Return pFactor
        End Get
        Set(ByVal value As Long)
            pFactor = value
        End Set
    End Property
    Public Property Validacion() As String Implements brimeMex.brimeMex.ITipoDocumentoFormula.Validacion
        Get
            Return pValidacion
        End Get
        Set(ByVal value As String)
            pValidacion = value
        End Set
    End Property
    Public Property ValidacionMsg() As String Implements brimeMex.brimeMex.ITipoDocumentoFormula.ValidacionMsg
        Get
            Return pValidacionMsg
        End Get
        Set(ByVal value As String)
            pValidacionMsg = value
        End Set
    End Property
    Public Property Orden() As Long Implements brimeMex.brimeMex.ITipoDocumentoFormula.Orden
        Get
            Return pOrden
        End Get
        Set(ByVal value As Long)
            pOrden = value
        End Set
    End Property
    Public Property Visible() As Long Implements brimeMex.brimeMex.ITipoDocumentoFormula.Visible
        Get
            Return pVisible
        End Get
        Set(ByVal value As Long)
            pVisible = value
        End Set
    End Property
    Public Property Prorrateo() As Long Implements brimeMex.brimeMex.ITipoDocumentoFormula.Prorrateo
        Get
            Return pProrrateo
        End Get
        Set(ByVal value As Long)
            pProrrateo = value
        End Set
    End Property

    Public Property Tipo() As String Implements brimeMex.brimeMex.ITipoDocumentoFormula.Tipo
        Get
            Return pTipo
        End Get
        Set(ByVal value As String)
            pTipo = value
        End Set
    End Property
    Public Property Distrib() As Integer Implements brimeMex.brimeMex.ITipoDocumentoFormula.Distrib
        Get
            Return pDistrib
        End Get
        Set(ByVal value As Integer)
            pDistrib = value
        End Set
    End Property
    Public Property Porcentaje() As Double Implements brimeMex.brimeMex.ITipoDocumentoFormula.Porcentaje
        Get
            Return pPorcentaje
        End Get
        Set(ByVal value As Double)
            pPorcentaje = value
        End Set
    End Property
    Public Property Monto() As Double Implements brimeMex.brimeMex.ITipoDocumentoFormula.Monto
        Get
            Return pMonto
        End Get
        Set(ByVal value As Double)
            pMonto = value
        End Set
    End Property
    ''' <summary>
    ''' The stored value is the input after rounding with the current AjusteIngreso added, so
    ''' reading it and writing it back adds the adjustment a second time.
    ''' </summary>
    Public Property MontoIngreso() As Double Implements brimeMex.brimeMex.ITipoDocumentoFormula.MontoIngreso
        Get
            Return pMontoIngreso
        End Get
        Set(ByVal value As Double)
            ' In base currency the input is rounded to decMB before the adjustment is added; in
            ' another currency it keeps 8 decimals until the final rounding. Example with decMB =
            ' 2, AjusteIngreso = 0.004 and input 10.004: base gives 10.00 + 0.004 = 10.004, which
            ' rounds to 10.00, while the other branch gives 10.008, which rounds to 10.01.
            If Moneda = MonedaBase Then
                pMontoIngreso = RoundB(RoundB(value, decMB) + AjusteIngreso, decMB)
            Else
                pMontoIngreso = RoundB(RoundB(value, 8) + AjusteIngreso, decMB)
            End If
        End Set
    End Property
    Public Property MontoBimoneda() As Double Implements brimeMex.brimeMex.ITipoDocumentoFormula.MontoBimoneda
        Get
            Return pMontoBimoneda
        End Get
        Set(ByVal value As Double)
            pMontoBimoneda = value
        End Set
    End Property
    Public Property Ajuste() As Double Implements brimeMex.brimeMex.ITipoDocumentoFormula.Ajuste
        Get
            Return pAjuste
        End Get
        Set(ByVal value As Double)
            pAjuste = value
        End Set
    End Property
    ''' <summary>
    ''' Added to every value stored through MontoIngreso or Value, so it should be set before those
    ''' setters run.
    ''' </summary>
    Public Property AjusteIngreso() As Double Implements brimeMex.brimeMex.ITipoDocumentoFormula.AjusteIngreso
        Get
            Return pAjusteIngreso
        End Get
        Set(ByVal value As Double)
            pAjusteIngreso = value
        End Set
    End Property
    Public Property Texto() As String Implements brimeMex.brimeMex.ITipoDocumentoFormula.Texto
        Get
            Return pTexto
        End Get
        Set(ByVal value As String)
            pTexto = value
        End Set
    End Property
    Public Property IdxForm() As Integer Implements brimeMex.brimeMex.ITipoDocumentoFormula.IdxForm
        Get
            Return pIdxForm
        End Get
        Set(ByVal value As Integer)
            pIdxForm = value
        End Set
    End Property

    Public Property Editable() As Boolean Implements brimeMex.brimeMex.ITipoDocumentoFormula.Editable
        Get
            Return pEditable
        End Get
        Set(ByVal value As Boolean)
            pEditable = value
        End Set
    End Property
    Public Property PorcentajeEditable() As Boolean Implements brimeMex.brimeMex.ITipoDocumentoFormula.PorcentajeEditable
        Get
            Return pPorcentajeEditable
        End Get
        Set(ByVal value As Boolean)
            pPorcentajeEditable = value
        End Set
    End Property
    Public Property DataChanged() As Boolean Implements brimeMex.brimeMex.ITipoDocumentoFormula.DataChanged
        Get
            Return pDataChanged
        End Get
        Set(ByVal value As Boolean)
            pDataChanged = value
        End Set
    End Property

    Public Property EditableP() As Boolean Implements brimeMex.brimeMex.ITipoDocumentoFormula.EditableP
        Get
            Return pEditableP
        End Get
        Set(ByVal value As Boolean)
            pEditableP = value
        End Set
    End Property
    Public Property PorcentajeEditableP() As Boolean Implements brimeMex.brimeMex.ITipoDocumentoFormula.PorcentajeEditableP
        Get
            Return pPorcentajeEditableP
        End Get
        Set(ByVal value As Boolean)
            pPorcentajeEditableP = value
        End Set
    End Property

    Public Property Compile_Expresion() As Object Implements brimeMex.brimeMex.ITipoDocumentoFormula.Compile_Expresion
        Get
            Return pCompile_Expresion
        End Get
        Set(ByVal value As Object)
            pCompile_Expresion = value
        End Set
    End Property
    Public Property Compile_Validacion() As Object Implements brimeMex.brimeMex.ITipoDocumentoFormula.Compile_Validacion
        Get
            Return pCompile_Validacion
        End Get
        Set(ByVal value As Object)
            pCompile_Validacion = value
        End Set
    End Property


    Public Property Observaciones() As String Implements brimeMex.brimeMex.ITipoDocumentoFormula.Observaciones
        Get
            Return pObservaciones
        End Get
        Set(ByVal value As String)
            pObservaciones = value
        End Set
    End Property

    Public Property BNuevo() As Boolean Implements brimeMex.brimeMex.ITipoDocumentoFormula.BNuevo
        Get
            Return pBNuevo
        End Get
        Set(ByVal value As Boolean)
            pBNuevo = value
        End Set
    End Property

    Public Property Empresa() As String Implements brimeMex.brimeMex.ITipoDocumentoFormula.Empresa
        Get
            Return pEmpresa
        End Get
        Set(ByVal value As String)
            pEmpresa = value
        End Set
    End Property

    Public Property TipoDocto() As String Implements brimeMex.brimeMex.ITipoDocumentoFormula.TipoDocto
        Get
            Return pTipoDocto
        End Get
        Set(ByVal value As String)
            pTipoDocto = value
        End Set
    End Property

    Public Property StrConeccion() As String Implements brimeMex.brimeMex.ITipoDocumentoFormula.StrConeccion
        Get
            Return pStrConeccion
        End Get
        Set(ByVal value As String)
            pStrConeccion = value
        End Set
    End Property

#Region "Value Adicionales"
    ''' <summary>
    ''' Alternate access to pMontoIngreso whose setter repeats the MontoIngreso rounding exactly;
    ''' changes to one should be mirrored in the other.
    ''' </summary>
    Public Property Value() As Double
        Get
            Return pMontoIngreso
        End Get
        Set(ByVal value As Double)

            If Moneda = MonedaBase Then
                pMontoIngreso = RoundB(RoundB(value, decMB) + AjusteIngreso, decMB)
            Else
                pMontoIngreso = RoundB(RoundB(value, 8) + AjusteIngreso, decMB)
            End If

        End Set
    End Property
    ''' <summary>
    ''' String form of MontoIngreso for display and editing. An accepted edit sets the amount and
    ''' triggers a recalculation.
    ''' </summary>
    Public Property TextValue() As String
        Get
            Return Format(MontoIngreso, FormatdecMB)
        End Get
        Set(ByVal value As String)
            ' A fresh ElvavelParamGenerales is created only to reach its Text2Vb parser; the j it
            ' fills receives the parsed number.
            Dim i As New ElvavelParamGenerales
            Dim j As Object

            ' Parses with decMB decimals. Invalid text only shows a warning and leaves
            ' MontoIngreso unchanged.
            If Not i.Text2Vb(value, 5, j, decMB) Then
                MsgBox("Monto inválido", MsgBoxStyle.Exclamation)
            Else
                ' Compares the current amount with the parsed input before the adjustment is
                ' added. When they match, nothing is stored and no recalculation runs.
                If MontoIngreso <> j Then
                    ' Goes through the MontoIngreso setter, so the currency-dependent rounding and
                    ' AjusteIngreso apply.
                    MontoIngreso = j
                    ' Recalculates the whole document so that dependent formulas pick up the new
                    ' amount.
                    Documento.calc.Calculate()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Percentage as text with a trailing "%". The setter accepts the text with or without the
    ''' sign.
    ''' </summary>
    Public Property TextPValue() As String
        Get
            ' A zero percentage is shown as an empty string rather than "0%".
            If Porcentaje = 0 Then
                Return ""
            Else
                Return (Format(Porcentaje, "") & "%")
            End If
        End Get
        Set(ByVal value As String)
            Dim i As New ElvavelParamGenerales
            Dim j As Object

            ' Every "%" is removed before parsing, so "12.5%" and "12.5" parse the same way.
            value = Replace(value, "%", "")
            If Not i.Text2Vb(value, 5, j, 2) Then
                MsgBox("Porcentaje inválido", MsgBoxStyle.Exclamation)
            Else
                ' Values parsed outside −9999 to 9999 are rejected with the same message as
                ' unparseable text.
                If j < -9999 Or j > 9999 Then
                    MsgBox("Porcentaje inválido", MsgBoxStyle.Exclamation)
                Else
                    ' When PorcentajeEditable is False, a valid entry is silently ignored, with no
                    ' message and no recalculation.
                    If Porcentaje <> j And PorcentajeEditable Then
                        Porcentaje = j
                        Documento.calc.Calculate()
                    End If
                End If
            End If
        End Set
    End Property
#End Region

#End Region

#Region "Variables para guardar el estado actual del doc"
    ''' <summary>
    ''' The Save_ properties are written only by callers. SysFormulasModif treats whatever they hold
    ''' as the baseline.
    ''' </summary>
    Public Property Save_Porcentaje() As Double Implements brimeMex.brimeMex.ITipoDocumentoFormula.Save_Porcentaje
        Get
            Return pSave_Porcentaje
        End Get
        Set(ByVal value As Double)
            pSave_Porcentaje = value
        End Set
    End Property
    Public Property Save_Monto() As Double Implements brimeMex.brimeMex.ITipoDocumentoFormula.Save_Monto
        Get
            Return pSave_Monto
        End Get
        Set(ByVal value As Double)
            pSave_Monto = value
        End Set
    End Property
    Public Property Save_MontoIngreso() As Double Implements brimeMex.brimeMex.ITipoDocumentoFormula.Save_MontoIngreso
        Get
            Return pSave_MontoIngreso
        End Get
        Set(ByVal value As Double)
            pSave_MontoIngreso = value
        End Set
    End Property
    Public Property Save_MontoBimoneda() As Double Implements brimeMex.brimeMex.ITipoDocumentoFormula.Save_MontoBimoneda
        Get
            Return pSave_MontoBimoneda
        End Get
        Set(ByVal value As Double)
            pSave_MontoBimoneda = value
        End Set
    End Property
    Public Property Save_Ajuste() As Double Implements brimeMex.brimeMex.ITipoDocumentoFormula.Save_Ajuste
        Get
            Return pSave_Ajuste
        End Get
        Set(ByVal value As Double)
            pSave_Ajuste = value
        End Set
    End Property
    Public Property Save_AjusteIngreso() As Double Implements brimeMex.brimeMex.ITipoDocumentoFormula.Save_AjusteIngreso
        Get
            Return pSave_AjusteIngreso
        End Get
        Set(ByVal value As Double)
            pSave_AjusteIngreso = value
        End Set
    End Property
    ''' <summary>
    ''' Baseline for Texto; see the Nothing versus empty-string note in SysFormulasModif.
    ''' </summary>
    Public Property Save_Texto() As String Implements brimeMex.brimeMex.ITipoDocumentoFormula.Save_Texto
        Get
            Return pSave_Texto
        End Get
        Set(ByVal value As String)
            pSave_Texto = value
        End Set
    End Property
#End Region

End Class
End Namespace
