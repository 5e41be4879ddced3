// Stand-in for the HDocBase Base component of the HyperDoc host: the session that opens the
// database and hands out its tools (DBA, DBTreeRun, document manager). Its behaviour comes with
// the database stand-in, which keeps its data in the file that OpenDB's INI file names.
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
    public class BaseStandIn : Base
    {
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
            throw new NotImplementedException();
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

        public DBTreeRun GetDBTreeRun()
        {
            throw new NotImplementedException();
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
            throw new NotImplementedException();
        }

        public void UnInitDocMan()
        {
            throw new NotImplementedException();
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

        public bool InitTools(_DBA DB)
        {
            throw new NotImplementedException();
        }

        public void UnInitTools()
        {
            throw new NotImplementedException();
        }

        public void SetOpenDBParams(bool fMSAccess, string sExternalMDB, string sExternalMDA)
        {
            throw new NotImplementedException();
        }

        public void ClearOpenDBParams()
        {
            throw new NotImplementedException();
        }

        public _DBA OpenDB(ref string sUserName, ref string sPassword, string sDBVer, bool fDoubleLogin, string parIniFileName, string sVariantID, ref object vDBActVer)
        {
            throw new NotImplementedException();
        }

        public void CloseDB()
        {
            throw new NotImplementedException();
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
