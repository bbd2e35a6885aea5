Option Strict Off
Option Explicit On
Imports System.Data.SqlClient

Partial Public Class brimeMex
    ''' <summary>
    ''' One formula row of a document type, keyed by Empresa, TipoDocto and Correlativo as the key
    ''' comments mark.
    ''' </summary>
    Public Interface ITipoDocumentoFormula
        Property BNuevo As Boolean

        ''' <summary>
        '''     Cadena de conexion a las tablas DTIPODO_DFORMULA
        ''' </summary>
        Property StrConeccion As String

        '//llaves
        ''' <summary>
        '''     Codigo de la empresa tabla DTIPODO_DFORMULA
        ''' </summary>
        Property Empresa As String

        ''' <summary>
        '''     Tipo de Documento
        ''' </summary>
        Property TipoDocto As String

        ''' <summary>
        '''     Indica el correlativo de la formula según el Tipo Documento (Clase y Sistema)
        ''' </summary>
        Property Correlativo As Long

        ''' <summary>
        '''     indica el Nombre de la formula
        ''' </summary>
        Property Nombre As String

        ''' <summary>
        '''     indica el Porcentaje de la formula. (Indica el codigo de la formula)
        ''' </summary>
        Property PorcentajeFormula As Double

        '// atributos de dtipodo_dformula
        ''' <summary>
        '''     Expresión de la formula
        ''' </summary>
        Property Expresion As String

        ''' <summary>
        '''     Título de la formula
        ''' </summary>
        Property Titulo As String

        ''' <summary>
        '''     Fecha de inicio vigencia de la formula
        ''' </summary>
        Property FechaInicio As Date

        ''' <summary>
        '''     Fecha de termino vigencia de la formula
        ''' </summary>
        Property FechaFin As Date

        ''' <summary>
        '''     Si se trata de una formula de Integración del Cpte Contable al definir que el valor e obtiene de una Cuenta
        '''     Contable
        ''' </summary>
        Property Cuenta As String

        ''' <summary>
        '''     Factor de la formula
        ''' </summary>
        Property Factor As Long

        ''' <summary>
        '''     Validación de formula
        ''' </summary>
        Property Validacion As String

        ''' <summary>
        '''     Mensage de la validación
        ''' </summary>
        Property ValidacionMsg As String

        ''' <summary>
        '''     Orden de presentación de la formula. Datawindow Prorrateo Conceptos
        ''' </summary>
        Property Orden As Long

        ''' <summary>
        '''     Marca de visualización. Datawindow Prorrateo Conceptos
        ''' </summary>
        Property Visible As Long

        ''' <summary>
        '''     Marca de la formula. Datawindow Prorrateo Conceptos
        ''' </summary>
        Property Prorrateo As Long

        '// extendida tipo
        ''' <summary>
        '''     tipo de formula
        ''' </summary>
        Property Tipo As String

        ' DESARROLLO 2427 2012-07-11 Separa formula de distribución
        Property Distrib As Integer

        ''' <summary>
        '''     porcentaje de la formula
        ''' </summary>
        Property Porcentaje As Double

        ''' <summary>
        '''     monto de la formula
        ''' </summary>
        Property Monto As Double

        ''' <summary>
        '''     monto en moneda original
        ''' </summary>
        Property MontoIngreso As Double

        ''' <summary>
        '''     monto en moneda bimoneda
        ''' </summary>
        Property MontoBimoneda As Double

        ''' <summary>
        '''     variable extendida de ajuste
        ''' </summary>
        Property Ajuste As Double

        ''' <summary>
        '''     ajuste en modena original
        ''' </summary>
        Property AjusteIngreso As Double

        ''' <summary>
        '''     Texto para la impresion
        ''' </summary>
        Property Texto As String

        '//variable extendida de control de index de formulas
        Property IdxForm As Integer

        ''' <summary>
        '''     DESARROLLO Peticion 6124 'GAP- 00024-NormalizarValorizacion - Liberacion 16 2014-06-19
        '''     MONTO EDITABLE
        ''' </summary>
        Property Editable As Boolean

        ''' <summary>
        '''     DESARROLLO Peticion 6124 'GAP- 00024-NormalizarValorizacion - Liberacion 16 2014-06-19
        '''     PORCENTAJE EDITABLE
        ''' </summary>
        Property PorcentajeEditable As Boolean

        ''' <summary>
        ''' DataChanged is a plain flag; the Save_ members below hold the earlier values to compare
        ''' against.
        ''' </summary>
        Property DataChanged As Boolean

        ''' <summary>
        ''' EditableP and PorcentajeEditableP are flags separate from Editable and
        ''' PorcentajeEditable.
        ''' </summary>
        Property EditableP As Boolean

        Property PorcentajeEditableP As Boolean
        ''' <summary>
        ''' The compiled forms are Object and bind late. They are independent of Expresion and
        ''' Validacion, so changing the text does not refresh them.
        ''' </summary>
        Property Compile_Expresion As Object
        Property Compile_Validacion As Object

        '//observaciones
        Property Observaciones As String

        ''variables necesarias para validar en script de edit factor y el modify porcdr1
        Property Save_Porcentaje As Double
        ''' <summary>
        ''' Snapshot of Porcentaje, Monto, MontoIngreso, MontoBimoneda, Ajuste and Texto for the
        ''' edit checks named on Save_Porcentaje.
        ''' </summary>
        Property Save_Monto As Double
        Property Save_MontoIngreso As Double
        Property Save_MontoBimoneda As Double
        Property Save_Ajuste As Double
        Property Save_AjusteIngreso As Double
        Property Save_Texto As String

    End Interface
End Class
