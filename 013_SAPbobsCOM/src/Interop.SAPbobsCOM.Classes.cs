/*
 * Declares the managed interop types for a COM server's BOE document type and BOE instruction
 * objects, so that .NET code can create and call them. Each [ComImport] class is bound to its COM
 * class by its Guid, and each extern InternalCall method is forwarded by the runtime to the COM
 * method with the matching DispId. Each group has the same four shapes: an item object, a params
 * object, a collection of each, and a service class. The service class's signatures tie them
 * together: Add returns a params object, and Get and Delete take one back, while Update takes the
 * full item.
 */
using System;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Reflection;

namespace SAPbobsCOM
{

	/// <summary>
	/// Enumerable collection of BOE document type params, as returned by
	/// BOEDocumentTypesServiceClass.GetBOEDocumentTypeList. ClassInterfaceType.None means no class
	/// interface is generated, so callers reach the members only through the implemented
	/// interfaces. The Guid must stay equal to the COM class id, or activation and casting to this
	/// type fail.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ComImport]
	[Guid("3AEDA9F1-8EF6-43CD-9E15-5353E322CBC5")]
	[DefaultMember("Item")]
	public class BOEDocumentTypesParamsClass : IBOEDocumentTypesParams, BOEDocumentTypesParams, IEnumerable 
	{

		/// <summary>
		/// DispId -4 is the standard COM new-enumerator id. The custom marshaler wraps the returned
		/// IEnumVARIANT as an IEnumerator, which lets foreach walk the collection; FRestricted
		/// hides the member from late-bound browsing.
		/// </summary>
		[DispId(-4)]
		[TypeLibFunc(TypeLibFuncFlags.FRestricted)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a" )]
		public extern virtual IEnumerator GetEnumerator();

		/// <summary>
		/// DispId 0 marks this as the COM default value member, which together with
		/// DefaultMember("Item") lets languages that honour it index the collection directly. The
		/// index is marshalled as a VARIANT, so the COM server decides which index types and ranges
		/// it accepts.
		/// </summary>
		[DispId(0)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public extern virtual BOEDocumentTypeParams Item([In, MarshalAs(UnmanagedType.Struct)] object vtIndex);

		/// <summary>
		/// Takes no argument and returns the new BOEDocumentTypeParams entry, which the caller then
		/// fills in.
		/// </summary>
		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public extern virtual BOEDocumentTypeParams Add();

		/// <summary>
		/// The three XML members serialise the whole collection: ToXMLFile writes to the given
		/// path, ToXMLString returns the text as a BSTR, and GetXMLSchema returns the schema text.
		/// </summary>
		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void ToXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);

		[DispId(4)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public extern virtual string ToXMLString();

		[DispId(5)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public extern virtual string GetXMLSchema();
	}

	/// <summary>
	/// Params object for a single BOE document type, passed to and returned from the service's Add,
	/// Get and Delete calls. Unlike the collection it can also load its state from XML.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ComImport]
	[Guid("AACFE7C7-4C51-4E08-9A50-77CEC0726F9D")]
	public class BOEDocumentTypeParamsClass : IBOEDocumentTypeParams, BOEDocumentTypeParams 
	{

		[DispId(1)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void ToXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);

		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public extern virtual string ToXMLString();

		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public extern virtual string GetXMLSchema();

		/// <summary>
		/// FromXMLFile and FromXMLString fill this object from XML. The DispIds 1 to 5 must match
		/// the server's dispatch table, so reordering or renumbering breaks late-bound calls.
		/// </summary>
		[DispId(4)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void FromXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);

		[DispId(5)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void FromXMLString([In, MarshalAs(UnmanagedType.BStr)] string bstrXML);
	}

	/// <summary>
	/// Full BOE document type object, the one passed to AddBOEDocumentType and
	/// UpdateBOEDocumentType. It has the same XML round-trip members as the params object, so an
	/// instance can be saved with ToXMLString and rebuilt with FromXMLString.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ComImport]
	[Guid("43E1924B-908C-47AC-AF47-392990D1C595")]
	public class BOEDocumentTypeClass : IBOEDocumentType, BOEDocumentType 
	{

		[DispId(1)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void ToXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);

		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public extern virtual string ToXMLString();

		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public extern virtual string GetXMLSchema();

		[DispId(4)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void FromXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);

		[DispId(5)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void FromXMLString([In, MarshalAs(UnmanagedType.BStr)] string bstrXML);
	}

	/// <summary>
	/// Enumerable, indexable collection of full BOE document type objects, with the same
	/// enumerator, default-member and XML pattern as the params collection.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ComImport]
	[DefaultMember("Item")]
	[Guid("2881FC91-D925-4356-BC22-FEE6F9CB5C93")]
	public class BOEDocumentTypesClass : IBOEDocumentTypes, BOEDocumentTypes, IEnumerable 
	{

		[DispId(-4)]
		[TypeLibFunc(TypeLibFuncFlags.FRestricted)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a" )]
		public extern virtual IEnumerator GetEnumerator();

		[DispId(0)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public extern virtual BOEDocumentType Item([In, MarshalAs(UnmanagedType.Struct)] object vtIndex);

		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public extern virtual BOEDocumentType Add();

		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void ToXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);

		[DispId(4)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public extern virtual string ToXMLString();

		[DispId(5)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public extern virtual string GetXMLSchema();
	}

	/// <summary>
	/// Service entry point for BOE document types. Members with DispIds 1 to 3 build blank or
	/// XML-loaded objects, and members with DispIds 10 to 14 carry out add, update, delete, get and
	/// list on the server.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[Guid("91C26477-3CFA-40A4-A1E5-564C0E996866")]
	[ComImport]
	public class BOEDocumentTypesServiceClass : IBOEDocumentTypesService, BOEDocumentTypesService 
	{

		/// <summary>
		/// Returns an IDispatch object whose type depends on enumMSDI, for example
		/// boedtsBOEDocumentType gives an object the caller casts to BOEDocumentType. Because the
		/// return is typed object, a cast to the wrong interface fails only at run time.
		/// </summary>
		[DispId(1)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		public extern virtual object GetDataInterface([In] BOEDocumentTypesServiceDataInterfaces enumMSDI);

		/// <summary>
		/// Like GetDataInterface, but the object type and its contents come from the XML file at
		/// the given path instead of from an enum value.
		/// </summary>
		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		public extern virtual object GetDataInterfaceFromXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);

		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		public extern virtual object GetDataInterfaceFromXMLString([In, MarshalAs(UnmanagedType.BStr)] string bstrXMLString);

		/// <summary>
		/// Sends a filled BOEDocumentType to the server and returns a params object that later
		/// calls to GetBOEDocumentType or DeleteBOEDocumentType can take.
		/// </summary>
		[DispId(10)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public extern virtual BOEDocumentTypeParams AddBOEDocumentType([In, MarshalAs(UnmanagedType.Interface)] BOEDocumentType pIBOEDocumentType);

		/// <summary>
		/// Update takes the full object rather than a params object, so the object sent must carry
		/// both its identifying values and the changed data.
		/// </summary>
		[DispId(11)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void UpdateBOEDocumentType([In, MarshalAs(UnmanagedType.Interface)] BOEDocumentType pIBOEDocumentType);

		[DispId(12)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void DeleteBOEDocumentType([In, MarshalAs(UnmanagedType.Interface)] BOEDocumentTypeParams pIBOEDocumentTypeParams);

		/// <summary>
		/// Returns a full BOEDocumentType for the entry that the given params object identifies.
		/// </summary>
		[DispId(13)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public extern virtual BOEDocumentType GetBOEDocumentType([In, MarshalAs(UnmanagedType.Interface)] BOEDocumentTypeParams pIBOEDocumentTypeParams);

		/// <summary>
		/// Returns the params collection, which can be enumerated and each entry passed back to
		/// GetBOEDocumentType.
		/// </summary>
		[DispId(14)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public extern virtual BOEDocumentTypesParams GetBOEDocumentTypeList();
	}

	/// <summary>
	/// Selects which object GetDataInterface creates. The numeric values are part of the COM
	/// contract, so they must not be renumbered.
	/// </summary>
	[Guid("370534AF-33C0-4115-BB47-93A22DF4BD92")]
	public enum BOEDocumentTypesServiceDataInterfaces 
	{
		/// <summary>
		/// Value 0 asks for the collection of full objects, and values 1 to 3 ask for the single
		/// object, the params collection and the single params object in that order.
		/// </summary>
		boedtsBOEDocumentTypes = 0,
		boedtsBOEDocumentType = 1,
		boedtsBOEDocumentTypesParams = 2,
		boedtsBOEDocumentTypeParams = 3
	}

	/// <summary>
	/// Params collection for BOE instructions, as returned by GetBOEInstructionList, and built the
	/// same way as BOEDocumentTypesParamsClass.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ComImport]
	[DefaultMember("Item")]
	[Guid("3A885103-AEDA-4C4F-B022-5856280120E4")]
	public class BOEInstructionsParamsClass : IBOEInstructionsParams, BOEInstructionsParams, IEnumerable 
	{

		[DispId(-4)]
		[TypeLibFunc(TypeLibFuncFlags.FRestricted)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a" )]
		public extern virtual IEnumerator GetEnumerator();

		/// <summary>
		/// Default member with a VARIANT index; the index types and ranges it accepts are decided
		/// by the COM server.
		/// </summary>
		[DispId(0)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public extern virtual BOEInstructionParams Item([In, MarshalAs(UnmanagedType.Struct)] object vtIndex);

		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public extern virtual BOEInstructionParams Add();

		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void ToXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);

		[DispId(4)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public extern virtual string ToXMLString();

		[DispId(5)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public extern virtual string GetXMLSchema();
	}

	/// <summary>
	/// Params object for one BOE instruction, used with AddBOEInstruction, GetBOEInstruction and
	/// DeleteBOEInstruction, and loadable from XML.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ComImport]
	[Guid("96E89849-244E-4125-BBC0-A76FDCA14541")]
	public class BOEInstructionParamsClass : IBOEInstructionParams, BOEInstructionParams 
	{

		[DispId(1)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void ToXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);

		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public extern virtual string ToXMLString();

		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public extern virtual string GetXMLSchema();

		[DispId(4)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void FromXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);

		[DispId(5)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void FromXMLString([In, MarshalAs(UnmanagedType.BStr)] string bstrXML);
	}

	/// <summary>
	/// Full BOE instruction object, the type sent to AddBOEInstruction and UpdateBOEInstruction and
	/// returned by GetBOEInstruction.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ComImport]
	[Guid("F7120F70-F18D-4333-90A5-638B1A9AEC33")]
	public class BOEInstructionClass : IBOEInstruction, BOEInstruction 
	{

		[DispId(1)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void ToXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);

		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public extern virtual string ToXMLString();

		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public extern virtual string GetXMLSchema();

		[DispId(4)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void FromXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);

		[DispId(5)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void FromXMLString([In, MarshalAs(UnmanagedType.BStr)] string bstrXML);
	}

	/// <summary>
	/// Enumerable, indexable collection of full BOE instruction objects, whose Add returns a new
	/// BOEInstruction.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ComImport]
	[Guid("70AAB8A0-854F-478F-AC71-FA6DACF944B6")]
	[DefaultMember("Item")]
	public class BOEInstructionsClass : IBOEInstructions, BOEInstructions, IEnumerable 
	{

		[DispId(-4)]
		[TypeLibFunc(TypeLibFuncFlags.FRestricted)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a" )]
		public extern virtual IEnumerator GetEnumerator();

		[DispId(0)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public extern virtual BOEInstruction Item([In, MarshalAs(UnmanagedType.Struct)] object vtIndex);

		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public extern virtual BOEInstruction Add();

		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void ToXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);

		[DispId(4)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public extern virtual string ToXMLString();

		[DispId(5)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public extern virtual string GetXMLSchema();
	}

	/// <summary>
	/// Service for BOE instructions, with the same layout as the document type service. DispIds 1
	/// to 3 are the factory members and 10 to 14 are the server operations.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[Guid("20FCD3D2-7B7C-444D-B051-B11AC431F4CA")]
	[ComImport]
	public class BOEInstructionsServiceClass : IBOEInstructionsService, BOEInstructionsService 
	{

		/// <summary>
		/// The returned IDispatch must be cast to the interface that matches enumMSDI, for example
		/// boeisBOEInstructionParams gives a BOEInstructionParams.
		/// </summary>
		[DispId(1)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		public extern virtual object GetDataInterface([In] BOEInstructionsServiceDataInterfaces enumMSDI);

		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		public extern virtual object GetDataInterfaceFromXMLFile([In, MarshalAs(UnmanagedType.BStr)] string bstrFileName);

		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		public extern virtual object GetDataInterfaceFromXMLString([In, MarshalAs(UnmanagedType.BStr)] string bstrXMLString);

		/// <summary>
		/// Returns the params object of the stored instruction, which is the handle that Get and
		/// Delete expect.
		/// </summary>
		[DispId(10)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public extern virtual BOEInstructionParams AddBOEInstruction([In, MarshalAs(UnmanagedType.Interface)] BOEInstruction pIBOEInstruction);

		[DispId(11)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void UpdateBOEInstruction([In, MarshalAs(UnmanagedType.Interface)] BOEInstruction pIBOEInstruction);

		[DispId(12)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public extern virtual void DeleteBOEInstruction([In, MarshalAs(UnmanagedType.Interface)] BOEInstructionParams pIBOEInstructionParams);

		[DispId(13)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public extern virtual BOEInstruction GetBOEInstruction([In, MarshalAs(UnmanagedType.Interface)] BOEInstructionParams pIBOEInstructionParams);

		/// <summary>
		/// Lists the instruction params, and each entry can be fed to GetBOEInstruction or
		/// DeleteBOEInstruction.
		/// </summary>
		[DispId(14)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public extern virtual BOEInstructionsParams GetBOEInstructionList();
	}

	/// <summary>
	/// Factory selector for BOEInstructionsServiceClass.GetDataInterface. Its values 0 to 3 follow
	/// the same order as the document type enum.
	/// </summary>
	[Guid("1A5BBF06-E9FA-4B7D-9272-AC4D346F4A74")]
	public enum BOEInstructionsServiceDataInterfaces 
	{
		boeisBOEInstructions = 0,
		boeisBOEInstruction = 1,
		boeisBOEInstructionsParams = 2,
		boeisBOEInstructionParams = 3
	}
}
