// Stand-in for the TSLSuperEdit type library, the HyperDoc host's external drawing editor (a CAD
// application of its own, not rebuilt), which the project drives late-bound through
// CreateObject("TSLSuperEdit.AppHandle"). It needs no display and has no window: a document opened
// in it is a composite document of drawing files (CompositeDoc.cs), and a composite reopened with
// a notification sink ends its edit session at once and tells the sink so.
using System.IO;
using System.Runtime.InteropServices;
using System.Threading;
using VB6Comp;

namespace TSLSuperEdit
{
    [ProgId("TSLSuperEdit.AppHandle")]
    public class AppHandle
    {
        private readonly RvcApp m_App = new RvcApp();

        /// <summary>The running editor: its window, and its documents to open and close.</summary>
        public RvcApp RvcApp
        {
            get { return m_App; }
        }
    }

    public class RvcApp
    {
        /// <summary>The message id a sink gets when the edit session of its document has ended.</summary>
        public const int EditEnded = 1;

        /// <summary>The editor's main window: none.</summary>
        public int WindowHandle
        {
            get { return 0; }
        }

        /// <summary>Opens a drawing file as a composite document that holds it; null when there is no such file.</summary>
        public Document OpenDocument(string path)
        {
            if (!File.Exists(path))
                return null;
            CompositeDoc comp = new CompositeDoc(Path.GetFileNameWithoutExtension(path));
            comp.CRMAddFileEx(path, Path.GetFileName(path), 0, 0);
            return new Document(comp);
        }

        /// <summary>The stand-in keeps no file open, so closing leaves nothing to release.</summary>
        public void CloseDocument(Document doc)
        {
        }

        /// <summary>
        /// Opens a composite file for editing; null when it can't be read. With no display the
        /// edit ends at once: the sink is told on the caller's message loop, after the caller has
        /// gone on (at once where the caller has no message loop).
        /// </summary>
        public Document OpenDocumentWithNotification(string path, NotificationSink sink)
        {
            CompositeDoc comp = CompositeDoc.Read(path);
            if (comp == null)
                return null;
            SendOrPostCallback notify = state =>
            {
                int msgId = EditEnded;
                sink.Notification(ref msgId);
            };
            if (SynchronizationContext.Current != null)
                SynchronizationContext.Current.Post(notify, null);
            else
                notify(null);
            return new Document(comp);
        }
    }

    public class Document
    {
        internal Document(CompositeDoc comp)
        {
            CompositeDoc = comp;
        }

        public CompositeDoc CompositeDoc { get; private set; }
    }
}
