// Stand-in for the TOBIS identity registry: a small SOAP 1.1 server (document/literal, wrapped,
// namespace http://Torvirio/TOBIS) on 127.0.0.1 that answers, for real, the operations the nodes
// call through Tobis.vb: domains and object classes, objects registered by ID block with GUIDs,
// retrieval both ways, changes of ID block and of GUID, and aliases. Its data is held in memory
// as an XmlDocument, loaded from and saved to the data file it is started with, if any:
//   <TOBIS>
//     <Domains><Domain Id="1" Name="SOURCE"/></Domains>
//     <Classes><Class Id="1" Domain="1" Name="BUILDING"/></Classes>
//     <Objects><Object GUID="{...}"><Alias GUID="{...}"/>
//       <IDBlock Domain="1" Class="1"><Property Name="BNR" Value="17"/></IDBlock></Object></Objects>
//   </TOBIS>
// An object has at most one ID block per domain; an ID block (domain, class and property set)
// belongs to one object. An alias GUID resolves to the object whose active GUID it was.
using System;
using System.Collections.Generic;
using System.Xml;

namespace TobisStandIn
{
    public class TobisServer : SoapStandIn.SoapServer
    {
        public const string NamespaceTobis = "http://Torvirio/TOBIS";

        // Result codes; DomainsNode and UpdateNode branch on 5, 14 and 29.
        public const int Success = 0, BadRequest = 1, UnknownDomain = 2, UnknownClass = 3, UnknownGuid = 5,
            IdBlockNotFound = 14, IdBlockTaken = 20, GuidTaken = 21, DomainTaken = 22, NotInDomain = 29;


        private class Reply
        {
            public int Code;
            public string Message = "";
            public string Id;
            public XmlElement Xml;
        }

        protected override string EmptyData { get { return "<TOBIS><Domains/><Classes/><Objects/></TOBIS>"; } }

        protected override string Title { get { return "TOBIS"; } }

        protected override bool Respond(XmlElement xeCall, XmlElement xeBody)
        {
            Reply reply = Call(xeCall.LocalName, xeCall);
            if (reply == null)
                return false;
            XmlDocument xdResp = xeBody.OwnerDocument;
            XmlElement xeResult = AppendResult(xeCall, xeBody, NamespaceTobis);
            xeResult.AppendChild(xdResp.CreateElement("ResultCode", NamespaceTobis)).InnerText = reply.Code.ToString();
            xeResult.AppendChild(xdResp.CreateElement("ErrorMessage", NamespaceTobis)).InnerText = reply.Message;
            if (reply.Id != null)
                xeResult.AppendChild(xdResp.CreateElement("Id", NamespaceTobis)).InnerText = reply.Id;
            if (reply.Xml != null)
                xeResult.AppendChild(xdResp.CreateElement("Xml", NamespaceTobis)).AppendChild(xdResp.ImportNode(reply.Xml, true));
            return true;
        }

        // Parameter elements carry the names of Tobis.vb's parameters; an XmlElement parameter
        // holds the ID block as its child, whatever its namespace.
        private Reply Call(string op, XmlElement args)
        {
            try
            {
                switch (op)
                {
                    case "GetDomainId": return GetDomainId(Text(args, "domainFullName"));
                    case "GetObjectClassId": return GetObjectClassId(Text(args, "objectClass"), Int(args, "domainId"));
                    case "GetObjectClasses": return GetObjectClasses(Int(args, "domainId"));
                    case "RetrieveIDBlock": return RetrieveIDBlock(Text(args, "guid"), Int(args, "domainId"));
                    case "RetrieveGUID": return RetrieveGUID(Block(args, "idBlock", "objectClassId", "domainId"));
                    case "RegisterNewObject": return RegisterNewObject(Block(args, "idBlock", "objectClassId", "domainId"), null);
                    case "RegisterNewObjectWithGUID": return RegisterNewObject(Block(args, "idBlock", "objectClassId", "domainId"), Text(args, "guid"));
                    case "ChangeObjectIDBlock": return ChangeObjectIDBlock(Block(args, "newIdBlock", "objectClassId", "domainId"), Text(args, "guid"));
                    case "RegisterObjectAliasToGUID": return RegisterObjectAliasToGUID(Block(args, "idBlock", "objectClassId", "domainId"), Text(args, "guid"));
                    case "ChangeGUID": return ChangeGUID(Text(args, "oldGuid"), Text(args, "newGuid"));
                }
                return null;
            }
            catch (FormatException ex) { return Error(BadRequest, ex.Message); }
        }

        private Reply GetDomainId(string sName)
        {
            foreach (XmlElement xe in m_Data.SelectNodes("/TOBIS/Domains/Domain"))
                if (string.Equals(xe.GetAttribute("Name"), sName, StringComparison.OrdinalIgnoreCase))
                    return new Reply { Id = xe.GetAttribute("Id") };
            return Error(UnknownDomain, "Domain '" + sName + "' is not registered.");
        }

        private Reply GetObjectClassId(string sName, int iDomain)
        {
            if (Domain(iDomain) == null) return UnknownDomainError(iDomain);
            foreach (XmlElement xe in Classes(iDomain))
                if (string.Equals(xe.GetAttribute("Name"), sName, StringComparison.OrdinalIgnoreCase))
                    return new Reply { Id = xe.GetAttribute("Id") };
            return Error(UnknownClass, "Object class '" + sName + "' is not registered in domain " + iDomain + ".");
        }

        // The list is in no namespace: DomainsNode reads //object_class[@obj_class_name, @obj_class_id].
        private Reply GetObjectClasses(int iDomain)
        {
            if (Domain(iDomain) == null) return UnknownDomainError(iDomain);
            XmlDocument xd = new XmlDocument();
            XmlElement xeList = (XmlElement)xd.AppendChild(xd.CreateElement("object_classes"));
            foreach (XmlElement xe in Classes(iDomain))
            {
                XmlElement xeClass = (XmlElement)xeList.AppendChild(xd.CreateElement("object_class"));
                xeClass.SetAttribute("obj_class_name", xe.GetAttribute("Name"));
                xeClass.SetAttribute("obj_class_id", xe.GetAttribute("Id"));
            }
            return new Reply { Xml = xeList };
        }

        private Reply RetrieveIDBlock(string sGuid, int iDomain)
        {
            if (Domain(iDomain) == null) return UnknownDomainError(iDomain);
            XmlElement xeObj = Resolve(sGuid);
            if (xeObj == null) return UnknownGuidError(sGuid);
            XmlElement xeBlock = BlockIn(xeObj, iDomain.ToString());
            if (xeBlock == null) return Error(NotInDomain, "GUID '" + sGuid + "' has no ID block in domain " + iDomain + ".");
            return Describe(xeObj, xeBlock);
        }

        private Reply RetrieveGUID(XmlElement xeBlock)
        {
            Reply err = CheckTarget(xeBlock);
            if (err != null) return err;
            XmlElement xeOwner = Owner(xeBlock);
            if (xeOwner == null) return Error(IdBlockNotFound, "The ID block is not registered.");
            return Describe(xeOwner, BlockIn(xeOwner, xeBlock.GetAttribute("Domain")));
        }

        // With sGuid Nothing a new GUID is made; else the object is registered under that GUID.
        private Reply RegisterNewObject(XmlElement xeBlock, string sGuid)
        {
            Reply err = CheckTarget(xeBlock) ?? CheckFree(xeBlock, null);
            if (err != null) return err;
            if (sGuid == null)
                sGuid = Guid.NewGuid().ToString("B").ToUpperInvariant();
            else if (sGuid.Length == 0)
                return Error(BadRequest, "No GUID given.");
            else if (Resolve(sGuid) != null)
                return Error(GuidTaken, "GUID '" + sGuid + "' is already registered.");
            XmlElement xeObj = (XmlElement)Section("Objects").AppendChild(m_Data.CreateElement("Object"));
            xeObj.SetAttribute("GUID", sGuid);
            xeObj.AppendChild(xeBlock);
            Save();
            return Describe(xeObj, xeBlock);
        }

        private Reply ChangeObjectIDBlock(XmlElement xeBlock, string sGuid)
        {
            Reply err = CheckTarget(xeBlock);
            if (err != null) return err;
            XmlElement xeObj = Resolve(sGuid);
            if (xeObj == null) return UnknownGuidError(sGuid);
            XmlElement xeOld = BlockIn(xeObj, xeBlock.GetAttribute("Domain"));
            if (xeOld == null) return Error(NotInDomain, "GUID '" + sGuid + "' has no ID block in domain " + xeBlock.GetAttribute("Domain") + ".");
            err = CheckFree(xeBlock, xeObj);
            if (err != null) return err;
            xeObj.ReplaceChild(xeBlock, xeOld);
            Save();
            return Describe(xeObj, xeBlock);
        }

        // Registers the ID block as the same object as the GUID's, in a domain where it has none yet.
        private Reply RegisterObjectAliasToGUID(XmlElement xeBlock, string sGuid)
        {
            Reply err = CheckTarget(xeBlock);
            if (err != null) return err;
            XmlElement xeObj = Resolve(sGuid);
            if (xeObj == null) return UnknownGuidError(sGuid);
            err = CheckFree(xeBlock, xeObj);
            if (err != null) return err;
            XmlElement xeOld = BlockIn(xeObj, xeBlock.GetAttribute("Domain"));
            if (xeOld == null)
            {
                xeObj.AppendChild(xeBlock);
                Save();
            }
            else if (Key(xeOld) != Key(xeBlock))
                return Error(DomainTaken, "GUID '" + sGuid + "' already has another ID block in domain " + xeBlock.GetAttribute("Domain") + ".");
            return Describe(xeObj, BlockIn(xeObj, xeBlock.GetAttribute("Domain")));
        }

        // The object of oldGuid takes newGuid as its active GUID; its former active GUID becomes an
        // alias. newGuid must be unknown or already one of the object's aliases, so that calling it
        // back (new, old) leaves old active and new an alias of it.
        private Reply ChangeGUID(string sOld, string sNew)
        {
            XmlElement xeObj = Resolve(sOld);
            if (xeObj == null) return UnknownGuidError(sOld);
            if (sNew.Length == 0) return Error(BadRequest, "No new GUID given.");
            XmlElement xeOther = Resolve(sNew);
            if (xeOther != null && xeOther != xeObj)
                return Error(GuidTaken, "GUID '" + sNew + "' is registered for another object.");
            string sActive = xeObj.GetAttribute("GUID");
            if (!SameGuid(sActive, sNew))
            {
                foreach (XmlElement xeAlias in xeObj.SelectNodes("Alias"))
                    if (SameGuid(xeAlias.GetAttribute("GUID"), sNew))
                    {
                        xeObj.RemoveChild(xeAlias);
                        break;
                    }
                XmlElement xeNewAlias = m_Data.CreateElement("Alias");
                xeNewAlias.SetAttribute("GUID", sActive);
                xeObj.InsertBefore(xeNewAlias, xeObj.FirstChild);
                xeObj.SetAttribute("GUID", sNew);
                Save();
            }
            return new Reply();
        }

        // --- the data -------------------------------------------------------------------------

        private XmlElement Section(string sName)
        {
            XmlElement xe = (XmlElement)m_Data.DocumentElement.SelectSingleNode(sName);
            return xe ?? (XmlElement)m_Data.DocumentElement.AppendChild(m_Data.CreateElement(sName));
        }

        private XmlElement Domain(int iDomain)
        {
            foreach (XmlElement xe in Section("Domains").SelectNodes("Domain"))
                if (xe.GetAttribute("Id") == iDomain.ToString())
                    return xe;
            return null;
        }

        private List<XmlElement> Classes(int iDomain)
        {
            List<XmlElement> list = new List<XmlElement>();
            foreach (XmlElement xe in Section("Classes").SelectNodes("Class"))
                if (xe.GetAttribute("Domain") == iDomain.ToString())
                    list.Add(xe);
            return list;
        }

        private XmlElement ClassOf(XmlElement xeBlock)
        {
            foreach (XmlElement xe in Classes(XmlConvert.ToInt32(xeBlock.GetAttribute("Domain"))))
                if (xe.GetAttribute("Id") == xeBlock.GetAttribute("Class"))
                    return xe;
            return null;
        }

        private static bool SameGuid(string s1, string s2)
        {
            return string.Equals(s1, s2, StringComparison.OrdinalIgnoreCase);
        }

        // The object whose active GUID or one of whose aliases is sGuid.
        private XmlElement Resolve(string sGuid)
        {
            if (string.IsNullOrEmpty(sGuid)) return null;
            foreach (XmlElement xeObj in Section("Objects").SelectNodes("Object"))
            {
                if (SameGuid(xeObj.GetAttribute("GUID"), sGuid)) return xeObj;
                foreach (XmlElement xeAlias in xeObj.SelectNodes("Alias"))
                    if (SameGuid(xeAlias.GetAttribute("GUID"), sGuid)) return xeObj;
            }
            return null;
        }

        private static XmlElement BlockIn(XmlElement xeObj, string sDomain)
        {
            foreach (XmlElement xe in xeObj.SelectNodes("IDBlock"))
                if (xe.GetAttribute("Domain") == sDomain)
                    return xe;
            return null;
        }

        // Domain, class and the sorted properties: two ID blocks are the same when their keys are.
        private static string Key(XmlElement xeBlock)
        {
            List<string> list = new List<string>();
            foreach (XmlElement xe in xeBlock.SelectNodes("Property"))
                list.Add(xe.GetAttribute("Name") + "=" + xe.GetAttribute("Value"));
            list.Sort(StringComparer.Ordinal);
            return xeBlock.GetAttribute("Domain") + "|" + xeBlock.GetAttribute("Class") + "|" + string.Join("\n", list.ToArray());
        }

        private XmlElement Owner(XmlElement xeBlock)
        {
            string sKey = Key(xeBlock);
            foreach (XmlElement xe in Section("Objects").SelectNodes("Object/IDBlock"))
                if (Key(xe) == sKey)
                    return (XmlElement)xe.ParentNode;
            return null;
        }

        private Reply CheckTarget(XmlElement xeBlock)
        {
            int iDomain = XmlConvert.ToInt32(xeBlock.GetAttribute("Domain"));
            if (Domain(iDomain) == null) return UnknownDomainError(iDomain);
            if (ClassOf(xeBlock) == null)
                return Error(UnknownClass, "Object class " + xeBlock.GetAttribute("Class") + " is not registered in domain " + iDomain + ".");
            if (xeBlock.SelectSingleNode("Property") == null) return Error(BadRequest, "The ID block is empty.");
            return null;
        }

        private Reply CheckFree(XmlElement xeBlock, XmlElement xeObj)
        {
            XmlElement xeOwner = Owner(xeBlock);
            if (xeOwner != null && xeOwner != xeObj)
                return Error(IdBlockTaken, "The ID block is already registered for GUID '" + xeOwner.GetAttribute("GUID") + "'.");
            return null;
        }

        // --- the messages ---------------------------------------------------------------------

        private static Reply Error(int iCode, string sMessage)
        {
            return new Reply { Code = iCode, Message = sMessage };
        }

        private static Reply UnknownDomainError(int iDomain)
        {
            return Error(UnknownDomain, "Domain " + iDomain + " is not registered.");
        }

        private static Reply UnknownGuidError(string sGuid)
        {
            return Error(UnknownGuid, "GUID '" + sGuid + "' is not registered.");
        }

        private static string Text(XmlElement args, string sName)
        {
            XmlNode xn = Param(args, sName);
            if (xn == null) throw new FormatException("Parameter '" + sName + "' is missing.");
            return xn.InnerText;
        }

        private static int Int(XmlElement args, string sName)
        {
            return XmlConvert.ToInt32(Text(args, sName).Trim());
        }

        // The ID block parameter, <IDBlock><FIELD>value</FIELD>...</IDBlock> in any namespace,
        // as a stored <IDBlock Domain Class><Property Name Value/>...</IDBlock> of the data.
        private XmlElement Block(XmlElement args, string sName, string sClassParam, string sDomainParam)
        {
            XmlNode xnParam = Param(args, sName);
            XmlElement xeSent = xnParam == null ? null : xnParam.SelectSingleNode("*") as XmlElement;
            if (xeSent == null) throw new FormatException("Parameter '" + sName + "' holds no ID block.");
            XmlElement xeBlock = m_Data.CreateElement("IDBlock");
            xeBlock.SetAttribute("Domain", Int(args, sDomainParam).ToString());
            xeBlock.SetAttribute("Class", Int(args, sClassParam).ToString());
            foreach (XmlNode xn in xeSent.ChildNodes)
            {
                if (xn.NodeType != XmlNodeType.Element) continue;
                XmlElement xeProp = (XmlElement)xeBlock.AppendChild(m_Data.CreateElement("Property"));
                xeProp.SetAttribute("Name", xn.LocalName);
                xeProp.SetAttribute("Value", xn.InnerText);
            }
            return xeBlock;
        }

        // <Object_Description GUID object_class_name><IDBlock><FIELD>value</FIELD>...</IDBlock>,
        // in the TOBIS namespace, as DomainsNode and UpdateNode read it.
        private Reply Describe(XmlElement xeObj, XmlElement xeBlock)
        {
            XmlDocument xd = new XmlDocument();
            XmlElement xeDesc = (XmlElement)xd.AppendChild(xd.CreateElement("Object_Description", NamespaceTobis));
            xeDesc.SetAttribute("GUID", xeObj.GetAttribute("GUID"));
            xeDesc.SetAttribute("object_class_name", ClassOf(xeBlock).GetAttribute("Name"));
            XmlElement xeIdBlock = (XmlElement)xeDesc.AppendChild(xd.CreateElement("IDBlock", NamespaceTobis));
            foreach (XmlElement xeProp in xeBlock.SelectNodes("Property"))
                xeIdBlock.AppendChild(xd.CreateElement(xeProp.GetAttribute("Name"), NamespaceTobis)).InnerText = xeProp.GetAttribute("Value");
            return new Reply { Xml = xeDesc };
        }
    }
}
