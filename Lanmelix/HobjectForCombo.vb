Imports Torvirio.Lanmelix.Base

''' <summary>
''' A database sibling listed in MatchUI's combo box: the HObject element, shown by the value of its
''' class's description field, or by its key when that is empty.
''' </summary>
Public Class HobjectForCombo
    Private m_xeHobject As System.Xml.XmlElement
    Private m_sDescr As String

    Public Sub New(ByVal xmlHobject As System.Xml.XmlElement, ByVal classInfos As ClassInfoCollection)
        m_xeHobject = xmlHobject
        Dim ci As ClassInfo = classInfos(xmlHobject.GetAttribute("Class"))
        m_sDescr = Misc.GetObjectAttributeValue(xmlHobject, ci.DescriptionFieldName)
        If m_sDescr = "" Then m_sDescr = Misc.MarshallKey(xmlHobject, ci)
    End Sub

    Public ReadOnly Property XmlHobject() As System.Xml.XmlElement
        Get
            Return m_xeHobject
        End Get
    End Property

    Public ReadOnly Property HObjectDescr() As String
        Get
            Return m_sDescr
        End Get
    End Property
End Class
