/*
 * Declares a creatable COM-imported class whose single method, Mostrar, the runtime forwards to
 * the underlying COM object.
 */
using System;
using System.Runtime.InteropServices;

namespace Evtazo
{
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[Guid("BAC32336-5A2F-4F18-A6AE-A57243CC064A")]
	[ComImport]
	public class FlexAboutClass : _FlexAbout, FlexAbout
	{
		[DispId(1610809344)]
		public virtual extern void Mostrar();
	}
}
