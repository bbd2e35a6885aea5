Imports System.Reflection
Imports System.Reflection.Emit

''' <summary>
''' Test helper: builds at run time a plain class for an interface of brimeMex (properties only),
''' one field a property, as the business objects that hand their data to the data layer do.
''' Strings start as "", dates as 1900-01-01 (the program's empty date) and VB Collections empty.
''' </summary>
Public Module Ficticio
    ''' <summary>
    ''' One run-only dynamic assembly and module holds every generated class for the test run.
    ''' </summary>
    Private ReadOnly Modulo As ModuleBuilder = AppDomain.CurrentDomain.DefineDynamicAssembly(New AssemblyName("Ficticios"), AssemblyBuilderAccess.Run).DefineDynamicModule("Ficticios")
    ''' <summary>
    ''' Maps each interface to its generated class. DefineType rejects a second type of the same
    ''' name, so each interface must be built only once.
    ''' </summary>
    Private ReadOnly Tipos As New Dictionary(Of Type, Type)

    Public Function Nuevo(Of T)() As T
        Dim tipo As Type
        ' The lock stops two threads from building the same interface at the same time.
        SyncLock Tipos
            If Not Tipos.TryGetValue(GetType(T), tipo) Then
                tipo = Construir(GetType(T))
                Tipos(GetType(T)) = tipo
            End If
        End SyncLock
        ' Every instance gets fresh defaults. Members of other value types stay at zero or False,
        ' and members of other reference types stay Nothing.
        Dim o As Object = Activator.CreateInstance(tipo)
        For Each p As PropertyInfo In tipo.GetProperties()
            If p.PropertyType Is GetType(String) Then p.SetValue(o, "")
            If p.PropertyType Is GetType(Collection) Then p.SetValue(o, New Collection)
            If p.PropertyType Is GetType(Date) Then p.SetValue(o, #1/1/1900#)
        Next
        Return CType(o, T)
    End Function

    Private Function Construir(i As Type) As Type
        ' These attributes let each accessor implement the interface member: public, virtual,
        ' final, in a new slot.
        Const Metodo As MethodAttributes = MethodAttributes.Public Or MethodAttributes.Virtual Or MethodAttributes.Final Or
            MethodAttributes.HideBySig Or MethodAttributes.NewSlot Or MethodAttributes.SpecialName
        Dim tb As TypeBuilder = Modulo.DefineType("Ficticio_" & i.Name, TypeAttributes.Public Or TypeAttributes.Class, GetType(Object), {i})
        ' GetProperties on an interface lists only the properties it declares, not those of
        ' interfaces it inherits.
        For Each p As PropertyInfo In i.GetProperties()
            Dim campo As FieldBuilder = tb.DefineField("_" & p.Name, p.PropertyType, FieldAttributes.Private)
            Dim pb As PropertyBuilder = tb.DefineProperty(p.Name, PropertyAttributes.None, p.PropertyType, Type.EmptyTypes)
            If p.CanRead Then
                Dim g As MethodBuilder = tb.DefineMethod("get_" & p.Name, Metodo, p.PropertyType, Type.EmptyTypes)
                Dim il As ILGenerator = g.GetILGenerator()
                ' The getter loads this, reads the backing field and returns it.
                il.Emit(OpCodes.Ldarg_0) : il.Emit(OpCodes.Ldfld, campo) : il.Emit(OpCodes.Ret)
                pb.SetGetMethod(g)
                ' DefineMethodOverride binds the accessor to the interface method explicitly,
                ' whatever its name.
                tb.DefineMethodOverride(g, p.GetGetMethod())
            End If
            If p.CanWrite Then
                Dim s As MethodBuilder = tb.DefineMethod("set_" & p.Name, Metodo, Nothing, {p.PropertyType})
                Dim il As ILGenerator = s.GetILGenerator()
                ' The setter stores argument 1, the value, into the backing field.
                il.Emit(OpCodes.Ldarg_0) : il.Emit(OpCodes.Ldarg_1) : il.Emit(OpCodes.Stfld, campo) : il.Emit(OpCodes.Ret)
                pb.SetSetMethod(s)
                tb.DefineMethodOverride(s, p.GetSetMethod())
            End If
        Next
        Return tb.CreateType()
    End Function
End Module
