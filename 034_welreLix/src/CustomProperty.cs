namespace welreLix
{
    using System;
    using System.ComponentModel;

    /// <summary>
    /// One named value that CustomPropertiesManager shows to property editors.
    /// </summary>
    public class CustomProperty
    {
        public CustomProperty(string sName, object value, bool bReadOnly, bool bVisible)
        {
            Name = sName;
            Value = value;
            ReadOnly = bReadOnly;
            Visible = bVisible;
        }

        public string Name { get; private set; }
        public object Value { get; set; }
        public bool ReadOnly { get; private set; }
        public bool Visible { get; private set; }
    }

    /// <summary>
    /// Describes a CustomProperty to property editors: its name, type and value.
    /// </summary>
    public class CustomPropertyDescriptor : PropertyDescriptor
    {
        private readonly CustomProperty m_Property;

        public CustomPropertyDescriptor(ref CustomProperty myProperty, Attribute[] attrs) : base(myProperty.Name, attrs)
        {
            m_Property = myProperty;
        }

        public override bool CanResetValue(object component) { return false; }
        public override Type ComponentType { get { return null; } }
        public override object GetValue(object component) { return m_Property.Value; }
        public override bool IsReadOnly { get { return m_Property.ReadOnly; } }
        public override bool IsBrowsable { get { return m_Property.Visible; } }
        public override Type PropertyType { get { return m_Property.Value == null ? typeof(object) : m_Property.Value.GetType(); } }
        public override void ResetValue(object component) { }
        public override void SetValue(object component, object value) { m_Property.Value = value; }
        public override bool ShouldSerializeValue(object component) { return false; }
    }

    /// <summary>
    /// Marks a class whose properties carry DefPropertyDescriptor and InKey attributes.
    /// </summary>
    [AttributeUsage(AttributeTargets.Class)]
    public class DefClassDescriptor : Attribute
    {
    }

    /// <summary>
    /// The display name and visibility of the property named KeyName.
    /// </summary>
    [AttributeUsage(AttributeTargets.Property)]
    public class DefPropertyDescriptor : Attribute
    {
        public string KeyName;
        public string LogicName;
        public bool IsVisible = true;
    }

    /// <summary>
    /// Whether the property named KeyName belongs to the key.
    /// </summary>
    [AttributeUsage(AttributeTargets.Property)]
    public class InKey : Attribute
    {
        public string KeyName;
        public bool bInkey = true;
    }
}
