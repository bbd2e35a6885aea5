using System.Runtime.InteropServices;

namespace Evtazo
{
    // The coclass and event interfaces that the interop sources above name and do not hold. A coclass
    // interface carries its default interface's GUID and adds no members, as each *Class declares.

    [ComImport, Guid("EDAA970A-852C-45E6-A79E-651E80986614"), CoClass(typeof(FlexQueryClass))]
    public interface FlexQuery : _FlexQuery { }

    [ComImport, Guid("2B4992B7-AD28-44AE-88AC-84CC2C42D0DD"), CoClass(typeof(FlexAboutClass))]
    public interface FlexAbout : _FlexAbout { }

    [ComImport, Guid("56609C67-AAC9-48BE-B92D-A98350436545"), CoClass(typeof(XDateClass))]
    public interface XDate : _XDate, __XDate_Event { }

    [ComImport, Guid("28E90096-B0BF-11D4-9168-0080AD888015"), CoClass(typeof(XGridClass))]
    public interface XGrid : _XGrid, __XGrid_Event { }

    [ComImport, Guid("28E90094-B0BF-11D4-9168-0080AD888015"), CoClass(typeof(xgInfoColsClass))]
    public interface xgInfoCols : _xgInfoCols { }

    /// <summary>One column of xgInfoCols, as _xgInfoCols.Add returns it.</summary>
    public interface xgInfoCol { }

    /// <summary>Event interfaces of the two controls; their providers add and remove the handlers.</summary>
    [ComEventInterface(typeof(__XDate), typeof(__XDate_EventProvider))]
    public interface __XDate_Event { }

    [ComEventInterface(typeof(__XGrid), typeof(__XGrid_EventProvider))]
    public interface __XGrid_Event { }
}
