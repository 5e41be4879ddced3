// Stand-in for the TSLDocMan type library (the HyperDoc host's document manager). Its behaviour
// comes with the database stand-in.
using System;

namespace TSLDocMan
{
    public class DocumentDatabase
    {
        /// <summary>The document of that id, or null.</summary>
        public object FindDocument(string sDocId)
        {
            throw new NotImplementedException();
        }

        public void SetCopyDocsOnAttach(bool fCopy)
        {
            throw new NotImplementedException();
        }
    }
}
