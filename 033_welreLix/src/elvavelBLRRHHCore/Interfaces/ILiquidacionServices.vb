' Contract for a service with initialization from optional configuration text, a settable and
' readable selection list, detail lookup, removal by list or criterion, and processing.
Option Strict On
Option Explicit On 
Namespace elvavelBLRRHHCore.Interfaces
	Public Interface ILiquidacionServices
		Function Init(Optional ByVal sXmlConfig As String = "") As Boolean
		Function SetCollectionFuncionarioFichaSel(ByVal oColl As System.Collections.IList) As Boolean
        ReadOnly Property GetCurCollectionFuncionarioFichaSel() As System.Collections.IList

		Function GetDetallesLiquidaciones(ByRef oColl As System.Collections.IList, ByVal sCriterio As String) As Boolean
		Function RemoveLiquidaciones(ByVal oColl As System.Collections.IList) As Boolean
		''' <summary>
		''' Overload selects what to remove by criterion text rather than by a supplied list.
		''' </summary>
		Function RemoveLiquidaciones(ByVal sCriterio As String) As Boolean
		Function Procesar() As Boolean


	End Interface

End Namespace
