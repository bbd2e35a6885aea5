Option Compare Text
Imports System
Imports zennoTec
Imports ElvavelGeneral
Imports brimeMex.brimeMex
Imports elvavelBLComercialCore
Namespace elvavelBLPOSCore

Partial Public Class elvavelDocumento
    Implements Idocumento, IVigencia

    ''' <summary>
    ''' Accepts VAR when it is a double-quoted literal, or when it equals one entry of Parseador
    ''' exactly. Option Compare Text at the top of the file makes every string = in this function
    ''' case-insensitive, so "abc" matches an entry "ABC".
    ''' </summary>
    Private Function ValidaSentencia(ByVal VAR, ByVal Parseador) As Boolean
        ' With no As clause, VAR and Parseador are Object, so Left, Right, UBound and the =
        ' further down all work through late binding on whatever the caller passes. res holds only
        ' the quoted-literal test, and ok holds only the list search, so each way of passing has
        ' its own Return.
        Dim res As Boolean
        Dim ok As Boolean
        ' i takes the whole values 0, 1, 2 and so on up to UBound(Parseador), because the loop
        ' steps by 1 from 0. It is then used to index Parseador.
        Dim i As Double
        ' Only the first and last characters are checked, so the text between them is never
        ' inspected and may itself contain quotes. A one-character value made of just a quote also
        ' passes, because Left and Right both see that same character. An empty string fails this
        ' test, since Left then returns an empty string.
        res = (Left(VAR, 1) = Chr(34)) And (Right(VAR, 1) = Chr(34))
        ' A quoted value returns here before Parseador is touched. Only in that case can Parseador
        ' be Nothing without an error.
        If res Then Return True
        ' ok starts False on purpose, so a search that finds nothing returns False. Example: VAR
        ' "total" with Parseador {"SUMA", "TOTAL"} fails the quote test, then matches at i = 1,
        ' and the function returns True.
        ok = False
        ' Parseador must be an array, because UBound raises an error when given Nothing. With an
        ' empty array UBound is -1, the loop body never runs and the result is False. Each
        ' comparison is against the whole value, so a partial match with an entry does not count.
        For i = 0 To UBound(Parseador)
            ' Entries are read by index from 0 and compared in turn. With a three-entry array,
            ' positions 0, 1 and 2 are each tested until one of them matches.
            If VAR = Parseador(i) Then
                ' ok is the only thing that changes the result after the quote test. Nothing
                ' inside the loop sets it back to False.
                ok = True
                ' The first match is enough, so duplicate entries in Parseador change nothing.
                Exit For
            End If
        Next i
        ' True here means VAR is not quoted but is named in Parseador. An empty VAR fails the
        ' quote test, yet it still returns True when Parseador holds an empty entry, because "" =
        ' "" holds.
        Return ok
    End Function

    ''' <summary>
    ''' This works on the document passed in, not on this instance. A fresh elvavelPOSDA_Documentos is
    ''' built on every call, so nothing is cached between calls. The string returned is whatever
    ''' ObtenerNumeroRef gives back, unchanged.
    ''' </summary>
    Public Function GetNumeroRef(ByVal documento As elvavelDocumento) As String
        ' The data object is local to this call, so it and its document binding do not outlive the
        ' function.
        Dim elvavelSql As New elvavelPOSDA_Documentos
        ' The document is bound before ObtenerNumeroRef runs. That call takes no argument, so this
        ' property is the only route by which the passed document reaches it.
        elvavelSql.Documento = documento
        Return elvavelSql.ObtenerNumeroRef
    End Function

    ''' <summary>
    ''' COL is handed straight to ObtenerDoctoPost, and this method adds no checks of its own. Its
    ''' Boolean result is exactly that call's result. As in GetNumeroRef, the data object is built
    ''' fresh and bound to the argument, not to this instance.
    ''' </summary>
    Public Function GetDoctoPost(ByVal documento As elvavelDocumento, ByRef COL As Collection) As Boolean

        Dim elvavelSql As New elvavelPOSDA_Documentos
        ' COL is not touched before this point, so ObtenerDoctoPost receives it exactly as the
        ' caller supplied it.
        elvavelSql.Documento = documento

        ' COL is ByRef here. Whatever ObtenerDoctoPost leaves in it, whether added items or a
        ' replacement collection, reaches the caller. There is no Try, so an exception from the
        ' call propagates unchanged.
        If elvavelSql.ObtenerDoctoPost(COL) Then
            Return True
        Else
            ' The If and Else map the call's True and False one to one. This method produces no
            ' third outcome.
            Return False
        End If
    End Function

    ''' <summary>
    ''' The document and the connection both come from the Documento argument; this instance's own
    ''' ConexionGL is not used. FechaDocto is passed on as given, so the caller decides which date
    ''' the price list must be valid on.
    ''' </summary>
    Public Function ValidaVigenciaLisPrecio(ByVal Documento As elvavelDocumento, ByVal LisPrecio As String, ByVal FechaDocto As Date) As Boolean

        ' No Try is used. An error while building or binding the data object, or inside the check
        ' itself, goes straight to the caller.
        Dim elvavelSql As New elvavelPOSDA_Documentos
        ' Besides providing the connection, the document is also bound to the data object, so the
        ' check can use both.
        elvavelSql.Documento = Documento
        ' A Documento of Nothing cannot reach a result, because Documento.ConexionGL is read on
        ' this line before the check can run.
        Return elvavelSql.ValidaVigenciaLisPrecio(Documento.ConexionGL, LisPrecio, FechaDocto)
    End Function

    ''' <summary>
    ''' This must run before any Analisis21 to Analisis60 setter is used while swValidaDocto is
    ''' False, because those setters call ParamComercial.ValidarTipoDatoAnalisis. While
    ''' ParamComercial is Nothing, that call raises a NullReferenceException. The function is
    ''' declared without As and has no Return, so it gives back Nothing as Object, and callers
    ''' should not use its result.
    ''' </summary>
    Public Function InicializaClasesExternas()
        ' Each call replaces ParamComercial with a new instance, so any state held by the previous
        ' instance is lost.
        ParamComercial = New elvavelComercial
        ' ConexionGL, Empresa and EsSap are read at this moment. Assigning new values to them on
        ' this document later does not reach ParamComercial, so this method has to be called again
        ' after they change.
        ParamComercial.ConexionGL = ConexionGL
        ' Empresa is copied as it stands at this moment, and a blank value is passed on blank.
        ' This method does no check on it.
        ParamComercial.Empresa = Empresa
        ' EsSap is copied last. With no Try, an error in any of these assignments leaves
        ' ParamComercial as the new instance with only the earlier values set.
        ParamComercial.EsSap = EsSap
    End Function

#Region " Analisis "


    ''' <summary>
    ''' Analisis21 to Analisis60 each repeat this block and change only the backing field and the
    ''' key, which is AnalisisE plus the property's own number. A change to the rule has to be made
    ''' in all forty.
    ''' </summary>
    Public Property Analisis21() As String Implements Idocumento.Analisis21
        Get
            ' Before any assignment, or after only rejected assignments, this returns Nothing,
            ' because the backing field starts unset.
            Return pAnalisis21
        End Get
        Set(ByVal Value As String)
            ' With swValidaDocto True, any string, including Nothing, is stored with no type check
            ' and without touching ParamComercial. In that mode InicializaClasesExternas does not
            ' have to have been called first.
            If swValidaDocto Then
                pAnalisis21 = Value
            Else
                ' The value is checked against the data type configured under the key AnalisisE21.
                ' A rejected value is dropped silently: the previous value stays, no exception is
                ' raised and nothing tells the caller. A caller that must know whether the
                ' assignment took effect has to read the property back.
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE21", Value) Then
                    ' The check's True is the only path that stores Value, and it stores the same
                    ' string that was passed in, not a converted form.
                    pAnalisis21 = Value
                Else
                    ' Leaving here keeps pAnalisis21 exactly as it was before the assignment; the
                    ' field is not cleared on failure.
                    Exit Property
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Analisis22 is checked under AnalisisE22. In every property of this region, the number in the
    ''' key equals the number in the property name.
    ''' </summary>
    Public Property Analisis22() As String Implements Idocumento.Analisis22
        Get
            Return pAnalisis22
        End Get
        Set(ByVal Value As String)
            ' swValidaDocto is read on every assignment, not once. The same property can skip the
            ' check on one assignment and apply it on the next if the flag changes between them.
            If swValidaDocto Then
                pAnalisis22 = Value
            Else
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE22", Value) Then
                    pAnalisis22 = Value
                Else
                    Exit Property
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' A value stored in Analisis23 while swValidaDocto was True stays as stored when the flag
    ''' later turns False. Nothing here checks it again.
    ''' </summary>
    Public Property Analisis23() As String Implements Idocumento.Analisis23
        Get
            Return pAnalisis23
        End Get
        Set(ByVal Value As String)
            If swValidaDocto Then
                pAnalisis23 = Value
            Else
                ' A Value of Nothing is handed to ValidarTipoDatoAnalisis like any other string.
                ' Whether it is accepted under AnalisisE23 is decided by that method.
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE23", Value) Then
                    pAnalisis23 = Value
                Else
                    Exit Property
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reading Analisis24 never touches ParamComercial, so the getter works even before
    ''' InicializaClasesExternas. Only the validated setter path needs it.
    ''' </summary>
    Public Property Analisis24() As String Implements Idocumento.Analisis24
        Get
            Return pAnalisis24
        End Get
        Set(ByVal Value As String)
            If swValidaDocto Then
                pAnalisis24 = Value
            Else
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE24", Value) Then
                    pAnalisis24 = Value
                Else
                    ' Exit Property has the same effect here as reaching End Set, since no step
                    ' follows the If. Either way, pAnalisis24 keeps its prior value.
                    Exit Property
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Assigning Analisis25 the value it already holds still runs the AnalisisE25 check when
    ''' swValidaDocto is False. Nothing compares the new value with pAnalisis25 first.
    ''' </summary>
    Public Property Analisis25() As String Implements Idocumento.Analisis25
        Get
            Return pAnalisis25
        End Get
        Set(ByVal Value As String)
            If swValidaDocto Then
                pAnalisis25 = Value
            Else
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE25", Value) Then
                    pAnalisis25 = Value
                Else
                    Exit Property
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' An assignment to Analisis26 raises no event and writes no other field. Only pAnalisis26 can
    ''' change.
    ''' </summary>
    Public Property Analisis26() As String Implements Idocumento.Analisis26
        Get
            Return pAnalisis26
        End Get
        Set(ByVal Value As String)
            If swValidaDocto Then
                pAnalisis26 = Value
            Else
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE26", Value) Then
                    pAnalisis26 = Value
                Else
                    Exit Property
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Example: swValidaDocto is False, pAnalisis27 holds "A", and a new value is rejected under
    ''' AnalisisE27. A later read of Analisis27 still gives "A".
    ''' </summary>
    Public Property Analisis27() As String Implements Idocumento.Analisis27
        Get
            Return pAnalisis27
        End Get
        Set(ByVal Value As String)
            If swValidaDocto Then
                pAnalisis27 = Value
            Else
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE27", Value) Then
                    pAnalisis27 = Value
                Else
                    Exit Property
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' An exception thrown inside ValidarTipoDatoAnalisis is not caught here. It reaches whoever
    ''' set Analisis28, and pAnalisis28 stays unchanged, because the write comes only after the call
    ''' returns.
    ''' </summary>
    Public Property Analisis28() As String Implements Idocumento.Analisis28
        Get
            Return pAnalisis28
        End Get
        Set(ByVal Value As String)
            If swValidaDocto Then
                pAnalisis28 = Value
            Else
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE28", Value) Then
                    pAnalisis28 = Value
                Else
                    Exit Property
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Analisis29 is part of Idocumento, so code that holds the document only through that
    ''' interface reaches this same getter and setter, with the same check.
    ''' </summary>
    Public Property Analisis29() As String Implements Idocumento.Analisis29
        Get
            Return pAnalisis29
        End Get
        Set(ByVal Value As String)
            If swValidaDocto Then
                pAnalisis29 = Value
            Else
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE29", Value) Then
                    pAnalisis29 = Value
                Else
                    Exit Property
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Every key puts an E between Analisis and the number, as in AnalisisE30, while the backing
    ''' field has no E, as in pAnalisis30.
    ''' </summary>
    Public Property Analisis30() As String Implements Idocumento.Analisis30
        Get
            Return pAnalisis30
        End Get
        Set(ByVal Value As String)
            If swValidaDocto Then
                pAnalisis30 = Value
            Else
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE30", Value) Then
                    pAnalisis30 = Value
                Else
                    Exit Property
                End If
            End If
        End Set
    End Property

    Public Property Analisis31() As String Implements Idocumento.Analisis31
        Get
            Return pAnalisis31
        End Get
        Set(ByVal Value As String)
            If swValidaDocto Then
                pAnalisis31 = Value
            Else
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE31", Value) Then
                    pAnalisis31 = Value
                Else
                    Exit Property
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The getter of Analisis32 returns the field with no formatting, so the text comes back
    ''' exactly as it was stored.
    ''' </summary>
    Public Property Analisis32() As String Implements Idocumento.Analisis32
        Get
            Return pAnalisis32
        End Get
        Set(ByVal Value As String)
            If swValidaDocto Then
                pAnalisis32 = Value
            Else
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE32", Value) Then
                    pAnalisis32 = Value
                Else
                    Exit Property
                End If
            End If
        End Set
    End Property

    Public Property Analisis33() As String Implements Idocumento.Analisis33
        Get
            Return pAnalisis33
        End Get
        Set(ByVal Value As String)
            If swValidaDocto Then
                pAnalisis33 = Value
            Else
                ' An empty string is checked under AnalisisE33 like any other value. This setter
                ' does not treat it as a request to clear the field.
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE33", Value) Then
                    pAnalisis33 = Value
                Else
                    Exit Property
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Analisis34 is a String property, so the value always reaches ValidarTipoDatoAnalisis as
    ''' text, whatever type AnalisisE34 is configured for.
    ''' </summary>
    Public Property Analisis34() As String Implements Idocumento.Analisis34
        Get
            Return pAnalisis34
        End Get
        Set(ByVal Value As String)
            If swValidaDocto Then
                pAnalisis34 = Value
            Else
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE34", Value) Then
                    pAnalisis34 = Value
                Else
                    Exit Property
                End If
            End If
        End Set
    End Property

    Public Property Analisis35() As String Implements Idocumento.Analisis35
        Get
            Return pAnalisis35
        End Get
        Set(ByVal Value As String)
            ' When swValidaDocto is True, Analisis35 can be set on a document whose ParamComercial
            ' was never created, and no error follows.
            If swValidaDocto Then
                pAnalisis35 = Value
            Else
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE35", Value) Then
                    pAnalisis35 = Value
                Else
                    Exit Property
                End If
            End If
        End Set
    End Property

    Public Property Analisis36() As String Implements Idocumento.Analisis36
        Get
            Return pAnalisis36
        End Get
        Set(ByVal Value As String)
            If swValidaDocto Then
                pAnalisis36 = Value
            Else
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE36", Value) Then
                    ' Each accepted value simply replaces pAnalisis36. Earlier values are not
                    ' kept, and rejected ones leave no trace on the document.
                    pAnalisis36 = Value
                Else
                    Exit Property
                End If
            End If
        End Set
    End Property

    Public Property Analisis37() As String Implements Idocumento.Analisis37
        Get
            Return pAnalisis37
        End Get
        Set(ByVal Value As String)
            If swValidaDocto Then
                pAnalisis37 = Value
            Else
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE37", Value) Then
                    pAnalisis37 = Value
                Else
                    Exit Property
                End If
            End If
        End Set
    End Property

    Public Property Analisis38() As String Implements Idocumento.Analisis38
        Get
            Return pAnalisis38
        End Get
        Set(ByVal Value As String)
            If swValidaDocto Then
                pAnalisis38 = Value
            Else
                ' No two properties share a key. Analisis38 is checked against AnalisisE38 only,
                ' so the configuration for one field does not affect another.
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE38", Value) Then
                    pAnalisis38 = Value
                Else
                    Exit Property
                End If
            End If
        End Set
    End Property

    Public Property Analisis39() As String Implements Idocumento.Analisis39
        Get
            Return pAnalisis39
        End Get
        Set(ByVal Value As String)
            If swValidaDocto Then
                pAnalisis39 = Value
            Else
                ' Assigning Analisis39 with swValidaDocto False and InicializaClasesExternas
                ' already run stores the value only if AnalisisE39 accepts it.
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE39", Value) Then
                    pAnalisis39 = Value
                Else
                    Exit Property
                End If
            End If
        End Set
    End Property

    Public Property Analisis40() As String Implements Idocumento.Analisis40
        Get
            Return pAnalisis40
        End Get
        Set(ByVal Value As String)
            If swValidaDocto Then
                pAnalisis40 = Value
            Else
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE40", Value) Then
                    pAnalisis40 = Value
                Else
                    Exit Property
                End If
            End If
        End Set
    End Property

    Public Property Analisis41() As String Implements Idocumento.Analisis41
        Get
            Return pAnalisis41
        End Get
        Set(ByVal Value As String)
            If swValidaDocto Then
                pAnalisis41 = Value
            Else
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE41", Value) Then
                    pAnalisis41 = Value
                Else
                    Exit Property
                End If
            End If
        End Set
    End Property

    Public Property Analisis42() As String Implements Idocumento.Analisis42
        Get
            ' This returns pAnalisis42 as last stored by either branch of the setter. The getter
            ' cannot tell which branch stored it.
            Return pAnalisis42
        End Get
        Set(ByVal Value As String)
            If swValidaDocto Then
                pAnalisis42 = Value
            Else
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE42", Value) Then
                    pAnalisis42 = Value
                Else
                    Exit Property
                End If
            End If
        End Set
    End Property

    Public Property Analisis43() As String Implements Idocumento.Analisis43
        Get
            Return pAnalisis43
        End Get
        Set(ByVal Value As String)
            ' If swValidaDocto is True at this point, the key AnalisisE43 is not looked up for
            ' this assignment.
            If swValidaDocto Then
                pAnalisis43 = Value
            Else
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE43", Value) Then
                    pAnalisis43 = Value
                Else
                    Exit Property
                End If
            End If
        End Set
    End Property

    Public Property Analisis44() As String Implements Idocumento.Analisis44
        Get
            Return pAnalisis44
        End Get
        Set(ByVal Value As String)
            If swValidaDocto Then
                pAnalisis44 = Value
            Else
                ' The literal "AnalisisE44" is fixed text. Renaming the property would not rename
                ' the key it is checked under.
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE44", Value) Then
                    pAnalisis44 = Value
                Else
                    Exit Property
                End If
            End If
        End Set
    End Property

    Public Property Analisis45() As String Implements Idocumento.Analisis45
        Get
            Return pAnalisis45
        End Get
        Set(ByVal Value As String)
            If swValidaDocto Then
                pAnalisis45 = Value
            Else
                ' If InicializaClasesExternas has not run and swValidaDocto is False, this line
                ' raises before pAnalisis45 can change.
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE45", Value) Then
                    pAnalisis45 = Value
                Else
                    Exit Property
                End If
            End If
        End Set
    End Property

    Public Property Analisis46() As String Implements Idocumento.Analisis46
        Get
            Return pAnalisis46
        End Get
        Set(ByVal Value As String)
            If swValidaDocto Then
                pAnalisis46 = Value
            Else
                ' The check's result is used only as yes or no. Nothing returned by
                ' ValidarTipoDatoAnalisis is kept on the document.
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE46", Value) Then
                    pAnalisis46 = Value
                Else
                    Exit Property
                End If
            End If
        End Set
    End Property

    Public Property Analisis47() As String Implements Idocumento.Analisis47
        Get
            Return pAnalisis47
        End Get
        Set(ByVal Value As String)
            If swValidaDocto Then
                pAnalisis47 = Value
            Else
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE47", Value) Then
                    pAnalisis47 = Value
                Else
                    Exit Property
                End If
            End If
        End Set
    End Property

    Public Property Analisis48() As String Implements Idocumento.Analisis48
        Get
            Return pAnalisis48
        End Get
        Set(ByVal Value As String)
            If swValidaDocto Then
                pAnalisis48 = Value
            Else
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE48", Value) Then
                    pAnalisis48 = Value
                Else
                    Exit Property
                End If
            End If
        End Set
    End Property

    Public Property Analisis49() As String Implements Idocumento.Analisis49
        Get
            Return pAnalisis49
        End Get
        Set(ByVal Value As String)
            If swValidaDocto Then
                pAnalisis49 = Value
            Else
                ' A rejected Analisis49 value does not fall back to Save_Analisis49 or to any
                ' other field. The setter only ever writes pAnalisis49.
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE49", Value) Then
                    pAnalisis49 = Value
                Else
                    Exit Property
                End If
            End If
        End Set
    End Property

    Public Property Analisis50() As String Implements Idocumento.Analisis50
        Get
            Return pAnalisis50
        End Get
        Set(ByVal Value As String)
            If swValidaDocto Then
                pAnalisis50 = Value
            Else
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE50", Value) Then
                    pAnalisis50 = Value
                Else
                    Exit Property
                End If
            End If
        End Set
    End Property

    Public Property Analisis51() As String Implements Idocumento.Analisis51
        Get
            Return pAnalisis51
        End Get
        Set(ByVal Value As String)
            If swValidaDocto Then
                pAnalisis51 = Value
            Else
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE51", Value) Then
                    pAnalisis51 = Value
                Else
                    Exit Property
                End If
            End If
        End Set
    End Property

    Public Property Analisis52() As String Implements Idocumento.Analisis52
        Get
            Return pAnalisis52
        End Get
        Set(ByVal Value As String)
            If swValidaDocto Then
                pAnalisis52 = Value
            Else
                ' Analisis52 is checked against AnalisisE52 at the moment of assignment, using the
                ' configuration ParamComercial has then, not a copy taken earlier.
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE52", Value) Then
                    pAnalisis52 = Value
                Else
                    Exit Property
                End If
            End If
        End Set
    End Property

    Public Property Analisis53() As String Implements Idocumento.Analisis53
        Get
            Return pAnalisis53
        End Get
        Set(ByVal Value As String)
            If swValidaDocto Then
                pAnalisis53 = Value
            Else
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE53", Value) Then
                    pAnalisis53 = Value
                Else
                    Exit Property
                End If
            End If
        End Set
    End Property

    Public Property Analisis54() As String Implements Idocumento.Analisis54
        Get
            Return pAnalisis54
        End Get
        Set(ByVal Value As String)
            If swValidaDocto Then
                pAnalisis54 = Value
            Else
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE54", Value) Then
                    pAnalisis54 = Value
                Else
                    Exit Property
                End If
            End If
        End Set
    End Property

    Public Property Analisis55() As String Implements Idocumento.Analisis55
        Get
            Return pAnalisis55
        End Get
        Set(ByVal Value As String)
            If swValidaDocto Then
                pAnalisis55 = Value
            Else
                ' With swValidaDocto False, the order is fixed for Analisis55: the AnalisisE55
                ' check first, and the write to pAnalisis55 only after it returns True.
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE55", Value) Then
                    pAnalisis55 = Value
                Else
                    Exit Property
                End If
            End If
        End Set
    End Property

    Public Property Analisis56() As String Implements Idocumento.Analisis56
        Get
            Return pAnalisis56
        End Get
        Set(ByVal Value As String)
            If swValidaDocto Then
                pAnalisis56 = Value
            Else
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE56", Value) Then
                    pAnalisis56 = Value
                Else
                    Exit Property
                End If
            End If
        End Set
    End Property

    Public Property Analisis57() As String Implements Idocumento.Analisis57
        Get
            Return pAnalisis57
        End Get
        Set(ByVal Value As String)
            If swValidaDocto Then
                pAnalisis57 = Value
            Else
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE57", Value) Then
                    pAnalisis57 = Value
                Else
                    Exit Property
                End If
            End If
        End Set
    End Property

    Public Property Analisis58() As String Implements Idocumento.Analisis58
        Get
            Return pAnalisis58
        End Get
        Set(ByVal Value As String)
            If swValidaDocto Then
                pAnalisis58 = Value
            Else
                ' When the flag is True, Analisis58 keeps any string, including Nothing. When it
                ' is False, the same string may be refused under AnalisisE58.
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE58", Value) Then
                    pAnalisis58 = Value
                Else
                    Exit Property
                End If
            End If
        End Set
    End Property

    Public Property Analisis59() As String Implements Idocumento.Analisis59
        Get
            Return pAnalisis59
        End Get
        Set(ByVal Value As String)
            If swValidaDocto Then
                pAnalisis59 = Value
            Else
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE59", Value) Then
                    pAnalisis59 = Value
                Else
                    Exit Property
                End If
            End If
        End Set
    End Property

    Public Property Analisis60() As String Implements Idocumento.Analisis60
        Get
            Return pAnalisis60
        End Get
        Set(ByVal Value As String)
            If swValidaDocto Then
                pAnalisis60 = Value
            Else
                ' Analisis60 is the last of the validated fields. Like the others, its key,
                ' AnalisisE60, carries its own number.
                If ParamComercial.ValidarTipoDatoAnalisis("AnalisisE60", Value) Then
                    pAnalisis60 = Value
                Else
                    Exit Property
                End If
            End If
        End Set
    End Property

#End Region

#Region "Save analisis 21 al 60"

    ''' <summary>
    ''' Save_Analisis21 stores whatever it is given, including Nothing, with no swValidaDocto test
    ''' and no call to ParamComercial. Unlike Analisis21, it therefore works before
    ''' InicializaClasesExternas.
    ''' </summary>
    Public Property Save_Analisis21() As String Implements Idocumento.Save_Analisis21
        Get
            Return pSave_Analisis21
        End Get
        Set(ByVal Value As String)
            ' Setting Save_Analisis21 leaves Analisis21 untouched, because the two use separate
            ' fields, pSave_Analisis21 and pAnalisis21.
            pSave_Analisis21 = Value
        End Set
    End Property

    Public Property Save_Analisis22() As String Implements Idocumento.Save_Analisis22
        Get
            Return pSave_Analisis22
        End Get
        Set(ByVal Value As String)
            ' No check runs here even when swValidaDocto is False. A value that Analisis22 refused
            ' can still be stored in Save_Analisis22.
            pSave_Analisis22 = Value
        End Set
    End Property

    Public Property Save_Analisis23() As String Implements Idocumento.Save_Analisis23
        Get
            Return pSave_Analisis23
        End Get
        Set(ByVal Value As String)
            pSave_Analisis23 = Value
        End Set
    End Property

    Public Property Save_Analisis24() As String Implements Idocumento.Save_Analisis24
        Get
            Return pSave_Analisis24
        End Get
        Set(ByVal Value As String)
            pSave_Analisis24 = Value
        End Set
    End Property

    Public Property Save_Analisis25() As String Implements Idocumento.Save_Analisis25
        Get
            Return pSave_Analisis25
        End Get
        Set(ByVal Value As String)
            pSave_Analisis25 = Value
        End Set
    End Property

    Public Property Save_Analisis26() As String Implements Idocumento.Save_Analisis26
        Get
            Return pSave_Analisis26
        End Get
        Set(ByVal Value As String)
            ' Each Save_Analisis property in this region repeats this plain getter and setter,
            ' differing only in its number and backing field.
            pSave_Analisis26 = Value
        End Set
    End Property

    Public Property Save_Analisis27() As String Implements Idocumento.Save_Analisis27
        Get
            Return pSave_Analisis27
        End Get
        Set(ByVal Value As String)
            pSave_Analisis27 = Value
        End Set
    End Property

    Public Property Save_Analisis28() As String Implements Idocumento.Save_Analisis28
        Get
            Return pSave_Analisis28
        End Get
        Set(ByVal Value As String)
            pSave_Analisis28 = Value
        End Set
    End Property

    Public Property Save_Analisis29() As String Implements Idocumento.Save_Analisis29
        Get
            Return pSave_Analisis29
        End Get
        Set(ByVal Value As String)
            pSave_Analisis29 = Value
        End Set
    End Property

    Public Property Save_Analisis30() As String Implements Idocumento.Save_Analisis30
        Get
            Return pSave_Analisis30
        End Get
        Set(ByVal Value As String)
            ' Save_Analisis30 neither copies from Analisis30 nor copies to it. Any pairing between
            ' the two values has to be done by the code that sets them.
            pSave_Analisis30 = Value
        End Set
    End Property

    Public Property Save_Analisis31() As String Implements Idocumento.Save_Analisis31
        Get
            Return pSave_Analisis31
        End Get
        Set(ByVal Value As String)
            pSave_Analisis31 = Value
        End Set
    End Property

    Public Property Save_Analisis32() As String Implements Idocumento.Save_Analisis32
        Get
            Return pSave_Analisis32
        End Get
        Set(ByVal Value As String)
            pSave_Analisis32 = Value
        End Set
    End Property

    Public Property Save_Analisis33() As String Implements Idocumento.Save_Analisis33
        Get
            Return pSave_Analisis33
        End Get
        Set(ByVal Value As String)
            pSave_Analisis33 = Value
        End Set
    End Property

    Public Property Save_Analisis34() As String Implements Idocumento.Save_Analisis34
        Get
            Return pSave_Analisis34
        End Get
        Set(ByVal Value As String)
            pSave_Analisis34 = Value
        End Set
    End Property

    Public Property Save_Analisis35() As String Implements Idocumento.Save_Analisis35
        Get
            Return pSave_Analisis35
        End Get
        Set(ByVal Value As String)
            ' Assigning Save_Analisis35 raises no check and no exception from this code, whatever
            ' the string.
            pSave_Analisis35 = Value
        End Set
    End Property

    Public Property Save_Analisis36() As String Implements Idocumento.Save_Analisis36
        Get
            Return pSave_Analisis36
        End Get
        Set(ByVal Value As String)
            pSave_Analisis36 = Value
        End Set
    End Property

    Public Property Save_Analisis37() As String Implements Idocumento.Save_Analisis37
        Get
            Return pSave_Analisis37
        End Get
        Set(ByVal Value As String)
            pSave_Analisis37 = Value
        End Set
    End Property

    Public Property Save_Analisis38() As String Implements Idocumento.Save_Analisis38
        Get
            Return pSave_Analisis38
        End Get
        Set(ByVal Value As String)
            pSave_Analisis38 = Value
        End Set
    End Property

    Public Property Save_Analisis39() As String Implements Idocumento.Save_Analisis39
        Get
            Return pSave_Analisis39
        End Get
        Set(ByVal Value As String)
            pSave_Analisis39 = Value
        End Set
    End Property

    Public Property Save_Analisis40() As String Implements Idocumento.Save_Analisis40
        Get
            Return pSave_Analisis40
        End Get
        Set(ByVal Value As String)
            ' Save_Analisis40 is part of Idocumento, so setting it through the interface stores
            ' the value exactly as setting it directly does.
            pSave_Analisis40 = Value
        End Set
    End Property

    Public Property Save_Analisis41() As String Implements Idocumento.Save_Analisis41
        Get
            Return pSave_Analisis41
        End Get
        Set(ByVal Value As String)
            pSave_Analisis41 = Value
        End Set
    End Property

    Public Property Save_Analisis42() As String Implements Idocumento.Save_Analisis42
        Get
            Return pSave_Analisis42
        End Get
        Set(ByVal Value As String)
            pSave_Analisis42 = Value
        End Set
    End Property

    Public Property Save_Analisis43() As String Implements Idocumento.Save_Analisis43
        Get
            Return pSave_Analisis43
        End Get
        Set(ByVal Value As String)
            pSave_Analisis43 = Value
        End Set
    End Property

    Public Property Save_Analisis44() As String Implements Idocumento.Save_Analisis44
        Get
            Return pSave_Analisis44
        End Get
        Set(ByVal Value As String)
            pSave_Analisis44 = Value
        End Set
    End Property

    Public Property Save_Analisis45() As String Implements Idocumento.Save_Analisis45
        Get
            Return pSave_Analisis45
        End Get
        Set(ByVal Value As String)
            ' The getter returns pSave_Analisis45 unchanged, so a value read back is exactly the
            ' value last assigned.
            pSave_Analisis45 = Value
        End Set
    End Property

    Public Property Save_Analisis46() As String Implements Idocumento.Save_Analisis46
        Get
            Return pSave_Analisis46
        End Get
        Set(ByVal Value As String)
            pSave_Analisis46 = Value
        End Set
    End Property

    Public Property Save_Analisis47() As String Implements Idocumento.Save_Analisis47
        Get
            Return pSave_Analisis47
        End Get
        Set(ByVal Value As String)
            pSave_Analisis47 = Value
        End Set
    End Property

    Public Property Save_Analisis48() As String Implements Idocumento.Save_Analisis48
        Get
            Return pSave_Analisis48
        End Get
        Set(ByVal Value As String)
            pSave_Analisis48 = Value
        End Set
    End Property

    Public Property Save_Analisis49() As String Implements Idocumento.Save_Analisis49
        Get
            Return pSave_Analisis49
        End Get
        Set(ByVal Value As String)
            pSave_Analisis49 = Value
        End Set
    End Property

    Public Property Save_Analisis50() As String Implements Idocumento.Save_Analisis50
        Get
            Return pSave_Analisis50
        End Get
        Set(ByVal Value As String)
            ' Unlike Analisis50, whose setter depends on swValidaDocto, Save_Analisis50 behaves
            ' the same in every mode.
            pSave_Analisis50 = Value
        End Set
    End Property

    Public Property Save_Analisis51() As String Implements Idocumento.Save_Analisis51
        Get
            Return pSave_Analisis51
        End Get
        Set(ByVal Value As String)
            pSave_Analisis51 = Value
        End Set
    End Property

    Public Property Save_Analisis52() As String Implements Idocumento.Save_Analisis52
        Get
            Return pSave_Analisis52
        End Get
        Set(ByVal Value As String)
            pSave_Analisis52 = Value
        End Set
    End Property

    Public Property Save_Analisis53() As String Implements Idocumento.Save_Analisis53
        Get
            Return pSave_Analisis53
        End Get
        Set(ByVal Value As String)
            pSave_Analisis53 = Value
        End Set
    End Property

    Public Property Save_Analisis54() As String Implements Idocumento.Save_Analisis54
        Get
            Return pSave_Analisis54
        End Get
        Set(ByVal Value As String)
            pSave_Analisis54 = Value
        End Set
    End Property

    Public Property Save_Analisis55() As String Implements Idocumento.Save_Analisis55
        Get
            Return pSave_Analisis55
        End Get
        Set(ByVal Value As String)
            ' Save_Analisis55 holds its value independently of InicializaClasesExternas. Replacing
            ' ParamComercial does not clear it.
            pSave_Analisis55 = Value
        End Set
    End Property

    Public Property Save_Analisis56() As String Implements Idocumento.Save_Analisis56
        Get
            Return pSave_Analisis56
        End Get
        Set(ByVal Value As String)
            pSave_Analisis56 = Value
        End Set
    End Property

    Public Property Save_Analisis57() As String Implements Idocumento.Save_Analisis57
        Get
            Return pSave_Analisis57
        End Get
        Set(ByVal Value As String)
            pSave_Analisis57 = Value
        End Set
    End Property

    Public Property Save_Analisis58() As String Implements Idocumento.Save_Analisis58
        Get
            Return pSave_Analisis58
        End Get
        Set(ByVal Value As String)
            ' Save_Analisis58 is the last Save_Analisis property in this region. Like the others,
            ' it stores Value unchanged.
            pSave_Analisis58 = Value
        End Set
    End Property


#End Region

End Class
End Namespace
