Namespace elvavelBLPOSCore
Partial Public Class elvavelDocumento
    Implements brimeMex.brimeMex.Idocumento, brimeMex.brimeMex.IVigencia


#Region "Declaración de Eventos"
    ''' <summary>
    ''' Members take 0 to 10 in declaration order, from iStock_Key = 0 to iStock_Bodega = 10; for
    ''' example istock_ctdad is 6. The names mix upper and lower case after the prefix, but Visual
    ''' Basic ignores case, so a new member that differs from an existing one only in case, such as
    ''' iStock_Stock, clashes with istock_stock and will not compile. Reordering renumbers the
    ''' members. Being Private, the type is reachable only from inside this class.
    ''' </summary>
    Private Enum IStock_Case As Integer
        ''' <summary>
        ''' An IStock_Case field or local that is never assigned holds 0, which is iStock_Key, so by
        ''' its number alone an unset value cannot be told apart from a deliberate iStock_Key.
        ''' </summary>
        iStock_Key
        iStock_Fecha
        istock_stock
        iStock_StockF
        ''' <summary>
        ''' The four stock members run from istock_stock = 2 through iStock_StockF = 3 and
        ''' istock_stockP = 4 to iStock_StockPF = 5. Arithmetic on the integer value, such as adding
        ''' 1 to step from 2 to 3, lands on the next stock member only while this order is kept.
        ''' </summary>
        istock_stockP
        iStock_StockPF
        istock_ctdad
        istock_linea
        iStock_Unidad
        iStock_Minimo
        ''' <summary>
        ''' Visual Basic does not check enum ranges, so CType(11, IStock_Case) or any other integer
        ''' outside 0 to 10 converts without error and matches no member. A Select Case over this
        ''' type needs a Case Else to see such values.
        ''' </summary>
        iStock_Bodega
    End Enum

    ''' <summary>
    ''' Members take the implicit values 0 to 5 in declaration order, so VigenciaLevel_None is 4 and
    ''' VigenciaLevel_Null is 5. A variable of this type that is never assigned holds 0, which is
    ''' VigenciaLevel_OpenNoRef, not None or Null, so a fresh value already reads as an open level.
    ''' Add new members at the end; inserting one in the middle renumbers every member after it and
    ''' changes the meaning of any integer already stored or compared.
    ''' </summary>
    Public Enum VigenciaLevel_Case As Integer
        VigenciaLevel_OpenNoRef
        VigenciaLevel_OpenRef
        VigenciaLevel_CloseUser
        ''' <summary>
        ''' VigenciaLevel_CloseUser is 2 and VigenciaLevel_CloseSystem is 3, so the four open and
        ''' close levels fill 0 to 3. A numeric test such as value &lt; VigenciaLevel_None picks out
        ''' exactly those four, as long as no member is inserted before None.
        ''' </summary>
        VigenciaLevel_CloseSystem
        ''' <summary>
        ''' VigenciaLevel_None and VigenciaLevel_Null are distinct values, so a test for one never
        ''' matches the other.
        ''' </summary>
        VigenciaLevel_None
        ''' <summary>
        ''' The enum is Public, so its numbers can be stored or passed outside this class.
        ''' VigenciaLevel_Null, at 5, is the highest value, and an integer above 5 still converts to
        ''' this type without error but names no member.
        ''' </summary>
        VigenciaLevel_Null
    End Enum

    ''' <summary>
    ''' resp and onlyone are passed ByRef, so a handler answers by writing into the caller's own
    ''' variables; a Sub delegate has no other way to return a result. When several handlers are
    ''' combined, each one receives the value left by the previous handler and the caller sees only
    ''' what the last one wrote. PermisoUsuario and porcentaje are ByVal, so changes to them inside
    ''' a handler are never seen by the caller.
    ''' </summary>
    Public Delegate Sub ChangeValueEventHandler(ByRef resp As Boolean, ByVal PermisoUsuario As String, ByRef onlyone As Boolean, ByVal porcentaje As Double)
    ''' <summary>
    ''' All three arguments are ByVal integers, so unlike ChangeValueEventHandler a handler cannot
    ''' report a result back through them.
    ''' </summary>
    Public Delegate Sub ValidaDatosFormEventHandler(ByVal table As Integer, ByVal row As Integer, ByVal Col As Integer)
#End Region


    ''' <summary>
    ''' The Implements clause, not the property name, binds this property to
    ''' Idocumento.Save_Analisis59, so code holding the object as Idocumento reaches this same
    ''' field. Renaming the property keeps that binding, but the interface member named in the
    ''' clause must exist or the class will not compile.
    ''' </summary>
    Public Property Save_Analisis59 As String Implements brimeMex.brimeMex.Idocumento.Save_Analisis59
        Get
            ' Strings in .NET are immutable, so handing back the stored reference lets no caller
            ' alter the held text; only a Set replaces it.
            Return pSave_Analisis59
        End Get
        Set(value As String)
            ' The value is stored exactly as given, with no trimming, length limit or check, so
            ' both Nothing and an empty string are kept. The Visual Basic = operator treats those
            ' two as equal, while String.Equals and Is do not.
            pSave_Analisis59 = value
        End Set
    End Property

    ''' <summary>
    ''' Save_Analisis60 has its own field, pSave_Analisis60, so writing it never changes
    ''' Save_Analisis59, and the reverse also holds.
    ''' </summary>
    Public Property Save_Analisis60 As String Implements brimeMex.brimeMex.Idocumento.Save_Analisis60
        Get
            Return pSave_Analisis60
        End Get
        Set(value As String)
            ' No event is raised on assignment, so code that must react to a new value gets no
            ' signal from this setter.
            pSave_Analisis60 = value
        End Set
    End Property

    ''' <summary>
    ''' The property does no lookup or validation, so EmpresaSap accepts any text, including Nothing
    ''' or an empty string.
    ''' </summary>
    Public Property EmpresaSap As String Implements brimeMex.brimeMex.Idocumento.EmpresaSap
        Get
            Return pEmpresaSap
        End Get
        Set(value As String)
            ' Assigning a string reference is atomic in .NET, so a reader on another thread sees
            ' either the old text or the new text, never a mix of the two.
            pEmpresaSap = value
        End Set
    End Property

    ''' <summary>
    ''' The save_AdjuntoCla properties are declared in text order (1, 10, 11 ... 19, 2, 20 ...), not
    ''' numeric order, so find one by its number rather than its position. Each one only reads or
    ''' writes its own field.
    ''' </summary>
    Public Property save_AdjuntoCla1 As String Implements brimeMex.brimeMex.Idocumento.save_AdjuntoCla1
        Get
            ' Each getter reads only the field whose number matches its own name. A new attachment
            ' property needs a field with the same number, because a mismatched number would make
            ' two properties read and write the same text.
            Return psave_AdjuntoCla1
        End Get
        Set(value As String)
            ' Visual Basic ignores case in identifiers, so adding a Save_AdjuntoCla1 with a
            ' capital S, in the style of Save_Analisis59, would clash with this property and fail
            ' to compile.
            psave_AdjuntoCla1 = value
        End Set
    End Property

    ''' <summary>
    ''' save_AdjuntoCla10 follows save_AdjuntoCla1 directly; numbers 2 to 9 come later, after 19,
    ''' after 29, and after 30.
    ''' </summary>
    Public Property save_AdjuntoCla10 As String Implements brimeMex.brimeMex.Idocumento.save_AdjuntoCla10
        Get
            Return psave_AdjuntoCla10
        End Get
        Set(value As String)
            psave_AdjuntoCla10 = value
        End Set
    End Property

    Public Property save_AdjuntoCla11 As String Implements brimeMex.brimeMex.Idocumento.save_AdjuntoCla11
        Get
            Return psave_AdjuntoCla11
        End Get
        Set(value As String)
            psave_AdjuntoCla11 = value
        End Set
    End Property

    ''' <summary>
    ''' A property that was never set returns whatever its field was initialised with, since this
    ''' getter supplies no default of its own.
    ''' </summary>
    Public Property save_AdjuntoCla12 As String Implements brimeMex.brimeMex.Idocumento.save_AdjuntoCla12
        Get
            Return psave_AdjuntoCla12
        End Get
        Set(value As String)
            psave_AdjuntoCla12 = value
        End Set
    End Property

    ''' <summary>
    ''' Getters have no side effects, so reading any of these values any number of times, in any
    ''' order, leaves the document unchanged.
    ''' </summary>
    Public Property save_AdjuntoCla13 As String Implements brimeMex.brimeMex.Idocumento.save_AdjuntoCla13
        Get
            Return psave_AdjuntoCla13
        End Get
        Set(value As String)
            psave_AdjuntoCla13 = value
        End Set
    End Property

    ''' <summary>
    ''' The setter does not compare the new value with the old one, so assigning the same text twice
    ''' simply stores it twice, with no effect beyond the first.
    ''' </summary>
    Public Property save_AdjuntoCla14 As String Implements brimeMex.brimeMex.Idocumento.save_AdjuntoCla14
        Get
            Return psave_AdjuntoCla14
        End Get
        Set(value As String)
            psave_AdjuntoCla14 = value
        End Set
    End Property

    ''' <summary>
    ''' Each property touches only its own field, so filling the attachments in any order, or
    ''' leaving some unset, does not change what the others return.
    ''' </summary>
    Public Property save_AdjuntoCla15 As String Implements brimeMex.brimeMex.Idocumento.save_AdjuntoCla15
        Get
            Return psave_AdjuntoCla15
        End Get
        Set(value As String)
            psave_AdjuntoCla15 = value
        End Set
    End Property

    ''' <summary>
    ''' The thirty attachment values are separate members rather than an indexed list. Code that
    ''' walks them must name each property, or use reflection over the property names; a loop over
    ''' an index cannot reach them.
    ''' </summary>
    Public Property save_AdjuntoCla16 As String Implements brimeMex.brimeMex.Idocumento.save_AdjuntoCla16
        Get
            Return psave_AdjuntoCla16
        End Get
        Set(value As String)
            psave_AdjuntoCla16 = value
        End Set
    End Property

    ''' <summary>
    ''' Through the Implements clause, the interface and the class share one storage slot, so a
    ''' value written as Idocumento.save_AdjuntoCla17 is read back by save_AdjuntoCla17 on the
    ''' class, and the reverse also holds.
    ''' </summary>
    Public Property save_AdjuntoCla17 As String Implements brimeMex.brimeMex.Idocumento.save_AdjuntoCla17
        Get
            Return psave_AdjuntoCla17
        End Get
        Set(value As String)
            psave_AdjuntoCla17 = value
        End Set
    End Property

    Public Property save_AdjuntoCla18 As String Implements brimeMex.brimeMex.Idocumento.save_AdjuntoCla18
        Get
            Return psave_AdjuntoCla18
        End Get
        Set(value As String)
            psave_AdjuntoCla18 = value
        End Set
    End Property

    ''' <summary>
    ''' After save_AdjuntoCla19 the text order steps back to save_AdjuntoCla2 and then runs 20 to
    ''' 29, because "2" sorts after "19" when compared as text.
    ''' </summary>
    Public Property save_AdjuntoCla19 As String Implements brimeMex.brimeMex.Idocumento.save_AdjuntoCla19
        Get
            Return psave_AdjuntoCla19
        End Get
        Set(value As String)
            psave_AdjuntoCla19 = value
        End Set
    End Property

    Public Property save_AdjuntoCla2 As String Implements brimeMex.brimeMex.Idocumento.save_AdjuntoCla2
        Get
            Return psave_AdjuntoCla2
        End Get
        Set(value As String)
            psave_AdjuntoCla2 = value
        End Set
    End Property

    Public Property save_AdjuntoCla20 As String Implements brimeMex.brimeMex.Idocumento.save_AdjuntoCla20
        Get
            Return psave_AdjuntoCla20
        End Get
        Set(value As String)
            psave_AdjuntoCla20 = value
        End Set
    End Property

    Public Property save_AdjuntoCla21 As String Implements brimeMex.brimeMex.Idocumento.save_AdjuntoCla21
        Get
            Return psave_AdjuntoCla21
        End Get
        Set(value As String)
            psave_AdjuntoCla21 = value
        End Set
    End Property

    Public Property save_AdjuntoCla22 As String Implements brimeMex.brimeMex.Idocumento.save_AdjuntoCla22
        Get
            Return psave_AdjuntoCla22
        End Get
        Set(value As String)
            psave_AdjuntoCla22 = value
        End Set
    End Property

    Public Property save_AdjuntoCla23 As String Implements brimeMex.brimeMex.Idocumento.save_AdjuntoCla23
        Get
            Return psave_AdjuntoCla23
        End Get
        Set(value As String)
            psave_AdjuntoCla23 = value
        End Set
    End Property

    Public Property save_AdjuntoCla24 As String Implements brimeMex.brimeMex.Idocumento.save_AdjuntoCla24
        Get
            Return psave_AdjuntoCla24
        End Get
        Set(value As String)
            psave_AdjuntoCla24 = value
        End Set
    End Property

    Public Property save_AdjuntoCla25 As String Implements brimeMex.brimeMex.Idocumento.save_AdjuntoCla25
        Get
            Return psave_AdjuntoCla25
        End Get
        Set(value As String)
            psave_AdjuntoCla25 = value
        End Set
    End Property

    Public Property save_AdjuntoCla26 As String Implements brimeMex.brimeMex.Idocumento.save_AdjuntoCla26
        Get
            Return psave_AdjuntoCla26
        End Get
        Set(value As String)
            psave_AdjuntoCla26 = value
        End Set
    End Property

    Public Property save_AdjuntoCla27 As String Implements brimeMex.brimeMex.Idocumento.save_AdjuntoCla27
        Get
            Return psave_AdjuntoCla27
        End Get
        Set(value As String)
            psave_AdjuntoCla27 = value
        End Set
    End Property

    Public Property save_AdjuntoCla28 As String Implements brimeMex.brimeMex.Idocumento.save_AdjuntoCla28
        Get
            Return psave_AdjuntoCla28
        End Get
        Set(value As String)
            psave_AdjuntoCla28 = value
        End Set
    End Property

    Public Property save_AdjuntoCla29 As String Implements brimeMex.brimeMex.Idocumento.save_AdjuntoCla29
        Get
            Return psave_AdjuntoCla29
        End Get
        Set(value As String)
            psave_AdjuntoCla29 = value
        End Set
    End Property

    ''' <summary>
    ''' save_AdjuntoCla3 is followed by save_AdjuntoCla30, and only then do 4 to 9 appear in numeric
    ''' order.
    ''' </summary>
    Public Property save_AdjuntoCla3 As String Implements brimeMex.brimeMex.Idocumento.save_AdjuntoCla3
        Get
            Return psave_AdjuntoCla3
        End Get
        Set(value As String)
            psave_AdjuntoCla3 = value
        End Set
    End Property

    Public Property save_AdjuntoCla30 As String Implements brimeMex.brimeMex.Idocumento.save_AdjuntoCla30
        Get
            Return psave_AdjuntoCla30
        End Get
        Set(value As String)
            psave_AdjuntoCla30 = value
        End Set
    End Property

    Public Property save_AdjuntoCla4 As String Implements brimeMex.brimeMex.Idocumento.save_AdjuntoCla4
        Get
            Return psave_AdjuntoCla4
        End Get
        Set(value As String)
            psave_AdjuntoCla4 = value
        End Set
    End Property

    Public Property save_AdjuntoCla5 As String Implements brimeMex.brimeMex.Idocumento.save_AdjuntoCla5
        Get
            Return psave_AdjuntoCla5
        End Get
        Set(value As String)
            psave_AdjuntoCla5 = value
        End Set
    End Property

    Public Property save_AdjuntoCla6 As String Implements brimeMex.brimeMex.Idocumento.save_AdjuntoCla6
        Get
            Return psave_AdjuntoCla6
        End Get
        Set(value As String)
            psave_AdjuntoCla6 = value
        End Set
    End Property

    Public Property save_AdjuntoCla7 As String Implements brimeMex.brimeMex.Idocumento.save_AdjuntoCla7
        Get
            Return psave_AdjuntoCla7
        End Get
        Set(value As String)
            psave_AdjuntoCla7 = value
        End Set
    End Property

    Public Property save_AdjuntoCla8 As String Implements brimeMex.brimeMex.Idocumento.save_AdjuntoCla8
        Get
            Return psave_AdjuntoCla8
        End Get
        Set(value As String)
            psave_AdjuntoCla8 = value
        End Set
    End Property

    ''' <summary>
    ''' save_AdjuntoCla9 is the last attachment property declared; the set covers every number from
    ''' 1 to 30 exactly once.
    ''' </summary>
    Public Property save_AdjuntoCla9 As String Implements brimeMex.brimeMex.Idocumento.save_AdjuntoCla9
        Get
            Return psave_AdjuntoCla9
        End Get
        Set(value As String)
            psave_AdjuntoCla9 = value
        End Set
    End Property

    ''' <summary>
    ''' BAnalisis1 to BAnalisis30 follow the same text order as the attachment properties, and
    ''' BAnalisis31 to BAnalisis60 then run in numeric order. Declaration order has no effect on
    ''' behaviour.
    ''' </summary>
    Public Property BAnalisis1 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis1
        Get
            Return pBAnalisis1
        End Get
        Set(value As String)
            ' Values are held as String, so any number kept here stays text until a reader
            ' converts it. In a plain string comparison "10" sorts before "9", which differs from
            ' numeric order.
            pBAnalisis1 = value
        End Set
    End Property

    ''' <summary>
    ''' When locating a property by position, count by name: BAnalisis10 is the second member of
    ''' this run, not the tenth.
    ''' </summary>
    Public Property BAnalisis10 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis10
        Get
            Return pBAnalisis10
        End Get
        Set(value As String)
            pBAnalisis10 = value
        End Set
    End Property

    Public Property BAnalisis11 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis11
        Get
            Return pBAnalisis11
        End Get
        Set(value As String)
            pBAnalisis11 = value
        End Set
    End Property

    Public Property BAnalisis12 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis12
        Get
            Return pBAnalisis12
        End Get
        Set(value As String)
            pBAnalisis12 = value
        End Set
    End Property

    Public Property BAnalisis13 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis13
        Get
            Return pBAnalisis13
        End Get
        Set(value As String)
            pBAnalisis13 = value
        End Set
    End Property

    Public Property BAnalisis14 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis14
        Get
            Return pBAnalisis14
        End Get
        Set(value As String)
            pBAnalisis14 = value
        End Set
    End Property

    Public Property BAnalisis15 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis15
        Get
            Return pBAnalisis15
        End Get
        Set(value As String)
            pBAnalisis15 = value
        End Set
    End Property

    Public Property BAnalisis16 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis16
        Get
            Return pBAnalisis16
        End Get
        Set(value As String)
            pBAnalisis16 = value
        End Set
    End Property

    Public Property BAnalisis17 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis17
        Get
            Return pBAnalisis17
        End Get
        Set(value As String)
            pBAnalisis17 = value
        End Set
    End Property

    Public Property BAnalisis18 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis18
        Get
            Return pBAnalisis18
        End Get
        Set(value As String)
            pBAnalisis18 = value
        End Set
    End Property

    Public Property BAnalisis19 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis19
        Get
            Return pBAnalisis19
        End Get
        Set(value As String)
            pBAnalisis19 = value
        End Set
    End Property

    Public Property BAnalisis2 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis2
        Get
            Return pBAnalisis2
        End Get
        Set(value As String)
            pBAnalisis2 = value
        End Set
    End Property

    Public Property BAnalisis20 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis20
        Get
            Return pBAnalisis20
        End Get
        Set(value As String)
            pBAnalisis20 = value
        End Set
    End Property

    ''' <summary>
    ''' Setting BAnalisis21 leaves BAnalisis2 and BAnalisis20 unchanged; sitting next to each other
    ''' in the source links no values.
    ''' </summary>
    Public Property BAnalisis21 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis21
        Get
            Return pBAnalisis21
        End Get
        Set(value As String)
            pBAnalisis21 = value
        End Set
    End Property

    Public Property BAnalisis22 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis22
        Get
            Return pBAnalisis22
        End Get
        Set(value As String)
            pBAnalisis22 = value
        End Set
    End Property

    Public Property BAnalisis23 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis23
        Get
            Return pBAnalisis23
        End Get
        Set(value As String)
            pBAnalisis23 = value
        End Set
    End Property

    Public Property BAnalisis24 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis24
        Get
            Return pBAnalisis24
        End Get
        Set(value As String)
            pBAnalisis24 = value
        End Set
    End Property

    Public Property BAnalisis25 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis25
        Get
            Return pBAnalisis25
        End Get
        Set(value As String)
            pBAnalisis25 = value
        End Set
    End Property

    Public Property BAnalisis26 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis26
        Get
            Return pBAnalisis26
        End Get
        Set(value As String)
            pBAnalisis26 = value
        End Set
    End Property

    Public Property BAnalisis27 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis27
        Get
            Return pBAnalisis27
        End Get
        Set(value As String)
            pBAnalisis27 = value
        End Set
    End Property

    Public Property BAnalisis28 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis28
        Get
            Return pBAnalisis28
        End Get
        Set(value As String)
            pBAnalisis28 = value
        End Set
    End Property

    Public Property BAnalisis29 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis29
        Get
            Return pBAnalisis29
        End Get
        Set(value As String)
            pBAnalisis29 = value
        End Set
    End Property

    ''' <summary>
    ''' BAnalisis3 is followed by BAnalisis30, the last number of the text-ordered run. After
    ''' BAnalisis9 the order turns numeric, starting at BAnalisis31.
    ''' </summary>
    Public Property BAnalisis3 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis3
        Get
            Return pBAnalisis3
        End Get
        Set(value As String)
            pBAnalisis3 = value
        End Set
    End Property

    Public Property BAnalisis30 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis30
        Get
            Return pBAnalisis30
        End Get
        Set(value As String)
            pBAnalisis30 = value
        End Set
    End Property

    Public Property BAnalisis4 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis4
        Get
            Return pBAnalisis4
        End Get
        Set(value As String)
            pBAnalisis4 = value
        End Set
    End Property

    Public Property BAnalisis5 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis5
        Get
            Return pBAnalisis5
        End Get
        Set(value As String)
            pBAnalisis5 = value
        End Set
    End Property

    Public Property BAnalisis6 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis6
        Get
            Return pBAnalisis6
        End Get
        Set(value As String)
            pBAnalisis6 = value
        End Set
    End Property

    Public Property BAnalisis7 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis7
        Get
            Return pBAnalisis7
        End Get
        Set(value As String)
            pBAnalisis7 = value
        End Set
    End Property

    Public Property BAnalisis8 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis8
        Get
            Return pBAnalisis8
        End Get
        Set(value As String)
            pBAnalisis8 = value
        End Set
    End Property

    Public Property BAnalisis9 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis9
        Get
            Return pBAnalisis9
        End Get
        Set(value As String)
            pBAnalisis9 = value
        End Set
    End Property

    ''' <summary>
    ''' From BAnalisis31 on, a property's place in this numeric run equals its number minus 30, so
    ''' BAnalisis45 is the fifteenth member of the run.
    ''' </summary>
    Public Property BAnalisis31 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis31
        Get
            Return pBAnalisis31
        End Get
        Set(value As String)
            pBAnalisis31 = value
        End Set
    End Property

    Public Property BAnalisis32 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis32
        Get
            Return pBAnalisis32
        End Get
        Set(value As String)
            pBAnalisis32 = value
        End Set
    End Property

    Public Property BAnalisis33 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis33
        Get
            Return pBAnalisis33
        End Get
        Set(value As String)
            pBAnalisis33 = value
        End Set
    End Property

    Public Property BAnalisis34 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis34
        Get
            Return pBAnalisis34
        End Get
        Set(value As String)
            pBAnalisis34 = value
        End Set
    End Property

    Public Property BAnalisis35 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis35
        Get
            Return pBAnalisis35
        End Get
        Set(value As String)
            pBAnalisis35 = value
        End Set
    End Property

    Public Property BAnalisis36 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis36
        Get
            Return pBAnalisis36
        End Get
        Set(value As String)
            pBAnalisis36 = value
        End Set
    End Property

    Public Property BAnalisis37 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis37
        Get
            Return pBAnalisis37
        End Get
        Set(value As String)
            pBAnalisis37 = value
        End Set
    End Property

    Public Property BAnalisis38 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis38
        Get
            Return pBAnalisis38
        End Get
        Set(value As String)
            pBAnalisis38 = value
        End Set
    End Property

    Public Property BAnalisis39 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis39
        Get
            Return pBAnalisis39
        End Get
        Set(value As String)
            pBAnalisis39 = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the stored reference without copying, so a read costs the same for any
    ''' string length.
    ''' </summary>
    Public Property BAnalisis40 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis40
        Get
            Return pBAnalisis40
        End Get
        Set(value As String)
            pBAnalisis40 = value
        End Set
    End Property

    Public Property BAnalisis41 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis41
        Get
            Return pBAnalisis41
        End Get
        Set(value As String)
            pBAnalisis41 = value
        End Set
    End Property

    Public Property BAnalisis42 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis42
        Get
            Return pBAnalisis42
        End Get
        Set(value As String)
            pBAnalisis42 = value
        End Set
    End Property

    Public Property BAnalisis43 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis43
        Get
            Return pBAnalisis43
        End Get
        Set(value As String)
            pBAnalisis43 = value
        End Set
    End Property

    Public Property BAnalisis44 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis44
        Get
            Return pBAnalisis44
        End Get
        Set(value As String)
            pBAnalisis44 = value
        End Set
    End Property

    ''' <summary>
    ''' No BAnalisis value is checked against any other, so two properties may hold the same text;
    ''' duplicates are neither detected nor rejected.
    ''' </summary>
    Public Property BAnalisis45 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis45
        Get
            Return pBAnalisis45
        End Get
        Set(value As String)
            pBAnalisis45 = value
        End Set
    End Property

    Public Property BAnalisis46 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis46
        Get
            Return pBAnalisis46
        End Get
        Set(value As String)
            pBAnalisis46 = value
        End Set
    End Property

    Public Property BAnalisis47 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis47
        Get
            Return pBAnalisis47
        End Get
        Set(value As String)
            pBAnalisis47 = value
        End Set
    End Property

    Public Property BAnalisis48 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis48
        Get
            Return pBAnalisis48
        End Get
        Set(value As String)
            pBAnalisis48 = value
        End Set
    End Property

    Public Property BAnalisis49 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis49
        Get
            Return pBAnalisis49
        End Get
        Set(value As String)
            pBAnalisis49 = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing may be assigned here, and later reads then return Nothing. Instance members called
    ''' on that result, such as Trim or Length, throw NullReferenceException, while Len and Trim
    ''' from the Visual Basic runtime treat Nothing as an empty string.
    ''' </summary>
    Public Property BAnalisis50 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis50
        Get
            Return pBAnalisis50
        End Get
        Set(value As String)
            pBAnalisis50 = value
        End Set
    End Property

    Public Property BAnalisis51 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis51
        Get
            Return pBAnalisis51
        End Get
        Set(value As String)
            pBAnalisis51 = value
        End Set
    End Property

    Public Property BAnalisis52 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis52
        Get
            Return pBAnalisis52
        End Get
        Set(value As String)
            pBAnalisis52 = value
        End Set
    End Property

    Public Property BAnalisis53 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis53
        Get
            Return pBAnalisis53
        End Get
        Set(value As String)
            pBAnalisis53 = value
        End Set
    End Property

    Public Property BAnalisis54 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis54
        Get
            Return pBAnalisis54
        End Get
        Set(value As String)
            pBAnalisis54 = value
        End Set
    End Property

    ''' <summary>
    ''' Setters run no other code, so assignment order across these properties does not matter;
    ''' setting BAnalisis55 before or after BAnalisis54 leaves the same state.
    ''' </summary>
    Public Property BAnalisis55 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis55
        Get
            Return pBAnalisis55
        End Get
        Set(value As String)
            pBAnalisis55 = value
        End Set
    End Property

    Public Property BAnalisis56 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis56
        Get
            Return pBAnalisis56
        End Get
        Set(value As String)
            pBAnalisis56 = value
        End Set
    End Property

    Public Property BAnalisis57 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis57
        Get
            Return pBAnalisis57
        End Get
        Set(value As String)
            pBAnalisis57 = value
        End Set
    End Property

    ''' <summary>
    ''' BAnalisis58 ends the plain numeric run. Each property from 31 to 58 pairs only with its own
    ''' pBAnalisis field, with the same number.
    ''' </summary>
    Public Property BAnalisis58 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis58
        Get
            Return pBAnalisis58
        End Get
        Set(value As String)
            pBAnalisis58 = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes pBAnalisis59 only; the saved value in Save_Analisis59 is kept apart.
    ''' </summary>
    Public Property BAnalisis59 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis59
        Get
            Return pBAnalisis59
        End Get
        Set(value As String)
            ' A caller that wants the saved copy to follow this value must also set
            ' Save_Analisis59, because this setter writes only pBAnalisis59.
            pBAnalisis59 = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes pBAnalisis60 only; Save_Analisis60 is not touched.
    ''' </summary>
    Public Property BAnalisis60 As String Implements brimeMex.brimeMex.Idocumento.BAnalisis60
        Get
            Return pBAnalisis60
        End Get
        Set(value As String)
            pBAnalisis60 = value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the reference it is given, and Collection is a reference type, so the
    ''' caller and this object share one list: items added or removed through either are seen by
    ''' both. Nothing here creates a Collection, so the property returns Nothing until it is set.
    ''' Microsoft.VisualBasic.Collection indexes from 1, not 0, compares string keys without regard
    ''' to case, and throws on Add with a key that is already present, while items added without a
    ''' key may repeat.
    ''' </summary>
    Public Property DBDetailsKitPrec As Collection Implements brimeMex.brimeMex.Idocumento.DBDetailsKitPrec
        Get
            ' The getter returns the field as it is, so reading Count or running For Each on the
            ' result before any set throws NullReferenceException.
            Return pDBDetailsKitPrec
        End Get
        Set(value As Collection)
            ' Assigning Nothing drops only this object's link to the list; the old Collection
            ' lives on for any other code that still holds it. Assigning a new Collection replaces
            ' the whole list and does not merge its items with the old ones.
            pDBDetailsKitPrec = value
        End Set
    End Property

    ''' <summary>
    ''' Independent of DBDetailsKitPrec: assigning or changing one list never updates the other, so
    ''' code that fills both has to keep them in step itself. The same sharing, Nothing-until-set
    ''' and 1-based indexing rules apply.
    ''' </summary>
    Public Property DBDetailsKit As Collection Implements brimeMex.brimeMex.Idocumento.DBDetailsKit
        Get
            ' Item(1) is the first element, and Item(0) or any index above Count throws an
            ' exception rather than returning Nothing.
            Return pDBDetailsKit
        End Get
        Set(value As Collection)
            ' The same Collection instance may be assigned to both DBDetailsKit and
            ' DBDetailsKitPrec. The two properties then point at one list, and an Add or Remove
            ' through either one shows in both.
            pDBDetailsKit = value
        End Set
    End Property

End Class
End Namespace
