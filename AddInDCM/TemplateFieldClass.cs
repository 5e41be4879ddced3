/*
 * Declares a creatable COM coclass whose seven methods forward to unmanaged code. Init takes a
 * TSLDBTreeDef.FormFldDef, a VARIANT value and a BSTR separator. The other members return a name,
 * a label, an attribute definition and a current value, and GenerateNextValue takes and returns
 * nothing.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace AddInDCM
{
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [Guid("374B7784-56B0-46AA-A9ED-ECCA21CF4BF8")]
    [ClassInterface(ClassInterfaceType.None)]
    public class TemplateFieldClass : _TemplateField, TemplateField
    {
        /// <summary>
        /// vValue marshals as a VARIANT, so a null reference reaches COM as an empty variant.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809344)]
        public virtual extern bool Init([In, MarshalAs(UnmanagedType.Interface)] TSLDBTreeDef.FormFldDef FormFldDef, [In, MarshalAs(UnmanagedType.Struct)] object vValue, [In, MarshalAs(UnmanagedType.BStr)] string sTemplateSeparator);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809345)]
        public virtual extern bool IsGenerated();

        /// <summary>
        /// The marshaller copies a returned BSTR into a new managed string and frees the native
        /// buffer, so callers have nothing to release.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809346)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetName();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809347)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetLabel();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809348)]
        public virtual extern void GenerateNextValue();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809349)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern TSLDBTreeDef.AttribDef GetAttribDef();

        /// <summary>
        /// The VARIANT result comes back as a boxed managed value matching its variant type, or as
        /// null for an empty variant.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809350)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object GetCurrentValue();
    }
}
