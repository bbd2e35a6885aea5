''' <summary>
''' Holds a company's code and its company name (razón social), which Load reads from the gen_TabCod
''' configuration row with Tipo 'CONFIG.EMPRESA' and Codigo 'RAZON'. SetContext must run before
''' Load, because Load queries through the data-access object that SetContext takes from the
''' flGenSP.
''' </summary>
Public Class Empresa
    Private pCodigo As String = ""
    Private pRazon As String = ""
    Private _oDAL As welreLix.elvavelDAL.DataAccess
    Public Sub New()
    End Sub
    Property Codigo As String
        Get
            Return (pCodigo)
        End Get
        Set(ByVal value As String)
            pCodigo = value
        End Set
    End Property
    Property RazonSocial As String
        Get
            Return (pRazon)
        End Get
        Set(ByVal value As String)
            pRazon = value
        End Set
    End Property
    Function [Load](Optional ByVal sCodigo As String = "") As Boolean

        Dim Result As Boolean = True
        Dim oRs As IDataReader
        Dim sSql As String = "Select Texto as Razon from " & IIf(flGenSP.UsrEsquema.Length > 0, flGenSP.UsrEsquema & ".", "") & "gen_TabCod " & _
            "Where Empresa= '$EMPRESA$' and Tipo = 'CONFIG.EMPRESA' And Codigo = 'RAZON'"

        ' An empty argument reuses the code already stored, and either way the code used becomes
        ' the stored one.
        If sCodigo.Length = 0 Then sCodigo = Me.pCodigo
        pCodigo = sCodigo
        ' Single quotes are doubled so the code stays inside the SQL string literal.
        sSql = sSql.Replace("$EMPRESA$", Replace(pCodigo, "'", "''"))
        oRs = _oDAL.ExecDataReader(sSql, CommandType.Text)
        ' When no row exists, the name keeps its previous value and Load still returns True, since
        ' Result is never set to False.
        If Not (oRs Is Nothing) Then
            If oRs.Read Then
                Me.pRazon = oRs("Razon")
            End If
            oRs.Close()
        End If
        Return (Result)
    End Function

    Sub SetContext(ByVal oGenSp As flGenSP)
        Me._oDAL = oGenSp.GetDal
    End Sub
End Class
