Imports System.Globalization
Imports System.Xml.XPath
Imports Torvirio.Lanmelix.Base

''' <summary>
''' Compares an input object or document with its counterpart exported from the database; the
''' compare stylesheet gets it as extension object too. Values compare as numbers when both are
''' numbers, as dates when both are dates, else as text. The XML id never takes part, and an
''' optional attribute (Opt in the conversion file) only when the input gives it a value.
''' </summary>
Public Class XmlComparer
    Private m_sXmlIdName As String
    Private m_sDocDateField As String
    Private m_DBConvInfo As DBConvertedInfo

    Public Sub New(ByVal xmlIdName As String, ByVal docDateField As String, ByVal dbConvertedInfo As DBConvertedInfo)
        m_sXmlIdName = xmlIdName
        m_sDocDateField = docDateField
        m_DBConvInfo = dbConvertedInfo
    End Sub

    ''' <summary>
    ''' True when the input HObject's attributes equal the database HObject's.
    ''' </summary>
    Public Function Compare(ByVal inputObject As XPathNodeIterator, ByVal hdocObject As XPathNodeIterator) As Boolean
        If Not inputObject.MoveNext() OrElse Not hdocObject.MoveNext() Then Return False
        Dim sClass As String = inputObject.Current.GetAttribute("Class", "")
        For Each navAttr As XPathNavigator In inputObject.Current.Select("ObjectAttr")
            Dim sName As String = navAttr.GetAttribute("Name", "")
            Dim sValue As String = navAttr.GetAttribute("Value", "")
            If sName <> m_sXmlIdName AndAlso Not (sValue = "" AndAlso IsOptional(sClass, sName)) Then
                If Not CompareValuesOfUnknownTypes(sValue, AttrValue(hdocObject.Current, "ObjectAttr", sName)) Then Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' True when both LogDocs carry the same time stamp (the DocAttr named DocTimeStampField).
    ''' </summary>
    Public Function CompareDoc(ByVal hdocDocument As XPathNodeIterator, ByVal inputDocument As XPathNodeIterator) As Boolean
        If Not hdocDocument.MoveNext() OrElse Not inputDocument.MoveNext() Then Return False
        Return CompareValuesOfUnknownTypes(AttrValue(hdocDocument.Current, "DocAttr", m_sDocDateField), _
                                           AttrValue(inputDocument.Current, "DocAttr", m_sDocDateField))
    End Function

    ''' <summary>
    ''' The value an updated object keeps: the input's, unless the attribute is optional and the
    ''' input leaves it empty, when the database's stays.
    ''' </summary>
    Public Function ChooseValue(ByVal className As String, ByVal attributeName As String, ByVal inputValue As String, ByVal hdocValue As String) As String
        If inputValue = "" AndAlso IsOptional(className, attributeName) Then Return hdocValue
        Return inputValue
    End Function

    Public Shared Function CompareValuesOfUnknownTypes(ByVal valueA As String, ByVal valueB As String) As Boolean
        Dim dA, dB As Double
        Dim dtA, dtB As DateTime
        If Double.TryParse(valueA, NumberStyles.Float, CultureInfo.InvariantCulture, dA) AndAlso _
           Double.TryParse(valueB, NumberStyles.Float, CultureInfo.InvariantCulture, dB) Then
            Return dA = dB
        End If
        If DateTime.TryParse(valueA, CultureInfo.InvariantCulture, DateTimeStyles.None, dtA) AndAlso _
           DateTime.TryParse(valueB, CultureInfo.InvariantCulture, DateTimeStyles.None, dtB) Then
            Return dtA = dtB
        End If
        Return String.Equals(valueA, valueB)
    End Function

    Private Function IsOptional(ByVal className As String, ByVal attributeName As String) As Boolean
        Dim dbci As DBConvertedClassInfo = m_DBConvInfo.GetDBConvertedClassByOutputName(className)
        If dbci Is Nothing Then Return False
        Dim dbai As DBConvertedAttributesInfo = dbci.GetDBConvertedAttributeByOutputName(attributeName)
        Return dbai IsNot Nothing AndAlso dbai.IsOptional
    End Function

    Private Shared Function AttrValue(ByVal navObject As XPathNavigator, ByVal elementName As String, ByVal name As String) As String
        Dim navAttr As XPathNavigator = navObject.SelectSingleNode(elementName & "[@Name='" & name & "']/@Value")
        If navAttr Is Nothing Then Return ""
        Return navAttr.Value
    End Function
End Class
