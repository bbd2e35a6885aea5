/*
 * Shows a list of CustomProperty items to a designer or property grid as if they were the
 * properties of one object. CustomPropertiesManager keeps the items in its CollectionBase list,
 * and its ICustomTypeDescriptor GetProperties(Attribute[]) wraps each item in a
 * CustomPropertyDescriptor. Derived classes can declare ordinary properties. SetDefaultProperties
 * reads those through TypeDescriptor with custom descriptors bypassed and copies the visible ones
 * into the list, taking display names and visibility from DefPropertyDescriptor attributes matched
 * by KeyName. Key properties are chosen the same way through InKey attributes, and
 * CustomPropsCollectionSet holds several managers.
 */
namespace welreLix
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.ComponentModel;

    /// <summary>
    /// Items added here are what the GetProperties(Attribute[]) overload reports, while the
    /// parameterless GetProperties and all the internal lookups report the declared properties of
    /// the runtime type instead.
    /// </summary>
    public class CustomPropertiesManager : System.Collections.CollectionBase, ICustomTypeDescriptor
    {
        public void Add(CustomProperty Value)
        {
            // No duplicate check is made, so calling SetDefaultProperties twice adds every visible
            // property twice.
            List.Add(Value);
        }

        public void Remove(string Name)
        {
            foreach (CustomProperty prop in List)
            {
                if (prop.Name == Name)
                {
                    // Only the first item whose Name matches exactly (case-sensitive) is removed,
                    // and returning at once stops the enumeration over the list just changed. An
                    // unknown name leaves the list unchanged.
                    List.Remove(prop);
                    return;
                }
            }
        }

        public void SetDefaultProperties()
        {
            string sDispName;
            bool bVisible = true;

            Type oType = this.GetType();
            // CreateInstance needs a public parameterless constructor on the runtime type and
            // throws if there is none.
            object obj1 = Activator.CreateInstance(oType);
            // Passing true for noCustomTypeDesc makes TypeDescriptor ignore this class's own
            // GetProperties, so the loop sees the declared properties rather than the items it is
            // adding.
            foreach (PropertyDescriptor oProp in TypeDescriptor.GetProperties(this, true))
            {

                sDispName = "";
                bVisible = true;

                DefPropertyDescriptor oProp2;

                oProp2 = GetDefPropertyDescriptor(oProp.Name);

                if (oProp2 != null)
                {
                    sDispName = oProp2.LogicName;
                    bVisible = oProp2.IsVisible;
                }

                // Example: a property Total with a DefPropertyDescriptor whose KeyName is "Total"
                // and LogicName is "Grand total" is listed as "Grand total". With no matching
                // attribute or an empty LogicName, the descriptor's DisplayName is used instead.
                if (string.IsNullOrEmpty(sDispName))
                    sDispName = oProp.DisplayName;

                if (bVisible)
                {
                    // The value is read at this moment, and this method does not read the property
                    // again later.
                    CustomProperty Item = new CustomProperty(sDispName, oProp.GetValue(this), false, bVisible);
                    Add(Item);
                }
            }
        }

        /// <summary>
        /// oColl must not be null and is cleared first, so its previous contents are lost. A
        /// property with no InKey attribute counts as a key, and only an InKey whose bInkey is
        /// false excludes it.
        /// </summary>
        public bool GetKeyDescriptorsCollection(ref IList oColl)
        {
            bool bResult = true;
            bool bKey = true;

            oColl.Clear();
            InKey oKey;

            foreach (PropertyDescriptor oProp in TypeDescriptor.GetProperties(this, true))
            {
                oKey = GetInKeyPropertyDescriptor(oProp.Name);
                bKey = true;

                if (oKey != null)
                    bKey = oKey.bInkey;

                if (bKey)
                {
                    oColl.Add(oProp);
                }
            }

            return bResult;
        }

        /// <summary>
        /// Returns an empty string rather than null when no attribute matches or its LogicName is
        /// null.
        /// </summary>
        public string GetLogicName(string sName)
        {
            string sResult = "";

            DefPropertyDescriptor oDefProp;

            oDefProp = GetDefPropertyDescriptor(sName);

            if (oDefProp != null)
                if (oDefProp.LogicName != null)
                    sResult = oDefProp.LogicName;

            return sResult;
        }

        /// <summary>
        /// Returns null unless the runtime type carries a DefClassDescriptor attribute. The match
        /// is made on the attribute's KeyName, not on the name of the property that carries it.
        /// </summary>
        public DefPropertyDescriptor GetDefPropertyDescriptor(string sName)
        {
            DefPropertyDescriptor oResult = null;
            bool bVisible = true;

            object[] oAttrib = this.GetType().GetCustomAttributes(true);

            for (int i = 0; i < oAttrib.Length; i++)
            {
                Attribute attr1 = (Attribute)oAttrib[i];
                if (attr1 is DefClassDescriptor)
                {
                    foreach (PropertyDescriptor oProp in TypeDescriptor.GetProperties(this, true))
                    {
                        foreach (Attribute attr2 in oProp.Attributes)
                        {
                            if (attr2 is DefPropertyDescriptor)
                            {
                                DefPropertyDescriptor attrDef = attr2 as DefPropertyDescriptor;

                                if (attrDef != null && attrDef.KeyName == sName)
                                {
                                    oResult = attrDef;                                    
                                    // This break leaves only the attribute loop and the property
                                    // loop goes on, so when several properties carry the same
                                    // KeyName, the last one found is returned.
                                    break;
                                }
                            }
                            else if (attr2 is DesignOnlyAttribute)
                            {
                                DesignOnlyAttribute attrDefDO = attr2 as DesignOnlyAttribute;

                                if (attrDefDO != null)
                                {
                                    bVisible = attrDefDO.IsDesignOnly;
                                    // Stops reading that property's remaining attributes, so a
                                    // DefPropertyDescriptor placed after the DesignOnlyAttribute
                                    // in the collection is not seen.
                                    break;
                                }
                            }
                        }
                    }
                    // Only the first DefClassDescriptor triggers the scan, so the properties are
                    // searched once.
                    break;
                }
            }
            return oResult;
        }

        /// <summary>
        /// Follows the same rules as GetDefPropertyDescriptor, applied to InKey attributes: null
        /// without a DefClassDescriptor on the class, and the last KeyName match wins.
        /// </summary>
        public InKey GetInKeyPropertyDescriptor(string sName)
        {
            InKey oResult = null;

            object[] oAttrib = this.GetType().GetCustomAttributes(true);

            for (int i = 0; i < oAttrib.Length; i++)
            {
                Attribute attr1 = (Attribute)oAttrib[i];
                if (attr1 is DefClassDescriptor)
                {
                    foreach (PropertyDescriptor oProp in TypeDescriptor.GetProperties(this, true))
                    {
                        foreach (Attribute attr2 in oProp.Attributes)
                        {
                            if (attr2 is InKey)
                            {
                                InKey attrDef = attr2 as InKey;

                                if (attrDef != null && attrDef.KeyName == sName)
                                {
                                    oResult = attrDef;
                                    break;
                                }
                            }
                        }
                    }
                    break;
                }
            }
            return oResult;
        }

        // Indexer method
        public CustomProperty this[int index]
        {
            get
            {
                // The appropriate item is retrieved from the List object and
                // explicitly cast to the CustomProperty type, then returned to the 
                // caller.
                return (CustomProperty)List[index];
            }
            set
            {
                // The appropriate item is set in the List object. 
                List[index] = value;
            }
        }
        public string GetClassName()
        {
            return TypeDescriptor.GetClassName(this, true);
        }

        public AttributeCollection GetAttributes()
        {
            return TypeDescriptor.GetAttributes(this, true);
        }

        public string GetComponentName()
        {
            return TypeDescriptor.GetComponentName(this, true);
        }

        public TypeConverter GetConverter()
        {
            return TypeDescriptor.GetConverter(this, true);
        }

        public EventDescriptor GetDefaultEvent()
        {
            return TypeDescriptor.GetDefaultEvent(this, true);
        }

        public PropertyDescriptor GetDefaultProperty()
        {
            return TypeDescriptor.GetDefaultProperty(this, true);
        }

        public object GetEditor(Type editorBaseType)
        {
            return TypeDescriptor.GetEditor(this, editorBaseType, true);
        }

        public EventDescriptorCollection GetEvents(Attribute[] attributes)
        {
            return TypeDescriptor.GetEvents(this, attributes, true);
        }

        public EventDescriptorCollection GetEvents()
        {
            return TypeDescriptor.GetEvents(this, true);
        }

        /// <summary>
        /// The descriptors come from the stored items, so an empty collection yields an empty
        /// result. The attributes array is handed to each descriptor and is not used for filtering
        /// here.
        /// </summary>
        public PropertyDescriptorCollection GetProperties(Attribute[] attributes)
        {
            // Create an array to hold a PropertyDescriptor for each item
            PropertyDescriptor[] pds = new PropertyDescriptor[this.Count];
            // Iterate the list of CustomProperty objects in the collection 
            // (CustomPropertyCollection, which inherits from CollectionBase)
            for (int i = 0; i < this.Count; i++)
            {
                // Create a PropertyDescriptor for the current item and add
                // it to the array
                CustomProperty oProp = this[i];
                // oProp is a local variable, so passing it by ref cannot replace the item stored
                // in the list.
                pds[i] = new CustomPropertyDescriptor(ref oProp, attributes);
                // Writes one console line for each item, on every call.
                Console.WriteLine("Propiedad: " + oProp.Name + "; " + oProp.Value);
            }
            return new PropertyDescriptorCollection(pds);
        }

        public PropertyDescriptorCollection GetProperties()
        {
            // Unlike the overload above, this returns the class's declared properties, so callers
            // of the two overloads see different sets.
            return TypeDescriptor.GetProperties(this, true);
        }

        public object GetPropertyOwner(PropertyDescriptor pd)
        {
            // Returning this makes the manager the component that every descriptor reads from and
            // writes to.
            return this;
        }
    }

    /// <summary>
    /// Each Add returns the index at which the manager was appended.
    /// </summary>
    public class CustomPropsCollectionSet : CollectionBase
    {
        /// <summary>
        /// Add a value to the set
        /// </summary>
        public virtual int Add(CustomPropertiesManager value)
        {
            return (List.Add(value));
        }

        public virtual int Add()
        {
            // The new manager starts empty, because SetDefaultProperties is not called here.
            return (List.Add(new CustomPropertiesManager()));
        }

        public virtual CustomPropertiesManager this[int index]
        {
            get { return ((CustomPropertiesManager)List[index]); }
            set { List[index] = value; }
        }

        /// <summary>
        /// Get the items as an array
        /// </summary>
        public virtual object ToArray()
        {
            // Get Arraylist from the CollectionBase.
            ArrayList arrayListItens = new ArrayList();
            // build the array list
            arrayListItens.AddRange(List);
            // return the typed array
            return arrayListItens.ToArray(typeof(CustomPropertiesManager));
        }    
    }
}
