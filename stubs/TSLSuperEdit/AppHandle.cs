// Stand-in for the TSLSuperEdit type library, the HyperDoc host's external drawing editor, which
// the project reaches late-bound through CreateObject("TSLSuperEdit.AppHandle"). The editor
// itself comes with the interactive screens.
using System;
using System.Runtime.InteropServices;

namespace TSLSuperEdit
{
    [ProgId("TSLSuperEdit.AppHandle")]
    public class AppHandle
    {
        /// <summary>The running editor: its window, and its documents to open and close.</summary>
        public object RvcApp
        {
            get { throw new NotImplementedException(); }
        }
    }
}
