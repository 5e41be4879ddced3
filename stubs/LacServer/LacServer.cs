// Stand-in for the 5D LAC web service: a small SOAP 1.1 server (document/literal, wrapped,
// namespace http://tempuri.org/LacSoapConnector/Service1) on 127.0.0.1 that answers LACLogin,
// LACLogout and LACExecCommand for the modules and commands FiveDEPFDataSrc sends. Each operation
// returns a string of XML. Its data, loaded from and saved to the data file it is started with:
//   <LAC>
//     <User Id="sys5d" Password="..."/>
//     <Building Id="1001"><Field Name="NAMN">...</Field></Building>      (BYGGNAD-INFO)
//     <Property Id="...">...</Property>                                 (FORVOBJ-INFO)
//     <Floor Id="1001|01">...</Floor>                                     (PLAN-INFO)
//     <Room Id="1001|01|0101" GUID="{...}">...</Room>                     (RUM-INFO)
//   </LAC>
// Ids are the ID paths the plug-in builds. Module NaviAPI reads an object by its ID path
// (BYGGNAD-INFO, FORVOBJ-INFO, PLAN-INFO, RUM-INFO) and sets a room's POPNAMN1 and POPNAMN2
// (update-rum, "building|floor|room|name1|name2"); module FI2 reads rooms by GUID
// (GETSPACESEDITINFO, its DATA the XML text <Spaces><Room .../></Spaces>) and sets their Fields
// (SpaceEditInfo, <SpaceEditInfo><Room GUID="..."><Field Name="...">...</Field></Room></SpaceEditInfo>).
using System;
using System.Collections.Generic;
using System.Xml;

namespace LacStandIn
{
    public class LacServer : SoapStandIn.SoapServer
    {
        public const string NamespaceLac = "http://tempuri.org/LacSoapConnector/Service1";

        // Status codes of LACExecCommand; 0 is success.
        public const int Success = 0, BadRequest = 1, NotLoggedIn = 2, UnknownCommand = 3, NotFound = 4;

        // The object each reading command of module NaviAPI looks up by its ID path.
        private static readonly Dictionary<string, string> s_InfoElements = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase)
        {
            { "BYGGNAD-INFO", "Building" }, { "FORVOBJ-INFO", "Property" }, { "PLAN-INFO", "Floor" }, { "RUM-INFO", "Room" }
        };

        private readonly HashSet<string> m_Sessions = new HashSet<string>();

        protected override string EmptyData { get { return "<LAC/>"; } }

        protected override string Title { get { return "5D LAC"; } }

        // One SOAP call: <op><param>...</param></op> in the Body, <opResponse><opResult>xml</opResult></opResponse> back.
        protected override bool Respond(XmlElement xeCall, XmlElement xeBody)
        {
            string sResult = Call(xeCall.LocalName, xeCall);
            if (sResult == null)
                return false;
            AppendResult(xeCall, xeBody, NamespaceLac).InnerText = sResult;
            return true;
        }

        private string Call(string op, XmlElement args)
        {
            switch (op)
            {
                case "LACLogin": return Login(Text(args, "UserID"), Text(args, "Password"));
                case "LACLogout":
                    m_Sessions.Remove(Text(args, "SessionID"));
                    return Status(Success, "").OuterXml;
                case "LACExecCommand":
                    if (!m_Sessions.Contains(Text(args, "SessionID")))
                        return Status(NotLoggedIn, "The session is not logged in.").OuterXml;
                    return ExecCommand(Text(args, "LACModule"), Text(args, "CommandName"), Text(args, "CommandData")).OuterXml;
            }
            return null;
        }

        // <LACRESPONSE><VALUE type="result">0|1</VALUE><VALUE type="message"/><VALUE type="sessionid"/></LACRESPONSE>
        private string Login(string sUser, string sPassword)
        {
            bool fKnown = false;
            foreach (XmlElement xe in m_Data.DocumentElement.SelectNodes("User"))
                fKnown |= xe.GetAttribute("Id") == sUser && xe.GetAttribute("Password") == sPassword;
            string sSession = "";
            if (fKnown)
            {
                sSession = Guid.NewGuid().ToString("N");
                m_Sessions.Add(sSession);
            }
            XmlDocument xd = new XmlDocument();
            XmlElement xeResp = (XmlElement)xd.AppendChild(xd.CreateElement("LACRESPONSE"));
            AddValue(xeResp, "result", fKnown ? "0" : "1");
            AddValue(xeResp, "message", fKnown ? "" : "Unknown user or wrong password: '" + sUser + "'.");
            AddValue(xeResp, "sessionid", sSession);
            return xd.OuterXml;
        }

        private static void AddValue(XmlElement xeResp, string sType, string sValue)
        {
            XmlElement xe = (XmlElement)xeResp.AppendChild(xeResp.OwnerDocument.CreateElement("VALUE"));
            xe.SetAttribute("type", sType);
            xe.InnerText = sValue;
        }

        private XmlElement ExecCommand(string sModule, string sCommand, string sData)
        {
            string sElement;
            if (sModule == "NaviAPI" && s_InfoElements.TryGetValue(sCommand, out sElement))
            {
                XmlElement xeObj = FindObject(sElement, "Id", sData);
                if (xeObj == null) return Status(NotFound, "No " + sElement + " '" + sData + "'.");
                XmlElement xeResp = Status(Success, "");
                xeResp.AppendChild(xeResp.OwnerDocument.CreateElement("DATA")).AppendChild(xeResp.OwnerDocument.ImportNode(xeObj, true));
                return xeResp;
            }
            if (sModule == "NaviAPI" && string.Equals(sCommand, "update-rum", StringComparison.OrdinalIgnoreCase))
                return UpdateRoom(sData.Split('|'));
            if (sModule == "FI2" && string.Equals(sCommand, "GETSPACESEDITINFO", StringComparison.OrdinalIgnoreCase))
                return GetSpaces(sData);
            if (sModule == "FI2" && string.Equals(sCommand, "SpaceEditInfo", StringComparison.OrdinalIgnoreCase))
                return EditSpaces(sData);
            return Status(UnknownCommand, "Module '" + sModule + "' has no command '" + sCommand + "'.");
        }

        // building|floor|room|POPNAMN1|POPNAMN2
        private XmlElement UpdateRoom(string[] asPart)
        {
            if (asPart.Length != 5) return Status(BadRequest, "update-rum takes building|floor|room|name1|name2.");
            string sId = string.Join("|", asPart, 0, 3);
            XmlElement xeRoom = FindObject("Room", "Id", sId);
            if (xeRoom == null) return Status(NotFound, "No Room '" + sId + "'.");
            SetField(xeRoom, "POPNAMN1", asPart[3]);
            SetField(xeRoom, "POPNAMN2", asPart[4]);
            Save();
            return Status(Success, "");
        }

        private XmlElement GetSpaces(string sData)
        {
            XmlDocument xdSpaces = new XmlDocument();
            XmlElement xeSpaces = (XmlElement)xdSpaces.AppendChild(xdSpaces.CreateElement("Spaces"));
            foreach (XmlNode xnGuid in Parse(sData).SelectNodes("/GetSpacesEditInfo/fi2Space_GUID"))
            {
                XmlElement xeRoom = FindObject("Room", "GUID", xnGuid.InnerText);
                if (xeRoom == null) return Status(NotFound, "No space with GUID '" + xnGuid.InnerText + "'.");
                xeSpaces.AppendChild(xdSpaces.ImportNode(xeRoom, true));
            }
            XmlElement xeResp = Status(Success, "");
            xeResp.AppendChild(xeResp.OwnerDocument.CreateElement("DATA")).InnerText = xdSpaces.OuterXml;
            return xeResp;
        }

        // All rooms are checked before any is changed.
        private XmlElement EditSpaces(string sData)
        {
            List<XmlElement> listEdits = new List<XmlElement>();
            foreach (XmlElement xeEdit in Parse(sData).SelectNodes("/SpaceEditInfo/Room"))
            {
                if (FindObject("Room", "GUID", xeEdit.GetAttribute("GUID")) == null)
                    return Status(NotFound, "No space with GUID '" + xeEdit.GetAttribute("GUID") + "'.");
                listEdits.Add(xeEdit);
            }
            foreach (XmlElement xeEdit in listEdits)
            {
                XmlElement xeRoom = FindObject("Room", "GUID", xeEdit.GetAttribute("GUID"));
                foreach (XmlElement xeField in xeEdit.SelectNodes("Field"))
                    SetField(xeRoom, xeField.GetAttribute("Name"), xeField.InnerText);
            }
            Save();
            return Status(Success, "");
        }

        private static XmlDocument Parse(string sXml)
        {
            XmlDocument xd = new XmlDocument();
            try { xd.LoadXml(sXml); }
            catch (XmlException) { xd.LoadXml("<none/>"); }
            return xd;
        }

        private XmlElement FindObject(string sElement, string sAttribute, string sValue)
        {
            foreach (XmlElement xe in m_Data.DocumentElement.SelectNodes(sElement))
                if (string.Equals(xe.GetAttribute(sAttribute), sValue, StringComparison.OrdinalIgnoreCase))
                    return xe;
            return null;
        }

        private void SetField(XmlElement xeObj, string sName, string sValue)
        {
            XmlElement xeField = null;
            foreach (XmlElement xe in xeObj.SelectNodes("Field"))
                if (xe.GetAttribute("Name") == sName)
                    xeField = xe;
            if (xeField == null)
            {
                xeField = (XmlElement)xeObj.AppendChild(m_Data.CreateElement("Field"));
                xeField.SetAttribute("Name", sName);
            }
            xeField.InnerText = sValue;
        }

        // <LACRESPONSE><STATUS><CODE>n</CODE><DESCRIPTION>...</DESCRIPTION></STATUS></LACRESPONSE>
        private static XmlElement Status(int iCode, string sDescription)
        {
            XmlDocument xd = new XmlDocument();
            XmlElement xeResp = (XmlElement)xd.AppendChild(xd.CreateElement("LACRESPONSE"));
            XmlElement xeStatus = (XmlElement)xeResp.AppendChild(xd.CreateElement("STATUS"));
            xeStatus.AppendChild(xd.CreateElement("CODE")).InnerText = iCode.ToString();
            xeStatus.AppendChild(xd.CreateElement("DESCRIPTION")).InnerText = sDescription;
            return xeResp;
        }

        // A missing parameter is read as empty, as the service reads a nil string.
        private static string Text(XmlElement args, string sName)
        {
            XmlNode xn = Param(args, sName);
            return xn == null ? "" : xn.InnerText;
        }
    }
}
