// The parts of the AddInDCM type library that the declarations name but don't hold: the coclass
// interfaces (the project creates none of them), IEPFDataSrc (the property-form data source an
// add-in registers, as FiveDEPFDataSrc implements it), the event interfaces of the coclasses
// (empty: their providers here are not partial) and the EditObjContainer events and delegates.
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using DalriLio;
using HDocBase;
using MSXML2;

namespace AddInDCM
{
    [ComImport, Guid("9B3CD895-7343-42C7-8762-58BEBB4B62DE"), CoClass(typeof(ApplicationClass))]
    public interface Application : _Application, __Application_Event
    {
    }

    [ComImport, Guid("0E87048F-1351-4C45-8202-5DDEAF4D91F5"), CoClass(typeof(EditObjContainerClass))]
    public interface EditObjContainer : _EditObjContainer, __EditObjContainer_Event
    {
    }

    [ComImport, Guid("EEBE7919-4033-4271-A827-47C2B1BF135A"), CoClass(typeof(ObjTemplateClass))]
    public interface ObjTemplate : _ObjTemplate
    {
    }

    [ComImport, Guid("B1C5467F-70EC-41A0-A15E-0185483C1A8C"), CoClass(typeof(SeriesManClass))]
    public interface SeriesMan : _SeriesMan
    {
    }

    [ComImport, Guid("AEABED8D-30C1-4571-B764-FEA8C6C0CC23"), CoClass(typeof(TemplateFieldClass))]
    public interface TemplateField : _TemplateField
    {
    }

    /// <summary>
    /// An external data source of the property form: the form template of an object class, and
    /// the properties of one object or several objects, read and written through an MSXML
    /// document.
    /// </summary>
    [ComImport, Guid("43AA0F91-BFD6-494A-9F76-62B6DEB4AAE9")]
    public interface IEPFDataSrc
    {
        string GetObjFormTemplate(Base HDBase, string ObjCls, object KeyVal);

        IXMLDOMElement GetObjProperties(Base HDBase, string ObjCls, object KeyVal, IXMLDOMDocument2 xmlDoc);

        IXMLDOMElement GetMultiObjProperties(Base HDBase, string ObjCls, VBA.Collection cKeyVals, IXMLDOMDocument2 xmlDoc);

        void SetObjProperties(Base HDBase, string ObjCls, object KeyVal, IXMLDOMDocument2 xmlDoc);

        void SetMultiObjProperties(Base HDBase, string ObjCls, VBA.Collection cKeyVals, IXMLDOMDocument2 xmlDoc);
    }

    [ComEventInterface(typeof(__Application), typeof(__Application_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __Application_Event
    {
    }

    /// <summary>The edit container's outgoing events, as its sink helper receives them.</summary>
    [ComImport, Guid("90E8456B-21CA-45FD-B2E1-427DE0E98801")]
    [TypeLibType((short)4240), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface __EditObjContainer
    {
        [DispId(1), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void NewObjAdded([In, Out, MarshalAs(UnmanagedType.Interface)] ref DBObject dbObject, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string objectName);

        [DispId(2), MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig)]
        void BeforeSavingNewObj([In, Out, MarshalAs(UnmanagedType.Interface)] ref DBObject dbObject);
    }

    [ComEventInterface(typeof(__EditObjContainer), typeof(__EditObjContainer_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden), ComVisible(false)]
    public interface __EditObjContainer_Event
    {
    }

    [ComVisible(false)]
    public delegate void __EditObjContainer_NewObjAddedEventHandler([In, Out] ref DBObject dbObject, [In, Out] ref string objectName);

    [ComVisible(false)]
    public delegate void __EditObjContainer_BeforeSavingNewObjEventHandler([In, Out] ref DBObject dbObject);
}
