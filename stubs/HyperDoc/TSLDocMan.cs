// Stand-in for the TSLDocMan type library (the HyperDoc host's document manager): the logical
// documents of the database stand-in (HyperDoc.Database).
namespace TSLDocMan
{
    public class DocumentDatabase
    {
        private readonly HyperDoc.Database m_Db;
        private bool m_fCopyDocsOnAttach;

        public DocumentDatabase(HyperDoc.Database db)
        {
            m_Db = db;
        }

        /// <summary>The logical document (its LogDoc element in the data file) of that ID, or null.</summary>
        public object FindDocument(string sDocId)
        {
            return m_Db.FindDocument(sDocId);
        }

        /// <summary>Whether attaching a document copies its files into the database.</summary>
        public bool CopyDocsOnAttach
        {
            get { return m_fCopyDocsOnAttach; }
        }

        public void SetCopyDocsOnAttach(bool fCopy)
        {
            m_fCopyDocsOnAttach = fCopy;
        }
    }
}
