Option Compare Text
Option Strict Off
Option Explicit On

Namespace elvavelBLPOSCore
Partial Public Class elvavelDocumento
	Implements brimeMex.brimeMex.Idocumento
	Implements brimeMex.brimeMex.IVigencia
	
	Private mStaticValue As Long
	
	Public Function ValidaSupervisor(ByVal Usr As String, ByVal Pass As String, ByVal nomserg As String, ByVal permisousuario As String, ByRef PorcentajeDSL As Double) As Boolean
		
		Dim DA As New zennoTec.elvavelPOSDA_Documentos
		
		' The data layer is handed this document; PorcentajeDSL is ByRef, so the called method can
		' return the supervisor's discount percentage through it.
		DA.Documento = Me
		ValidaSupervisor = DA.ValidaSupervisor(Usr, Pass, nomserg, permisousuario, PorcentajeDSL)
		
	End Function
	
	''' <summary>
	''' Issued or voided documents are refused with a message and False; otherwise centralization is
	''' dropped and, where the type needs approval and SysAprobacion is off, an approved or rejected
	''' document goes back to pending "P".
	''' </summary>
	Public Function Document_Unlock(Optional ByVal Prompt As Boolean = False) As Boolean

		If Emitido Then
			MsgBox("Documento ya emitido, no se puede desbloquear", vbExclamation, Nothing)
			GoTo Salir
		ElseIf Vigencia = "A" Then
			MsgBox("Documento anulado, no se puede desbloquear", vbExclamation, Nothing)
			GoTo Salir
		End If
		' Both confirmations come before any change, so answering No to either leaves the document
		' as it was and returns False.
		If Prompt Then
			If centraliza = "S" Then If MsgBox("¿ Seguro de anular centralización contable del documento ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then GoTo Salir
			If (Aprobacion = "S" Or Aprobacion = "N") And Not SysAprobacion And CurTipoDocto.Aprobacion Then If MsgBox("¿ Seguro de volver el documento a estado de aprobación pendiente ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then GoTo Salir
		End If

		If centraliza = "S" Then centraliza = "N"
		If (Aprobacion = "S" Or Aprobacion = "N") And Not SysAprobacion And CurTipoDocto.Aprobacion Then Aprobacion = "P"
		' Lock_Level and Lock_Info are recomputed so they match the new centralization and
		' approval values.
		Set_LockInfo()
		Document_Unlock = True

Salir: 
	End Function
	
	''' <summary>
	''' Only S, N or P is accepted, and a new code is stored, in upper case, only while
	''' SysAprobacion is set; an equal code returns False with no message, and Option Compare Text
	''' makes "s" equal "S".
	''' </summary>
	Public Function Document_SetAprobacion(ByVal NewAprobacion As Object) As Boolean
		
		' The empty check is needed because InStr returns 1 for an empty search string.
		If NewAprobacion = "" Or InStr("SNP", NewAprobacion) = 0 Then
			MsgBox("Código de aprobación inválido", MsgBoxStyle.Exclamation, Nothing)
			GoTo Salir
		ElseIf (NewAprobacion <> Aprobacion) And SysAprobacion Then 
			' Document types without approval always store "S".
			If Not CurTipoDocto.Aprobacion Then
				NewAprobacion = "S"
			End If
			Aprobacion = UCase(NewAprobacion)
			Set_LockInfo()
			Document_SetAprobacion = True
		End If
		
Salir: 
	End Function
	
	''' <summary>
	''' For a fiscal current type, returns the fiscal document types of the register's Boleta
	''' collection as a quoted, comma-separated list; for a non-fiscal type, or on any error, it
	''' returns Nothing.
	''' </summary>
	Function CurDoctoIF() As String
		On Error GoTo Salir
		
		If CurTipoDocto.IsFiscal Then
			Dim Tipos As String = "'"
			Dim q As Integer
			For q = 1 To CurCajaPOS.Boleta.Count
				If CurCajaPOS.Boleta(q).isfiscal = "S" Then
					Tipos = Tipos & CurCajaPOS.Boleta(q).tipodocto & "', '"
				End If
			Next
			If Len(Tipos) > 0 Then
				' Removes the trailing ", '". For example, fiscal types 33 and 39 give "'33',
				' '39'".
				Tipos = Left(Tipos, Len(Tipos) - 3)
			End If
			CurDoctoIF = Tipos
		End If
		
Salir: 
	End Function
	
	Public Property UsuarioAutDescuento() As String Implements brimeMex.brimeMex.Idocumento.UsuarioAutDescuento
		Get
			Return pUsuarioAutDescuento
		End Get
		Set(ByVal value As String)
			pUsuarioAutDescuento = value
		End Set
	End Property
	
End Class
End Namespace
