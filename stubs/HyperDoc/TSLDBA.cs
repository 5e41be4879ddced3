// Stand-in for the TSLDBA type library (the HyperDoc host's database access): the open database
// session that HDocBase.Base.OpenDB hands back. Its behaviour comes with the database stand-in.
using System;

namespace TSLDBA
{
    public interface _DBA
    {
        string GetUserName();
        /// <summary>The prefix of the database's class names.</summary>
        string DBPrefix { get; }
    }

    public class DBA : _DBA
    {
        public string GetUserName()
        {
            throw new NotImplementedException();
        }

        public string DBPrefix
        {
            get { throw new NotImplementedException(); }
        }
    }

    /// <summary>A query of the database; the host's interop names it as a parameter type only.</summary>
    public class SQLQuery
    {
    }
}
