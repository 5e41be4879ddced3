// Stand-in for the TSLDBA type library (the HyperDoc host's database access): the open session of
// the database stand-in (HyperDoc.Database) that HDocBase.Base.OpenDB hands back for a user the
// data file holds.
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
        private readonly HyperDoc.Database m_Db;
        private readonly string m_sUserName;

        public DBA(HyperDoc.Database db, string sUserName)
        {
            m_Db = db;
            m_sUserName = sUserName;
        }

        /// <summary>The database of the session.</summary>
        public HyperDoc.Database Database
        {
            get { return m_Db; }
        }

        public string GetUserName()
        {
            return m_sUserName;
        }

        public string DBPrefix
        {
            get { return m_Db.Prefix; }
        }
    }

    /// <summary>A query of the database; the host's interop names it as a parameter type only.</summary>
    public class SQLQuery
    {
    }
}
