''' <summary>
''' XSLT extension object of InputNode's stylesheet (namespace
''' http://torvirio.com/namespaces/xsl-lanmelix-supp-script): a new GUID on every NewGuid call, and
''' 1, 2, 3, ... on the NextNumber calls of one transformation.
''' </summary>
Public Class NumberGuidGenerator
    Inherits GuidGenerator

    Private m_iNumber As Integer

    Public Function NextNumber() As Integer
        m_iNumber += 1
        Return m_iNumber
    End Function
End Class
