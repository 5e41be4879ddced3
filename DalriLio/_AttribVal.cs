/*
 * Declares a hidden dual COM interface for an attribute value object. Callers can set it up empty
 * from an attribute definition or from a VARIANT value, read and write its original and current
 * values, and ask whether it is modified, valid or empty.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace DalriLio
{
    /// <summary>
    /// ComImport with this Guid binds the declaration to the existing COM interface by its IID.
    /// Methods must keep their declared order, because early-bound calls go through vtable slots in
    /// that order.
    /// </summary>
    [ComImport]
    [Guid("500F7839-6ADC-4A46-A613-851A388B899C")]
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _AttribVal
    {
        /// <summary>
        /// Late-bound calls are resolved by these DispIds, so each must keep its value.
        /// </summary>
        [DispId(1610809344)]
        void Invalidate();

        [DispId(1610809345)]
        void InitEmpty([In][Out][MarshalAs(UnmanagedType.Interface)] ref TSLDBTreeDef.AttribDef ad);

        [DispId(1610809346)]
        [return: MarshalAs(UnmanagedType.Interface)]
        TSLDBTreeDef.AttribDef GetAttribDef();

        [DispId(1610809347)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetName();

        /// <summary>
        /// The value crosses as a VARIANT passed by reference, and the attribute definition may be
        /// omitted.
        /// </summary>
        [DispId(1610809348)]
        void InitValue([In][Out][MarshalAs(UnmanagedType.Struct)] ref object vValue, [Optional][In][Out][MarshalAs(UnmanagedType.Interface)][IDispatchConstant] ref TSLDBTreeDef.AttribDef ad);

        [DispId(1610809349)]
        void RevertChanges();

        [DispId(1610809350)]
        bool IsModified();

        [DispId(1610809351)]
        bool IsValid();

        [DispId(1610809352)]
        bool IsEmpty();

        [DispId(1610809353)]
        void AfterSave();

        [DispId(1610809354)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object GetOrigValue();

        [DispId(1610809355)]
        void SetOrigValue([In][Out][MarshalAs(UnmanagedType.Struct)] ref object vValue);

        [DispId(1610809356)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object GetCurrValue();

        [DispId(1610809357)]
        void SetCurrValue([In][Out][MarshalAs(UnmanagedType.Struct)] ref object vValue);
    }
}
