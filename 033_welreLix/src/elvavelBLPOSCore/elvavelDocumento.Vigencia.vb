' Manages a document's validity state (open, closed by the user or by the system, or annulled) and
' the edit and code checks that depend on it. Document_SetVigencia checks permissions and asks the
' user to confirm. It then hands off to Calcula_Vigencia, which derives both the Vigencia code and
' VigenciaLevel from the document type and its line balances, and finally refreshes lock info.
' Enabled decides per column whether a field may change, given lock level, state and privileges,
' and Validate_TabCod checks a code against a parameter table or the register's seller list.
' Option Compare Text makes every string comparison here case-insensitive.
Option Compare Text

Imports brimeMex.brimeMex
Imports System.Data.SqlClient


Imports welreLix.elvavelGeneral.ElvavelConversiones
Imports welreLix.zennoTec.Serialiser
Imports welreLix.zennoTec.elvavelSqlDataAccess
Imports welreLix.elvavelBLComercialCore.elvavelComercialCore
Imports welreLix.elvavelGeneral.elvavelGtkComercial
Imports welreLix.zennoTec
Imports welreLix.elvavelBLComercialCore


Namespace elvavelBLPOSCore


    Partial Public Class elvavelDocumento : Implements brimeMex.brimeMex.Idocumento, brimeMex.brimeMex.IVigencia


        ''' <summary>
        ''' Returns True only when the recomputed Vigencia matches the requested target. Refusals,
        ''' failed checks and declined prompts exit early with False and skip Set_LockInfo.
        ''' </summary>
        Public Function Document_SetVigencia(NewVigencia As String, Optional Prompt As Boolean = True) As Boolean
            ' Asking to open an annulled document is turned into reversing the annulment, so "S"
            ' never reopens an "A" document directly.
            If NewVigencia = "S" And Vigencia = "A" Then NewVigencia = "-A"
            Document_SetVigencia = False
            Select Case NewVigencia
                Case "S"
                    ' Only a user close can be undone here. A system close (no pending balance)
                    ' cannot be reopened through this path.
                    If Me.VigenciaLevel <> elvavelDocumento.VigenciaLevel_Case.VigenciaLevel_CloseUser Then
                        MsgBox("Sólo se pueden abrir documentos cerrados por el usuario", MsgBoxStyle.Exclamation)
                        Exit Function
                    End If
                    If Me.SysAllowOpenClose = False Then
                        Exit Function
                    End If
                    If Prompt Then
                        If MsgBox("¿ Seguro de abrir el documento ?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
                            Exit Function
                        End If
                    End If
                    ' Opening passes IsClosed False. If no line still has a pending balance and
                    ' the document is not new, Calcula_Vigencia yields CloseSystem and "N", so the
                    ' result is False.
                    Calcula_Vigencia(Vigencia = "A", False, Vigencia, Me.VigenciaLevel)
                    Document_SetVigencia = (Vigencia = "S")

                Case "N"
                    If Me.VigenciaLevel <> elvavelDocumento.VigenciaLevel_Case.VigenciaLevel_OpenNoRef And Me.VigenciaLevel <> elvavelDocumento.VigenciaLevel_Case.VigenciaLevel_OpenRef Then
                        MsgBox("Sólo se pueden cerrar documentos vigentes", MsgBoxStyle.Exclamation)
                        Exit Function
                    End If
                    If Me.SysAllowOpenClose = False Then
                        Exit Function
                    End If
                    If Prompt Then
                        If MsgBox("¿ Seguro de cerrar el documento ?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
                            Exit Function
                        End If
                    End If
                    ' Closing passes IsClosed True, which yields CloseUser only when some line
                    ' still has a balance. Otherwise the outcome is CloseSystem, or OpenNoRef for
                    ' a new document.
                    Calcula_Vigencia(Vigencia = "A", True, Vigencia, Me.VigenciaLevel)
                    Document_SetVigencia = (Vigencia = "N")

                Case "A"
                    ' Annulling is refused when the document is already annulled or the user lacks
                    ' the annul privilege.
                    If Vigencia = "A" Or Not SysAllowAnula Then
                        MsgBox("No puede anular este documento", MsgBoxStyle.Exclamation)
                        Exit Function
                    End If

                    If Prompt Then
                        ' Stock checks and confirmation only run when Prompt is True. A call with
                        ' Prompt False annuls without either and without the centralization check.
                        If centraliza <> "S" Then
                            AnulaDocto = True
                            EliminaDocto = True
                            SwElimina = True
                            ' The three delete/annul flags are raised only for the duration of
                            ' Check_StocksIng on inventory-affecting, approved documents. They are
                            ' cleared on both the failure and success paths.
                            If ((CurTipoDocto.FactorInventario > 0) Or (CurTipoDocto.FactorInvProyectado > 0)) And Aprobacion = "S" And Vigencia <> "A" Then
                                ValidaFin = True
                                If Check_StocksIng(Me, True, True) = False Then
                                    SwElimina = False
                                    EliminaDocto = False
                                    AnulaDocto = False

                                    Exit Function
                                End If
                            End If
                            SwElimina = False
                            EliminaDocto = False
                            AnulaDocto = False
                            ' When swMensajeElStockN is set, the confirmation question is skipped
                            ' and the annulment proceeds.
                            If swMensajeElStockN = False Then
                                If MsgBox("¿ Seguro de anular el documento " & IIf(centraliza = "S", "perdiendo la centralización contable ", "") & "?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, NombreAPP) <> MsgBoxResult.Yes Then
                                    Exit Function
                                End If
                            End If
                        End If
                        ' A document centralized in accounting cannot be annulled while prompting;
                        ' its voucher must first be decentralized.
                        If centraliza = "S" Then
                            MsgBox("No puede anular el documento, posee comprobante en contabilidad " & vbCrLf & "Para poder anular debe descentralizar el comprobante asociado")
                            Exit Function
                        End If
                    End If
                    ' IsAnulado True always maps to VigenciaLevel_Null and Vigencia "A", whatever
                    ' the lines hold.
                    Calcula_Vigencia(True, False, Vigencia, Me.VigenciaLevel)
                    Document_SetVigencia = (Vigencia = "A")

                Case "-A"
                    If Vigencia <> "A" Or Not SysAllowAnula Then
                        MsgBox("No puede reversar anulación de este documento", MsgBoxStyle.Exclamation)
                        Exit Function
                    End If

                    If Prompt Then
                        If MsgBox("¿ Seguro de reversar anulación del documento " & IIf(centraliza = "S", "perdiendo la centralización contable ", "") & "?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
                            Exit Function
                        End If
                    End If

                    ' Reversing an annulment drops the accounting centralization flag, as the
                    ' prompt warns.
                    If centraliza = "S" Then
                        centraliza = "N"
                    End If
                    ' The state after reversal is recomputed from balances as a non-closed
                    ' document, so it may come back open or system-closed.
                    Calcula_Vigencia(False, False, Vigencia, Me.VigenciaLevel)
                    Document_SetVigencia = (Vigencia <> "A")
            End Select

            ' Runs after any recognized or unrecognized NewVigencia that reaches this point, so
            ' the lock info reflects the new level.
            Set_LockInfo()
        End Function

        ''' <summary>
        ''' Writes the derived level and its code through the ByRef arguments. Callers pass the
        ''' document's own Vigencia and VigenciaLevel so both are updated together.
        ''' </summary>
        Private Sub Calcula_Vigencia(IsAnulado As Boolean, IsClosed As Boolean, ByRef pVigencia As String, ByRef pLevel As elvavelDocumento.VigenciaLevel_Case)
            If IsAnulado Then
                pLevel = VigenciaLevel_Case.VigenciaLevel_Null
            ElseIf CurTipoDocto.PostDoc = False Then
                pLevel = elvavelDocumento.VigenciaLevel_Case.VigenciaLevel_None
            Else
                Dim IsCantSaldo As Boolean
                Dim IsRef As Boolean
                Dim L As elvavelDocumentoD

                ' Lines flagged SysProductosNull are ignored. Simple-detail types compare amounts
                ' (Subtotal vs MontoAsignado), others compare quantities. Example: lines with
                ' Cantidad 10/Asignada 10 and 5/3 give IsCantSaldo True, and if the second line
                ' HavePost, IsRef True and level OpenRef.
                For Each L In Productos
                    With L
                        If .SysProductosNull = False Then
                            If CurTipoDocto.DetalleSimple = False Then
                                If .Cantidad > .CantidadAsignada Then IsCantSaldo = True
                            Else
                                If .Subtotal > .MontoAsignado Then IsCantSaldo = True
                            End If
                            If .HavePost Then IsRef = True
                        End If
                    End With
                Next
                ' IsClosed only matters while something is still pending. A fully assigned
                ' document is closed by the system unless it is new.
                If IsCantSaldo Then
                    If IsClosed Then
                        pLevel = elvavelDocumento.VigenciaLevel_Case.VigenciaLevel_CloseUser
                    ElseIf IsRef = False Then
                        pLevel = elvavelDocumento.VigenciaLevel_Case.VigenciaLevel_OpenNoRef
                    Else
                        pLevel = elvavelDocumento.VigenciaLevel_Case.VigenciaLevel_OpenRef
                    End If
                ElseIf BNuevo Then
                    pLevel = elvavelDocumento.VigenciaLevel_Case.VigenciaLevel_OpenNoRef
                Else
                    pLevel = elvavelDocumento.VigenciaLevel_Case.VigenciaLevel_CloseSystem
                End If
            End If

            ' Maps level to code: Null gives "A", both closed levels give "N", and None, OpenNoRef
            ' and OpenRef give "S".
            Select Case pLevel
                Case elvavelDocumento.VigenciaLevel_Case.VigenciaLevel_Null
                    pVigencia = "A"
                Case elvavelDocumento.VigenciaLevel_Case.VigenciaLevel_CloseUser, elvavelDocumento.VigenciaLevel_Case.VigenciaLevel_CloseSystem
                    pVigencia = "N"
                Case elvavelDocumento.VigenciaLevel_Case.VigenciaLevel_None, elvavelDocumento.VigenciaLevel_Case.VigenciaLevel_OpenNoRef, elvavelDocumento.VigenciaLevel_Case.VigenciaLevel_OpenRef
                    pVigencia = "S"
            End Select
        End Sub



        ''' <summary>
        ''' Wraps pswValidaDocto to satisfy the Idocumento interface.
        ''' </summary>
        Public Property swValidaDocto As Boolean Implements brimeMex.brimeMex.Idocumento.swValidaDocto
            Get
                Return pswValidaDocto
            End Get
            Set(value As Boolean)
                pswValidaDocto = value
            End Set
        End Property

        ''' <summary>
        ''' Returns True when Column may be edited. Otherwise Msgerr explains why and the result is
        ''' False; Msgerr is cleared first so a stale message never leaks.
        ''' </summary>
        Public Function Enabled(Column As String, PermisoME As Boolean, Optional IdxAux As Integer = 0, Optional ByRef Msgerr As String = "") As Boolean
            Dim EditME As Boolean
            Msgerr = ""
            ' EditME lets users holding PermisoME change a fixed set of classification columns on
            ' an open, uncentralized document at lock level 2. Case-insensitive comparison makes
            ' "Analisis" and "analisis" equivalent.
            EditME = (PermisoME And Me.Lock_Level = 2 And Vigencia = "S" And Me.centraliza <> "S" And (Column = "Analisis" Or Column = "analisis1" Or Column = "analisis2" Or Column = "analisis3" Or Column = "analisis4" Or Column = "analisis5" Or Column = "analisis6" Or Column = "analisis7" Or Column = "analisis8" Or Column = "analisis9" Or Column = "analisis10" Or Column = "analisis11" Or Column = "analisis12" Or Column = "analisis13" Or Column = "analisis14" Or Column = "analisis15" Or Column = "analisis16" Or Column = "analisis17" Or Column = "analisis18" Or Column = "analisis19" Or Column = "analisis20" Or Column = "analisis21" Or Column = "analisis22" Or Column = "analisis23" Or Column = "analisis24" Or Column = "analisis25" Or Column = "analisis26" Or Column = "analisis27" Or Column = "analisis28" Or Column = "analisis29" Or Column = "analisis30" Or Column = "analisis31" Or Column = "analisis32" Or Column = "analisis33" Or Column = "analisis34" Or Column = "analisis35" Or Column = "analisis36" Or Column = "analisis37" Or Column = "analisis38" Or Column = "analisis39" Or Column = "analisis40" Or Column = "analisis41" Or Column = "analisis42" Or Column = "analisis43" Or Column = "analisis44" Or Column = "analisis45" Or Column = "analisis46" Or Column = "analisis47" Or Column = "analisis48" Or Column = "analisis49" Or Column = "analisis50" Or Column = "analisis51" Or Column = "analisis52" Or Column = "analisis53" Or Column = "analisis54" Or Column = "analisis55" Or Column = "analisis56" Or Column = "analisis57" Or Column = "analisis58" Or Column = "analisis59" Or Column = "analisis60" Or Column = "Bodega" Or Column = "CentroCosto" Or Column = "Comentario" Or Column = "Local" Or Column = "Vendedor" Or Column = "Zona" Or Column = "CondPago"))

            ' And binds tighter than Or, so level 2 blocks every column except Comentario, and any
            ' level above 2 blocks all. EditME requires exactly level 2, so it never lifts a
            ' level-3 lock. Example: level 2, "Bodega", permission, "S", not centralized passes.
            If (Me.Lock_Level > 1 And Column <> "Comentario" Or Me.Lock_Level > 2) And Not EditME Then
                Msgerr = Me.Lock_Info
                Return False
            End If

            ' Per-column rules run after the lock check. Columns not listed are allowed once past
            ' the lock.
            Select Case Column
                Case "IdCtaCte"
                    If Me.Count_Post > 0 Then
                        Msgerr = "No se puede modificar " & TipoCtaCte & " porque tiene documentos posteriores"
                    ElseIf Me.Count_Pre > 0 Then
                        Msgerr = "No se puede modificar " & TipoCtaCte & " porque tiene documentos previos"
                    End If
                Case "RefNumero"
                    If RefTipoDocto = "" Then
                        Msgerr = "Falta ingresar tipo de documento de referencia"
                    End If
                Case "Moneda"
                    If Me.Count_Post > 0 Then
                        Msgerr = "No se puede modificar moneda porque tiene documentos posteriores"
                    End If

                Case "paridad"
                    If Moneda = ParamG.MonedaBase Then
                        Msgerr = "Paridad no se aplica a moneda base"
                    ElseIf Me.Count_Post > 0 Then
                        Msgerr = "No se puede modificar paridad porque tiene documentos posteriores"
                    End If

                Case "ListaPrecio"
                    If Me.Count_Post > 0 Then
                        Msgerr = "No se puede modificar Lista de Precios porque tiene documentos posteriores"
                    ElseIf Me.SysModifPrecio = False Then
                        Msgerr = "Usuario sin privilegios para modificar lista de precios"
                    End If

                Case "CondPago"
                    If Me.CurTipoDocto.Tipopago = "N" Then
                        Msgerr = "Este documento no acepta condiciones de pago"
                    ElseIf Me.SysModifCPago = False And Me.FCtacte.condpago <> "" Then
                        Msgerr = "Usuario sin privilegios para modificar condiciones de pago"
                    End If

                Case "Vendedor"
                    If Len(Me.caja) > 0 Then
                        If Me.CurCajaPOS.UtilizaVendedor = False Then
                            Msgerr = "Usuario no puede modificar el vendedor"
                        End If
                    End If

                Case "Donacion"
                    If Len(Me.caja) > 0 Then
                        If Me.CurCajaPOS.Donacion = False Then
                            Msgerr = "Caja no especifica donación"
                        End If
                    End If

            End Select
            ' Any rule that set a message makes the result False.
            Return Msgerr = ""
        End Function

        Public Function CalculaTotales() As Double       'tracker 2775 y 2858
            Dim Diff As Double = 0
            'valida pago automático (boleta) e igualdad o nó del pago con el total documento
            Dim PagoDoc As Double
            Dim TotCalculado As Double
            PagoDoc = PagoDocto
            ' The payment difference includes the donation. Example: PagoDocto 1000, total 950,
            ' Donacion 20 gives 30 after rounding to the currency decimals.
            TotCalculado = (calc.total + Donacion)
            Diff = Math.Round(PagoDoc - TotCalculado, ParamG.DecimalesMoneda)
            'Si pago documento es menor que el total, no se permite igualdad
            If PagoDocto < calc.total Then Return 0

            ' Format produces a string that is implicitly converted back to Double on return.
            Return Format(Diff, ParamG.FormatDecMoneda)
        End Function

        ''' <summary>
        ''' Returns True when Value is acceptable for the llave table. When not Enabled, Value is
        ''' cleared through ByRef and accepted. Falling out via Exit Function returns the default
        ''' False.
        ''' </summary>
        Private Function Validate_TabCod(ByRef Value As String, Enabled As Boolean, llave As String, Optional ByVal col As Long = 0, Optional ByVal ShowMsg As Boolean = False, Optional Atribute As Boolean = False) As Boolean

            Dim L As Long
            Dim q As Integer
            Dim ValVendedoresCaja As New Collection
            Dim SwL As Boolean
            Dim msgokatri As String
            SwL = False
            ' CurCajaPOS is read unconditionally, so it must be set. SwL is True only when the
            ' register has a non-empty seller list.
            If IsNothing(Me.CurCajaPOS.VendedoresCaja) = True Then
                SwL = False
            Else
                If Me.CurCajaPOS.VendedoresCaja.Count() = 0 Then
                    SwL = False
                Else
                    SwL = True
                End If
            End If
            If Enabled Then
                ' An empty value is rejected whenever the field is enabled, with a message only if
                ' ShowMsg.
                If Value = "" Then
                    If ShowMsg Then
                        MsgBox("Debe ingresar " & ParamG.Tabcod(llave).titulo, MsgBoxStyle.Exclamation)
                    End If
                    Exit Function
                End If

                If ParamG.Tabcod(llave).Check Then
                    With ParamG.Tabcod(llave)
                        ' Sellers are checked against the register's list when it has one; every
                        ' other key, or a seller with no register list, is checked against the
                        ' table's Valores.
                        If (llave = "vendedor" And SwL = False) Or llave <> "vendedor" Then
                            q = .Valores.count
                            For L = 1 To .Valores.count
                                ' With Atribute, a matching code whose attribute is "NO" in any
                                ' case does not stop the search. Example: codes A, B, C with B
                                ' marked "no" reject "B", leaving L at 4.
                                If Value = .Valores(L).codigo Then
                                    If Atribute Then
                                        If UCase(.Atributes(L)) <> "NO" Then
                                            Exit For
                                        End If

                                    Else
                                        Exit For
                                    End If
                                End If
                            Next L
                        Else
                            If SwL = True Then
                                q = Me.CurCajaPOS.VendedoresCaja.Count()
                                For L = 1 To Me.CurCajaPOS.VendedoresCaja.Count()
                                    If Value = Me.CurCajaPOS.VendedoresCaja(L).vendedor Then
                                        Exit For
                                    End If
                                Next
                            End If

                        End If

                        ' After a For loop runs to completion, L is one past the count, so L > q
                        ' means no match. An empty table gives q 0 and L 1, also rejected.
                        If L > q Then
                            If ShowMsg Then
                                If Atribute Then
                                    msgokatri = vbNewLine & "El valor asociado al cliente no existe o no esta vigente."
                                Else
                                    msgokatri = ""
                                End If
                                'solución tracker 3058 y 3059
                                If llave = "vendedor" Then

                                    ' Only seller failures show a message, worded by whether the
                                    ' register restricts sellers.
                                    If SwL = False Then
                                        MsgBox("Vendedor " & Value & " asociado al cliente no existe o no está vigente", MsgBoxStyle.Critical, NombreAPP)
                                    Else
                                        MsgBox("Vendedor " & Value & " asociado al cliente no está configurado en la caja", MsgBoxStyle.Critical, NombreAPP)
                                    End If
                                End If

                            End If
                            Exit Function
                        End If
                    End With
                End If
            Else
                Value = ""
            End If

            ' Reached when the value is found, when the table does not require checking, or when
            ' the field is disabled.
            Return True
        End Function

    End Class

End Namespace
