// Stand-in for the HDocBase Base component of the HyperDoc host: the session that opens the
// database stand-in (HyperDoc.Database, kept in the data file that OpenDB's INI file names) for
// a user the data file holds, and hands out its tools (DBA, DBTreeRun, document manager).
using System;
using DalriLio;
using MSXML2;
using TSLDBA;
using TSLDBTreeDef;
using TSLDocMan;
using TSLLinks;
using TSLPresents;
using VBA;

namespace HDocBase
{
    /// <summary>
    /// OpenDB reads the database that the INI file names, and keeps a DBA only when the data file
    /// holds that user with that password; otherwise it keeps null. InitTools marks the tools ready
    /// only for that same DBA, and until then GetDBTreeRun and GetDocMan give null. GetDBTreeRun
    /// makes a new DBTreeRunStandIn on each call. GetDocMan builds its document manager once and
    /// reuses it until UnInitDocMan, UnInitTools or CloseDB clears it, and CloseDB also drops the
    /// DBA. The remaining members throw NotImplementedException.
    /// </summary>
    public class BaseStandIn : Base
    {
        private DBA m_DBA;
        private bool m_fToolsReady;
        private DocumentDatabase m_DocMan;

        public void SetUISink(IUISink uis)
        {
            throw new NotImplementedException();
        }

        public IUISink GetUISink()
        {
            throw new NotImplementedException();
        }

        public void CloneFromPeer(Base PeerHDBase)
        {
            throw new NotImplementedException();
        }

        public _DBA GetDBA()
        {
            return m_DBA;
        }

        public string GetCommonLoginUserName()
        {
            throw new NotImplementedException();
        }

        public string GetCommonLoginPassword()
        {
            throw new NotImplementedException();
        }

        public string GetLoginTable()
        {
            throw new NotImplementedException();
        }

        public void BackgroundProcessingNeeded(bool fNeeded)
        {
            throw new NotImplementedException();
        }

        public bool IsBackgroundProcessingNeeded()
        {
            throw new NotImplementedException();
        }

        public void RaiseBackgroundProcessingEvent()
        {
            throw new NotImplementedException();
        }

        public void SetHDocAppName(string sAppName)
        {
            throw new NotImplementedException();
        }

        /// <summary>The database's run-time side once InitTools has run, else null.</summary>
        public DBTreeRun GetDBTreeRun()
        {
            return m_fToolsReady ? new DBTreeRunStandIn(m_DBA.Database) : null;
        }

        public Collection GetDocTypes()
        {
            throw new NotImplementedException();
        }

        public ObjType GetBaseDocType()
        {
            throw new NotImplementedException();
        }

        public AttribDef GetTypeIDAttrDef()
        {
            throw new NotImplementedException();
        }

        public DocumentDatabase GetDocMan()
        {
            if (m_DocMan == null && m_fToolsReady)
                m_DocMan = new DocumentDatabase(m_DBA.Database);
            return m_DocMan;
        }

        public void UnInitDocMan()
        {
            m_DocMan = null;
        }

        public Presents GetPresents()
        {
            throw new NotImplementedException();
        }

        public void UnInitPresents()
        {
            throw new NotImplementedException();
        }

        public Links GetLinks()
        {
            throw new NotImplementedException();
        }

        public bool InitToolsFromXML(IXMLDOMElement xmlCfg)
        {
            throw new NotImplementedException();
        }

        /// <summary>True when DB is the session OpenDB opened.</summary>
        public bool InitTools(_DBA DB)
        {
            m_fToolsReady = DB != null && DB == m_DBA;
            return m_fToolsReady;
        }

        public void UnInitTools()
        {
            m_fToolsReady = false;
            m_DocMan = null;
        }

        public void SetOpenDBParams(bool fMSAccess, string sExternalMDB, string sExternalMDA)
        {
            throw new NotImplementedException();
        }

        public void ClearOpenDBParams()
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// Opens the database the INI file names for the user: null when its data file holds no
        /// such user with that password. A missing INI or data file throws.
        /// </summary>
        public _DBA OpenDB(ref string sUserName, ref string sPassword, string sDBVer, bool fDoubleLogin, string parIniFileName, string sVariantID, ref object vDBActVer)
        {
            HyperDoc.Database db = HyperDoc.Database.OpenIni(parIniFileName);
            string sUser = db.FindUser(sUserName, sPassword);
            m_DBA = sUser == null ? null : new DBA(db, sUser);
            return m_DBA;
        }

        public void CloseDB()
        {
            UnInitTools();
            m_DBA = null;
        }

        public TSLLOG.Logger GetLogger()
        {
            throw new NotImplementedException();
        }

        public string GetSysTableName(string sMetaName)
        {
            throw new NotImplementedException();
        }

        public Collection GetColSysTableNames()
        {
            throw new NotImplementedException();
        }

        public string GetDBVersion()
        {
            throw new NotImplementedException();
        }

        public bool AllowAdm()
        {
            throw new NotImplementedException();
        }

        public bool DisableWindowsAuthentication
        {
            get { throw new NotImplementedException(); }
            set { throw new NotImplementedException(); }
        }
    }
}
