Imports System.Collections
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.XPath
Imports System.Linq

Public Class XmlSplitter
    ''' <summary>
    ''' This is the number of properties written by SplitXml since the last Init.
    ''' </summary>
    Public ReadOnly Property NumberOfProperties As Long
        Get
            Return m_numberOfProperties
        End Get
    End Property

#Region "Member variables"
    Private m_numberOfProperties As Long                '	Counter för antalet ärenden i den ursprungliga fi2-filen.
    Private m_outputDirectoryInfo As DirectoryInfo      '	Här ska de nya fi2-filerna sparas.
    Private m_outputBaseName As String                  '	Basnamnet för de nya fi2-filerna.
    Private m_idsCollection As Hashtable                '	En samling av id:n till utrymmessystem, utrymmen och ytor som uppträder i ett ärende.
    Private m_documentForSplitting As XmlDocument       '	Dokumentet som ska delas upp.
    Private m_xmlDeclaration As XmlDeclaration          '	VBs XmlDeclaration-nod.
    Private m_versionOfXml As StartingArguments.XmlVersion                 '	Versionen av fi2-dokumentet som ska delas upp.
    Private m_namespaceManager As XmlNamespaceManager   '	Behövs för hanteringen av de olika namnrymderna i dokumentet.

    '	Nedanstående ska vara element i det nya dokumentet.
    Private m_rootElement As XmlElement
    Private m_controlElement As XmlElement
    Private m_dokumentElement As XmlElement
    Private m_typkoderElement As XmlElement
    Private m_byggnadsverkElement As XmlElement
    Private m_utrymmessystemElement As XmlElement
    Private m_propertiesList As XmlNodeList                 '	Punkten som är en samling av noder, där varje enskild ska bli ett ärende i ett nytt dokument.
#End Region

    Public Sub Init(ByVal documentForSplitting As IXPathNavigable, ByVal versionOfXml As StartingArguments.XmlVersion, ByVal directoryInfo As DirectoryInfo, baseName As String)
        ' The input must be an XmlDocument, or the cast throws. Init must run before SplitXml,
        ' since SplitXml relies on every field set here.
        m_documentForSplitting = DirectCast(documentForSplitting, XmlDocument)
        m_versionOfXml = versionOfXml
        m_outputDirectoryInfo = directoryInfo
        m_outputBaseName = baseName
        m_namespaceManager = GetRequiredNamespaces()

        '	Nollställ räknaren som registrerar antalet ärenden i den ursprungliga fi2-filen.
        m_numberOfProperties = 0
    End Sub

    ''' <summary>
    ''' Returns the written paths in property order. If no properties are found, no file is written
    ''' and the list is empty. The counter is reset only in Init, so a second call without Init
    ''' continues the numbering.
    ''' </summary>
    Public Function SplitXml() As ArrayList
        Dim filePath As String                                      '	Find the file path for the new fi2 file.
        Dim listOfFilePaths As New ArrayList

        '	Setup m_xmlDeclaration for the splitting process.
        m_xmlDeclaration = GetXmlDeclaration(m_documentForSplitting)

        '	Setup everything regarding root and other general elements for the splitting process
        SetMainElements()

        '	Create the split-up files.
        Dim rootElementInNewXmlDocument As XmlElement           '	Roten i det nya dokumentet.
        Dim newXmlDocument As XmlDocument                       '	Det nya dokumentet med ett ärende.
        For Each propertyXml As XmlElement In m_propertiesList
            '	Register that yet another property is about to be written to file.
            m_numberOfProperties += 1

            '	Initiera samlingen av ID:n.
            m_idsCollection = New Hashtable

            '	Skapa nytt dokument.
            newXmlDocument = New XmlDocument
            ' An XML declaration may only be the first node of a document, so it has to be
            ' appended before the root.
            newXmlDocument.AppendChild(newXmlDocument.ImportNode(m_xmlDeclaration, False))
            ' A shallow import copies the root element with its attributes, including namespace
            ' declarations, but none of its children. Only the parts chosen below end up under it.
            rootElementInNewXmlDocument = DirectCast(newXmlDocument.AppendChild(newXmlDocument.ImportNode(m_rootElement, False)), XmlElement)
            rootElementInNewXmlDocument.AppendChild(newXmlDocument.ImportNode(m_controlElement, True))
            ' In FI2002 the DOKUMENT element follows the control area directly. In version 1.22
            ' the document item goes into fi2apparealist instead.
            If m_versionOfXml = StartingArguments.XmlVersion.FI2002 AndAlso m_dokumentElement IsNot Nothing Then rootElementInNewXmlDocument.AppendChild(newXmlDocument.ImportNode(m_dokumentElement, True))

            Select Case m_versionOfXml
                Case StartingArguments.XmlVersion.FI2002
                    ProcessFI2002(newXmlDocument, rootElementInNewXmlDocument, propertyXml)
                Case StartingArguments.XmlVersion.FI2Version122
                    ProcessFI2ver122(newXmlDocument, rootElementInNewXmlDocument, propertyXml)

            End Select

            '	Spara den nya filen.
            filePath = Path.Combine(m_outputDirectoryInfo.FullName, String.Format(CultureInfo.CurrentCulture, "{0}_{1:0000}", m_outputBaseName, m_numberOfProperties) + ".xml")

            ' An existing file with the same name is overwritten.
            newXmlDocument.Save(filePath)
            listOfFilePaths.Add(filePath)
        Next

        Return listOfFilePaths
    End Function

    Private Sub ProcessFI2ver122(ByRef newDocument As XmlDocument, rootElement As XmlElement, propertyXml As XmlElement)
        '	Element i det gamla dokumentet.
        Dim appareaElement As XmlElement
        Dim appareaId As String

        ' The new container elements use the fi2 namespace URI, so they share a namespace with the
        ' imported nodes beneath them.
        Dim fi2messagedata As XmlElement = newDocument.CreateElement("fi2messagedata", m_namespaceManager.LookupNamespace("fi2"))
        rootElement.AppendChild(fi2messagedata)
        Dim fi2viewlist As XmlElement = newDocument.CreateElement("fi2viewlist", m_namespaceManager.LookupNamespace("fi2"))
        fi2messagedata.AppendChild(fi2viewlist)

        Dim fi2propertyview_006 As XmlElement = newDocument.CreateElement("fi2propertyview_006", m_namespaceManager.LookupNamespace("fi2"))
        fi2viewlist.AppendChild(fi2propertyview_006)
        fi2propertyview_006.AppendChild(newDocument.ImportNode(propertyXml, True))

        Dim fi2datalist As XmlElement = newDocument.CreateElement("fi2datalist", m_namespaceManager.LookupNamespace("fi2"))
        fi2messagedata.AppendChild(fi2datalist)

        '	Create new element for the current property in the new fi2-file being created.
        Dim fi2property As XmlElement
        Dim fi2propertyid As String = propertyXml.SelectSingleNode("fi2:fi2propertyid/fi2:fi2itemid", m_namespaceManager).InnerText
        ' A path starting with "//" searches the whole source document, not just below
        ' propertyXml. The property's data-list entry is found wherever it sits.
        fi2property = DirectCast(propertyXml.SelectSingleNode("//fi2:fi2datalist/fi2:fi2propertylist/fi2:fi2property[@id='" & fi2propertyid & "']", m_namespaceManager), XmlElement)
        ' The parent is imported shallow, keeping its name and attributes but not its other
        ' properties. Only the matching property is then added beneath it.
        fi2datalist.AppendChild(newDocument.ImportNode(fi2property.ParentNode, False)).AppendChild(newDocument.ImportNode(fi2property, True))

        Dim fi2structurelist As XmlElement = newDocument.CreateElement("fi2structurelist", m_namespaceManager.LookupNamespace("fi2"))
        fi2datalist.AppendChild(fi2structurelist)

        Dim fi2floorlist As XmlElement = newDocument.CreateElement("fi2floorlist", m_namespaceManager.LookupNamespace("fi2"))
        fi2datalist.AppendChild(fi2floorlist)

        Dim fi2spacelist As XmlElement = newDocument.CreateElement("fi2spacelist", m_namespaceManager.LookupNamespace("fi2"))
        fi2datalist.AppendChild(fi2spacelist)

        Dim fi2apparealist As XmlElement = newDocument.CreateElement("fi2apparealist", m_namespaceManager.LookupNamespace("fi2"))
        fi2messagedata.AppendChild(fi2apparealist)

        If m_dokumentElement IsNot Nothing Then fi2apparealist.AppendChild(newDocument.ImportNode(m_dokumentElement, True))

        '	Store the current structureId from the current property to be written to file.
        Dim fi2structureid As String
        Dim structureElement As XmlElement
        ' Structures, floors, spaces and areas are reached by walking the item hierarchy of the
        ' property view. Each list receives its entries in that traversal order.
        For Each structureitem As XmlElement In propertyXml.SelectNodes("fi2:fi2structureitem", m_namespaceManager)
            fi2structureid = structureitem.SelectSingleNode("fi2:fi2structureid/fi2:fi2itemid", m_namespaceManager).InnerText
            structureElement = DirectCast(propertyXml.SelectSingleNode("//fi2:fi2datalist/fi2:fi2structurelist/fi2:fi2structure[@id='" & fi2structureid & "']", m_namespaceManager), XmlElement)
            fi2structurelist.AppendChild(newDocument.ImportNode(structureElement, True))

            '	Store the current floorId from the current property to be written to file.
            Dim fi2floorid As String
            Dim floorElement As XmlElement
            For Each flooritem As XmlElement In structureitem.SelectNodes("fi2:fi2flooritem", m_namespaceManager)
                fi2floorid = flooritem.SelectSingleNode("fi2:fi2floorid/fi2:fi2itemid", m_namespaceManager).InnerText
                floorElement = DirectCast(propertyXml.SelectSingleNode("//fi2:fi2datalist/fi2:fi2floorlist/fi2:fi2floor[@id='" & fi2floorid & "']", m_namespaceManager), XmlElement)
                fi2floorlist.AppendChild(newDocument.ImportNode(floorElement, True))

                '		Store the current spaceId from the current property to be written to file.
                Dim fi2spaceid As String
                Dim spaceElement As XmlElement
                For Each spaceitem As XmlElement In flooritem.SelectNodes("fi2:fi2spaceitem", m_namespaceManager)
                    fi2spaceid = spaceitem.SelectSingleNode("fi2:fi2spaceid/fi2:fi2itemid", m_namespaceManager).InnerText
                    spaceElement = DirectCast(propertyXml.SelectSingleNode("//fi2:fi2datalist/fi2:fi2spacelist/fi2:fi2space[@id='" & fi2spaceid & "']", m_namespaceManager), XmlElement)
                    fi2spacelist.AppendChild(newDocument.ImportNode(spaceElement, True))

                    '	Store all the appareaIds from the current property to be written to file.
                    For Each appareaitem As XmlElement In spaceitem.SelectNodes("fi2:fi2spaceid/fi2:fi2itemappareaitem", m_namespaceManager)
                        appareaId = appareaitem.SelectSingleNode("fi2:fi2apparea_id", m_namespaceManager).InnerText
                        appareaElement = DirectCast(propertyXml.SelectSingleNode("//fi2:fi2apparealist/fi2:fi2appareaitem[@id='" & appareaId & "']", m_namespaceManager), XmlElement)
                        fi2apparealist.AppendChild(newDocument.ImportNode(appareaElement, True))
                    Next
                Next
            Next
        Next
    End Sub

    Private Sub ProcessFI2002(ByRef newDocument As XmlDocument, rootElement As XmlElement, propertyXml As XmlElement)
        '	Lägg till fastigheten i det nya dokumentet.
        rootElement.AppendChild(newDocument.ImportNode(propertyXml.ParentNode, False)).AppendChild(newDocument.ImportNode(propertyXml, True))

        '	Eventuellt finns det bygginfo på fastigheten.
        If m_byggnadsverkElement IsNot Nothing Then
            '	BYGGNADSVERK finns bland <REGISTERBYGGNADER> och kan även ha underelement <UTRYMMESSYSTEMET>. Där det finns sådana måste de tas med 
            '	till det nya dokumentet. Det kan finnas flera <BYGGNADSVERK> och de kan alla i sin tur ha underelement.

            '	Försök få fatt i de finns det några.
            Dim registerbyggnadId As String
            Dim byggnadsverket As XmlElement
            ' The wrapper is added before any match is looked for. It therefore appears, possibly
            ' empty, whenever the source has a BYGGNADSVERK element.
            Dim byggnadsverkElement As XmlElement = DirectCast(rootElement.AppendChild(newDocument.ImportNode(m_byggnadsverkElement, False)), XmlElement)
            For Each registerbyggnadElement As XmlElement In propertyXml.SelectNodes("f:REGISTERBYGGNADER/f:REGISTERBYGGNAD", m_namespaceManager)
                registerbyggnadId = registerbyggnadElement.GetAttribute("XMLID")

                '	Finns det något registerbyggnad så finns det nog också BYGGNADSVERK
                For Each byggnadsverket In m_byggnadsverkElement.SelectNodes("f:BYGGNADSVERKET[@REGISTERBYGGNADIDS='" & registerbyggnadId & "']", m_namespaceManager)
                    byggnadsverkElement.AppendChild(newDocument.ImportNode(byggnadsverket, True))

                    For Each attributeFI2UTRYMMESSYSTEMIDS As XmlAttribute In byggnadsverket.SelectNodes("f:UTRYMMEN/f:UTRYMME/@FI2UTRYMMESSYSTEMIDS", m_namespaceManager)
                        '			Splitta id-strängen som har följande utseende: "731c06eb ec768ae1 b2be1ef8 55814f79"
                        '			där varje endskilt 8-teckenssträng är ett id

                        For Each currentId As String In Split(attributeFI2UTRYMMESSYSTEMIDS.InnerText, " ")
                            '				Om det id inte finns med i samlingen läggs det till.
                            If Not m_idsCollection.ContainsKey(currentId) Then m_idsCollection.Add(currentId, currentId)
                        Next
                    Next
                Next
            Next
        End If

        '	Samla alla id:n som använts i varje ärende i en sträng. Dessa används senare.
        Dim idsAsString As New StringBuilder(1000)
        ' Hashtable keys come back in no set order. Only membership in the string matters, so the
        ' order of ids is irrelevant.
        For Each id As String In m_idsCollection.Keys
            idsAsString.Append(id & " ")
        Next

        '	Leta rätt på utrymmessystem att stoppa in bland BYGGNADSVERK.
        If m_utrymmessystemElement IsNot Nothing Then
            '	Finns det UTRYMMESSYSTEM-element kopieras det över till nya dokumentet. Notera att UTRYMMESSYSTEM-elementet som läggs till i 
            '	det nya dokumentet i regel måste modifieras då det kan innehålla UTRYMMESSYSTEMET-element som inte ska med till det nya UTRYMMESSYSTEM-elementet. 
            '	Det kopierade UTRYMMESSYSTEM-elementet måste filtreras vid pluck ut de UTRYMMESSYSTEMET-element som ska med. Minns att det kan finnas flera 
            '	sådana element och att vi endast ska plocka ut det element vars XMLID-attributet finns med i strängen i idsAsString.
            Dim utrymmessystemInNewDocument As XmlElement = DirectCast(rootElement.AppendChild(newDocument.ImportNode(m_utrymmessystemElement, False)), XmlElement)

            ' An element is kept when its XMLID occurs anywhere inside the space-separated id
            ' string. With ids "a1 b2 ", XMLID "b2" is kept and "c3" is dropped.
            For Each utrymmessystemet As XmlElement In m_utrymmessystemElement.SelectNodes("f:UTRYMMESSYSTEMET[contains('" & idsAsString.ToString() & "',@XMLID)]", m_namespaceManager)
                utrymmessystemInNewDocument.AppendChild(newDocument.ImportNode(utrymmessystemet, True))
            Next
        End If

        '	Finns det TYPKODER så kopiera över dem till det nya dokumentet. De ska vara placerade sist.
        If m_typkoderElement IsNot Nothing Then rootElement.AppendChild(newDocument.ImportNode(m_typkoderElement, True))
    End Sub

    ''' <summary>
    ''' These prefixes exist only for XPath queries in this class. Nodes match by namespace URI,
    ''' whatever prefixes the file itself uses.
    ''' </summary>
    Private Shared Function GetRequiredNamespaces() As XmlNamespaceManager
        Dim namespaceManager As New XmlNamespaceManager(New NameTable)
        namespaceManager.AddNamespace("fib", "http://www.fi2002.se/fi2base")
        namespaceManager.AddNamespace("fi2", "http://www.fi2.se/schemas/1.22")
        namespaceManager.AddNamespace("fif", "http://www.fi2002.se/fi2fields")
        namespaceManager.AddNamespace("f", "http://www.fi2992.se/bygginfo_001")
        Return namespaceManager
    End Function

    Private Shared Function GetXmlDeclaration(xd As XmlDocument) As XmlDeclaration
        '	Hitta befintlig eller skapa ny XmlDeclaration.
        If xd.ChildNodes(0).NodeType = XmlNodeType.XmlDeclaration Then
            Return DirectCast(xd.ChildNodes(0), XmlDeclaration)
        Else
            ' When the source has no declaration, a UTF-8 one is created here and imported into
            ' every new file.
            Return xd.CreateXmlDeclaration("1.0", "UTF-8", "")
        End If
    End Function

    Private Sub SetMainElements()
        Select Case m_versionOfXml
            Case StartingArguments.XmlVersion.FI2002
                m_rootElement = DirectCast(m_documentForSplitting.SelectSingleNode("/f:FI2002", m_namespaceManager), XmlElement)
                m_controlElement = DirectCast(m_rootElement.SelectSingleNode("fif:CNTROLAREA", m_namespaceManager), XmlElement)
                m_dokumentElement = DirectCast(m_rootElement.SelectSingleNode("f:DOKUMENT", m_namespaceManager), XmlElement)
                m_typkoderElement = DirectCast(m_rootElement.SelectSingleNode("f:TYPKODER", m_namespaceManager), XmlElement)
                m_byggnadsverkElement = DirectCast(m_rootElement.SelectSingleNode("f:BYGGNADSVERK", m_namespaceManager), XmlElement)
                m_utrymmessystemElement = DirectCast(m_rootElement.SelectSingleNode("f:UTRYMMESSYSTEM", m_namespaceManager), XmlElement)
                m_propertiesList = m_documentForSplitting.SelectNodes("/f:FI2002/f:FASTIGHETER/f:FASTIGHET", m_namespaceManager)
            Case StartingArguments.XmlVersion.FI2Version122
                m_rootElement = DirectCast(m_documentForSplitting.SelectSingleNode("/fi2:fi2propertymessage", m_namespaceManager), XmlElement)
                ' The header is taken from wherever it first occurs in the document.
                m_controlElement = DirectCast(m_documentForSplitting.SelectSingleNode("//fi2:fi2messageheader", m_namespaceManager), XmlElement)
                ' Only the first area item with usage DOKUMENT is used.
                m_dokumentElement = DirectCast(m_documentForSplitting.SelectSingleNode("//fi2:fi2appareaitem[@usage='DOKUMENT']", m_namespaceManager), XmlElement)
                m_propertiesList = m_documentForSplitting.SelectNodes("//fi2:fi2propertyview_006/fi2:fi2propertyitem", m_namespaceManager)
        End Select
    End Sub
End Class
