// Stand-in for the COM interop types (Autodesk.AutoCAD.Interop, Autodesk.AECC.Interop.*): the interfaces
// and members the code calls. There is no COM here, so nothing implements them.
using System.Runtime.InteropServices;

namespace Autodesk.AutoCAD.Interop
{
    /// <summary>
    /// Only GetInterfaceObject is declared, while AutoCAD's COM application interface also offers
    /// ActiveDocument, Documents, Visible and Quit, among many more.
    /// </summary>
    [ComImport, Guid("10E73D12-A614-4F72-8F0F-E3E0D8D3A66B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IAcadApplication
    {
        object GetInterfaceObject(string progId);
    }
}

namespace Autodesk.AutoCAD.Interop.Common
{
    /// <summary>
    /// Only ObjectID is declared, while AutoCAD's COM object interface also has Handle, ObjectName
    /// and Delete, among others.
    /// </summary>
    [ComImport, Guid("B6D7D3E2-2B55-4A0B-8A8A-6B2F7C5E1A01"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IAcadObject
    {
        long ObjectID { get; }
    }
}

namespace Autodesk.AECC.Interop.Land
{
    [ComImport, Guid("B6D7D3E2-2B55-4A0B-8A8A-6B2F7C5E1A02"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IAeccDatabase { }

    [ComImport, Guid("B6D7D3E2-2B55-4A0B-8A8A-6B2F7C5E1A03"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IAeccSampleLine { }

    [ComImport, Guid("B6D7D3E2-2B55-4A0B-8A8A-6B2F7C5E1A04"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IAeccSampleLines
    {
        IAeccSampleLine AddByStation(string name, double station, double leftSwathWidth, double rightSwathWidth);
    }

    [ComImport, Guid("B6D7D3E2-2B55-4A0B-8A8A-6B2F7C5E1A05"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IAeccSampleLineGroup
    {
        IAeccSampleLines SampleLines { get; }
    }

    [ComImport, Guid("B6D7D3E2-2B55-4A0B-8A8A-6B2F7C5E1A06"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IAeccSampleLineGroups
    {
        IAeccSampleLineGroup Item(object index);
    }

    [ComImport, Guid("B6D7D3E2-2B55-4A0B-8A8A-6B2F7C5E1A07"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IAeccAlignment : AutoCAD.Interop.Common.IAcadObject
    {
        string Name { get; }
        IAeccSampleLineGroups SampleLineGroups { get; }
    }

    [ComImport, Guid("B6D7D3E2-2B55-4A0B-8A8A-6B2F7C5E1A08"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IAeccAlignments
    {
        int Count { get; }
        IAeccAlignment Item(object index);
    }

    [ComImport, Guid("B6D7D3E2-2B55-4A0B-8A8A-6B2F7C5E1A09"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IAeccSampleLineStyle { }

    [ComImport, Guid("B6D7D3E2-2B55-4A0B-8A8A-6B2F7C5E1A0A"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IAeccSampleLineStyles
    {
        IAeccSampleLineStyle this[object index] { get; }
    }

    [ComImport, Guid("B6D7D3E2-2B55-4A0B-8A8A-6B2F7C5E1A0B"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IAeccSectionStyle { }

    [ComImport, Guid("B6D7D3E2-2B55-4A0B-8A8A-6B2F7C5E1A0C"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IAeccSectionStyles
    {
        IAeccSectionStyle this[object index] { get; }
    }
}

namespace Autodesk.AECC.Interop.UiLand
{
    [ComImport, Guid("B6D7D3E2-2B55-4A0B-8A8A-6B2F7C5E1A0D"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IAeccDocument
    {
        object Database { get; }
        Land.IAeccAlignments AlignmentsSiteless { get; }
        Land.IAeccSampleLineStyles SampleLineStyles { get; }
        Land.IAeccSectionStyles SectionStyles { get; }
    }
}

namespace Autodesk.AECC.Interop.UiLand.Base
{
    [ComImport, Guid("B6D7D3E2-2B55-4A0B-8A8A-6B2F7C5E1A0E"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IAeccApplication
    {
        object ActiveDocument { get; }
    }
}
