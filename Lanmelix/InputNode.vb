' Turns an input XML document into a result element with an XSLT stylesheet named in the node's
' configuration. InitConfig must run first, since it loads the stylesheet and builds the argument
' list that ProcessRaw reuses on every call. ProcessRaw transforms the whole document that owns
' the input element. It then returns the output as is for export, or wraps it under
' LANMELIXNodeInput and TorvirioDataExchangeFormat.
Imports System.Xml
Imports System.Xml.Xsl
Imports System.Text
Imports System.Xml.XPath
Imports Torvirio.Lanmelix.Base
Public Class InputNode
    Inherits ProcessingNode
    Dim m_XslFileName As String
    Dim m_xslt As XslCompiledTransform
    Dim m_xslArg As XsltArgumentList
    Dim m_fIsExport As Boolean = False

    Public Sub New()

    End Sub

    '인터페이스 
    Public Overrides Sub InitConfig(xmlConfig As XmlElement)
        MyBase.InitConfig(xmlConfig)

        Dim oXmlNode As XmlNode = xmlConfig.SelectSingleNode("Export/@Apply")
        If (Not oXmlNode Is Nothing) Then
            m_fIsExport = (oXmlNode.InnerText = "1")
        End If

        Dim oXsltParams As XmlNodeList

        m_xslArg = Nothing
        m_XslFileName = xmlConfig.GetAttribute("XSL")
        Dim ObjDocLinkObjectClass As String = xmlConfig.GetAttribute("ObjDocLinkObjectClass")

        m_xslt = New XslCompiledTransform()
        m_xslt.Load(m_XslFileName)

        '파라미터 처리 
        oXsltParams = xmlConfig.SelectNodes("Params/Param")

        m_xslArg = New XsltArgumentList()
        If (Not oXsltParams Is Nothing) And oXsltParams.Count > 0 Then
            For Each elt As XmlElement In oXsltParams
                ' Each Param gives name, namespace URI and value; a missing attribute becomes an
                ' empty string.
                m_xslArg.AddParam(elt.GetAttribute("name"), elt.GetAttribute("ns"), elt.GetAttribute("parameter"))
            Next
        End If

        ' A configured Param with this name and no namespace would make AddParam throw here.
        m_xslArg.AddParam("ObjDocLinkObjectClass", "", ObjDocLinkObjectClass)
    End Sub

    Protected Overrides Function ProcessRaw(xmlInput As XmlElement) As XmlElement
        Dim xmlDocument As XmlDocument = New XmlDocument()
        Dim xmlResult As XmlDocument = New XmlDocument()

        ValidateInputXml(xmlInput)

        ' The stylesheet sees the entire owner document, not only xmlInput.
        Dim reader As XmlNodeReader = New XmlNodeReader(xmlInput.OwnerDocument)
        Dim xpDocument As XPathDocument = New XPathDocument(reader)
        Dim sb As StringBuilder = New StringBuilder()
        Dim xwr As XmlWriter = XmlWriter.Create(sb)
        Dim guidgen As NumberGuidGenerator = New NumberGuidGenerator()

        ' Adding under a URI already in use throws, so removing first lets each call get a fresh
        ' generator.
        m_xslArg.RemoveExtensionObject("http://torvirio.com/namespaces/xsl-lanmelix-supp-script")
        m_xslArg.AddExtensionObject("http://torvirio.com/namespaces/xsl-lanmelix-supp-script", guidgen)

        m_xslt.Transform(xpDocument, m_xslArg, xwr)

        xmlDocument.LoadXml(sb.ToString())

        If Not m_fIsExport Then
            Dim xeParent As XmlElement = xmlResult.AppendChild(xmlResult.CreateElement("LANMELIXNodeInput"))
            xeParent = xeParent.AppendChild(xmlResult.CreateElement("TorvirioDataExchangeFormat"))
            xeParent.AppendChild(xmlResult.ImportNode(xmlDocument.DocumentElement, True))
            Return xmlResult.DocumentElement
        End If

        Return xmlDocument.DocumentElement
    End Function

End Class
