Imports System.Xml

''' <summary>
''' Wraps an element of an HObject hierarchy document and reads hierarchy and class names from it
''' with XPath.
''' </summary>
Public Class HobjectXml
    '----------------------------------------------------------------------
    Private m_xeHObject As XmlElement
    ''' <summary>
    ''' Prefix for the LanmelixException messages raised when an expected element is missing.
    ''' </summary>
    Private m_sCommErrMsg As String
    '----------------------------------------------------------------------
    Public Sub New(ByVal xmlHobject As XmlElement)
        If xmlHobject Is Nothing Then
            Throw New ArgumentNullException("xmlHobject", "XmlElement is nothing.")
        End If
        '
        m_xeHObject = xmlHobject
        '
        m_sCommErrMsg = "Incorrect format of HObject XML"
    End Sub
    '----------------------------------------------------------------------
    Public ReadOnly Property Element() As XmlElement
        Get
            Return Me.m_xeHObject
        End Get
    End Property
    '----------------------------------------------------------------------
    Public Function RootObjectName() As String
        Dim xrRoot As XmlElement
        ' A path starting with // is evaluated from the root of the whole owner document, not just
        ' this element's subtree. The first match in document order is used.
        xrRoot = DirectCast(Me.m_xeHObject.SelectSingleNode("//Hierarchies/Hierarchy/HObject"), XmlElement)
        If xrRoot Is Nothing Then
            Throw New LanmelixException(Me.m_sCommErrMsg & "- root HObject has not been found.")
        End If
        '
        Return xrRoot.GetAttribute("Class")
    End Function
    '----------------------------------------------------------------------
    Public Function HierarchyName() As String
        Dim xrHierarchy As XmlElement
        ' When several Hierarchy elements exist, only the first one's Name is returned.
        xrHierarchy = DirectCast(Me.m_xeHObject.SelectSingleNode("//Hierarchies/Hierarchy"), XmlElement)
        If xrHierarchy Is Nothing Then
            Throw New LanmelixException(Me.m_sCommErrMsg & "- Hierarchy element has not been found.")
        End If
        '
        Return xrHierarchy.GetAttribute("Name")
    End Function
    '----------------------------------------------------------------------
    Public Sub FixSelectiveAttribute()
        Dim xrHObject As XmlElement
        '
        For Each xrHObject In Me.m_xeHObject.SelectNodes("//HObject")
            xrHObject.SetAttribute("Sel", "1")
        Next
    End Sub
    '----------------------------------------------------------------------
    Public Function ParentClassName(ByVal className As String) As String
        Dim xrRoot As XmlElement
        ' Finds the first HObject with a direct HObject child of the given class. Example: for an
        ' A element holding a B child, "B" gives "A".
        xrRoot = DirectCast(Me.m_xeHObject.SelectSingleNode("//HObject[HObject/@Class = '" & className & "']"), XmlElement)
        '
        If Not (xrRoot Is Nothing) Then
            Return xrRoot.GetAttribute("Class")
        Else
            ' This is the result for a root class or an unknown one. For example, "A" in the case
            ' above returns the empty string.
            Return String.Empty
        End If
    End Function
    '----------------------------------------------------------------------
End Class
