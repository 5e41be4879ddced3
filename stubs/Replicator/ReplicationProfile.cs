// Stand-in for the Replicator ReplicationProfile component of the HyperDoc host: a replication
// profile that, on Execute, writes an export package of the database to files. Its behaviour
// comes with the database stand-in.
using System;
using HDocBase;
using MSXML2;

namespace Replicator
{
    public class ReplicationProfileStandIn : ReplicationProfile
    {
        public void SetAllContent(IXMLDOMElement xe)
        {
            throw new NotImplementedException();
        }

        public IXMLDOMElement GetAllContent()
        {
            throw new NotImplementedException();
        }

        public void SetAllContentXML(ref string sXML)
        {
            throw new NotImplementedException();
        }

        public string GetAllContentXML()
        {
            throw new NotImplementedException();
        }

        public IXMLDOMDocument2 GetProfileDoc()
        {
            throw new NotImplementedException();
        }

        public void SetProfileDoc(IXMLDOMDocument2 xdProfile)
        {
            throw new NotImplementedException();
        }

        public void SetOption(string sName, string sVal, ParamsSide psSide)
        {
            throw new NotImplementedException();
        }

        public string GetOption(string sName, ParamsSide psSide)
        {
            throw new NotImplementedException();
        }

        public void SetHierarchies(ref string[] sHierNames, ParamsSide psSide)
        {
            throw new NotImplementedException();
        }

        public string[] GetHierarchies(ref ParamsSide psSide)
        {
            throw new NotImplementedException();
        }

        public void SetObjectList(string ObjSetID, ref string[] ObjIDs, ParamsSide psSide)
        {
            throw new NotImplementedException();
        }

        public void GetObjectList(ref string ObjSetID, ref string[] ObjIDs, object psSide)
        {
            throw new NotImplementedException();
        }

        public void SetDestinationTypeHTTP(string sURL, string sUser, string sPwd, string sSaveSignature, string sConnection, string sFilter, string sRefSign)
        {
            throw new NotImplementedException();
        }

        public string GetDestinationType()
        {
            throw new NotImplementedException();
        }

        public void GetDestinationTypeHTTP(ref string sURL, ref string sUser, ref string sPwd, ref string sSaveSignature, ref string sConnection, ref string sFilter, ref string sRefSign)
        {
            throw new NotImplementedException();
        }

        public void SetDestinationTypeFile(string sDir, string sSaveSignature, string sPackage, string sFilter, string sRefSign)
        {
            throw new NotImplementedException();
        }

        public void GetDestinationTypeFile(ref string sDir, ref string sSaveSignature, ref string sPackage, ref string sFilter, ref string sRefSign)
        {
            throw new NotImplementedException();
        }

        public void SetIncremental(bool fIncremental)
        {
            throw new NotImplementedException();
        }

        public bool GetIncremental()
        {
            throw new NotImplementedException();
        }

        public void SetFilter(bool fFilter)
        {
            throw new NotImplementedException();
        }

        public bool GetFilter()
        {
            throw new NotImplementedException();
        }

        public bool GetUserInput(object frmParent)
        {
            throw new NotImplementedException();
        }

        public bool GetUserPersonalizedInput(Base HDBase, object frmParent)
        {
            throw new NotImplementedException();
        }

        public bool Execute(Base HDBase, object psSide)
        {
            throw new NotImplementedException();
        }

        public string GetID()
        {
            throw new NotImplementedException();
        }

        public void SetID(string sID)
        {
            throw new NotImplementedException();
        }

        public string GetDescription()
        {
            throw new NotImplementedException();
        }

        public void SetDescription(string sDescription)
        {
            throw new NotImplementedException();
        }

        public bool What2AskFor(ref bool fIncremental, ref bool fFilter, ref bool fUser, ref bool fPwd, ref bool fOptions, ref bool fURL, ref bool fConnection, ref bool fObjectList, ref bool fHierarchies, ref bool fFilterString, ref bool fRefSignatureString, ref bool fDirectory, ref bool fPackageName)
        {
            throw new NotImplementedException();
        }

        public bool AckRequired()
        {
            throw new NotImplementedException();
        }

        public void SetAckRequired(bool fAck)
        {
            throw new NotImplementedException();
        }

        public string GetReplicationMessages()
        {
            throw new NotImplementedException();
        }

        public void SetHierarchiesV(ref object sHierNamesV, ParamsSide psSide)
        {
            throw new NotImplementedException();
        }

        public void LoadAllContent(string sFile)
        {
            throw new NotImplementedException();
        }

        public void GetDestinationTypeHTTPParam(string sParamName, ref string sParamValue)
        {
            throw new NotImplementedException();
        }
    }
}
