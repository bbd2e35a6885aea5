/*
 * Declares managed views of COM dispatch interfaces so .NET code can call an external COM
 * component through runtime-callable wrappers, with each Guid giving the interface identity the
 * runtime asks for through QueryInterface. The single-object interfaces share one shape: they
 * write their state out as an XML file or string, report an XML schema, and take XML back in. The
 * collection interfaces expose Item, an Add that returns an element, and COM enumeration so
 * foreach works. The two service interfaces tie these together: add and update take the full
 * object types, get and delete take the params types, and the list call returns a params
 * collection. Warning 1591, for public members without XML documentation, stays off until the
 * matching restore at the end.
 */
#pragma warning disable 1591

namespace SAPbobsCOM
{
    using System.Runtime.InteropServices;

    #region Attachments2_Lines Interface
    /// <summary>
    /// No InterfaceType attribute is given, so the runtime treats this and every interface below as
    /// dual and calls through vtable slots that follow the IDispatch ones in declaration order.
    /// Inserting or reordering a member shifts the slots, and calls then land on the wrong method;
    /// the TypeLibType flags only describe type-library settings and do not change this.
    /// </summary>
    [ComImport()]
    [Guid("F9D49CC8-76E7-4387-AA71-ED03A361F510"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible)]
    public interface IAttachments2_Lines
    {
        /// <summary>
        /// Add takes no arguments and returns nothing, so a failing HRESULT from the component
        /// reaches the caller only as a COMException.
        /// </summary>
        [DispId(1)]
        void Add();
        /// <summary>
        /// LineNum is a 32-bit int passed by value; no range check happens on the managed side, so
        /// an index the component rejects surfaces as a COMException.
        /// </summary>
        [DispId(2)]
        void SetCurrentLine(int LineNum);
    }
    #endregion
    #region BOEDocumentType Interface
    /// <summary>
    /// The same five XML members appear in the params and instruction interfaces below, with
    /// DispIds 1 to 5 mapping in order to to-file, to-string, schema, from-file and from-string.
    /// </summary>
    [ComImport(), Guid("8B31D4E8-75D0-4A9B-B9A0-E5E3B8AFEF14"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible)]
    public interface IBOEDocumentType
    {
        /// <summary>
        /// The file name crosses as a BSTR that is marshaled in only, and a null string becomes a
        /// null BSTR.
        /// </summary>
        [DispId(1)]
        void ToXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
        /// <summary>
        /// The marshaler converts the returned BSTR into a managed string and frees the native
        /// buffer, so callers release nothing.
        /// </summary>
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string ToXMLString();
        [DispId(3)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetXMLSchema();
        /// <summary>
        /// FromXMLFile and FromXMLString return void, so whatever they produce stays inside this
        /// COM object and must be read back through it.
        /// </summary>
        [DispId(4)]
        void FromXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
        [DispId(5)]
        void FromXMLString([In, MarshalAs(UnmanagedType.BStr)] string bstrXML);
    }
    #endregion
    #region BOEDocumentTypeParams Interface
    /// <summary>
    /// The params types have the same XML members as the full types, and the services take them
    /// wherever a record is named for get or delete.
    /// </summary>
    [ComImport()]
    [Guid("2EF5C2CC-60B3-4BAD-9CFB-DFF560A49CD8"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible)]
    public interface IBOEDocumentTypeParams
    {
        [DispId(1)]
        void ToXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string ToXMLString();
        [DispId(3)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetXMLSchema();
        [DispId(4)]
        void FromXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
        [DispId(5)]
        void FromXMLString([In, MarshalAs(UnmanagedType.BStr)] string bstrXML);
    }
    #endregion
    #region BOEDocumentTypes Interface
    /// <summary>
    /// DefaultMember("Item") lets languages with default members write collection(index) for Item,
    /// which matches DispId 0, the standard default-value dispatch ID.
    /// </summary>
    [ComImport()]
    [Guid("66A163F3-67F6-4BAC-B5CD-2206242B1D03"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible)]
    [System.Reflection.DefaultMember("Item")]
    public interface IBOEDocumentTypes : System.Collections.IEnumerable
    {
        /// <summary>
        /// DispId -4 is the standard new-enumerator ID, and the custom marshaler wraps the
        /// IEnumVARIANT the component returns in an IEnumerator, which is what lets foreach work.
        /// The new modifier hides the inherited IEnumerable member so that this COM slot is the one
        /// called.
        /// </summary>
        [TypeLibFunc(TypeLibFuncFlags.FRestricted), DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new System.Collections.IEnumerator GetEnumerator();
        /// <summary>
        /// UnmanagedType.Struct on an object parameter marshals it as a VARIANT, so an int becomes
        /// VT_I4 and a string becomes VT_BSTR; the COM side decides how it reads the index.
        /// </summary>
        [DispId(0)]
        [return: MarshalAs(UnmanagedType.Interface)]
        BOEDocumentType Item([In, MarshalAs(UnmanagedType.Struct)] object vtIndex);
        /// <summary>
        /// The returned interface pointer is wrapped in a runtime-callable wrapper that holds a COM
        /// reference until it is collected or released with Marshal.ReleaseComObject.
        /// </summary>
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.Interface)]
        BOEDocumentType Add();
        [DispId(3)]
        void ToXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
        [DispId(4)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string ToXMLString();
        [DispId(5)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetXMLSchema();
    }
    #endregion
    #region BOEDocumentTypesParams Interface
    /// <summary>
    /// Mirrors IBOEDocumentTypes but holds params elements; GetBOEDocumentTypeList returns it, so
    /// each element from iterating it can go straight to GetBOEDocumentType or
    /// DeleteBOEDocumentType.
    /// </summary>
    [ComImport()]
    [Guid("52C659E2-94A9-4F7E-973F-6736ED369A54"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible)]
    [System.Reflection.DefaultMember("Item")]
    public interface IBOEDocumentTypesParams : System.Collections.IEnumerable
    {
        [TypeLibFunc(TypeLibFuncFlags.FRestricted), DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new System.Collections.IEnumerator GetEnumerator();
        [DispId(0)]
        [return: MarshalAs(UnmanagedType.Interface)]
        BOEDocumentTypeParams Item([In, MarshalAs(UnmanagedType.Struct)] object vtIndex);
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.Interface)]
        BOEDocumentTypeParams Add();
        [DispId(3)]
        void ToXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
        [DispId(4)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string ToXMLString();
        [DispId(5)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetXMLSchema();
    }
    #endregion
    #region BOEDocumentTypesService Interface
    /// <summary>
    /// Add returns a params object, so the result of one add can feed a later get or delete without
    /// building params by hand.
    /// </summary>
    [ComImport()]
    [Guid("69A3C1CD-AB2C-4059-87B9-48EC72AD9C8C"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible)]
    public interface IBOEDocumentTypesService
    {
        /// <summary>
        /// The result is a late-bound IDispatch typed as object; the caller casts it to the
        /// interface that fits the enum value, and a wrong cast fails with InvalidCastException
        /// when QueryInterface is refused.
        /// </summary>
        [DispId(1)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object GetDataInterface([In] BOEDocumentTypesServiceDataInterfaces enumMSDI);
        /// <summary>
        /// The XML variants take a file path or an XML string instead of an enum value, and their
        /// result needs the same cast.
        /// </summary>
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object GetDataInterfaceFromXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
        [DispId(3)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object GetDataInterfaceFromXMLString([In, MarshalAs(UnmanagedType.BStr)] string bstrXMLString);
        /// <summary>
        /// Dispatch IDs jump from 3 to 10 here; late-bound callers depend on these exact numbers,
        /// so they must match the component and cannot be renumbered to close the gap.
        /// </summary>
        [DispId(10)]
        [return: MarshalAs(UnmanagedType.Interface)]
        BOEDocumentTypeParams AddBOEDocumentType([In, MarshalAs(UnmanagedType.Interface)] BOEDocumentType pIBOEDocumentType);
        [DispId(11)]
        void UpdateBOEDocumentType([In, MarshalAs(UnmanagedType.Interface)] BOEDocumentType pIBOEDocumentType);
        /// <summary>
        /// Delete returns nothing, so a failure is reported only as a COMException.
        /// </summary>
        [DispId(12)]
        void DeleteBOEDocumentType([In, MarshalAs(UnmanagedType.Interface)] BOEDocumentTypeParams pIBOEDocumentTypeParams);
        [DispId(13)]
        [return: MarshalAs(UnmanagedType.Interface)]
        BOEDocumentType GetBOEDocumentType([In, MarshalAs(UnmanagedType.Interface)] BOEDocumentTypeParams pIBOEDocumentTypeParams);
        /// <summary>
        /// Takes no arguments; the collection it returns supports foreach through its DispId -4
        /// enumerator.
        /// </summary>
        [DispId(14)]
        [return: MarshalAs(UnmanagedType.Interface)]
        BOEDocumentTypesParams GetBOEDocumentTypeList();
    }
    #endregion
    #region BOEInstruction Interface
    /// <summary>
    /// Has the same members and DispIds as IBOEDocumentType, but the Guid differs, so the two are
    /// separate COM interfaces and a cast from one to the other fails.
    /// </summary>
    [ComImport(), Guid("7D9645F3-C31A-42ED-B0E4-493D54BBEC4B"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible)]
    public interface IBOEInstruction
    {
        [DispId(1)]
        void ToXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string ToXMLString();
        [DispId(3)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetXMLSchema();
        [DispId(4)]
        void FromXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
        [DispId(5)]
        void FromXMLString([In, MarshalAs(UnmanagedType.BStr)] string bstrXML);
    }
    #endregion
    #region BOEInstructionParams Interface
    [ComImport()]
    [Guid("B19F688F-4F32-4A7C-BDAF-00BD9FCD7B59"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible)]
    public interface IBOEInstructionParams
    {
        [DispId(1)]
        void ToXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string ToXMLString();
        [DispId(3)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetXMLSchema();
        [DispId(4)]
        void FromXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
        [DispId(5)]
        void FromXMLString([In, MarshalAs(UnmanagedType.BStr)] string bstrXML);
    }
    #endregion
    #region BOEInstructions Interface
    /// <summary>
    /// Follows the IBOEDocumentTypes collection pattern, with instruction elements in place of
    /// document-type elements.
    /// </summary>
    [ComImport()]
    [Guid("42B415C1-36BD-471B-A877-3091FED0B516"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible)]
    [System.Reflection.DefaultMember("Item")]
    public interface IBOEInstructions : System.Collections.IEnumerable
    {
        [TypeLibFunc(TypeLibFuncFlags.FRestricted), DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new System.Collections.IEnumerator GetEnumerator();
        [DispId(0)]
        [return: MarshalAs(UnmanagedType.Interface)]
        BOEInstruction Item([In, MarshalAs(UnmanagedType.Struct)] object vtIndex);
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.Interface)]
        BOEInstruction Add();
        [DispId(3)]
        void ToXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
        [DispId(4)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string ToXMLString();
        [DispId(5)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetXMLSchema();
    }
    #endregion
    #region BOEInstructionsParams Interface
    [ComImport()]
    [Guid("D186187E-EC51-4B47-86E6-4DE45C27EBFB"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible)]
    [System.Reflection.DefaultMember("Item")]
    public interface IBOEInstructionsParams : System.Collections.IEnumerable
    {
        [TypeLibFunc(TypeLibFuncFlags.FRestricted), DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new System.Collections.IEnumerator GetEnumerator();
        [DispId(0)]
        [return: MarshalAs(UnmanagedType.Interface)]
        BOEInstructionParams Item([In, MarshalAs(UnmanagedType.Struct)] object vtIndex);
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.Interface)]
        BOEInstructionParams Add();
        [DispId(3)]
        void ToXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
        [DispId(4)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string ToXMLString();
        [DispId(5)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetXMLSchema();
    }
    #endregion
    #region BOEInstructionsService Interface
    /// <summary>
    /// Matches the document-type service member for member, including the DispId gap from 3 to 10.
    /// </summary>
    [ComImport()]
    [Guid("90C44919-7C09-4242-8ECE-61A03A4F090D"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible)]
    public interface IBOEInstructionsService
    {
        /// <summary>
        /// The enum is passed by value as its underlying integer, so an undefined value reaches the
        /// component without any managed check.
        /// </summary>
        [DispId(1)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object GetDataInterface([In] BOEInstructionsServiceDataInterfaces enumMSDI);
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object GetDataInterfaceFromXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
        [DispId(3)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object GetDataInterfaceFromXMLString([In, MarshalAs(UnmanagedType.BStr)] string bstrXMLString);
        [DispId(10)]
        [return: MarshalAs(UnmanagedType.Interface)]
        BOEInstructionParams AddBOEInstruction([In, MarshalAs(UnmanagedType.Interface)] BOEInstruction pIBOEInstruction);
        [DispId(11)]
        void UpdateBOEInstruction([In, MarshalAs(UnmanagedType.Interface)] BOEInstruction pIBOEInstruction);
        [DispId(12)]
        void DeleteBOEInstruction([In, MarshalAs(UnmanagedType.Interface)] BOEInstructionParams pIBOEInstructionParams);
        [DispId(13)]
        [return: MarshalAs(UnmanagedType.Interface)]
        BOEInstruction GetBOEInstruction([In, MarshalAs(UnmanagedType.Interface)] BOEInstructionParams pIBOEInstructionParams);
        [DispId(14)]
        [return: MarshalAs(UnmanagedType.Interface)]
        BOEInstructionsParams GetBOEInstructionList();
    }
    #endregion
    #region BOEPortfolio Interface
    /// <summary>
    /// Only the XML member set is declared here, and nothing else in these declarations takes or
    /// returns this type.
    /// </summary>
    [ComImport()]
    [Guid("5201BD7B-9B02-4E38-A8DE-68A94C21E044"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible)]
    public interface IBOEPortfolio
    {
        [DispId(1)]
        void ToXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
        [DispId(2)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string ToXMLString();
        [DispId(3)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetXMLSchema();
        [DispId(4)]
        void FromXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);
        /// <summary>
        /// FromXMLString takes the XML text itself while FromXMLFile takes a path, so the two
        /// cannot stand in for each other.
        /// </summary>
        [DispId(5)]
        void FromXMLString([In, MarshalAs(UnmanagedType.BStr)] string bstrXML);
    }
    #endregion
}
#pragma warning restore 1591
