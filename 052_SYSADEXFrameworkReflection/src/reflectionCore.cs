using System;
using System.Collections.Generic;
using System.Reflection;

namespace SYSADEX.Framework.Reflection
{
    /// <summary>
    /// utilidades para reflection
    /// </summary>
    public class reflectionCore : IDisposable
    {
        // propiedades de instancia
        private object moObject;
        // diccionario de miembros
        private IDictionary<string, MemberInfo> mList;

        /// <summary>
        /// constructor de instancia
        /// </summary>
        public reflectionCore()
        {
            // vaciar propiedades
            this.moObject = null;
            // The dictionary is keyed by member name with the default case-sensitive string
            // comparer, so lookups in getValue and setValue must match the member name's exact
            // casing. Every prepare overload clears it and refills it, so only the most recent
            // prepare call decides which names are reachable. The parameterless-list prepare keeps
            // only the first member found for a name and skips methods, so it can also hold
            // events, constructors or nested types, which getValue and setValue ignore. The other
            // overloads call Add, which throws ArgumentException if two public properties share a
            // name, for example an overloaded indexer or a property hidden with new. The overload
            // that takes a string includes a property when its name appears anywhere inside that
            // text. With "IdCliente,Nombre", the properties Id, IdCliente and Nombre are all
            // included.
            this.mList = new Dictionary<string, MemberInfo>();
        }

        /// <summary>
        /// prepara la instancia de reflectionCore para acceder a los miembros de un objeto.
        /// se establecen las propiedades o miembros que seran accedidos
        /// a través del objeto
        /// </summary>
        /// <param name="oObject">objeto al que se accedera</param>
        public void prepare(Object oObject)
        {
            // indica que todos los miembros públicos, serán accedidos
            if (oObject != null)
            {
                // establecer el objeto
                moObject = oObject;
                // tipo del objeto
                Type mType = oObject.GetType();
                // limpiar la lista de miembros
                this.mList.Clear();
                // obtener los miembros de instancia publicos de la clase asociada al objeto
                MemberInfo[] aMembers = mType.GetMembers();
                // recorrer los members
                for (int c = 0; c < aMembers.Length; c++)
                {
                    // obtener el member
                    MemberInfo oMember = aMembers[c];
                    // si no esta en el diccionario y no es un metodo
                    if (this.mList.ContainsKey(oMember.Name) == false
                        && oMember.MemberType.ToString() != "Method")
                    {
                        // a incluir el member
                        this.mList.Add(oMember.Name, oMember);
                    } // if
                } // for
            }
            else
            {
                // lanzar un error
                throw new Exception("El parámetro oObject no puede ser nulo, en reflectionCore.prepare()");
            } // if
        } // f:prepare

        /// <summary>
        /// prepara el objeto de reflectionCore para acceder a un grupo específico de miembros (propiedades) de un objeto
        /// </summary>
        /// <param name="oObject">instancia hacia la que se accedera</param>
        /// <param name="slstProps">texto con los nombres de las propiedades a las que se accedera</param>
        public void prepare(Object oObject, string slstProps)
        {
            // validar el objeto
            if (oObject != null)
            {
                // establecer el objeto
                moObject = oObject;
                // tipo del objeto
                Type oType = oObject.GetType();
                // limpiar la lista de miembros
                this.mList.Clear();
                // obtener las properties
                PropertyInfo[] aProps = oType.GetProperties();
                // recorrer las properties
                for (int c = 0; c < aProps.Length; c++)
                {
                    // obtener la property
                    PropertyInfo prop = aProps[c];
                    // si esta en la lista
                    if (slstProps.Contains(prop.Name) == true)
                    {
                        // incluir en la lista de miembros
                        this.mList.Add(prop.Name, prop);
                    } // if
                } // for
            }
            else
            {
                // lanzar excepcion
                throw new Exception("El parámetro tipo 'oObject' no puede ser nulo, en 'reflectionCore.prepare()'");
            } // if
        } // f:prepare

        /// <summary>
        /// prepara el objeto de reflectionCore para acceder a un grupo específico de miembros (propiedades) de un objeto
        /// </summary>
        /// <param name="oObject">instancia hacia la que se accedera</param>
        /// <param name="lstProps">lista de propiedades a las que se accedera</param>
        public void prepare(Object oObject, IList<String> lstProps)
        {
            // validar el objeto
            if (oObject != null)
            {
                // establecer el objeto
                moObject = oObject;
                // tipo del objeto
                Type oType = oObject.GetType();
                // limpiar la lista de miembros
                this.mList.Clear();
                // obtener las properties
                PropertyInfo[] aProps = oType.GetProperties();
                // recorrer las properties
                for (int c = 0; c < aProps.Length; c++)
                {
                    // obtener la property
                    PropertyInfo prop = aProps[c];
                    // si esta en la lista
                    if (lstProps.Contains(prop.Name) == true)
                    {
                        // incluir en la lista de miembros
                        this.mList.Add(prop.Name, prop);
                    } // if
                } // for
            }
            else
            {
                // lanzar excepcion
                throw new Exception("El parámetro tipo 'oObject' no puede ser nulo, en 'reflectionCore.prepare()'");
            } // if
        } // f:prepare

        /// <summary>
        /// prepara el objeto de reflectionCore para acceder a todas las propiedades públicas de un tipo
        /// </summary>
        /// <param name="TypeObject">tipo cuyas propiedades seran accedidas</param>
        public void prepare(Type TypeObject)
        {
            // validar el objeto
            if (TypeObject != null)
            {
                // limpiar la lista de miembros
                this.mList.Clear();
                // obtener las properties
                PropertyInfo[] aProps = TypeObject.GetProperties();
                // recorrer las properties
                for (int c = 0; c < aProps.Length; c++)
                {
                    // obtener la property
                    PropertyInfo prop = aProps[c];
                    // incluir en la lista de miembros
                    this.mList.Add(prop.Name, prop);
                } // for
            }
            else
            {
                // lanzar excepcion
                throw new Exception("El parámetro tipo 'TypeObject' no puede ser nulo, en reflectionCore.prepare()");
            } // if
        } // f:prepare

        /// <summary>
        /// establece un objeto hacia el cual se van a dirigir los accesos
        /// </summary>
        /// <param name="oObject">objeto a los que se accedera</param>
        public void setObject(object oObject)
        {
            // establecer
            this.moObject = oObject;
        } // f:setObject

        /// <summary>
        /// regresa el valor de un miembro interno del objeto activo
        /// </summary>
        /// <param name="sPropName">nombre de la propiedad</param>
        /// <returns>valor devuelto en el accesados</returns>
        public object getValue(String sPropName)
        {
            // valor de retorno
            Object oValue = null;
            // buscar el miebro
            MemberInfo mem = null;
            // si lo encontro
            this.mList.TryGetValue(sPropName, out mem);
            // A null result has four causes: the name was not prepared, the property has no public
            // getter, the member is neither a property nor a field, or the member's value really
            // is null. The caller cannot tell these apart. The read goes against moObject,
            // whichever object prepare or setObject assigned last. prepare(Type) does not assign
            // it, so setObject must be called before reading an instance member. Otherwise
            // reflection throws TargetException for the null target. If the getter itself throws,
            // the exception arrives wrapped in TargetInvocationException.
            if (mem != null)
            {
                // si es una propiedad
                if (mem is PropertyInfo)
                {
                    // obtener la propiedad
                    PropertyInfo prop = (PropertyInfo)mem;
                    // configurar un member vacio
                    MethodBase method = null;
                    // obtener el metodo get
                    method = prop.GetGetMethod();
                    // si lo obtuvo correctamente
                    if (method != null)
                    {
                        // acceder y obtener el valor, sin parámetros
                        oValue = method.Invoke(this.moObject, null);
                    } // if
                }
                else if (mem is FieldInfo)
                {
                    // obtener el campo
                    FieldInfo field = (FieldInfo)mem;
                    // obtener el value
                    oValue = field.GetValue(this.moObject);
                } // if
                // regresar el valor desde el objeto activo
                return oValue;
            }
            else
            {
                // regresar el valor sin cambio
                return oValue;
            } // if
        } // f:getValue

        /// <summary>
        /// establece un valor para una propiedad interna del objeto activo
        /// </summary>
        /// <param name="sPropName">nombre de la propiedad</param>
        /// <param name="Value">valor a asignar</param>
        public void setValue(String sPropName, object Value)
        {
            // mbuscar el miebro
            MemberInfo mem = null;
            // asignar la propiedad
            this.mList.TryGetValue(sPropName, out mem);
            // si encontrò la propiedad
            if (mem != null)
            {
                // si es una propiedad de objeto
                if (mem is PropertyInfo)
                {
                    // obtener la propiedad
                    PropertyInfo prop = (PropertyInfo)mem;
                    // obtener el metodo de sssignación
                    MethodInfo oSetMethod = prop.GetSetMethod();
                    // si la propiedad admite asignación
                    if (oSetMethod != null)
                    {
                        // lista de argumentos
                        List<Object> oParams = new List<object>();
                        // add argumento
                        oParams.Add(Value);
                        // citar los parámetros
                        Object[] args = oParams.ToArray();
                        // invocar
                        oSetMethod.Invoke(this.moObject, args);
                    } // if
                }
                else if (mem is FieldInfo)
                {
                    // obtener el campo
                    FieldInfo field = (FieldInfo)mem;
                    // obtener el value
                    field.SetValue(this.moObject, Value);
                } // if
            } // if
        } // f:setValue

        public object Invoke(string sMethodName)
        {
            return null;
        }

        /// <summary>
        /// liberar los recursos de la instancia
        /// </summary>
        public void Dispose()
        {
            // limpiar diccionario
            this.mList.Clear();
            // nulificar diccionario
            this.mList = null;
            // nulificar referencia
            this.moObject = null;
        } // f:Dispose
    } // c:reflectionCore
} // ns:SYSADEX.Framework.Reflection
