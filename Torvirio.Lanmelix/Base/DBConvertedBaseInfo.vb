' Describes how attributes map between input and output names. Each attribute record carries both
' names and three flags, and the base class keeps the records in a list with two hash tables from
' input name and from output name to the record's list index. Subclasses add class names with
' parent and current indices, or a document type. The Friend collections are filled outside these
' classes, so the tables and the list must stay in step for lookups to work.
Namespace Base

Public Class DBConvertedAttributesInfo
    Public Sub New()

    End Sub

    Private m_inputName As String

    Private m_outputName As String

    Private m_isOptional As Boolean

    Private m_isDBKey As Boolean

    Private m_isFI2Key As Boolean

    Public Property IsFI2Key() As Boolean
        Get
            Return Me.m_isFI2Key
        End Get
        Set(ByVal value As Boolean)
            Me.m_isFI2Key = value
        End Set
    End Property

    Public Property IsDBKey() As Boolean
        Get
            Return Me.m_isDBKey
        End Get
        Set(ByVal value As Boolean)
            Me.m_isDBKey = value
        End Set
    End Property

    Public Property IsOptional() As Boolean
        Get
            Return Me.m_isOptional
        End Get
        Set(ByVal value As Boolean)
            Me.m_isOptional = value
        End Set
    End Property

    Public Property OutputName() As String
        Get
            Return Me.m_outputName
        End Get
        Set(ByVal value As String)
            Me.m_outputName = value
        End Set
    End Property
    Public Property InputName() As String
        Get
            Return Me.m_inputName
        End Get
        Set(ByVal value As String)
            Me.m_inputName = value
        End Set
    End Property
End Class
Public Class DBConvertedBaseInfo

    ''' <summary>
    ''' Maps each input name to an index into m_attributesList; lookups apply CInt to the stored
    ''' value, so it must convert to a valid list position.
    ''' </summary>
    Friend m_inputAttributes As New Hashtable()

    Friend m_outputAttributes As New Hashtable()

    ''' <summary>
    ''' Holds the records that both name tables point into.
    ''' </summary>
    Friend m_attributesList As New ArrayList()

    Public Function GetDBConvertedAttributeByInputName(ByVal inputAttributeName As String) As DBConvertedAttributesInfo

        ' A missing name returns Nothing rather than throwing, and names compare with the
        ' Hashtable's default case-sensitive string equality.
        If m_inputAttributes.Contains(inputAttributeName) Then
            Return CType(Me.m_attributesList(CInt(Me.m_inputAttributes(inputAttributeName))), DBConvertedAttributesInfo)
        Else
            Return Nothing
        End If
    End Function
    Public Function GetDBConvertedAttributeByOutputName(ByVal outputAttributeName As String) As DBConvertedAttributesInfo
        If m_outputAttributes.Contains(outputAttributeName) Then
            Return CType(Me.m_attributesList(CInt(Me.m_outputAttributes(outputAttributeName))), DBConvertedAttributesInfo)
        Else
            Return Nothing
        End If
    End Function
    Public Function OutputAttributesNames() As System.Collections.ICollection
        ' Returns the Hashtable's live Keys collection, so it reflects later changes to the table.
        Return Me.m_outputAttributes.Keys
    End Function
    Public Function InputAttributesNames() As System.Collections.ICollection
        Return Me.m_inputAttributes.Keys
    End Function

End Class


Public Class DBConvertedClassInfo
    Inherits DBConvertedBaseInfo

    Private sInputClassName As String = ""
    Private sOutputClassName As String = ""
    ''' <summary>
    ''' Both indices default to 0 and are only stored here, never checked against any list.
    ''' </summary>
    Private iParentIndex As Integer
    Private iCurrentIndex As Integer

    Public Property CurrentIndex() As Integer
        Get
            Return iCurrentIndex
        End Get
        Set(ByVal value As Integer)
            iCurrentIndex = value
        End Set
    End Property

    Public Property ParentIndex() As Integer
        Get
            Return iParentIndex
        End Get
        Set(ByVal value As Integer)
            iParentIndex = value
        End Set
    End Property
    Public Property OutputClassName() As String
        Get
            Return sOutputClassName
        End Get
        Set(ByVal value As String)
            sOutputClassName = value
        End Set
    End Property
    Public Property InputClassName() As String
        Get
            Return sInputClassName
        End Get
        Set(ByVal value As String)
            sInputClassName = value
        End Set
    End Property
End Class

Public Class DBConvertedDocumentInfo
    Inherits DBConvertedBaseInfo

    ''' <summary>
    ''' Starts as an empty string rather than Nothing, as do the class names above.
    ''' </summary>
    Private m_DocType As String = ""

    Public Property DocType() As String
        Get
            Return Me.m_DocType
        End Get
        Set(ByVal value As String)
            Me.m_DocType = value
        End Set
    End Property
End Class
End Namespace
