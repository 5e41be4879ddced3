/*
 * Declares a creatable COM coclass whose three methods forward to unmanaged code. Init takes a
 * TSLDBA._DBA interface and a table name as a BSTR, and GetID returns a 32-bit integer.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace AddInDCM
{
    [ComImport]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("9D7D155E-B169-4E5E-980D-CE17E27E7798")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class SeriesManClass : _SeriesMan, SeriesMan
    {
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809344)]
        public virtual extern bool Init([In, MarshalAs(UnmanagedType.Interface)] TSLDBA._DBA DBA, [In, MarshalAs(UnmanagedType.BStr)] string sTable);

        /// <summary>
        /// A C# int is 32-bit, which matches a COM long on the unmanaged side.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809345)]
        public virtual extern int GetID();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610809347)]
        public virtual extern void IDWasUsed();
    }
}
