// The coclass interfaces of the interop types: each names its default interface and the class that COM creates for it.
using System.Runtime.InteropServices;

namespace SAPbobsCOM
{
    /// <summary>
    /// Because of the CoClass attribute, writing new BOEDocumentTypesParams() in C# creates a
    /// BOEDocumentTypesParamsClass and hands it back as this interface. The body stays empty, so
    /// every member comes from IBOEDocumentTypesParams.
    /// </summary>
    [ComImport, Guid("52C659E2-94A9-4F7E-973F-6736ED369A54"), CoClass(typeof(BOEDocumentTypesParamsClass))]
    public interface BOEDocumentTypesParams : IBOEDocumentTypesParams { }
    [ComImport, Guid("2EF5C2CC-60B3-4BAD-9CFB-DFF560A49CD8"), CoClass(typeof(BOEDocumentTypeParamsClass))]
    public interface BOEDocumentTypeParams : IBOEDocumentTypeParams { }
    [ComImport, Guid("8B31D4E8-75D0-4A9B-B9A0-E5E3B8AFEF14"), CoClass(typeof(BOEDocumentTypeClass))]
    public interface BOEDocumentType : IBOEDocumentType { }
    [ComImport, Guid("66A163F3-67F6-4BAC-B5CD-2206242B1D03"), CoClass(typeof(BOEDocumentTypesClass))]
    public interface BOEDocumentTypes : IBOEDocumentTypes { }
    /// <summary>
    /// The Guid is the identity COM is asked for when a runtime object is cast to this interface.
    /// Changing it makes that query fail, and the cast throws InvalidCastException.
    /// </summary>
    [ComImport, Guid("69A3C1CD-AB2C-4059-87B9-48EC72AD9C8C"), CoClass(typeof(BOEDocumentTypesServiceClass))]
    public interface BOEDocumentTypesService : IBOEDocumentTypesService { }
    /// <summary>
    /// The Instruction types follow the same pattern as the DocumentType ones: params, params list,
    /// single item, collection and service, each bound to its own class.
    /// </summary>
    [ComImport, Guid("D186187E-EC51-4B47-86E6-4DE45C27EBFB"), CoClass(typeof(BOEInstructionsParamsClass))]
    public interface BOEInstructionsParams : IBOEInstructionsParams { }
    [ComImport, Guid("B19F688F-4F32-4A7C-BDAF-00BD9FCD7B59"), CoClass(typeof(BOEInstructionParamsClass))]
    public interface BOEInstructionParams : IBOEInstructionParams { }
    [ComImport, Guid("7D9645F3-C31A-42ED-B0E4-493D54BBEC4B"), CoClass(typeof(BOEInstructionClass))]
    public interface BOEInstruction : IBOEInstruction { }
    [ComImport, Guid("42B415C1-36BD-471B-A877-3091FED0B516"), CoClass(typeof(BOEInstructionsClass))]
    public interface BOEInstructions : IBOEInstructions { }
    [ComImport, Guid("90C44919-7C09-4242-8ECE-61A03A4F090D"), CoClass(typeof(BOEInstructionsServiceClass))]
    public interface BOEInstructionsService : IBOEInstructionsService { }
}
