Option Explicit On
Imports System.Data.SqlClient


Namespace solreNex

    Partial Public Class UIAdapter
        ''' <summary>
        ''' Values count from 0 in declaration order, so an unset variable of this type equals
        ''' trUndef.
        ''' </summary>
        Enum enTypeRequest
            trUndef
            trDefault
            'Para procesar un pedido, S= ParamSELECCION = P_TAipoCab (Scheduled, Urgents)
            ' I= ParamPedidos = P_TAipoCab  (Real, CaseReal, CaseDummy)
            trSelectionView 'Debe repetir el resultado con los mismos criterios del PEDIDO (Selección)
            trTotalView
        End Enum

    End Class
End Namespace
